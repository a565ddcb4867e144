''' <summary>
''' Shared application-wide state: current session, alert colours, application name and number, and
''' the API instance.
''' </summary>
Module Variaveis
    Public mySession As cl_sessao

    Public myboxAlertBackColor As Drawing.Color = Color.FromArgb(0, 115, 198)
    Public myboxAlertForekColor As Drawing.Color = Color.White
    Public Const sNomeAplicacao As String = "Substituir Artigos"
    Public Const iNumeroAplicacao As Integer = 33

    Public mApiXGCO As brileVex.BaseXGCOApi

End Module
