''' <summary>
''' Holds one option, Reload, which stays False until it is set.
''' </summary>
Public Class DocComInserirOpcoes
    Property Reload As Boolean = False
End Class
