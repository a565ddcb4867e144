''' <summary>
''' Holds shared program-wide values: a session object, alert colours, the application name and
''' number, and an API object; the session and API object start as Nothing until assigned.
''' </summary>
Module Variaveis

    Public mySession As cl_sessao

    Public myboxAlertBackColor As System.Drawing.Color = System.Drawing.Color.FromArgb(0, 115, 198)
    Public myboxAlertForekColor As System.Drawing.Color = System.Drawing.Color.White


    Public Const sNomeAplicacao As String = "ImportarSAFT"
    Public Const iNumeroAplicacao As Integer = 41

    Public mApiXGCO As brileVex.BaseXGCOApi

End Module
