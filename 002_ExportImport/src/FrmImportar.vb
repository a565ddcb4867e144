' Reads the first worksheet of an Excel file and checks each line against the management database.
' It shows the lines in a grid and then creates one supplier entry document per source document
' through the brileVex API. Loading runs LigaBD, which fills the shared session from the
' PUBLIC\LORVENO settings file and starts the API, then CriaTabela and Limpar. Choosing a file
' fills dtExcel, which PreencheExcel copies into the typed table myExcel with an Existe code per
' line, and the grid is bound to myExcel. BtGerar_Click hands the grid records to TrataDocumentos,
' which groups consecutive lines of one source document, calls CriaDOC for each clean group and
' records the source-to-target link. The flag bValidar is shared by the key handlers and the
' Validating handlers and decides whether a text box is checked when focus leaves it.
Imports brileVex
Imports System.Data.SqlClient


Public Class FrmImportar

	''' <summary>
	''' Holds the product name, which becomes the settings file name &lt;ProductName&gt;.isi under
	''' PUBLIC\LORVENO.
	''' </summary>
	Private sFicheiroisi As String
	''' <summary>
	''' Set to the settings file path at the end of LigaBD.
	''' </summary>
	Private sPercurso As String
	Private myQueroSair As Boolean = False
	''' <summary>
	''' Arms the next Validating handler. Enter sets it, as do Tab on the supplier and document type
	''' boxes and the list buttons. Every Validating handler resets it to False, so leaving a box
	''' another way (mouse click, Escape) skips the check.
	''' </summary>
	Private bValidar As Boolean = False
	''' <summary>
	''' Data access for article lookups, the imported-documents registry and the registry table
	''' setup.
	''' </summary>
	Private oDados As New Cl_Dados
	''' <summary>
	''' Raw rows of the first worksheet, with column names taken from its header row; replaced by
	''' each AbrirExcel call.
	''' </summary>
	Private dtExcel As DataTable
	''' <summary>
	''' Typed copy of dtExcel with an extra Existe code per line; it is the grid's data source and
	''' is rebuilt by CriaExcel for each file.
	''' </summary>
	Private myExcel As New DataTable
	''' <summary>
	''' Set by PreencheExcel when any line has an unknown article or an already imported document;
	''' cleared at the start of each fill.
	''' </summary>
	Private bErro As Boolean = False
	Private Const SageConf_Bisiness_win As String = "Business.win"
	Private Const SageConf_100c_win As String = "100c.win"
	''' <summary>
	''' Replaced by a new DocumentoComercial on every CriaDOC call.
	''' </summary>
	Private mDocCom As brileVex.DocumentoComercial = Nothing

	' ------------------------------------------------------------------------------------
	' ESTADO DO FORMULÁRIO / EDIÇÃO
	' ------------------------------------------------------------------------------------

	Private Sub FrmImportar_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

		' Must be set before LigaBD, which builds the settings file path from it.
		sFicheiroisi = Application.ProductName

		' Liga á Base de Dados
		LigaBD()

		' Criar a Tabela
		CriaTabela()

		' APAGA OS CAMPOS PARA O INICIO.
		Limpar()

		' Centres the form on the working area with integer division: an area 1040 high and a form
		' 600 high give a top of 520 - 300 = 220.
		Me.Top = (My.Computer.Screen.WorkingArea.Height \ 2) - (Me.Height \ 2)
		Me.Left = (My.Computer.Screen.WorkingArea.Width \ 2) - (Me.Width \ 2)

		' Tb_Forn already holds the supplier LigaBD restored, and "> """ is true for any non-empty
		' text. bValidar is forced True so the supplier check runs now and fills Desc_Forn_1; the
		' Cancel result is ignored here.
		If Tb_Forn.Text > "" Then
			Dim epa As New ComponentModel.CancelEventArgs
			bValidar = True
			Tb_Forn_Validating(sender, epa)
		Else
			Desc_Forn_1.Text = ""
		End If

		' Disarms validation whichever branch ran, so the first focus change after loading is not
		' checked.
		bValidar = False

		Me.Label6.Text = "Versão: " & My.Application.Info.Version.ToString

	End Sub

	Private Sub LigaBD()

		Dim sFicheiroConfig As String = String.Empty

		' Needed so FrmImportar_KeyDown sees Enter and Escape before the focused control does.
		Me.KeyPreview = True

		' DETERMINAR O FICHEIRO DE CONFIGURAÇÃO INI
		Dim oLibFunc As New Geral.Base
		' Makes sure the folder exists before the settings file is read or created inside it.
		oLibFunc.Directoria_Criar(Environment.GetEnvironmentVariable("PUBLIC") & "\LORVENO")
		oLibFunc = Nothing

		' The settings file is PUBLIC\LORVENO\<ProductName>.isi. GravaParametros builds the same
		' path, and the two must stay in step.
		sFicheiroConfig = Environment.GetEnvironmentVariable("PUBLIC") & "\LORVENO\" & sFicheiroisi & ".isi"

		' mySession is shared beyond this form; its FicheiroIni path is what the creation routine
		' and every later read use.
		mySession = New cl_sessao
		mySession.FicheiroIni = sFicheiroConfig

		' EXISTE O FICHEIRO DE CONFIGURAÇÃO
		' USADO QUANDO CORRER O SISTEMA PELO 1º VEZ E NÃO EXISTIR O FICHEIRO

		' INICIALIZAR AS VÁRIAVEIS COM VALOR VAZIO
		Dim Ligacao As String = String.Empty
		Dim Servidor As String = String.Empty
		Dim sUtilizador As String = String.Empty
		Dim sPassword As String = String.Empty
		Dim sBDados As String = String.Empty

		'LER DADOS DO FICHEIRO DE CONFIGURAÇÃO   
		Dim Ficheiro_ini As New Geral.ini
		Ficheiro_ini.FicheiroIni = sFicheiroConfig

		' VERIFICA SE PRECISA CRIAR FICHEIRO CONFIGURAÇÃO
		If Not IO.File.Exists(mySession.FicheiroIni.ToString) Then

			' First run with no settings file: Ligacaodados_Criar is asked to create it, and a
			' False return ends the program at once with End.
			Dim oLig As New Geral.Base

			If Not oLig.Ligacaodados_Criar(mySession.FicheiroIni.ToString) Then

				oLig = Nothing
				End
			End If

		Else

			' VERIFICA SE PRECISA DE ALTERAR A LIGAÇÃO
			If (Ficheiro_ini.Ler("SQL", "Servidor", False) = "" Or _
				Ficheiro_ini.Ler("Sql", "Username", False) = "" Or _
				Ficheiro_ini.Ler("Sql", "Password", False) = "" Or _
				Ficheiro_ini.Ler("Sql", "Empresa", False) = "") Then

				' The file exists but one of the four SQL keys is blank, so the same creation
				' routine runs again to fill it; failing also ends the program.
				Dim oLig As New Geral.Base

				If Not oLig.Ligacaodados_Criar(mySession.FicheiroIni.ToString) Then

					oLig = Nothing
					End
				End If
			End If
		End If

		Dim oLib As New Geral.Base

		' Reads the connection into the five local variables. Only on a True return are they
		' copied into mySession; otherwise the session gets no connection string and loading
		' carries on.
		If oLib.LigacaoBaseDados(Ligacao, Servidor, sUtilizador, sPassword, sBDados, mySession.FicheiroIni.ToString) Then

			With mySession
				.ConnectionString = Ligacao

				' MOSTRAR INFORMAÇÃO SOBRE A BASE DADOS
				.Servidor = Servidor.ToString
				.SqlUser = sUtilizador.ToString
				.SqlPassword = sPassword.ToString
				.NomeBaseDados = sBDados
				' Sets the same path that sFicheiroConfig already holds.
				.FicheiroIni = Environment.GetEnvironmentVariable("PUBLIC") & "\LORVENO\" & sFicheiroisi & ".isi"

			End With
		End If

		oLib = Nothing

		Dim oSist As New Geral.Sistema

		oSist = Nothing
		oLib = Nothing

		sPercurso = sFicheiroConfig

		' PERMITIR ALTERAR A LIGAÇÃO
		Dim oSage As New Geral.cl_Sage100c

		' ApiInicializar needs all five Sage settings. If any is blank, the Sage100C dialog opens
		' on the same settings file, and ApiInicializar reads the file again afterwards, so
		' whatever the dialog saved there is what gets used.
		With oSage

			.FicheiroIni = mySession.FicheiroIni
			.Ler()

			If .PercursoSage = "" Or .Password = "" Or .PercursoLog = "" Or .Empresa = "" Or .User = "" Then

				Dim oCria As New Geral.Sage100C
				With oCria
					.FicheiroIni = mySession.FicheiroIni
					.ShowDialog()
				End With
				oCria = Nothing

			Else

			End If
		End With

		oSage = Nothing

		'preencher textbox com os ultimos defeitos...!
		Tb_Forn.Text = Ficheiro_ini.Ler("Importar", "Fornecedor", False)
		' Restores the header choices GravaParametros saved under [Importar] on the previous run;
		' the key names must match those it writes.
		Tb_TpDoc.Text = Ficheiro_ini.Ler("Importar", "TpDoc", False)
		Tb_Serie.Text = Ficheiro_ini.Ler("Importar", "Serie", False)
		Tb_Arm.Text = Ficheiro_ini.Ler("Importar", "Armazem", False)
		Tb_Setor.Text = Ficheiro_ini.Ler("Importar", "Setor", False)

		Dim ResultApi As evbeVia.Result

		' Any result other than OK shows the API message and ends the program, since creating
		' documents depends on the initialised API.
		ResultApi = ApiInicializar()

		If ResultApi.Tipo <> evbeVia.Result.EnumResultType.OK Then

			Dim MsgResultado As String = String.Empty

			MsgResultado = ResultApi.Mensagem.ToString
			MsgBox(MsgResultado, MsgBoxStyle.Critical, "Importar Documentos")
			End
		End If

		oSist = Nothing
		oLib = Nothing

	End Sub

	Private Function ApiInicializar() As evbeVia.Result

		Dim ResultApi As evbeVia.Result = Nothing

		Dim sPercursoSage As String
		Dim sPercursoLog As String
		Dim sNomeempresa As String
		Dim suser As String
		Dim sPassword As String

		' Reads the five Sage settings fresh from the settings file on each call.
		Dim myRegSage100c As New Geral.cl_Sage100c
		With myRegSage100c
			.FicheiroIni = mySession.FicheiroIni
			.Ler()

			sPercursoSage = .PercursoSage
			sPercursoLog = .PercursoLog
			sNomeempresa = .Empresa
			suser = .User
			sPassword = .Password
		End With

		myRegSage100c = Nothing

		' mApiXGCO lives in shared state and is created only once, so later calls reuse the same
		' instance; the version is set only at creation.
		If IsNothing(mApiXGCO) Then
			' INICIALIZAR NOVA INSTÂNCIA
			mApiXGCO = New brileVex.BaseXGCOApi
			mApiXGCO.VersaoGestaoEmpresarial = brileVex.BaseXGCOApi.VersoesGestaoEmpresarial.SGE2022
		End If

		' The user and password are passed twice, filling both credential pairs that Inicializar
		' takes.
		ResultApi = mApiXGCO.Inicializar(sPercursoSage,
										sPercursoLog,
										sNomeempresa,
										suser,
										sPassword,
										suser,
										sPassword)

		Return ResultApi

	End Function

	Private Function ApiFinalizar() As evbeVia.Result

		Dim ResultOK As New evbeVia.Result(evbeVia.Result.EnumResultType.OK, "")

		' Closes the session opened by ApiInicializar. OK is returned regardless, because nothing
		' from Terminar is inspected.
		mApiXGCO.Terminar()

		Return ResultOK

	End Function

	Private Function FileExists(ByVal FileFullPath As String) As Boolean

		' Se o parâmetro do ficheiro vier vazio
		If Trim(FileFullPath) = "" Then Return False

		' A blank or whitespace-only path has already returned False before FileInfo is built.
		Dim oFile As New System.IO.FileInfo(FileFullPath)
		Return oFile.Exists

	End Function

	' ------------------------------------------------------------------------------------

	Private Sub FrmImportar_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

		' Enter becomes Tab and arms validation for the box being left; the key press is
		' suppressed, so the focused control never receives Enter.
		If e.KeyData = Keys.Enter Then

			e.SuppressKeyPress = True
			SendKeys.Send("{TAB}")
			bValidar = True
		End If

		' Escape steps back with Shift+Tab and disarms validation, so moving backwards never
		' triggers a check or its error message.
		If e.KeyData = Keys.Escape Then

			e.SuppressKeyPress = True
			SendKeys.Send("+{TAB}")
			bValidar = False
		End If

	End Sub

	Public Sub Limpar()
		' Value rather than Text: Mono reads a picker's Text with the short date pattern only.
		dtp_PrData.Value = Now
		' BtGerar_Click requires this box, so after Limpar a new file must be chosen before
		' generating again.
		Tb_Folder.Text = ""
		Me.Grid.Visible = False
	End Sub

	Private Sub FrmImportar_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
		myQueroSair = True
		e.Cancel = False

		' Uses the mApiXGCO instance created in ApiInicializar; the returned result is not used.
		Dim EndFinalizar As evbeVia.Result = ApiFinalizar()
	End Sub

	Private Sub Tb_Forn_KeyUp(sender As Object, e As KeyEventArgs) Handles Tb_Forn.KeyUp

		Select Case e.KeyCode

			' Ctrl+L in the box opens the supplier list, the same as clicking its button.
			Case Keys.L

				If e.Control Then

					Bt_Lista_Forn_Click(sender, e)

				End If
		End Select

	End Sub

	Private Sub Tb_Forn_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles Tb_Forn.PreviewKeyDown

		' Tab stays a navigation key (IsInputKey False) and arms validation for this box.
		If e.KeyCode = Keys.Tab Then

			e.IsInputKey = False
			bValidar = True

		End If

	End Sub

	Private Sub Tb_Forn_Validating(sender As Object, e As ComponentModel.CancelEventArgs) Handles Tb_Forn.Validating

		Dim obj As New Cl_Validacoes
		Dim mydados As List(Of String)

		' Checks only when armed. The flag is cleared at the end whatever the outcome, so one
		' arming covers a single Validating event.
		If bValidar = True Then

			If Trim(Tb_Forn.Text) > "" Then

				' Fornecedor returns a list whose first item is "0" for an unknown code; otherwise
				' its second item fills the description. Cancel True keeps focus in the box.
				mydados = obj.Fornecedor(Tb_Forn.Text)
				' VERIFICA SE EXISTE!
				If mydados(0) = "0" Then

					e.Cancel = True
					MsgBox("O Fornecedor indicado não existe!", MsgBoxStyle.Critical, "Importar Documentos")
					Desc_Forn_1.Text = ""

				Else

					Desc_Forn_1.Text = mydados(1)
					e.Cancel = False

				End If
			Else

				' An empty supplier is rejected only when validation is armed; leaving by mouse
				' lets it pass here, but BtGerar_Click checks it again.
				MsgBox("O Fornecedor é obrigatório!", MsgBoxStyle.Critical, "Importar Documentos")
				Desc_Forn_1.Text = ""
				e.Cancel = True

			End If

		End If
		bValidar = False

	End Sub

	Private Sub Bt_Lista_Forn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_Lista_Forn.Click

		Dim cls As New cl_Listas
		Dim sSel As String
		' An empty result means the list closed without a choice, and focus just returns to the
		' box.
		sSel = cls.Fornecedores()

		' SE FOI PREENCHIDO ALGUM VALOR
		If sSel > "" Then

			Tb_Forn.Text = sSel.ToString
			Tb_Forn.Select()

			' FAZ A LEITURA PARA TRAZER A DESCRIÇÃO E VERIFICAÇÃO
			bValidar = True
			' The chosen code goes into the box, which is focused. Tab is then sent with
			' validation armed, so the usual Validating path runs and fills Desc_Forn_1.
			SendKeys.Send("{TAB}")
		Else

			Tb_Forn.Select()
		End If

		cls = Nothing

	End Sub

	Private Sub Tb_TpDoc_KeyUp(sender As Object, e As KeyEventArgs) Handles Tb_TpDoc.KeyUp

		Select Case e.KeyCode

			Case Keys.L

				If e.Control Then

					Bt_TpDoc_Click(sender, e)

				End If
		End Select

	End Sub

	Private Sub Tb_TpDoc_Validating(sender As Object, e As ComponentModel.CancelEventArgs) Handles Tb_TpDoc.Validating

		Dim obj As New Cl_Validacoes
		Dim mydados As List(Of String)

		If bValidar = True Then

			If Trim(Tb_TpDoc.Text) > "" Then

				' TpDocForn uses the same "0" first item for an unknown code; no description is
				' shown for document types.
				mydados = obj.TpDocForn(Tb_TpDoc.Text)
				' VERIFICA SE EXISTE!
				If mydados(0) = "0" Then

					e.Cancel = True
					MsgBox("O Tipo de Documento indicado não existe!", MsgBoxStyle.Critical, "Importar Documentos")
				Else

					e.Cancel = False
				End If

			Else

				MsgBox("O Tipo de Documento é obrigatório!", MsgBoxStyle.Critical, "Importar Documentos")
				e.Cancel = True
			End If
		End If
		bValidar = False

	End Sub

	Private Sub Tb_TpDoc_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles Tb_TpDoc.PreviewKeyDown

		If e.KeyCode = Keys.Tab Then
			e.IsInputKey = False
			bValidar = True
		End If
	End Sub

	Private Sub Bt_TpDoc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_TpDoc.Click

		Dim cls As New cl_Listas
		Dim sSel As String
		sSel = cls.TpDocsForn()

		' SE FOI PREENCHIDO ALGUM VALOR
		If sSel > "" Then

			Tb_TpDoc.Text = sSel.ToString
			Tb_TpDoc.Select()

			' FAZ A LEITURA PARA TRAZER A DESCRIÇÃO E VERIFICAÇÃO
			bValidar = True
			' Same pattern as the supplier list: fill, focus, arm, then Tab to run
			' Tb_TpDoc_Validating.
			SendKeys.Send("{TAB}")
		Else

			Tb_TpDoc.Select()
		End If
		cls = Nothing

	End Sub

	Public Sub EscolheFolder()

		' A cancelled dialog returns Nothing, which VB compares equal to "", so the If below skips
		' everything.
		Dim sFolder As String = OpenFile_Excel()
		Try

			If sFolder <> "" Then
				' Any exception from opening, reading or copying the sheet is caught below and
				' shown as a message. This covers an unreadable file, a missing column name or a
				' value that won't convert.
				Tb_Folder.Text = sFolder
				'Abrir o ficheiro demorada (...)
				AbrirExcel(sFolder)
				'Carregar a GRID
				If dtExcel.Rows.Count > 0 Then
					CarregaGrelha()
				Else
					MsgBox("Excel sem conteúdo!", MsgBoxStyle.Critical, "Importar Documentos")
				End If


			End If
		Catch ex As Exception

			' Clearing the box stops BtGerar_Click from running on a failed load.
			MsgBox(ex.Message, MsgBoxStyle.Critical, "Importar Documentos")
			Tb_Folder.Text = ""
			Bt_Folder.Select()

		End Try

	End Sub

	Private Sub Bt_Folder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_Folder.Click

		Call EscolheFolder()

	End Sub

	Public Function OpenFile_Excel() As String
		Dim myOpen As New OpenFileDialog

		With myOpen
			.AddExtension = True
			' The pattern *.xls* matches both .xls and .xlsx files.
			.Filter = "Excel |*.xls*"
			.Multiselect = False
			.Title = "Selecione um Ficheiro"
			' A typed name that does not exist is still returned; opening it then fails inside
			' EscolheFolder's Try.
			.CheckFileExists = False
			.CheckPathExists = True
			.FileName = ""
		End With


		If myOpen.ShowDialog = Windows.Forms.DialogResult.OK Then
			Return myOpen.FileName
		Else
			Return Nothing
		End If


	End Function

	Public Sub AbrirExcel(ByVal sFile As String)

		' Only the first worksheet is read. Its used range becomes dtExcel, with the first row as
		' column names, which PreencheExcel then looks up by name (TpDoc, Artigo, Ano and the
		' rest).
		Dim excelEngine As Syncfusion.XlsIO.ExcelEngine = New Syncfusion.XlsIO.ExcelEngine()
		'Instantiate the application object
		Dim application As Syncfusion.XlsIO.IApplication = excelEngine.Excel

		'Load the spreadsheet
		Dim workbook As Syncfusion.XlsIO.IWorkbook = application.Workbooks.Open(sFile)

		'Obtain the reference of the first worksheet
		Dim sheet As Syncfusion.XlsIO.IWorksheet = workbook.Worksheets(0)

		'Export the used range as datatable
		dtExcel = sheet.ExportDataTable(sheet.UsedRange, Syncfusion.XlsIO.ExcelExportDataTableOptions.ColumnNames)

		workbook.Close()
		' Lets the engine be disposed without an error for the workbook that was opened but never
		' saved.
		excelEngine.ThrowNotSavedOnDestroy = False
		excelEngine.Dispose()
	End Sub

	Public Sub CarregaGrelha()

		Me.Grid.Visible = True
		' The order matters: a fresh typed table is created, then filled, then styled and bound by
		' ActGrelhaCampos.
		CriaExcel()
		PreencheExcel()
		' - limpa grid
		ActGrelha(False, False, False)
		ActGrelhaCampos()

	End Sub

	Public Sub ActGrelha(ByVal bPodeAdicionar As Boolean, ByVal bPodeApagar As Boolean, ByVal bPodeEditar As Boolean)

		' CarregaGrelha passes all three flags False, so the grid is read-only, and BrowseOnly
		' keeps it that way.
		With Grid
			.GridVisualStyles = Syncfusion.Windows.Forms.GridVisualStyles.Office2016Colorful

			' - TABELA
			.EnableAutoSize = True
			.Table.DefaultRecordRowHeight = 20
			.Table.DefaultColumnHeaderRowHeight = 20

			.AllowedOptimizations = Syncfusion.Grouping.EngineOptimizations.DisableCounters

			' - SELECÇÂO
			.TableOptions.ListBoxSelectionMode = SelectionMode.One
			.TableOptions.ListBoxSelectionColorOptions = Syncfusion.Windows.Forms.Grid.Grouping.GridListBoxSelectionColorOptions.BlueBackColorWhiteTextColor

			' - PERMITE ADICIONAR, APAGAR. EDITAR
			.TableDescriptor.AllowEdit = bPodeEditar
			.TableDescriptor.AllowNew = bPodeAdicionar
			.TableDescriptor.AllowRemove = bPodeApagar

			'NAO MOSTRAR A COLUNA DE CAPTION
			.TopLevelGroupOptions.ShowCaption = False

			.BorderStyle = BorderStyle.None
			.BrowseOnly = True

		End With

	End Sub

	Public Sub ActGrelhaCampos()

		With Grid
			' POPULA DADOS AO GRID
			.DataSource = myExcel
			.TableOptions.AllowSelection = Syncfusion.Windows.Forms.Grid.GridSelectionFlags.Row Or Syncfusion.Windows.Forms.Grid.GridSelectionFlags.AlphaBlend
			.TableModel.Options.AlphaBlendSelectionColor = System.Drawing.Color.BlueViolet


			' ESCONDER O CAPTION
			.TopLevelGroupOptions.ShowCaption = False

			' CONDIÇÃO PARA FORMATAR CAMPOS
			Dim descriptor0 As New Syncfusion.Windows.Forms.Grid.Grouping.GridConditionalFormatDescriptor
			' Red rows are Existe 0 (article not found) and orange rows are Existe 1 (already
			' imported and still live); rows with 2 keep the default look.
			descriptor0.Appearance.AnyRecordFieldCell.Interior = New Syncfusion.Drawing.BrushInfo(System.Drawing.Color.Red)
			descriptor0.Appearance.AnyRecordFieldCell.TextColor = System.Drawing.Color.White
			descriptor0.Expression = "[Existe] =0"

			' CONDIÇÃO PARA FORMATAR CAMPOS
			Dim descriptor As New Syncfusion.Windows.Forms.Grid.Grouping.GridConditionalFormatDescriptor
			descriptor.Appearance.AnyRecordFieldCell.Interior = New Syncfusion.Drawing.BrushInfo(System.Drawing.Color.Orange)
			descriptor.Appearance.AnyRecordFieldCell.TextColor = System.Drawing.Color.White
			descriptor.Expression = "[Existe] =1"

			.TableDescriptor.ConditionalFormats.Add(descriptor0)
			.TableDescriptor.ConditionalFormats.Add(descriptor)


			' -------------------------------------------------------------------------------------
			' FORMATAR COLUNAS
			' -------------------------------------------------------------------------------------
			.TableDescriptor.Columns("Terceiro").Width = 90
			.TableDescriptor.Columns("Terceiro").HeaderText = "Terceiro"

			'ALINHAMENTO CELULAS NORMAIS
			.TableDescriptor.Columns("Terceiro").Appearance.AnyRecordFieldCell.HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Left
			.TableDescriptor.Columns("Terceiro").Appearance.AnyRecordFieldCell.VerticalAlignment = Syncfusion.Windows.Forms.Grid.GridVerticalAlignment.Middle
			' The supplier column is hidden; the target supplier comes from the header box, not
			' from this column.
			.TableDescriptor.VisibleColumns.Remove("Terceiro")

			' -------------------------------------------------------------------------------------
			.TableDescriptor.Columns("TpDoc").Width = 60
			.TableDescriptor.Columns("TpDoc").HeaderText = "Tp.Doc."

			'ALINHAMENTO CELULAS NORMAIS
			.TableDescriptor.Columns("TpDoc").Appearance.AnyRecordFieldCell.HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Left
			.TableDescriptor.Columns("TpDoc").Appearance.AnyRecordFieldCell.VerticalAlignment = Syncfusion.Windows.Forms.Grid.GridVerticalAlignment.Middle

			' -------------------------------------------------------------------------------------

			.TableDescriptor.Columns("NNumdoc").Width = 70
			.TableDescriptor.Columns("NNumdoc").HeaderText = "No.Doc."

			'ALINHAMENTO CELULAS NORMAIS
			.TableDescriptor.Columns("NNumdoc").Appearance.AnyRecordFieldCell.HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Right
			.TableDescriptor.Columns("NNumdoc").Appearance.AnyRecordFieldCell.VerticalAlignment = Syncfusion.Windows.Forms.Grid.GridVerticalAlignment.Middle

			' -------------------------------------------------------------------------------------
			.TableDescriptor.Columns("Serie").Width = 40
			.TableDescriptor.Columns("Serie").HeaderText = "Série"

			'ALINHAMENTO CELULAS NORMAIS
			.TableDescriptor.Columns("Serie").Appearance.AnyRecordFieldCell.HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Left
			.TableDescriptor.Columns("Serie").Appearance.AnyRecordFieldCell.VerticalAlignment = Syncfusion.Windows.Forms.Grid.GridVerticalAlignment.Middle

			' -------------------------------------------------------------------------------------

			.TableDescriptor.Columns("Ano").Width = 40
			.TableDescriptor.Columns("Ano").HeaderText = "Ano"

			'ALINHAMENTO CELULAS NORMAIS
			.TableDescriptor.Columns("Ano").Appearance.AnyRecordFieldCell.HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Right
			.TableDescriptor.Columns("Ano").Appearance.AnyRecordFieldCell.VerticalAlignment = Syncfusion.Windows.Forms.Grid.GridVerticalAlignment.Middle

			' -------------------------------------------------------------------------------------

			.TableDescriptor.Columns("TpLinha").Width = 90
			.TableDescriptor.Columns("TpLinha").HeaderText = "TpLinha"

			'ALINHAMENTO CELULAS NORMAIS
			.TableDescriptor.Columns("TpLinha").Appearance.AnyRecordFieldCell.HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Left
			.TableDescriptor.Columns("TpLinha").Appearance.AnyRecordFieldCell.VerticalAlignment = Syncfusion.Windows.Forms.Grid.GridVerticalAlignment.Middle
			.TableDescriptor.VisibleColumns.Remove("TpLinha")

			' -------------------------------------------------------------------------------------

			.TableDescriptor.Columns("Artigo").Width = 110
			.TableDescriptor.Columns("Artigo").HeaderText = "Artigo"

			'ALINHAMENTO CELULAS NORMAIS
			.TableDescriptor.Columns("Artigo").Appearance.AnyRecordFieldCell.HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Left
			.TableDescriptor.Columns("Artigo").Appearance.AnyRecordFieldCell.VerticalAlignment = Syncfusion.Windows.Forms.Grid.GridVerticalAlignment.Middle

			' -------------------------------------------------------------------------------------

			.TableDescriptor.Columns("Descr").Width = 350
			.TableDescriptor.Columns("Descr").HeaderText = "Descritivo"

			'ALINHAMENTO CELULAS NORMAIS
			.TableDescriptor.Columns("Descr").Appearance.AnyRecordFieldCell.HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Left
			.TableDescriptor.Columns("Descr").Appearance.AnyRecordFieldCell.VerticalAlignment = Syncfusion.Windows.Forms.Grid.GridVerticalAlignment.Middle

			' -------------------------------------------------------------------------------------

			.TableDescriptor.Columns("Quant").Width = 80
			.TableDescriptor.Columns("Quant").HeaderText = "Quant."

			'ALINHAMENTO CELULAS NORMAIS
			.TableDescriptor.Columns("Quant").Appearance.AnyRecordFieldCell.HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Right
			' In the format below the negative section is empty and the third section is a blank,
			' so a zero quantity shows as an empty cell.
			.TableDescriptor.Columns("Quant").Appearance.AnyRecordFieldCell.VerticalAlignment = Syncfusion.Windows.Forms.Grid.GridVerticalAlignment.Middle
			' FORMATAR NUMERO
			.TableDescriptor.Columns("Quant").Appearance.AnyRecordFieldCell.Format = "### ### ##0.00;;' '"

			' -------------------------------------------------------------------------------------

			.TableDescriptor.Columns("Prunit").Width = 80
			.TableDescriptor.Columns("Prunit").HeaderText = "Pr.Unit."

			'ALINHAMENTO CELULAS NORMAIS
			.TableDescriptor.Columns("Prunit").Appearance.AnyRecordFieldCell.HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Right
			.TableDescriptor.Columns("Prunit").Appearance.AnyRecordFieldCell.VerticalAlignment = Syncfusion.Windows.Forms.Grid.GridVerticalAlignment.Middle
			' FORMATAR NUMERO
			.TableDescriptor.Columns("Prunit").Appearance.AnyRecordFieldCell.Format = "### ### ##0.00;;' '"

			' -------------------------------------------------------------------------------------

			.TableDescriptor.Columns("NUMLINHA").Width = 90
			.TableDescriptor.Columns("NUMLINHA").HeaderText = "NUMLINHA"

			'ALINHAMENTO CELULAS NORMAIS
			.TableDescriptor.Columns("NUMLINHA").Appearance.AnyRecordFieldCell.HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Left
			.TableDescriptor.Columns("NUMLINHA").Appearance.AnyRecordFieldCell.VerticalAlignment = Syncfusion.Windows.Forms.Grid.GridVerticalAlignment.Middle
			.TableDescriptor.VisibleColumns.Remove("NUMLINHA")
			' -------------------------------------------------------------------------------------

			.TableDescriptor.Columns("Desconto").Width = 80
			.TableDescriptor.Columns("Desconto").HeaderText = "Desconto"

			'ALINHAMENTO CELULAS NORMAIS
			.TableDescriptor.Columns("Desconto").Appearance.AnyRecordFieldCell.HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Left
			.TableDescriptor.Columns("Desconto").Appearance.AnyRecordFieldCell.VerticalAlignment = Syncfusion.Windows.Forms.Grid.GridVerticalAlignment.Middle
			.TableDescriptor.VisibleColumns.Remove("Desconto")

			' -------------------------------------------------------------------------------------

			.TableDescriptor.Columns("TxDesc").Width = 80
			.TableDescriptor.Columns("TxDesc").HeaderText = "Tx. Desc."

			'ALINHAMENTO CELULAS NORMAIS
			.TableDescriptor.Columns("TxDesc").Appearance.AnyRecordFieldCell.HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Right
			.TableDescriptor.Columns("TxDesc").Appearance.AnyRecordFieldCell.VerticalAlignment = Syncfusion.Windows.Forms.Grid.GridVerticalAlignment.Middle
			' FORMATAR PERCENTAGEM
			.TableDescriptor.Columns("TxDesc").Appearance.AnyRecordFieldCell.Format = "### ### ##0.00;;' '"

			' -------------------------------------------------------------------------------------

			.TableDescriptor.Columns("Existe").Width = 80
			.TableDescriptor.Columns("Existe").HeaderText = "Existe"

			'ALINHAMENTO CELULAS NORMAIS
			.TableDescriptor.Columns("Existe").Appearance.AnyRecordFieldCell.HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Left
			.TableDescriptor.Columns("Existe").Appearance.AnyRecordFieldCell.VerticalAlignment = Syncfusion.Windows.Forms.Grid.GridVerticalAlignment.Middle
			' Existe is hidden from view but stays in the data source; the conditional formats,
			' VerificaAnomalias and TrataDocumentos all read it.
			.TableDescriptor.VisibleColumns.Remove("Existe")

		End With
	End Sub

	Public Sub CriaExcel()

		' A new table on each load means a second file replaces the first rather than adding to
		' it. The typed columns convert sheet values on assignment, so text in NNumdoc, for
		' example, raises an exception.
		myExcel = New DataTable
		myExcel.Columns.Add("Terceiro", GetType(String))
		myExcel.Columns.Add("TpDoc", GetType(String))
		myExcel.Columns.Add("NNumdoc", GetType(Long))
		myExcel.Columns.Add("Serie", GetType(String))
		myExcel.Columns.Add("Ano", GetType(Int16))
		myExcel.Columns.Add("TpLinha", GetType(Int16))
		myExcel.Columns.Add("Artigo", GetType(String))
		myExcel.Columns.Add("Descr", GetType(String))
		myExcel.Columns.Add("Quant", GetType(Decimal))
		myExcel.Columns.Add("Prunit", GetType(Decimal))
		myExcel.Columns.Add("NUMLINHA", GetType(Int16))
		myExcel.Columns.Add("Desconto", GetType(String))
		myExcel.Columns.Add("TxDesc", GetType(Decimal))
		myExcel.Columns.Add("Existe", GetType(Int16))
	End Sub

	Public Sub PreencheExcel()
		Dim mydt As DataTable
		' Declared outside the loop, but every branch below sets it before the row is stored.
		Dim iExiste As Short = 1
		bErro = False
		For Each oRow As DataRow In dtExcel.Rows
			Dim MyRow As DataRow
			MyRow = myExcel.NewRow

			' Rows with an empty TpDoc are skipped completely, which drops blank rows inside the
			' used range.
			If Not IsDBNull(oRow("TpDoc")) Then

				' ver se existe artigo!


				If oRow("Artigo").ToString > "" Then

					' ver se o artigo existe no gestor
					mydt = oDados.LerArtigo(oRow("Artigo").ToString)

					' Existe codes: 0 means the article is unknown; 1 means the document was
					' imported and its target is still live; 2 means it is fine to import,
					' including lines with no article.
					If mydt.Rows.Count = 0 Then

						iExiste = 0
						bErro = True
					Else

						' ver se já foi importado também...!
						mydt = oDados.LerDocImportado(oRow("TpDoc").ToString,
												 RotinasBase.TransformaEmInteiro(oRow("Ano").ToString),
												 oRow("Serie").ToString, RotinasBase.TransformaEmLong(oRow("NNumdoc").ToString))

						' JÁ EXISTE
						If mydt.Rows.Count > 0 Then

							' vou ver se ele existe realmente no sage

							mydt = oDados.LerDocumentoGC(mydt.Rows(0)("TpDocDst").ToString,
												 RotinasBase.TransformaEmInteiro(mydt.Rows(0)("AnoDst").ToString),
												 mydt.Rows(0)("SerieDst").ToString, RotinasBase.TransformaEmLong(mydt.Rows(0)("NoDocDst").ToString))

							' A registry hit alone does not block. The target named in the
							' registry (TpDocDst, AnoDst, SerieDst, NoDocDst) is read, and Nvias
							' -1 there counts as free to import again (2); any other value gives
							' 1. Example: known article, registry row, Nvias 0 gives 1, shown
							' orange.
							If mydt.Rows(0)("Nvias") = -1 Then

								iExiste = 2

							Else

								' não criar documento!
								iExiste = 1
								bErro = True

							End If

						Else

							iExiste = 2
						End If
					End If
				Else

					iExiste = 2
				End If

				' Every sheet field is copied as is, with the computed code appended.
				MyRow("Terceiro") = oRow("Terceiro")
				MyRow("TpDoc") = oRow("TpDoc")
				MyRow("NNumdoc") = oRow("NNumdoc")
				MyRow("Serie") = oRow("Serie")
				MyRow("Ano") = oRow("Ano")
				MyRow("TpLinha") = oRow("TpLinha")
				MyRow("Artigo") = oRow("Artigo")
				MyRow("Descr") = oRow("Descr")
				MyRow("Quant") = oRow("Quant")
				MyRow("Prunit") = oRow("Prunit")
				MyRow("NUMLINHA") = oRow("NUMLINHA")
				MyRow("Desconto") = oRow("Desconto")
				MyRow("TxDesc") = oRow("TxDesc")
				MyRow("Existe") = iExiste

				myExcel.Rows.Add(MyRow)
			End If
		Next
	End Sub

	Private Sub btCancGerar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancGerar.Click
		myQueroSair = True
		' Limpar clears the file box and hides the grid; the data stays bound until the next file
		' is loaded.
		Limpar()
	End Sub

	Private Sub Bt_sair_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_sair.Click
		myQueroSair = True
		Me.Close()
	End Sub

	Private Sub BtGerar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtGerar.Click

		Dim sDocsCriados As String = String.Empty

		' Supplier, type, file and series are all required; warehouse and sector are not checked
		' here. After a run the file is cleared, so the hidden grid is not generated again.
		If Tb_Forn.Text = "" Or Tb_TpDoc.Text = "" Or Tb_Folder.Text = "" Or Tb_Serie.Text = "" Then

			MsgBox("Falta informação para proceder à importação!", MsgBoxStyle.Critical, "Importar Documentos")
			Exit Sub
		End If

		' ver se tem anomalias.
		If Not VerificaAnomalias() Then

			' Anomalies stop nothing if the user answers Yes, and the default button is No. Groups
			' that contain an anomalous line are still skipped by TrataDocumentos.
			Dim sMsg As String
			sMsg = "Existem anomalias nesta importação!" & vbCrLf
			sMsg += "Pretende continuar?"
			If MsgBox(sMsg, vbQuestion + MsgBoxStyle.YesNo + vbDefaultButton2, "Importar Documentos") = vbNo Then
				Exit Sub
			End If

		End If

		' The header choices are saved before any document is made, so they persist even if
		' creation fails.
		Call GravaParametros()

		Call TrataDocumentos(sDocsCriados)

		' Nothing is shown when no group produced a document.
		If sDocsCriados > "" Then
			Dim sMsg As String
			sMsg = "Foram gerados os seguintes documento:" & vbCrLf
			sMsg += sDocsCriados
			MsgBox(sMsg, MsgBoxStyle.Information, "Importar Documentos")
		End If
		' Clears the form afterwards, so the same grid cannot be generated twice.
		btCancGerar_Click(sender, e)

	End Sub

	Public Sub CriaDOC(ByVal sQual As String, ByVal iTpterc As Short, _
					   ByVal sForn As String, ByVal sSetor As String, _
					   ByVal sTpDoc As String, ByVal sSerie As String, _
					   ByRef lNumeroFinal As Long, ByVal sArtigos() As String, _
					   ByVal sDescr() As String, ByVal dQtd() As Decimal, _
					   ByVal dPrUnit() As Decimal, ByVal sArm() As String, _
					   ByVal iTipoLinha() As Short, _
					   ByVal dDesconto() As Decimal, ByVal sDesconto() As String, _
					   ByVal sProcesso As String, ByVal sVnum As String)

		Dim EndResult As evbeVia.Result

		Dim MyDoc As New brileVex.IsiDocComercial
		'Vou preencher o cabeçalho...!

		MyDoc.Header.TipoMovimento = sQual
		MyDoc.Header.TipoTerceiro = iTpterc ' 0=CLIENTE, 1=FORNECEDOR
		' Movement type, third-party type and party come from the caller: TrataDocumentos passes
		' "E", 1 and the header supplier. The document is not finalised and gets no external
		' numbering.
		MyDoc.Header.Terceiro = sForn
		MyDoc.Header.DescontoCabecalho = 0
		MyDoc.Header.TipoDocumento = sTpDoc
		MyDoc.Header.Serie = sSerie
		MyDoc.Header.Sector = sSetor
		MyDoc.Header.Finaliza = False
		MyDoc.Header.NumeracaoExterna = False
		' Set to 0 here and read back after the insert to obtain the document number.
		MyDoc.Header.NossoNoDocumento = 0

		MyDoc.Header.Origem = brileVex.BaseXGCOApi.NextOrigemDocumento.Manual
		MyDoc.Header.TipoPreco = 0
		MyDoc.Header.IVAIncluido = 0

		' The document date is the picker's date in dd-MM-yyyy form; the load date below uses
		' today.
		MyDoc.Header.Data = dtp_PrData.Value.ToString("dd-MM-yyyy")
		MyDoc.Header.GeraMovContabilistico = True
		MyDoc.Header.Imprime = False

		MyDoc.Header.Observacoes = "" ' pode ter defeito
		' TrataDocumentos passes the source key TpDoc/NNumdoc/Serie/Ano as the process and
		' Serie/NNumdoc as the supplier's document number.
		MyDoc.Header.Processo = sProcesso
		MyDoc.Header.VossoNoDocumento = sVnum

		MyDoc.Header.DataCarga = Date.Now.ToString("dd-MM-yyyy")
		' Load time is now plus 30 minutes, in 24-hour form: at 14:50 it becomes "15:20".
		MyDoc.Header.HoraCarga = Format(DateAdd("n", 30, Now), "HH:mm")

		' LINHAS DOCUMENTO
		For i As Short = 1 To UBound(sArtigos)
			' Each line count equals its array index; factor 1, with the default VAT rate and
			' unit.
			Dim l As New brileVex.IsiDocComLine

			l.TipoDeLinha = iTipoLinha(i)
			l.Artigo = sArtigos(i) ' aqui é nesecessário ter o código completo do fornecedor....!!
			l.Quantidade = dQtd(i)
			l.PrecoUnitario = dPrUnit(i)
			l.Armazem = sArm(i)
			l.Desconto = sDesconto(i)
			l.TaxaDesconto = dDesconto(i)
			l.Factor = 1
			l.UseDefaultTaxaIva = True
			l.UseDefaultUnidade = True
			l.Descricao = sDescr(i)
			l.LinhaDeContagem = i

			MyDoc.Lines.Add(l)
		Next i

		' A new document object per call, bound to the shared API instance.
		mDocCom = New brileVex.DocumentoComercial(mApiXGCO)

		EndResult = mDocCom.InsertFromIsiDoc(MyDoc, Nothing)

		If EndResult.Tipo = evbeVia.Result.EnumResultType.OK Then

			' On failure the message is shown and lNumeroFinal keeps the value it came in with.
			lNumeroFinal = MyDoc.Header.NossoNoDocumento

		Else
			Dim MsgResultado As String = String.Empty

			MsgResultado = EndResult.Mensagem.ToString
			MsgBox(MsgResultado, MsgBoxStyle.Critical, "Importar Documentos")

		End If

	End Sub

	''' <summary>
	''' Returns True only when every record has Existe 2.
	''' </summary>
	Public Function VerificaAnomalias() As Boolean

		Dim iLinha As Integer
		Dim myRec As Syncfusion.Grouping.Record
		VerificaAnomalias = True

		' Reads the grid's records rather than myExcel and scans them all without stopping early;
		' an empty grid gives True.
		For iLinha = 0 To Grid.Table.Records.Count - 1
			myRec = Grid.Table.Records(iLinha)
			If myRec.GetValue("Existe") < 2 Then
				VerificaAnomalias = False
			End If
		Next

	End Function

	Public Sub TrataDocumentos(ByRef sDocsCriados As String)

		Dim iTotal As Integer
		Dim iLinha As Integer
		Dim tlinhas As Short
		Dim bExisteLin As Boolean
		Dim lNum As Long = 0
		Dim myRec As Syncfusion.Grouping.Record
		Dim sValores As String = String.Empty
		Dim sDocs As String = String.Empty
		' Each array starts with one unused slot 0 and grows with ReDim Preserve, because CriaDOC
		' reads indices 1 to UBound.
		Dim sArtigos(0) As String
		Dim dQtd(0) As Decimal
		Dim dPrUnit(0) As Decimal
		Dim sDescr(0) As String
		Dim sArm(0) As String
		Dim iTipoLinha(0) As Short
		Dim dDesconto(0) As Decimal
		Dim sDesconto(0) As String

		' quando encontrar outro documento 
		' gera o que estiver e limpa valores.

		iTotal = Grid.Table.Records.Count - 1
		tlinhas = 0
		' True while the current group holds any line with Existe below 2.
		bExisteLin = False

		For iLinha = 0 To iTotal
			myRec = Grid.Table.Records(iLinha)

			' True only when the key changes and a group is already open; the first record goes to
			' the Else branch because sValores is still empty.
			If sValores <> myRec.GetValue("TpDoc").ToString & "/" & myRec.GetValue("NNumdoc") & "/" & myRec.GetValue("Serie") & "/" & myRec.GetValue("Ano") And sValores <> "" Then

				' A group with any anomalous line is dropped silently: no document, no registry
				' entry, no entry in the list. The target supplier, sector, type and series come
				' from the header boxes.
				If Not bExisteLin Then
					'Criar Documento
					CriaDOC("E", 1, Tb_Forn.Text, Tb_Setor.Text, Tb_TpDoc.Text, Tb_Serie.Text,
							lNum, sArtigos, sDescr, dQtd, dPrUnit, sArm,
							iTipoLinha, dDesconto, sDesconto, sValores, sDocs)
					' lista de DOCUMENTOS CRIADOS
					sDocsCriados += Tb_TpDoc.Text & "/" & Tb_Serie.Text & "/" & lNum & vbCrLf

					'guarda no Documentos Importados
					Dim sLinha() As String
					' Splits the key back into TpDoc, NNumdoc, Serie and Ano at indices 0 to 3.
					sLinha = Split(sValores, "/")
					Dim dtCab As DataTable
					dtCab = oDados.LerDocImportado(sLinha(0), RotinasBase.TransformaEmInteiro(sLinha(3)), sLinha(2), RotinasBase.TransformaEmLong(sLinha(1)))
					' An existing registry entry for this source is deleted before the new one is
					' written, so a re-import points at the newest document.
					If dtCab.Rows.Count > 0 Then
						oDados.ApagaDocImportado(sLinha(0), RotinasBase.TransformaEmInteiro(sLinha(3)), sLinha(2), RotinasBase.TransformaEmLong(sLinha(1)))
					End If

					' The target year is taken from the picker's date.
					oDados.GravadocImportado(sLinha, Tb_TpDoc.Text, Year(Me.dtp_PrData.Text), Tb_Serie.Text, lNum)
				End If

				tlinhas = 1
				bExisteLin = False
				ReDim Preserve sArtigos(tlinhas)
				ReDim Preserve dQtd(tlinhas)
				ReDim Preserve dPrUnit(tlinhas)
				ReDim Preserve sDescr(tlinhas)
				ReDim Preserve sArm(tlinhas)
				ReDim Preserve iTipoLinha(tlinhas)
				ReDim Preserve dDesconto(tlinhas)
				ReDim Preserve sDesconto(tlinhas)

				sArtigos(tlinhas) = myRec.GetValue("Artigo").ToString
				dQtd(tlinhas) = myRec.GetValue("Quant")
				dPrUnit(tlinhas) = myRec.GetValue("Prunit")
				sDescr(tlinhas) = myRec.GetValue("Descr")
				' Every line uses the header warehouse, not a value from the sheet.
				sArm(tlinhas) = Tb_Arm.Text
				iTipoLinha(tlinhas) = myRec.GetValue("TpLinha")
				dDesconto(tlinhas) = myRec.GetValue("TxDesc")
				sDesconto(tlinhas) = myRec.GetValue("Desconto").ToString
				sValores = myRec.GetValue("TpDoc").ToString & "/" &
					myRec.GetValue("NNumdoc") & "/" & myRec.GetValue("Serie") & "/" &
					myRec.GetValue("Ano")

				' Passed to CriaDOC as the supplier's document number.
				sDocs = myRec.GetValue("Serie") & "/" & myRec.GetValue("NNumdoc")
				'verificar anomalia
				If myRec.GetValue("Existe") < 2 Then bExisteLin = True

			Else

				' Also handles the very first record, taking tlinhas from 0 to 1.
				tlinhas += 1
				ReDim Preserve sArtigos(tlinhas)
				ReDim Preserve dQtd(tlinhas)
				ReDim Preserve dPrUnit(tlinhas)
				ReDim Preserve sDescr(tlinhas)
				ReDim Preserve sArm(tlinhas)
				ReDim Preserve iTipoLinha(tlinhas)
				ReDim Preserve dDesconto(tlinhas)
				ReDim Preserve sDesconto(tlinhas)

				sArtigos(tlinhas) = myRec.GetValue("Artigo").ToString
				dQtd(tlinhas) = myRec.GetValue("Quant")
				dPrUnit(tlinhas) = myRec.GetValue("Prunit")
				sDescr(tlinhas) = myRec.GetValue("Descr").ToString
				sArm(tlinhas) = Tb_Arm.Text
				iTipoLinha(tlinhas) = myRec.GetValue("TpLinha")
				dDesconto(tlinhas) = myRec.GetValue("TxDesc")
				sDesconto(tlinhas) = myRec.GetValue("Desconto").ToString
				sValores = myRec.GetValue("TpDoc").ToString & "/" &
					   myRec.GetValue("NNumdoc") & "/" & myRec.GetValue("Serie") & "/" &
					   myRec.GetValue("Ano")

				sDocs = myRec.GetValue("Serie") & "/" & myRec.GetValue("NNumdoc")
				'verificar anomalia
				If myRec.GetValue("Existe") < 2 Then bExisteLin = True
			End If

		Next iLinha

		' Flushes the last open group; tlinhas stays 0 only when the grid has no records.
		If tlinhas >= 1 Then
			If Not bExisteLin Then
				'Criar Documento
				CriaDOC("E", 1, Tb_Forn.Text, Tb_Setor.Text, Tb_TpDoc.Text, Tb_Serie.Text,
						lNum, sArtigos, sDescr, dQtd, dPrUnit, sArm, iTipoLinha, dDesconto, sDesconto, sValores, sDocs)
				' lista de DOCUMENTOS CRIADOS
				sDocsCriados += Tb_TpDoc.Text & "/" & Tb_Serie.Text & "/" & lNum & vbCrLf

				'guarda no Documentos Importados
				Dim sLinha() As String
				sLinha = Split(sValores, "/")
				Dim dtCab As DataTable
				dtCab = oDados.LerDocImportado(sLinha(0), RotinasBase.TransformaEmInteiro(sLinha(3)), sLinha(2), RotinasBase.TransformaEmLong(sLinha(1)))
				If dtCab.Rows.Count > 0 Then
					oDados.ApagaDocImportado(sLinha(0), RotinasBase.TransformaEmInteiro(sLinha(3)), sLinha(2), RotinasBase.TransformaEmLong(sLinha(1)))
				End If

				oDados.GravadocImportado(sLinha, Tb_TpDoc.Text, Year(Me.dtp_PrData.Text), Tb_Serie.Text, lNum)
			End If
		End If
	End Sub

	Public Sub GravaParametros()

		Dim sFicheiro As String
		Dim sPasta As String = Application.ProductName
		' Rebuilds the same PUBLIC\LORVENO\<ProductName>.isi path that LigaBD reads.
		sFicheiro = Environment.GetEnvironmentVariable("PUBLIC") & "\LORVENO\" & sPasta & ".isi"

		Dim Ficheiro_ini As New Geral.ini
		Ficheiro_ini.FicheiroIni = sFicheiro

		' These keys are what LigaBD reads back into the boxes on the next start.
		Ficheiro_ini.Escrever("Importar", "Fornecedor", Tb_Forn.Text, False)
		Ficheiro_ini.Escrever("Importar", "TpDoc", Tb_TpDoc.Text, False)
		Ficheiro_ini.Escrever("Importar", "Serie", Tb_Serie.Text, False)
		Ficheiro_ini.Escrever("Importar", "Armazem", Tb_Arm.Text, False)
		Ficheiro_ini.Escrever("Importar", "Setor", Tb_Setor.Text, False)

	End Sub



	Private Sub Tb_Arm_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Tb_Arm.Validating

		Dim obj As New Cl_Validacoes
		Dim mydados As List(Of String)

		' Same armed-check scheme as the supplier box. No PreviewKeyDown handler exists for this
		' box, so Enter or Bt_Arm_Click arms it.
		If bValidar = True Then

			If Trim(Tb_Arm.Text) > "" Then

				' Armazem returns "0" as the first item for an unknown warehouse; Cancel True
				' keeps focus here.
				mydados = obj.Armazem(Tb_Arm.Text)

				If mydados(0) = "0" Then
					' VERIFICA SE EXISTE!
					e.Cancel = True
					MsgBox("O Armazém indicado não existe!", MsgBoxStyle.Critical, "Importar Documentos")
				Else

					e.Cancel = False

				End If
			Else

				MsgBox("O Armazém é obrigatório!", MsgBoxStyle.Critical, "Importar Documentos")
				e.Cancel = True

			End If
		End If
		bValidar = False

	End Sub

	Private Sub Tb_Arm_KeyUp(sender As Object, e As KeyEventArgs) Handles Tb_Arm.KeyUp

		Select Case e.KeyCode

			Case Keys.L

				If e.Control Then

					Bt_Arm_Click(sender, e)
				End If
		End Select

	End Sub

	Private Sub Tb_Setor_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Tb_Setor.Validating

		Dim obj As New Cl_Validacoes
		Dim mydados As List(Of String)

		' Armed by Enter or Bt_Setor_Click only, since this box has no PreviewKeyDown handler.
		If bValidar = True Then

			If Trim(Tb_Setor.Text) > "" Then

				' Setor returns "0" as the first item for an unknown sector.
				mydados = obj.Setor(Tb_Setor.Text)

				If mydados(0) = "0" Then
					' VERIFICA SE EXISTE!
					e.Cancel = True
					MsgBox("O Setor indicado não existe!", MsgBoxStyle.Critical, "Importar Documentos")
				Else
					e.Cancel = False
				End If
			Else

				MsgBox("O Setor é obrigatório!", MsgBoxStyle.Critical, "Importar Documentos")
				e.Cancel = True

			End If
		End If
		bValidar = False

	End Sub

	Private Sub Tb_Setor_KeyUp(sender As Object, e As KeyEventArgs) Handles Tb_Setor.KeyUp

		Select Case e.KeyCode

			Case Keys.L

				If e.Control Then

					Bt_Setor_Click(sender, e)
				End If
		End Select

	End Sub

	Private Sub Bt_Arm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_Arm.Click

		Dim cls As New cl_Listas
		Dim sSel As String
		sSel = cls.Armazens()

		' SE FOI PREENCHIDO ALGUM VALOR
		If sSel > "" Then

			Tb_Arm.Text = sSel.ToString
			Tb_Arm.Select()

			' FAZ A LEITURA PARA TRAZER A DESCRIÇÃO E VERIFICAÇÃO
			bValidar = True
			' Fill, focus, arm, then Tab, so Tb_Arm_Validating checks the chosen code.
			SendKeys.Send("{TAB}")
		Else

			Tb_Arm.Select()
		End If
		cls = Nothing

	End Sub

	Private Sub Bt_Setor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_Setor.Click

		Dim cls As New cl_Listas
		Dim sSel As String
		sSel = cls.Setores()

		' SE FOI PREENCHIDO ALGUM VALOR
		If sSel > "" Then

			Tb_Setor.Text = sSel.ToString
			Tb_Setor.Select()

			' FAZ A LEITURA PARA TRAZER A DESCRIÇÃO E VERIFICAÇÃO
			bValidar = True
			' Same sequence for the sector box, running Tb_Setor_Validating.
			SendKeys.Send("{TAB}")
		Else

			Tb_Setor.Select()
		End If
		cls = Nothing

	End Sub

	' CRIAR TABELA
	Public Sub CriaTabela()

		' Creates the imported-documents registry table when it is missing, such as on first use.
		If oDados.FaltaTabela() Then
			oDados.CriaTabela()
		End If

		' TIPO DE DADOS DA SERIE ACTUALIZADO?
		If Not oDados.TipoDadosSerie("velvovo_DocsImportados") Then

			' ALTERA TIPO DE DADOS NOVO
			oDados.AlteraSerie_DropChave("velvovo_DocsImportados", "[PK_velvovo_DocsImportados]")
			' Runs only when the series type is out of date. The key is dropped before the column
			' type changes and added back afterwards; SQL Server will not alter a column while a
			' primary key constraint that uses it exists.
			oDados.AlteraSerie_AlteraTipo("velvovo_DocsImportados")
			oDados.AlteraSerie_AddChave("velvovo_DocsImportados", "[PK_velvovo_DocsImportados]")
			oDados.AlteraSerie_AlteraTipo_Outro("velvovo_DocsImportados")

		End If
	End Sub

End Class
