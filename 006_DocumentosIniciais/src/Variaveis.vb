' Module-level constants and shared globals: application name and number, API and session
' instances, and alert box colours.
Imports System.Drawing

Module Variaveis

    '------- Aplicação'
    Public Const sNomeAplicacao As String = "Documentos Iniciais"

    Public Const iNumeroAplicacao As Integer = 67

    '------- IsiXGCONet'
    Public mApiXGCO As brileVex.BaseXGCOApi

    Public mySession As cl_sessao

    ''' <summary>
    ''' Opaque RGB blue, used with the white foreground below.
    ''' </summary>
    Public myboxAlertBackColor As Color = Color.FromArgb(0, 115, 198)

    Public myboxAlertForekColor As Color = Color.White


End Module
