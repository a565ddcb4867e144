''' <summary>
''' Holds one line's data. Untyped properties here are Object, and the constructor sets three to
''' String.Empty, leaving LineUniqueid as Nothing.
''' </summary>
Public Class IsiNumSerieLinha

    Property Armazem
    Property Artigo
    Property NumSerie
    Property NumeroLinhaDocComercial As Integer
    Property LineUniqueid

    Public Sub New()

        Me.Armazem = String.Empty
        Me.Artigo = String.Empty
        Me.NumSerie = String.Empty
        Me.NumeroLinhaDocComercial = 0
    End Sub

End Class
