Option Explicit On
''' <summary>
''' Licence check of the programs (Aplicacao = the program's number, VersaoApp = its version).
''' There is no licence to read here and none is made, so VerificaLicenca always refuses and says
''' why in Mensagem; Info finds nothing and leaves DataValidade, Cliente, Versao and Modulos empty.
''' </summary>
Public Class Licenca

    ''' <summary>Named program numbers; only the name that 001 uses is known.</summary>
    Public Enum Aplicacoes
        Ajuda_Compra = 55
    End Enum

    Public Property Aplicacao As Integer
    Public Property VersaoApp As String = String.Empty
    Public ReadOnly Property Mensagem As String = String.Empty
    Public ReadOnly Property DataValidade As Date = Date.MinValue
    Public ReadOnly Property Cliente As String = String.Empty
    Public ReadOnly Property Versao As String = String.Empty
    Public ReadOnly Property Modulos As String = String.Empty

    Public Function VerificaLicenca() As Boolean
        _Mensagem = "Não existe licença para a aplicação " & Aplicacao & " (versão " & VersaoApp & ")."
        Return False
    End Function

    Public Sub Info()
    End Sub

End Class
