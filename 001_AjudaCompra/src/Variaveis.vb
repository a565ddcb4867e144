Module Variaveis
#Region "Constantes"
    Public Const sNomeAplicacao As String = "Ajuda à Compra"
    Public Const iNumeroAplicacao As Integer = 55

#End Region

#Region "Variaveis Globais"
    Public mySession As cl_sessao
    Public mApiXGCO As brileVex.BaseXGCOApi
    ''' <summary>
    ''' Alert boxes use this blue background with white text.
    ''' </summary>
    Public myboxAlertBackColor As Color = Color.FromArgb(0, 115, 198)
    Public myboxAlertForekColor As Color = Color.White
#End Region


End Module
