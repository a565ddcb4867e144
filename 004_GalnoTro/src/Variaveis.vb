' Declares program-wide shared values: the session object, the application's name and number
' constants, an API object and the alert colours.
Option Explicit On

Imports Syncfusion.Windows.Forms
Imports brileVex

Module Variaveis
    Public mySession As cl_sessao

    Public Const sNomeAplicacao As String = "Projetos STEP"
    Public Const iNumeroAplicacao As Integer = 77

    Public mApiXGCO As BaseXGCOApi
    Public myboxAlertBackColor As System.Drawing.Color = Color.FromArgb(0, 115, 198)
    Public myboxAlertForekColor As Color = Color.White

End Module
