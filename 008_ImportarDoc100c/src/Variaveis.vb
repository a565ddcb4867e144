' Holds application-wide identity constants, the shared session and API objects, and alert box
' colours.
Imports System.Data.SqlClient
Imports System.Drawing
Imports brileVex

Module Variaveis


    Public Const sNomeAplicacao As String = "Importar Doc 100c"
    Public Const iNumeroAplicacao As Int32 = 52

    Public mySession As cl_sessao
    Public mApiXGCO As BaseXGCOApi

    Public myboxAlertBackColor As Color = Color.FromArgb(0, 115, 198)
    Public myboxAlertForekColor As Color = Color.White

End Module
