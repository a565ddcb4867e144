''' <summary>
''' Holds one lot line as mutable properties. The constructor replaces Nothing with String.Empty in
''' every String property and zeroes the counters, so readers can use the text without null checks.
''' Linha keeps its default of zero.
''' </summary>
Public Class IsiLoteLinha
    Property Armazem As String
    Property Artigo As String
    Property CodigoLote As String
    Property DataEntrada As String
    Property DataValidade As String
    Property Fornecedor As String
    Property NumeroLinhaDocComercial As Integer
    Property QuantidadeMovimentada As Double
    Property VossoLote As String
    Property Linha As Integer

    Public Sub New()

        Me.Armazem = String.Empty
        Me.Artigo = String.Empty
        Me.CodigoLote = String.Empty
        Me.DataEntrada = String.Empty
        Me.DataValidade = String.Empty
        Me.Fornecedor = String.Empty
        Me.NumeroLinhaDocComercial = 0
        Me.QuantidadeMovimentada = 0
        Me.VossoLote = String.Empty

    End Sub

End Class
