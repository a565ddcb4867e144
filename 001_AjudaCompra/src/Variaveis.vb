''' <summary>
''' Holds application-wide constants and shared state: the application name and number, an alias for
''' the success result type, the session and API objects, and the colours used for alert boxes.
''' </summary>
Module Variaveis
#Region "Constantes"
    Public Const sNomeAplicacao As String = "Ajuda à Compra"
    Public Const iNumeroAplicacao As Integer = 55
    ''' <summary>
    ''' The name FrmAjuda gives the success value of evbeVia.Result.Tipo.
    ''' </summary>
    Public Enum CE_TipoResultado
        TR_DadosObtidosSucesso = evbeVia.Result.EnumResultType.success
    End Enum

#End Region

#Region "Variaveis Globais"
    Public mySession As cl_sessao
    Public mApiXGCO As brileVex.BaseXGCOApi
    Public myboxAlertBackColor As Color = Color.FromArgb(0, 115, 198)
    Public myboxAlertForekColor As Color = Color.White
#End Region


End Module
