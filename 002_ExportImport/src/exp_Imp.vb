''' <summary>
''' Holds shared application state and, in Main, chooses which window to open from the command-line
''' text. That state is the session, the API object, the alert colours, and the application names
''' and number.
''' </summary>
Module Variaveis
    Public mySession As cl_sessao
    Public Const sNomeAplicacao_Exp As String = "Exportar Documentos"
    Public Const sNomeAplicacao_Imp As String = "Importar Documentos"
    Public Const iNumeroAplicacao As Integer = 32
    Public mApiXGCO As brileVex.BaseXGCOApi
    Public myboxAlertBackColor As Drawing.Color = Drawing.Color.FromArgb(0, 115, 198)
    Public myboxAlertForekColor As Drawing.Color = Drawing.Color.White
End Module

Namespace Export_Import
NotInheritable Class Program

    Private Sub New()
    End Sub
    <STAThread()> _
    Shared Sub Main()
        Application.EnableVisualStyles()
        Application.SetCompatibleTextRenderingDefault(False)

        ' DEFINIR MENU PRINCIPAL DA APPLICACAO
        Dim sApp As String = Command()

        ' The whole argument string must equal a code after uppercasing, so "exp" matches but "EXP
        ' x" does not. Any other value, including none, ends Main without opening a form.
        If UCase(sApp) = "EXP" Then
            Application.Run(New FrmExportar)
        ElseIf UCase(sApp) = "IMP" Then
            Application.Run(New FrmImportar)
        ElseIf UCase(sApp) = "ECT" Then
            Application.Run(New FrmImportar_ECT)
        End If
    End Sub
End Class
End Namespace
