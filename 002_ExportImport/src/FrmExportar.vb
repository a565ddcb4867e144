' Exports one client's documents of one document type to an Excel workbook, from a form that
' remembers its last choices. On load, the form builds a settings file path from the product name
' and makes sure connection data exists in that file. It then puts the connection into the shared
' session and refills the client, document type and series boxes. Checking of those boxes is gated
' by a flag that is set only by forward keyboard moves or by a list pick, and each check clears it
' again. Generating checks that an existing target file can be read, saves the choices, queries
' documents in the date range and writes them to one XlsIO sheet.
Imports Syncfusion.XlsIO
Imports System.ComponentModel

Imports System.IO
Imports System.Data
Imports System.Data.SqlClient

Imports brileVex
Imports evbeVia
Public Class FrmExportar

#Region "Variaveis Globais"
    ''' <summary>
    ''' Product name used as the base name of the settings file; it is set on load before LigaBD
    ''' builds the path from it.
    ''' </summary>
    Private sFicheiroisi As String
    Private sPercurso As String
    Private myQueroSair As Boolean = False
    ''' <summary>
    ''' When True, the next Validating event of the client or document type box really checks the
    ''' value; both handlers reset it to False, so leaving a box by mouse click skips the check.
    ''' </summary>
    Private bValidar As Boolean = False
    ''' <summary>
    ''' Data access object whose LerDocumentos supplies the rows that are exported.
    ''' </summary>
    Private oDados As New Cl_Dados
#End Region

#Region "Declarações"
    Const SageConf_Bisiness_win As String = "Business.win"
    Const SageConf_100c_win As String = "100c.win"
    Dim mDocCom As Brilevex.DocumentoComercial = Nothing
#End Region

    Private Sub FrmExportar_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' This must come before LigaBD, which builds the settings path from this name.
        sFicheiroisi = Application.ProductName
        '
        LigaBD()
        '
        Limpar()
        '
        Me.Top = My.Computer.Screen.WorkingArea.Height \ 2 - Me.Height \ 2
        Me.Left = My.Computer.Screen.WorkingArea.Width \ 2 - Me.Width \ 2
        'Colocando Descrições
        If Tb_Cli.Text > "" Then
            ' The handler is called directly only to fill the client description from the value
            ' restored from the settings file; the Cancel result it sets is ignored here.
            Dim e1 As New CancelEventArgs
            bValidar = True
            Tb_Cli_Validating(sender, e1)
        Else
            Desc_Forn_1.Text = ""
        End If
        bValidar = False
        'Colocando a versão
        Label6.Text = "Versão: " & My.Application.Info.Version.ToString
    End Sub

    Private Sub LigaBD()
        Dim sPasta As String = String.Empty

        ' With KeyPreview on, FrmExportar_KeyDown sees Enter and Escape before the focused control
        ' does.
        KeyPreview = True

        'Ficheiro ISI
        Dim Ficheiro As New Geral.Base
        Ficheiro.Directoria_Criar(System.Environment.GetEnvironmentVariable("PUBLIC") & "\LORVENO")
        Ficheiro = Nothing

        ' The settings file takes the product name plus ".isi" inside the folder created just
        ' above.
        sPasta = System.Environment.GetEnvironmentVariable("PUBLIC") & "\LORVENO\" & sFicheiroisi & ".isi"
        'Gravar o path para a BD
        Variaveis.mySession = New cl_sessao
        Variaveis.mySession.FicheiroIni = sPasta
        '
        Dim ConnStr As String = String.Empty
        Dim Servidor As String = String.Empty
        Dim SqlUser As String = String.Empty
        Dim SqlPassword As String = String.Empty
        Dim NomeBase As String = String.Empty
        '
        Dim FicheiroIni As New Geral.ini
        FicheiroIni.FicheiroIni = sPasta
        '
        Dim oEmpresaSQL As Geral.Base
        ' When the file is missing, or any of the four SQL keys below is blank, connection data is
        ' created through Ligacaodados_Criar; if that fails, End stops the whole application at
        ' once.
        If Not IO.File.Exists(Variaveis.mySession.FicheiroIni.ToString) Then
            Dim Ficheiro1 As New Geral.Base
            '
            If Not Ficheiro1.Ligacaodados_Criar(Variaveis.mySession.FicheiroIni.ToString) Then
                Ficheiro1 = Nothing
                End
            End If
        Else
            If FicheiroIni.Ler("SQL", "Servidor") = "" Or FicheiroIni.Ler("Sql", "Username") = "" Or FicheiroIni.Ler("Sql", "Password") = "" Or FicheiroIni.Ler("Sql", "Empresa") = "" Then
                Dim Ficheiro1 As New Geral.Base
                '
                If Not Ficheiro1.Ligacaodados_Criar(Variaveis.mySession.FicheiroIni.ToString) Then
                    Ficheiro1 = Nothing
                    End
                End If
            End If
        End If
        oEmpresaSQL = New Geral.Base
        '
        If oEmpresaSQL.LigacaoBaseDados(ConnStr, Servidor, SqlUser, SqlPassword, NomeBase, Variaveis.mySession.FicheiroIni.ToString) Then
            With Variaveis.mySession
                .ConnectionString = ConnStr
                .Servidor = Servidor.ToString
                .SqlUser = SqlUser.ToString
                .SqlPassword = SqlPassword.ToString
                .NomeBaseDados = NomeBase
                .FicheiroIni = System.Environment.GetEnvironmentVariable("PUBLIC") & "\LORVENO\" & sFicheiroisi & ".isi"
            End With
        End If
        oEmpresaSQL = Nothing
        '
        Dim Sistema As New Geral.Sistema
        Sistema = Nothing
        oEmpresaSQL = Nothing
        '
        Tb_Cli.Text = FicheiroIni.Ler("Exportar", "Cliente")
        Tb_TpDoc.Text = FicheiroIni.Ler("Exportar", "TpDoc")
        Tb_Serie.Text = FicheiroIni.Ler("Exportar", "Serie")
    End Sub

    ''' <summary>
    ''' Reads the login settings from the same settings file and starts the shared API object with
    ''' them; the user and password are passed twice.
    ''' </summary>
    Private Function ApiInicializar() As Result
        Dim NomeEmp As String
        Dim PercRootSage As String
        Dim PercLog As String
        Dim UserSage As String
        Dim PasswordSage As String
        '
        Dim aa As New Geral.cl_Sage100c
        With aa
            .FicheiroIni = Variaveis.mySession.FicheiroIni
            .Ler()
            PercRootSage = .PercursoSage
            PercLog = .PercursoLog
            NomeEmp = .Empresa
            UserSage = .User
            PasswordSage = .Password
        End With
        aa = Nothing
        '
        If IsNothing(Variaveis.mApiXGCO) Then
            Variaveis.mApiXGCO = New BaseXGCOApi
            Variaveis.mApiXGCO.VersaoGestaoEmpresarial = BaseXGCOApi.VersoesGestaoEmpresarial.Motor00
        End If
        '
        Return Variaveis.mApiXGCO.Inicializar(PercRootSage, PercLog, NomeEmp, UserSage, PasswordSage, UserSage, PasswordSage)
    End Function

    Private Function ApiFinalizar() As Result
        Dim rst As New Result(Result.EnumResultType.OK, "")

        ' The result is always OK; nothing from Terminar is checked.
        Variaveis.mApiXGCO.Terminar()

        Return rst
    End Function

    Private Function FileExists(ByVal FileFullPath As String) As Boolean
        ' A blank or whitespace-only path counts as missing without touching the file system.
        If Trim(FileFullPath) = "" Then Return False
        Dim TheFile As New FileInfo(FileFullPath)
        Return TheFile.Exists
    End Function

    Private Sub FrmExportar_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        'ENTER = TAB
        If e.KeyData = Keys.Enter Then
            e.SuppressKeyPress = True 'Evita Enter
            SendKeys.Send("{TAB}")
            bValidar = True
        End If
        If e.KeyData = Keys.Escape Then
            e.SuppressKeyPress = True 'Evita Esc
            SendKeys.Send("+{TAB}")
            bValidar = False
        End If
    End Sub

    Private Sub Bt_sair_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_sair.Click
        myQueroSair = True
        Me.Close()
    End Sub

    Private Sub FrmExportar_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Closing is never cancelled.
        myQueroSair = True
        e.Cancel = False
    End Sub

    Private Sub Tb_Cli_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Tb_Cli.KeyUp
        Select Case e.KeyCode
            Case Keys.L
                ' Ctrl+L opens the client list, the same as the list button.
                If e.Control = True Then Bt_Lista_Cli_Click(sender, e)
        End Select
    End Sub

    Private Sub Tb_Cli_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Tb_Cli.Validating
        Dim RsVal As New Cl_Validacoes
        If bValidar Then
            If Trim(Tb_Cli.Text) > "" Then
                Dim jaExiste As List(Of String) = RsVal.Cliente(Tb_Cli.Text)
                ' A first element of "0" means the client was not found; otherwise element 1 is
                ' the description shown beside the box, and focus may leave.
                If jaExiste(0) = "0" Then
                    e.Cancel = True
                    MsgBox("O Cliente indicado não existe!", MsgBoxStyle.Critical, "Exportar Documentos")
                    Desc_Forn_1.Text = ""
                Else
                    Desc_Forn_1.Text = jaExiste(1)
                    e.Cancel = False
                End If
            Else
                ' An empty client also keeps the focus in the box.
                MsgBox("O Cliente é obrigatório!", MsgBoxStyle.Critical, "Exportar Documentos")
                Desc_Forn_1.Text = ""
                e.Cancel = True
            End If
        End If
        bValidar = False
    End Sub

    Private Sub Bt_Lista_Cli_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Bt_Lista_Cli.Click
        Dim lPL As New cl_Listas
        Dim ListaCliente = lPL.Clientes
        ' A non-empty pick is followed by Tab with validation armed, so the client is checked and
        ' its description filled.
        If ListaCliente > "" Then
            Tb_Cli.Text = ListaCliente.ToString
            Tb_Cli.Select()
            bValidar = True
            SendKeys.Send("{TAB}")
        Else
            Tb_Cli.Select()
        End If
        lPL = Nothing
    End Sub

    Public Sub Limpar()
        ' Value rather than Text: Mono reads a picker's Text with the short date pattern only.
        dtp_UltData.Value = Now
        ' Both dates are set to now, so the default range covers a single day.
        dtp_PrData.Value = Now
        Tb_Folder.Text = ""
        Tb_NoDoc.Text = ""
    End Sub

    Private Sub Tb_TpDoc_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Tb_TpDoc.KeyUp
        Select Case e.KeyCode
            Case Keys.L
                If e.Control = True Then Bt_TpDoc_Click(sender, e)
        End Select
    End Sub

    Private Sub Tb_TpDoc_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Tb_TpDoc.Validating
        Dim RsVal As New Cl_Validacoes
        If bValidar Then
            If Trim(Tb_TpDoc.Text) > "" Then
                Dim jaExiste As List(Of String) = RsVal.TpDoc(Tb_TpDoc.Text)
                ' Same rule as for the client: "0" in the first element means the document type
                ' does not exist, and focus stays.
                If jaExiste(0) = "0" Then
                    e.Cancel = True
                    MsgBox("O Tipo de Documento indicado não existe!", MsgBoxStyle.Critical, "Exportar Documentos")
                Else
                    e.Cancel = False
                End If
            Else
                MsgBox("O Tipo de Documento é obrigatório!", MsgBoxStyle.Critical, "Exportar Documentos")
                e.Cancel = True
            End If
        End If
        bValidar = False
    End Sub

    Private Sub Bt_TpDoc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Bt_TpDoc.Click
        Dim lPL As New cl_Listas
        Dim ListaTpDoc = lPL.TpDocs
        If ListaTpDoc > "" Then
            Tb_TpDoc.Text = ListaTpDoc.ToString
            Tb_TpDoc.Select()
            bValidar = True
            SendKeys.Send("{TAB}")
        Else
            Tb_TpDoc.Select()
        End If
        lPL = Nothing
    End Sub

    Private Sub btCancGerar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btCancGerar.Click
        myQueroSair = True
        Limpar()
    End Sub

    Private Sub Bt_Folder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_Folder.Click
        EscolheFolder()
    End Sub

    Public Sub EscolheFolder()
        Dim sPasta As String

        ' The box is enabled only while a file is being chosen, so the path can't be typed by
        ' hand.
        Tb_Folder.Enabled = True

        sPasta = OpenFile_Excel()

        ' For example, "C:\dados\rel" gives one piece, so ".xlsx" is added; "C:\dados\rel.csv"
        ' ends in "csv" and becomes "C:\dados\rel.csv.xlsx".
        Dim Ficheiro() As String = Split(sPasta, ".")

        If sPasta <> "" Then
            If UBound(Ficheiro) >= 1 Then
                ' Only the text after the last dot counts, so a dotted folder name with an
                ' extension-less file, such as "C:\a.b\rel", also gets ".xlsx".
                If UCase(Ficheiro(UBound(Ficheiro))) = "XLS" Or UCase(Ficheiro(UBound(Ficheiro))) = "XLSX" Then
                    Tb_Folder.Text = sPasta
                Else
                    Tb_Folder.Text = sPasta & ".xlsx"
                End If
            Else
                Tb_Folder.Text = sPasta & ".xlsx"
            End If
        End If

        Tb_Folder.Enabled = False
    End Sub

    Public Function OpenFile_Excel() As String
        Dim OFD1 As New OpenFileDialog
        With OFD1
            .AddExtension = True
            .Filter = "Excel |*.xls*"
            .Multiselect = False
            .Title = "Selecione um Ficheiro"
            ' With CheckFileExists off, a new file name can be typed; Cancel returns Nothing, and
            ' EscolheFolder then leaves the box unchanged.
            .CheckFileExists = False
            .CheckPathExists = True
            .FileName = ""
        End With
        If OFD1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Return OFD1.FileName
        Else
            Return Nothing
        End If
    End Function

    Private Sub BtGerar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtGerar.Click
        Dim bOk As Boolean
        ' Series and document number are optional filters; client, type and target file are
        ' required.
        If Tb_Cli.Text = "" Or Tb_TpDoc.Text = "" Or Tb_Folder.Text = "" Then
            MsgBox("Falta informação para proceder à exportação!", MsgBoxStyle.Critical, "Exportar Documentos")
        Else
            ' An existing target must open cleanly first; the choices are then saved before the
            ' query, so they persist even when nothing is found.
            If FileExists(Tb_Folder.Text) Then
                If MensagemExcelAberto() Then Exit Sub
            End If
            '
            GravaParametros()
            '
            TrataDocumentos(bOk)
            '
            If bOk Then
                ' After success, the cancel handler clears the dates, folder and number but keeps
                ' the client, type and series.
                MsgBox("Operação concluída!", MsgBoxStyle.Information, "Exportar Documentos")
                btCancGerar_Click(sender, e)
            End If
        End If
    End Sub

    Private Sub Tb_NoDoc_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Tb_NoDoc.KeyPress
        ' Digits, control keys such as Backspace, and whitespace still get through.
        If Char.IsPunctuation(e.KeyChar) Or Char.IsLetter(e.KeyChar) Or Char.IsSymbol(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    Public Sub TrataDocumentos(ByRef bOk As Boolean)
        ' The range runs from dtp_PrData to dtp_UltData, passed as yyyy-MM-dd strings.
        Dim myDataI As String = Format(Me.dtp_PrData.Value, "yyyy-MM-dd")
        Dim myDataF As String = Format(Me.dtp_UltData.Value, "yyyy-MM-dd")
        Dim rsLer As DataTable = oDados.LerDocumentos(Tb_Cli.Text, Tb_TpDoc.Text, myDataI, myDataF, Tb_Serie.Text, RotinasBase.TransformaEmLong(Me.Tb_NoDoc.Text))
        ' With no rows, no workbook is written and bOk tells the caller to skip the success
        ' message.
        If rsLer.Rows.Count > 0 Then
            ProcessaExcel(rsLer)
            bOk = True
        Else
            MsgBox("Não existe informação para as condições solicitadas!", MsgBoxStyle.Critical, "Exportar Documentos")
            bOk = False
        End If
    End Sub

    Public Sub ProcessaExcel(ByVal TabelaImportar As DataTable)
        Using excelEngine As ExcelEngine = New ExcelEngine()

            Dim application As IApplication = excelEngine.Excel
            ' The format follows the file's extension (the default name gets .xlsx).
            application.DefaultVersion = If(LCase(Tb_Folder.Text).EndsWith(".xlsx"), ExcelVersion.Excel2016, ExcelVersion.Excel97to2003)

            'Create a Workbook
            Dim workbook As IWorkbook = application.Workbooks.Create(1)

            'Get the Worksheet collections in Workbook
            Dim worksheet As IWorksheet = workbook.Worksheets(0)
            worksheet.Name = "Documentos"

            'Import DataTable to Worksheet with column header
            worksheet.ImportDataTable(TabelaImportar, True, 1, 1)
            '
            'Change Column Types
            Dim lMax As Integer = TabelaImportar.Rows.Count

            ' The header takes row 1, so with 3 rows the data sits in rows 2 to 4 and the range is
            ' "I2:I4"; columns I, J and M get two decimals.
            Dim rg As String = "I2:I" & (lMax + 1)
            worksheet.Range(rg).NumberFormat = "#########.00"

            rg = "J2:J" & (lMax + 1)
            worksheet.Range(rg).NumberFormat = "#########.00"

            rg = "M2:M" & (lMax + 1)
            worksheet.Range(rg).NumberFormat = "#########.00"

            Dim sPasta As String
            sPasta = Tb_Folder.Text

            workbook.SaveAs(sPasta)
            workbook.Close()

            excelEngine.Dispose()
        End Using
    End Sub

    Private Sub Tb_Cli_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles Tb_Cli.PreviewKeyDown
        If e.KeyCode = Keys.Tab Then
            ' Tab stays a navigation key and arms validation, so leaving the box with Tab checks
            ' its value.
            e.IsInputKey = False
            bValidar = True
        End If
    End Sub

    Private Sub Tb_TpDoc_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles Tb_TpDoc.PreviewKeyDown
        If e.KeyCode = Keys.Tab Then
            e.IsInputKey = False
            bValidar = True
        End If
    End Sub

    Public Function MensagemExcelAberto() As Boolean
        Dim bVai As Boolean = True
        ' Returns True when the existing target can't be opened and read, for example when another
        ' program holds it; the message is shown and focus goes to the folder button so the export
        ' is abandoned.
        Dim excelEngine As New ExcelEngine()
        Dim application As IApplication = excelEngine.Excel
        Try
            Dim workbook As IWorkbook = application.Workbooks.Open(Tb_Folder.Text)
            Dim sheet As IWorksheet = workbook.Worksheets(0)
            ' The whole used range is read only as a test; the table itself is discarded.
            Dim dataTable As DataTable = sheet.ExportDataTable(sheet.UsedRange, ExcelExportDataTableOptions.DetectColumnTypes)
            bVai = False
            workbook.Close()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Exportar Documentos")
            Bt_Folder.Select()
            bVai = True
        End Try
        ' This keeps disposal from raising over a workbook left unsaved, such as one whose reading
        ' failed partway.
        excelEngine.ThrowNotSavedOnDestroy = False
        excelEngine.Dispose()
        '
        Return bVai
    End Function

    Public Sub GravaParametros()
        Dim Aplicacao As String = Application.ProductName
        Dim sPasta As String
        ' This is the same path that LigaBD reads, so these three keys are restored on the next
        ' start.
        sPasta = System.Environment.GetEnvironmentVariable("PUBLIC") & "\LORVENO\" & Aplicacao & ".isi"
        '
        Dim FicheiroIni As New Geral.ini
        FicheiroIni.FicheiroIni = sPasta
        '
        FicheiroIni.Escrever("Exportar", "Cliente", Tb_Cli.Text)
        FicheiroIni.Escrever("Exportar", "TpDoc", Tb_TpDoc.Text)
        FicheiroIni.Escrever("Exportar", "Serie", Tb_Serie.Text)
    End Sub

End Class
