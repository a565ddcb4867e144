''' <summary>
''' Holds an Origem key and a Destino key, both created non-null by the constructor.
''' </summary>
Public Class VelvovoDocComKeyPar

    Public Sub New()
        Origem = New VelvovoDocComKey
        Destino = New VelvovoDocComKey
    End Sub
    Property Origem As VelvovoDocComKey
    Property Destino As VelvovoDocComKey
End Class
