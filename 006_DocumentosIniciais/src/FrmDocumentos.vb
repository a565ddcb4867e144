' Windows form that creates opening documents in a new company database through the document API
' held in mApiXGCO: open customer and supplier balances, initial stock, internal documents and
' supplier orders. On load it checks the licence and reads the settings file into mySession. It
' then reads the new-database connection and starts the API, which CriaDOC needs before any
' document can be inserted. BtGerar reads each ticked section of the settings file into mapping
' arrays and calls a Processa method. Each Processa method reads rows through Cl_Dados, groups
' consecutive rows into one document and hands the buffered lines to CriaDOC. The class fields
' sSetorDest, sTpdocDest, sSerieDest and dDataDest carry the current target between these methods,
' so each section and each document overwrites them.
Imports System.ComponentModel
Imports System.IO
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports brileVex
Imports evbeVia
Imports Geral.Sistema

Public Class FrmDocumentos


    ''' <summary>
    ''' Product name, used as the base name of the .isi settings file that LigaBD and Bt_Conf_API
    ''' build in the user profile folder.
    ''' </summary>
    Dim sFicheiroisi As String
    ''' <summary>
    ''' Full path of the settings file, set by LigaBD and again by Bt_Conf_API.
    ''' </summary>
    Dim sPercurso As String
    ''' <summary>
    ''' Set to True by the exit button, the cancel button and the Closing handler.
    ''' </summary>
    Private myQueroSair As Boolean = False
    ''' <summary>
    ''' Target document type of the document being created; BtGerar sets it for the inventory, and
    ''' ProcessaDocs and ProcessaPendentes set it from the mapping table before each CriaDOC call.
    ''' </summary>
    Dim sTpdocDest As String
    ''' <summary>
    ''' Target series, set at the same points as sTpdocDest.
    ''' </summary>
    Dim sSerieDest As String
    ''' <summary>
    ''' Target sector from the settings section now running; every Processa method passes it to
    ''' CriaDOC, and ProcessaInventario also sends it as the third party.
    ''' </summary>
    Dim sSetorDest As String
    ''' <summary>
    ''' Document date; BtGerar sets it from the INVENTARIO Data key, while ProcessaDocs and
    ''' ProcessaPendentes overwrite it with each source row's date.
    ''' </summary>
    Dim dDataDest As Date
    ''' <summary>
    ''' Raw text of the inventory date, before CDate converts it using the current culture.
    ''' </summary>
    Dim sDataDest As String
    ''' <summary>
    ''' Connection string of the new database; LigaBD builds it from SQLBDNOVA and LigarBD_Especial
    ''' overwrites it on every test, and ProcessaPendentes passes it to the Cl_Dados calls.
    ''' </summary>
    Dim myConnectionString As String
    ''' <summary>
    ''' Licensee name filled by Licenciamento and shown in lb_Lic.
    ''' </summary>
    Dim sLicenciamento As String
    ''' <summary>
    ''' Version reported by the licence check.
    ''' </summary>
    Dim sVersaoAPP As String

    Const SageConf_Bisiness_win As String = "Business.win"
    Const SageConf_100c_win As String = "100c.win"

    ''' <summary>
    ''' Last DocumentoComercial built by CriaDOC; it is replaced on every insert and bound to the
    ''' shared mApiXGCO.
    ''' </summary>
    Dim mDocCom As DocumentoComercial = Nothing

#Region "Form"

    ''' <summary>
    ''' The licence is checked first, so an invalid licence ends the process before any database or
    ''' API connection is opened; LigaBD then loads the settings and starts the API.
    ''' </summary>
    Private Sub FrmDocumentos_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        sFicheiroisi = Application.ProductName

        Licenciamento()

        LigaBD()
        Limpar()

        ' Centres the form on the working area using integer division; a working height of 1040
        ' and a form height of 500 give Top = 520 - 250 = 270.
        Me.Top = My.Computer.Screen.WorkingArea.Height \ 2 - Me.Height \ 2
        Me.Left = My.Computer.Screen.WorkingArea.Width \ 2 - Me.Width \ 2

        lb_Lic.Text = "Licenciado a: " & sLicenciamento
        lb_Versao.Text = "Versão: " & My.Application.Info.Version.ToString

    End Sub

    ''' <summary>
    ''' Unticks every generation option; called after a run and by the cancel button, so the next
    ''' Gerar starts with nothing selected.
    ''' </summary>
    Public Sub Limpar()
        Cb_DI.Checked = False
        Cb_EF.Checked = False
        Cb_Inv.Checked = False
        Cb_MC.Checked = False
        Cb_PC.Checked = False
        Cb_PF.Checked = False
    End Sub

    ''' <summary>
    ''' Clears the SQL configuration fields after they are saved, so the typed password does not
    ''' stay on screen.
    ''' </summary>
    Public Sub Limpar_SQL()
        Tb_Senha.Text = ""
        Tb_Servidor.Text = ""
        Tb_Utilizador.Text = ""
        Tb_Empresa.Text = ""
    End Sub

    ''' <summary>
    ''' Reads the settings file UserProfile\Lorveno\&lt;product name&gt;.isi. The SQL section
    ''' describes the old database and goes into mySession. SQLBDNOVA describes the new database and
    ''' goes into GcHlpDb and myConnectionString. APIBDNOVA starts the ERP API. Passwords are stored
    ''' with Encripta and must be read back with Desencripta.
    ''' </summary>
    Private Sub LigaBD()
        Dim mySQLwin As String = String.Empty
        ' Lets the form receive Enter and Escape before the focused control, which
        ' FrmDocumentos_KeyDown relies on.
        KeyPreview = True

        Dim [myBASE] As New Geral.Base
        ' Makes sure the settings folder exists before the settings file path is built inside it.
        [myBASE].Directoria_Criar(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile) & "\Lorveno")
        [myBASE] = Nothing

        'Ficheiro INI
        '************
        mySQLwin = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile) & "\Lorveno\" & sFicheiroisi & ".isi"

        ' mySession is shared outside this form; its FicheiroIni is set first because the
        ' existence check and the calls below read it from there.
        mySession = New cl_sessao With
        {
            .FicheiroIni = mySQLwin
        }

        Dim sServidor1 As String = String.Empty
        Dim sUtilizador1 As String = String.Empty
        Dim sSenha1 As String = String.Empty
        Dim sEmpresa1 As String = String.Empty
        Dim myconnectionstring1 As String = String.Empty
        Dim mylin As New Geral.ini With {
            .FicheiroIni = mySQLwin
        }

        ' A missing file, or an SQL section without one of its four keys, sends the user to
        ' Ligacaodados_Criar; if that returns False, End terminates the application and nothing
        ' below runs.
        If Not IO.File.Exists(mySession.FicheiroIni.ToString) Then
            Dim Base As New Geral.Base
            If Not Base.Ligacaodados_Criar(mySession.FicheiroIni.ToString) Then
                Base = Nothing
                End
            End If
        Else
            If mylin.Ler("SQL", "Servidor", False) = "" Or mylin.Ler("Sql", "Username", False) = "" _
                Or mylin.Ler("Sql", "Password", False) = "" Or mylin.Ler("Sql", "Empresa", False) = "" Then
                Dim Base As New Geral.Base
                If Not Base.Ligacaodados_Criar(mySession.FicheiroIni.ToString) Then
                    Base = Nothing
                    End
                End If
            End If
        End If
        Dim mybasedados As New Geral.Base
        ' On success the values held in the five locals are copied into mySession; on failure
        ' mySession keeps only the file path.
        If mybasedados.LigacaoBaseDados(myconnectionstring1, sServidor1, sUtilizador1, sSenha1, sEmpresa1, mySession.FicheiroIni.ToString) Then
            With mySession
                .ConnectionString = myconnectionstring1
                .Servidor = sServidor1.ToString
                .SqlUser = sUtilizador1.ToString
                .SqlPassword = sSenha1.ToString
                .NomeBaseDados = sEmpresa1
                .FicheiroIni = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile) & "\Lorveno\" & sFicheiroisi & ".isi"
            End With
        End If

        ' Ligação Especial à BD Nova
        If mylin.Ler("SQLBDNOVA", "Servidor", False) = "" Or mylin.Ler("SQLBDNOVA", "Empresa", False) = "" _
            Or mylin.Ler("SQLBDNOVA", "Username", False) = "" Or mylin.Ler("SQLBDNOVA", "Password", False) = "" Then
            ' A missing SQLBDNOVA key only shows a warning; in that case this form leaves GcHlpDb
            ' and myConnectionString unset.
            MsgBox("Deve configrar a ligação ao SQL da BD NOVA!", vbInformation, "Documentos Iniciais")
        Else
            ' The stored password is decoded with Desencripta, the counterpart of the Encripta
            ' that Bt_Conf_SQL uses when saving it.
            GcHlpDb.mDbDataBase = mylin.Ler("SQLBDNOVA", "Empresa", False)
            GcHlpDb.mDbServer = mylin.Ler("SQLBDNOVA", "Servidor", False)
            GcHlpDb.mDbPassword = mybasedados.Desencripta(mylin.Ler("SQLBDNOVA", "Password", False))
            GcHlpDb.mDbUserId = mylin.Ler("SQLBDNOVA", "Username", False)
            ' The same four values build myConnectionString, which ProcessaPendentes passes to
            ' Cl_Dados for the credit and numbering updates.
            myConnectionString = ConstruirConnectionString(mylin.Ler("SQLBDNOVA", "Servidor", False), mylin.Ler("SQLBDNOVA", "Username", False), mybasedados.Desencripta(mylin.Ler("SQLBDNOVA", "Password", False)), mylin.Ler("SQLBDNOVA", "Empresa", False))
        End If

        Dim mySist As New Geral.Sistema
        mySist = Nothing

        ' sPercurso keeps the settings file path for later use.
        sPercurso = mySQLwin

        ' ligação à API
        If mylin.Ler("APIBDNOVA", "PercWindows", False) = "" Or mylin.Ler("APIBDNOVA", "PercLog", False) = "" Or mylin.Ler("APIBDNOVA", "Empresa", False) = "" Or mylin.Ler("APIBDNOVA", "Login", False) = "" Or mylin.Ler("APIBDNOVA", "Password", False) = "" Then
            ' A missing key among the five APIBDNOVA keys only shows a warning; the form stays
            ' open so the API can be configured through Bt_Conf_API.
            MsgBox("Deve configrar a API da BD NOVA!", vbInformation, "Documentos Iniciais")
        Else
            ' The API password is decoded before the start, since Bt_Conf_API stores it encrypted.
            Dim myResult = ApiInicializar_Especial(mylin.Ler("APIBDNOVA", "Empresa", False), mylin.Ler("APIBDNOVA", "PercLog", False), mylin.Ler("APIBDNOVA", "PercWindows", False), mylin.Ler("APIBDNOVA", "Login", False), mybasedados.Desencripta(mylin.Ler("APIBDNOVA", "Password", False)))
            ' The success branch is empty; on failure the API message is shown, then the
            ' configuration hint.
            If myResult.Tipo = Result.EnumResultType.Success Then
            Else
                Dim msg As String = String.Empty
                msg = myResult.Mensagem.ToString
                MsgBox(msg, vbCritical, "Documentos Iniciais")
                MsgBox("Deve configrar a API da BD NOVA!", vbInformation, "Documentos Iniciais")
            End If
        End If

        mySist = Nothing
        mybasedados = Nothing

    End Sub

    '##############################################################################################
    'API 2022 - Inicializar
    '##############################################################################################
    Private Function ApiInicializar_Especial(ApiEmpresa As String, ApiPercursoLog As String, ApiPercursoApp As String, ApiUser As String, ApiPass As String) As Result
        ' mApiXGCO is created once and reused; later calls, such as the one in Bt_Conf_API, run
        ' Inicializar again on the same object, and the version is set only at creation.
        If IsNothing(mApiXGCO) Then
            mApiXGCO = New BaseXGCOApi
            mApiXGCO.VersaoGestaoEmpresarial = BaseXGCOApi.VersoesGestaoEmpresarial.XGestaoComercialSql2022S
        End If

        ' The login and password are passed twice, filling two separate credential pairs of
        ' Inicializar.
        Return mApiXGCO.Inicializar(ApiPercursoApp, ApiPercursoLog, ApiEmpresa, ApiUser, ApiPass, ApiUser, ApiPass)
    End Function

    ''' <summary>
    ''' Stops the shared API object and always returns Success, whatever Terminar does; mApiXGCO
    ''' must already have been created by ApiInicializar_Especial.
    ''' </summary>
    Private Function ApiFinalizar() As Result
        Dim oResultado As New Result(Result.EnumResultType.Success, "")

        mApiXGCO.Terminar()
        ApiFinalizar = oResultado
    End Function

    Private Sub FrmDocumentos_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Enter moves focus forward like Tab, and Escape moves it back like Shift+Tab;
        ' SuppressKeyPress stops the focused control from also handling the key.
        If e.KeyData = Keys.Enter Then
            e.SuppressKeyPress = True
            SendKeys.Send("{TAB}")
        End If
        If e.KeyData = Keys.Escape Then
            e.SuppressKeyPress = True
            SendKeys.Send("+{TAB}")
        End If
    End Sub

    Private Sub Bt_sair_Click(sender As Object, e As EventArgs) Handles Bt_sair.Click
        myQueroSair = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Only clears the checkboxes; it cannot interrupt a generation, because BtGerar runs to the
    ''' end inside its click handler on the UI thread.
    ''' </summary>
    Private Sub btCancGerar_Click(sender As Object, e As EventArgs) Handles btCancGerar.Click
        myQueroSair = True
        Limpar()
    End Sub

    ''' <summary>
    ''' Always allows the form to close.
    ''' </summary>
    Private Sub FrmDocumentos_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        myQueroSair = True
        e.Cancel = False
    End Sub

    ''' <summary>
    ''' Handles the ticked options in a fixed order: client balances, supplier balances, inventory,
    ''' internal documents, supplier orders. A missing parameter shows a message and exits, so later
    ''' options and the final message are skipped while documents from earlier options stay created.
    ''' </summary>
    Private Sub BtGerar_Click(sender As Object, e As EventArgs) Handles BtGerar.Click
        Dim sTipoMov As String
        ' Mapping tables use slots 1 to 50, with slot 0 unused: sDocDirectoDest holds the source
        ' type matched against data rows, sDocDirectoOrig the source series (clients only), and
        ' sDocRedDest(i,1) and (i,2) the target type and series.
        Dim sDocDirectoDest(50) As String
        Dim sDocDirectoOrig(50) As String
        Dim sDocRedDest(50, 2) As String
        Dim iNumDoc As Short
        Dim sDoc() As String
        Dim Pendentes As Boolean = False
        Dim sOpera As String
        Dim myini As New Geral.ini With {
            .FicheiroIni = mySession.FicheiroIni
        }

        ' TiposDocs is a ';' list of "sourceType,sourceSeries,targetType,targetSeries" entries;
        ' each needs four fields and at most 50 fit. "FT,A,FA,2023;NC,,NCA,2023" maps FT series A
        ' to FA/2023 in slot 1, and NC with any series to NCA/2023 in slot 2.
        If Cb_PC.Checked Then
            sSetorDest = myini.Ler("PENDENTESCLI", "Setor", False)
            sOpera = myini.Ler("PENDENTESCLI", "Descritor", False)
            Dim myTiposDoc() As String
            myTiposDoc = Split(myini.Ler("PENDENTESCLI", "TiposDocs", False), Delimiter:=";")
            ' The string comparison with "" means an empty TiposDocs key stops the whole run here.
            If myini.Ler("PENDENTESCLI", "TiposDocs", False) > "" Then
                For iNumDoc = 0 To UBound(myTiposDoc)
                    sDoc = Split(myTiposDoc(iNumDoc), Delimiter:=",")
                    sDocDirectoDest(iNumDoc + 1) = sDoc(0)
                    sDocDirectoOrig(iNumDoc + 1) = sDoc(1)
                    sDocRedDest(iNumDoc + 1, 1) = sDoc(2)
                    sDocRedDest(iNumDoc + 1, 2) = sDoc(3)
                Next iNumDoc
            Else
                MsgBox("Faltam parâmetros para gerar Saldos Iniciais de Clientes", vbInformation, "Documentos Iniciais")
                Exit Sub
            End If
            sTipoMov = "S"
            ' Client balances use movement "S", third-party type 2 and mode 1, which reads
            ' LerPendentesCli and keeps the source numbers.
            ProcessaPendentes(sTipoMov, 2, 1, sDocDirectoDest, sDocDirectoOrig, sDocRedDest, sOpera, "Pendentes de Cliente")
        End If

        ' Supplier entries have three fields, "sourceType,targetType,targetSeries"; with no source
        ' series, DescobreDestino matches on type alone.
        If Cb_PF.Checked Then
            sSetorDest = myini.Ler("PENDENTESFORN", "Setor", False)
            sOpera = myini.Ler("PENDENTESFORN", "Descritor", False)

            Dim myTiposDoc() As String
            myTiposDoc = Split(myini.Ler("PENDENTESFORN", "TiposDocs", False), Delimiter:=";")
            If myini.Ler("PENDENTESFORN", "TiposDocs", False) > "" Then
                ' Fresh arrays, so no slot from the client mapping carries over into the supplier
                ' run.
                ReDim sDocDirectoDest(50), sDocDirectoOrig(50), sDocRedDest(50, 2)
                For iNumDoc = 0 To UBound(myTiposDoc)
                    sDoc = Split(myTiposDoc(iNumDoc), Delimiter:=",")
                    sDocDirectoDest(iNumDoc + 1) = sDoc(0)
                    sDocRedDest(iNumDoc + 1, 1) = sDoc(1)
                    sDocRedDest(iNumDoc + 1, 2) = sDoc(2)
                    sDocDirectoOrig(iNumDoc) = ""
                Next iNumDoc
            Else
                MsgBox("Faltam parâmetros para gerar Saldos Iniciais de Fornecedores", vbInformation, "Documentos Iniciais")
                Exit Sub
            End If
            sTipoMov = "E"
            ' Supplier balances use movement "E", third-party type 1 and mode 2, which reads
            ' LerPendentesForn and lets the API number the documents.
            ProcessaPendentes(sTipoMov, 1, 2, sDocDirectoDest, sDocDirectoOrig, sDocRedDest, sOpera, "Pendentes de Fornecedor")
        End If

        If Cb_Inv.Checked Then
            ' All four INVENTARIO keys are required; they go into the class fields that
            ' ProcessaInventario reads.
            sTpdocDest = myini.Ler("INVENTARIO", "TipoDoc", False)
            sSetorDest = myini.Ler("INVENTARIO", "Setor", False)
            sSerieDest = myini.Ler("INVENTARIO", "Serie", False)
            sDataDest = myini.Ler("INVENTARIO", "Data", False)
            If sTpdocDest = "" Or sSetorDest = "" Or sSerieDest = "" Or sDataDest = "" Then
                MsgBox("Faltam parâmetros para gerar o Inventário Inicial!", vbInformation, "Documentos Iniciais")
                Exit Sub
            End If
            sTipoMov = "E"
            ' CDate parses the text with the current culture, so the stored date must use that
            ' format; text it cannot parse throws here.
            dDataDest = CDate(sDataDest)
            ' Inventory documents are sent with third-party type 3.
            ProcessaInventario(sTipoMov, 3, dDataDest, 3, "Inventário Inicial")
        End If

        ' Internal documents use the same three-field entry format as suppliers; ProcessaDocs mode
        ' 4 reads LerDocsInternos and sends third-party type 2.
        If Cb_DI.Checked Then
            sSetorDest = myini.Ler("DOCINTERNO", "Setor", False)
            Dim myTiposDoc() As String
            myTiposDoc = Split(myini.Ler("DOCINTERNO", "TiposDocs", False), Delimiter:=";")
            If myini.Ler("DOCINTERNO", "TiposDocs", False) > "" Then
                ReDim sDocDirectoDest(50), sDocDirectoOrig(50), sDocRedDest(50, 2)
                For iNumDoc = 0 To UBound(myTiposDoc)
                    sDoc = Split(myTiposDoc(iNumDoc), Delimiter:=",")
                    sDocDirectoDest(iNumDoc + 1) = sDoc(0)
                    sDocRedDest(iNumDoc + 1, 1) = sDoc(1)
                    sDocRedDest(iNumDoc + 1, 2) = sDoc(2)
                    sDocDirectoOrig(iNumDoc) = ""
                Next iNumDoc
            Else
                MsgBox("Faltam parâmetros para gerar Documentos Internos!", vbInformation, "Documentos Iniciais")
                Exit Sub
            End If
            sTipoMov = "E"
            ProcessaDocs(sTipoMov, 2, 4, sDocDirectoDest, sDocRedDest, "Documentos Internos")
        End If

        ' Supplier orders use the same three-field format; mode 5 reads LerEnfs and sends
        ' third-party type 1.
        If Cb_EF.Checked Then
            sSetorDest = myini.Ler("DOCENF", "Setor", False)
            Dim myTiposDoc() As String
            myTiposDoc = Split(myini.Ler("DOCENF", "TiposDocs", False), Delimiter:=";")
            If myini.Ler("DOCENF", "TiposDocs", False) > "" Then
                ReDim sDocDirectoDest(50), sDocDirectoOrig(50), sDocRedDest(50, 2)
                For iNumDoc = 0 To UBound(myTiposDoc)
                    sDoc = Split(myTiposDoc(iNumDoc), Delimiter:=",")
                    sDocDirectoDest(iNumDoc + 1) = sDoc(0)
                    sDocRedDest(iNumDoc + 1, 1) = sDoc(1)
                    sDocRedDest(iNumDoc + 1, 2) = sDoc(2)
                    sDocDirectoOrig(iNumDoc) = ""
                Next iNumDoc
            Else
                MsgBox("Faltam parâmetros para gerar Encomendas a Fornecedor!", vbInformation, "Documentos Iniciais")
                Exit Sub
            End If
            sTipoMov = "E"
            ProcessaDocs(sTipoMov, 1, 5, sDocDirectoDest, sDocRedDest, "Encomendas a Fornecedor")
        End If

        ' Reached when no ticked section lacked parameters, also when nothing was ticked; CriaDOC
        ' only shows insert failures, so this message does not mean every document was inserted.
        MsgBox("Operação concluída!", vbInformation, "Documentos Iniciais")

        Limpar()
    End Sub

    ''' <summary>
    ''' Rows must arrive sorted so that the lines of one source document are consecutive; a document
    ''' is keyed by TYPE/number/SERIES/year, with type and series in upper case. Rows FT/1/A/2023,
    ''' FT/1/A/2023 and FT/2/A/2023 give a 2-line document when the third row arrives, and a 1-line
    ''' document after the loop.
    ''' </summary>
    Sub ProcessaDocs(ByVal sTipo As String, ByVal iTpTerc As Short, ByVal iModo As Short, ByVal sDocOrig() As String, ByVal sDocDestino(,) As String, ByVal sOpera As String)
        Dim myRegisto As New Cl_Dados
        Dim TabelaDados As New DataTable
        Dim iNumLinhasDoc As Int16
        Dim lnumDoc As Long = 0
        Dim sTpDocAnt As String = ""
        Dim sVnumAnt As String = ""
        Dim sTerceiro As String = ""
        Dim sArtigos() As String
        Dim dQtd(), dPrUnit() As Decimal
        Dim sDescr(), sArmazem() As String
        Dim iTipoLinhas() As Short
        Dim dDescontos() As Decimal
        Dim sDescontos() As String
        Dim iCont As Long
        Dim iNumDirecto As Short
        Dim vValor As String = ""

        ' Index 0 of every line array stays empty; CriaDOC reads lines from index 1.
        ReDim sArtigos(0), dQtd(0), dPrUnit(0), sDescr(0), sArmazem(0), iTipoLinhas(0), dDescontos(0), sDescontos(0)

        ' Only modes 4 and 5 load data; modes 1, 2 and 6, and any other value, leave the table
        ' empty, so nothing is created.
        Select Case iModo
            Case 1
            Case 2
            Case 4
                TabelaDados = myRegisto.LerDocsInternos
            Case 5
                TabelaDados = myRegisto.LerEnfs
            Case 6

        End Select
        ' The progress bar maximum equals the row count, and the bar advances one step per row.
        PB.Minimum = 0
        PB.Maximum = TabelaDados.Rows.Count
        PB.Visible = True
        lb_Texto.Text = sOpera
        lb_Texto.Visible = True

        For Each dr As DataRow In TabelaDados.Rows

            Dim sDocA As String = UCase(sVnumAnt)
            If sDocA <> UCase(dr("TpDocum").ToString) & "/" & dr("NNumdoc") & "/" & UCase(dr("Serie")) & "/" & dr("Ano") And sVnumAnt <> "" Then
                iNumDirecto = 0
                ' The lookup uses vValor, the type of the buffered document, not of the current
                ' row; a result of 0 means no entry matched, and that document is skipped without
                ' a message.
                DescobreDestino(sDocOrig, vValor, iNumDirecto)
                If iNumDirecto > 0 Then
                    sTpdocDest = sDocDestino(iNumDirecto, 1)
                    sSerieDest = sDocDestino(iNumDirecto, 2)
                    ' Inserted with API numbering (origin 1), no credit handling and no
                    ' rectification fields; the buffered key becomes the header's process and VNum
                    ' the header's "your number".
                    CriaDOC(sTipo, iTpTerc, sTerceiro, sSetorDest, sTpdocDest, sSerieDest, lnumDoc, sArtigos, sDescr, dQtd, dPrUnit, sArmazem, iTipoLinhas, dDescontos, sDescontos, sVnumAnt, sTpDocAnt, dDataDest, 1, 0, False)
                End If

                ' The buffer restarts at one line; ReDim Preserve to 0..1 drops the lines already
                ' sent.
                iNumLinhasDoc = 1
                ReDim Preserve sArtigos(0 To iNumLinhasDoc)
                ReDim Preserve dQtd(0 To iNumLinhasDoc)
                ReDim Preserve dPrUnit(0 To iNumLinhasDoc)
                ReDim Preserve sDescr(0 To iNumLinhasDoc)
                ReDim Preserve sArmazem(0 To iNumLinhasDoc)
                ReDim Preserve iTipoLinhas(0 To iNumLinhasDoc)
                ReDim Preserve dDescontos(0 To iNumLinhasDoc)
                ReDim Preserve sDescontos(0 To iNumLinhasDoc)

                sArtigos(iNumLinhasDoc) = dr("Artigo").ToString
                dQtd(iNumLinhasDoc) = dr("Quant")
                dPrUnit(iNumLinhasDoc) = dr("Prunit")
                sDescr(iNumLinhasDoc) = dr("Descr")
                sArmazem(iNumLinhasDoc) = dr("Armazem")
                iTipoLinhas(iNumLinhasDoc) = dr("TpLinha")
                dDescontos(iNumLinhasDoc) = dr("TxDesc")
                sDescontos(iNumLinhasDoc) = dr("Desconto")

                ' The key, VNum, third party, date and type are kept from this row and used when
                ' this document is flushed.
                sVnumAnt = UCase(dr("TpDocum").ToString) & "/" & dr("NNumdoc") & "/" & UCase(dr("Serie")) & "/" & dr("Ano")
                sTpDocAnt = dr("VNum")
                sTerceiro = dr("Terceiro")
                dDataDest = dr("Data")
                vValor = UCase(dr("TpDocum").ToString)
            Else
                ' Appends the row as the next line; third party, date and type are overwritten on
                ' every line, so the last line's values go into the header.
                iNumLinhasDoc = iNumLinhasDoc + 1
                ReDim Preserve sArtigos(0 To iNumLinhasDoc)
                ReDim Preserve dQtd(0 To iNumLinhasDoc)
                ReDim Preserve dPrUnit(0 To iNumLinhasDoc)
                ReDim Preserve sDescr(0 To iNumLinhasDoc)
                ReDim Preserve sArmazem(0 To iNumLinhasDoc)
                ReDim Preserve iTipoLinhas(0 To iNumLinhasDoc)
                ReDim Preserve dDescontos(0 To iNumLinhasDoc)
                ReDim Preserve sDescontos(0 To iNumLinhasDoc)

                sArtigos(iNumLinhasDoc) = dr("Artigo").ToString
                dQtd(iNumLinhasDoc) = dr("Quant")
                dPrUnit(iNumLinhasDoc) = dr("Prunit")
                sDescr(iNumLinhasDoc) = dr("Descr").ToString
                sArmazem(iNumLinhasDoc) = dr("armazem").ToString
                iTipoLinhas(iNumLinhasDoc) = dr("TpLinha")
                dDescontos(iNumLinhasDoc) = dr("TxDesc")
                sDescontos(iNumLinhasDoc) = dr("Desconto")
                sTerceiro = CStr(dr("Terceiro"))
                sVnumAnt = UCase(dr("TpDocum").ToString) & "/" & dr("NNumdoc") & "/" & UCase(dr("Serie")) & "/" & dr("Ano")
                dDataDest = dr("Data")
                vValor = UCase(dr("TpDocum").ToString)
                sTpDocAnt = CStr(dr("VNum"))
            End If
            iCont = iCont + 1
            PB.Value = iCont
        Next
        ' Flushes the last buffered document; with an empty table iNumLinhasDoc stays 0 and
        ' nothing is sent.
        If iNumLinhasDoc >= 1 Then
            iNumDirecto = 0
            DescobreDestino(sDocOrig, vValor, iNumDirecto)
            If iNumDirecto > 0 Then
                sTpdocDest = sDocDestino(iNumDirecto, 1)
                sSerieDest = sDocDestino(iNumDirecto, 2)
                CriaDOC(sTipo, iTpTerc, sTerceiro, sSetorDest, sTpdocDest, sSerieDest, lnumDoc, sArtigos, sDescr, dQtd, dPrUnit, sArmazem, iTipoLinhas, dDescontos, sDescontos, sVnumAnt, sTpDocAnt, dDataDest, 1, 0, False)
            End If
        End If
        PB.Visible = False
        lb_Texto.Visible = False
    End Sub

    ''' <summary>
    ''' Builds an IsiDocComercial header and lines from the parallel arrays and inserts it through a
    ''' new DocumentoComercial on mApiXGCO. On success lNumeroFinal receives the header's
    ''' NossoNoDocumento; on failure the API message is shown, lNumeroFinal keeps its old value and
    ''' no exception is raised. Every array must reach at least the upper bound of sArtigos, with
    ''' lines from index 1.
    ''' </summary>
    Sub CriaDOC(ByVal sQual As String, ByVal iTpterc As Short, ByVal sTerceiro As String, ByVal sSetor As String, ByVal sTpDoc As String _
                            , ByVal sSerie As String, ByRef lNumeroFinal As Long, ByVal sArtigos() As String, ByVal sDescr() As String _
                            , ByVal dQtd() As Decimal, ByVal dPrUnit() As Decimal, ByVal sArm() As String, ByVal iTipoLinha() As Short _
                            , ByVal dDesconto() As Decimal, ByVal sDesconto() As String, ByVal sProcesso As String, ByVal sVnum As String _
                            , ByVal dDataDest As Date, ByVal iOrigem As Short, ByVal lDocExterno As Long, ByVal bRetif As Boolean)

        Dim myResult As evbeVia.Result

        Dim myDoc As New IsiDocComercial
        '*****************
        '... CABEÇALHO ...
        '*****************
        myDoc.Header.TipoMovimento = sQual
        myDoc.Header.TipoTerceiro = iTpterc
        myDoc.Header.Terceiro = sTerceiro
        myDoc.Header.DescontoCabecalho = 0
        myDoc.Header.TipoDocumento = sTpDoc
        myDoc.Header.Serie = sSerie
        myDoc.Header.Sector = sSetor
        ' Origin 1 lets the API number the document as a manual one; origin 2 keeps the external
        ' number lDocExterno as an integrated one; any other value leaves these header fields at
        ' their defaults.
        If iOrigem = 1 Then
            myDoc.Header.Finaliza = False
            myDoc.Header.NumeracaoExterna = False
            myDoc.Header.NossoNoDocumento = 0
            myDoc.Header.Origem = BaseXGCOApi.NextOrigemDocumento.Manual
        ElseIf iOrigem = 2 Then
            myDoc.Header.Finaliza = False
            myDoc.Header.NumeracaoExterna = True
            myDoc.Header.NossoNoDocumento = lDocExterno
            myDoc.Header.Origem = BaseXGCOApi.NextOrigemDocumento.Integrado
        End If
        myDoc.Header.TipoPreco = 0
        myDoc.Header.IVAIncluido = 0
        ' Dates go out as dd-MM-yyyy text; 5 March 2023 becomes "05-03-2023".
        myDoc.Header.Data = dDataDest.ToString("dd-MM-yyyy")
        myDoc.Header.GeraMovContabilistico = False
        myDoc.Header.Imprime = False
        myDoc.Header.Observacoes = ""
        myDoc.Header.Processo = sProcesso
        myDoc.Header.VossoNoDocumento = sVnum
        ' Rectifying documents need a reason and a reference, so these fixed texts fill them for
        ' the user to edit.
        If bRetif = True Then
            myDoc.Header.Reason = "Indicar o motivo do débito."
            myDoc.Header.DocReference = "Deve indicar a referência do documento rectificado."
        End If
        ' The load date is today and the load time is now plus 30 minutes: at 14:45 HoraCarga is
        ' "15:15", and at 23:50 it is "00:20" while DataCarga still holds today.
        myDoc.Header.DataCarga = Date.Now.ToString("dd-MM-yyyy")
        myDoc.Header.HoraCarga = Format(DateAdd("n", 30, Now), "HH:mm")

        '*************
        '... LINHAS ...
        '*************
        Dim iLinhas As Short
        ' Lines run from 1 to UBound(sArtigos), and LinhaDeContagem numbers them 1, 2, 3 in buffer
        ' order; VAT rate and unit come from the article defaults, with factor 1.
        For iLinhas = 1 To UBound(sArtigos)
            Dim myLine As New IsiDocComLine
            myLine.TipoDeLinha = iTipoLinha(iLinhas)
            myLine.Artigo = sArtigos(iLinhas)
            myLine.Quantidade = dQtd(iLinhas)
            myLine.PrecoUnitario = dPrUnit(iLinhas)
            myLine.Armazem = sArm(iLinhas)
            myLine.Desconto = sDesconto(iLinhas)
            myLine.TaxaDesconto = dDesconto(iLinhas)
            myLine.Factor = 1
            myLine.UseDefaultTaxaIva = True
            myLine.UseDefaultUnidade = True
            myLine.Descricao = sDescr(iLinhas)
            myLine.LinhaDeContagem = iLinhas
            myDoc.Lines.Add(myLine)
        Next

        '****************************
        '... dá entrada do documento
        '****************************
        mDocCom = New DocumentoComercial(mApiXGCO)
        ' mDocCom is replaced on every call, bound to the shared API object.
        myResult = mDocCom.InsertFromIsiDoc(myDoc, Nothing)
        If myResult.Tipo = evbeVia.Result.EnumResultType.Success Then
            ' The number is read back from the header after the insert.
            lNumeroFinal = myDoc.Header.NossoNoDocumento
        Else
            Dim msg As String = String.Empty
            msg = myResult.Mensagem.ToString
            MsgBox(msg, vbCritical, "Documentos Iniciais")
        End If

    End Sub

    ''' <summary>
    ''' Shows the SQL panel over the main panel; the main controls stay disabled until Bt_Sair_SQL
    ''' restores them.
    ''' </summary>
    Private Sub Bt_SQL_Click(sender As Object, e As EventArgs) Handles Bt_SQL.Click
        GroupBox1.Enabled = False
        btCancGerar.Enabled = False
        BtGerar.Enabled = False

        GroupBox2.Left = GroupBox1.Left
        GroupBox2.Top = GroupBox1.Top
        GroupBox2.Visible = True
    End Sub

    Private Sub Bt_Sair_SQL_Click_1(sender As Object, e As EventArgs) Handles Bt_Sair_SQL.Click
        GroupBox1.Enabled = True
        btCancGerar.Enabled = True
        BtGerar.Enabled = True
        GroupBox2.Visible = False
    End Sub

    ''' <summary>
    ''' Opens the folder picker on a fixed start folder with no new-folder button; the chosen path
    ''' goes to tb_Percurso, which Bt_Conf_API saves as PercWindows.
    ''' </summary>
    Private Sub bt_Perc100c_Click(sender As Object, e As EventArgs) Handles bt_Perc100c.Click

        EscolheDirectoria.SelectedPath = "C:\Users\All Users\Sage\2070\100c"
        EscolheDirectoria.ShowNewFolderButton = False

        If EscolheDirectoria.ShowDialog() = DialogResult.OK Then
            tb_Percurso.Text = EscolheDirectoria.SelectedPath
        End If
    End Sub


    ''' <summary>
    ''' Same start folder; the chosen path goes to tb_Log, which Bt_Conf_API saves as PercLog.
    ''' </summary>
    Private Sub Bt_PercLog_Click(sender As Object, e As EventArgs) Handles Bt_PercLog.Click
        EscolheDirectoria.SelectedPath = "C:\Users\All Users\Sage\2070\100c"
        EscolheDirectoria.ShowNewFolderButton = False

        If EscolheDirectoria.ShowDialog() = DialogResult.OK Then
            tb_Log.Text = EscolheDirectoria.SelectedPath
        End If
    End Sub

    ''' <summary>
    ''' Writes SQLBDNOVA only after a test connection with the typed values succeeds, storing the
    ''' password encrypted. The path matches the file LigaBD reads, since Windows paths ignore case.
    ''' GcHlpDb is set only in LigaBD, so it gets the new values at the next start, while
    ''' myConnectionString already holds the tested string.
    ''' </summary>
    Private Sub Bt_Conf_SQL_Click(sender As Object, e As EventArgs) Handles Bt_Conf_SQL.Click
        Dim bParam As Boolean = True
        Dim [myBASE] As New Geral.Base
        Dim myINI As String
        Dim myFich As String

        myFich = Application.ProductName
        myINI = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile) & "\LORVENO\" & myFich & ".isi"

        Dim mylin As New Geral.ini With {
            .FicheiroIni = myINI
        }

        LigarBD_Especial(bParam)
        If bParam = True Then
            mylin.Escrever("SQLBDNOVA", "Servidor", Tb_Servidor.Text, False)
            mylin.Escrever("SQLBDNOVA", "Empresa", Tb_Empresa.Text, False)
            mylin.Escrever("SQLBDNOVA", "Username", Tb_Utilizador.Text, False)
            mylin.Escrever("SQLBDNOVA", "Password", [myBASE].Encripta(Tb_Senha.Text), False)
            MsgBox("Parâmetros gravados e teste de ligação à Empresa efetuado!", vbInformation, "Documentos Iniciais")
            Limpar_SQL()
        Else
            MsgBox("Parâmetros errados!!", vbInformation, "Documentos Iniciais")
        End If
        Tb_Servidor.Select()
        mylin = Nothing
    End Sub

    ''' <summary>
    ''' Tests the typed values by opening and closing a connection; any exception sets bOk to False.
    ''' myConnectionString is overwritten before the test, so after a failed test it holds the
    ''' rejected values for later ProcessaPendentes calls.
    ''' </summary>
    Sub LigarBD_Especial(ByRef bOk As Boolean)
        myConnectionString = ConstruirConnectionString(Tb_Servidor.Text.ToString(), Tb_Utilizador.Text.ToString(), Tb_Senha.Text.ToString(), Tb_Empresa.Text.ToString())
        Try
            Using con As New SqlConnection(myConnectionString)
                con.Open()
                con.Close()
            End Using
            bOk = True
        Catch ex As Exception
            bOk = False
        End Try
    End Sub

    ''' <summary>
    ''' All four values are trimmed; PersistSecurityInfo True keeps the password in the connection
    ''' string after the connection opens, and ApplicationName reports the product name to SQL
    ''' Server.
    ''' </summary>
    Private Function ConstruirConnectionString(ByVal sServidor As String, ByVal sUser As String, ByVal sPassword As String, ByVal sEmpresa As String) As String
        Dim csb As New SqlConnectionStringBuilder
        csb.DataSource = sServidor.Trim
        csb.InitialCatalog = sEmpresa.Trim
        csb.PersistSecurityInfo = True
        csb.ApplicationName = My.Application.Info.ProductName
        csb.UserID = sUser.Trim
        csb.Password = sPassword.Trim
        Return csb.ConnectionString
    End Function

#End Region

#Region "API BD NOVA"

    ''' <summary>
    ''' Shows the API panel over the main panel; Bt_Sair_API re-enables the main controls.
    ''' </summary>
    Private Sub Bt_API_Click(sender As Object, e As EventArgs) Handles Bt_API.Click
        GroupBox1.Enabled = False
        BtGerar.Enabled = False
        btCancGerar.Enabled = False

        GroupBox3.Left = GroupBox1.Left
        GroupBox3.Top = GroupBox1.Top
        GroupBox3.Visible = True
    End Sub


    Private Sub Bt_Sair_API_Click(sender As Object, e As EventArgs) Handles Bt_Sair_API.Click
        GroupBox1.Enabled = True
        BtGerar.Enabled = True
        btCancGerar.Enabled = True
        GroupBox3.Visible = False
    End Sub


    ''' <summary>
    ''' Starts the API with the typed values and writes APIBDNOVA, with the password encrypted, only
    ''' on success; on failure the message is shown and End terminates the whole application.
    ''' </summary>
    Private Sub Bt_Conf_API_Click(sender As Object, e As EventArgs) Handles Bt_Conf_API.Click
        Dim myResult As evbeVia.Result
        Dim [myBASE] As New Geral.Base
        sFicheiroisi = Application.ProductName

        sPercurso = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile) & "\LORVENO\" & sFicheiroisi & ".isi"

        Dim mylin As New Geral.ini With {
            .FicheiroIni = sPercurso
        }
        myResult = ApiInicializar_Especial(Tb_ApiEmp.Text, tb_Log.Text, tb_Percurso.Text, Tb_ApiUser.Text, tb_Password.Text)
        If myResult.Tipo = Result.EnumResultType.Success Then
            mylin.Escrever("APIBDNOVA", "PercWindows", tb_Percurso.Text, False)
            mylin.Escrever("APIBDNOVA", "PercLog", tb_Log.Text, False)
            mylin.Escrever("APIBDNOVA", "Empresa", Tb_ApiEmp.Text, False)
            mylin.Escrever("APIBDNOVA", "Login", Tb_ApiUser.Text, False)
            mylin.Escrever("APIBDNOVA", "Password", [myBASE].Encripta(tb_Password.Text), False)
        Else
            Dim msg As String = String.Empty
            msg = myResult.Mensagem.ToString
            MsgBox(msg, vbCritical, "Documentos Iniciais")
            End
        End If
        mylin = Nothing
    End Sub

#End Region

#Region "Documentos"

    ''' <summary>
    ''' Reads stock rows through LerExistencias; the rows must be sorted by warehouse. A new
    ''' document starts when the warehouse changes (ignoring case) or once 151 lines are buffered,
    ''' so one warehouse with 400 rows gives documents of 151, 151 and 98 lines. Every document uses
    ''' the INVENTARIO class fields, the date passed in, and the sector as third party.
    ''' </summary>
    Sub ProcessaInventario(ByVal sTipo As String, ByVal iTpTerc As Short, ByVal dDataDest As Date, ByVal iModo As Short, ByVal sOpera As String)
        Dim myRegisto As New Cl_Dados
        Dim TabelaDados As New DataTable
        Dim iNumLinhasDoc As Int16
        Dim lnumDoc As Long = 0
        Dim sArmazemAnt As String = ""
        Dim sTerceiro As String = ""
        Dim iCont As Long
        Dim sArtigos(0) As String
        Dim dQtd(0) As Decimal
        Dim dPrUnit(0) As Decimal
        Dim sDescr(0) As String
        Dim sArmazem(0) As String
        Dim iTipoLinhas(0) As Short
        Dim dDescontos(0) As Decimal
        Dim sDescontos(0) As String

        TabelaDados = myRegisto.LerExistencias

        PB.Minimum = 0
        PB.Maximum = TabelaDados.Rows.Count
        PB.Visible = True
        lb_Texto.Text = sOpera
        lb_Texto.Visible = True

        For Each dr As DataRow In TabelaDados.Rows
            ' And binds before Or: the condition is (warehouse changed and not the first row) or
            ' (more than 150 lines buffered).
            If UCase(sArmazemAnt) <> UCase(dr("Armazem").ToString) And sArmazemAnt <> "" Or iNumLinhasDoc > 150 Then
                ' Type, series and sector come from the class fields that BtGerar set from the
                ' INVENTARIO section; the date is the dDataDest that BtGerar read from there and passed.
                CriaDOC(sTipo, iTpTerc, sTerceiro, sSetorDest, sTpdocDest, sSerieDest, lnumDoc, sArtigos, sDescr, dQtd, dPrUnit, sArmazem, iTipoLinhas, dDescontos, sDescontos, "", "", dDataDest, 1, 0, False)

                iNumLinhasDoc = 1
                ReDim Preserve sArtigos(0 To iNumLinhasDoc)
                ReDim Preserve dQtd(0 To iNumLinhasDoc)
                ReDim Preserve dPrUnit(0 To iNumLinhasDoc)
                ReDim Preserve sDescr(0 To iNumLinhasDoc)
                ReDim Preserve sArmazem(0 To iNumLinhasDoc)
                ReDim Preserve iTipoLinhas(0 To iNumLinhasDoc)
                ReDim Preserve dDescontos(0 To iNumLinhasDoc)
                ReDim Preserve sDescontos(0 To iNumLinhasDoc)

                sArtigos(iNumLinhasDoc) = dr("Artigo").ToString
                dQtd(iNumLinhasDoc) = dr("Quant")
                dPrUnit(iNumLinhasDoc) = dr("Prunit")
                sDescr(iNumLinhasDoc) = dr("Nome")
                sArmazem(iNumLinhasDoc) = dr("Armazem")
                ' Every inventory line is type 1, and its description comes from the Nome column.
                iTipoLinhas(iNumLinhasDoc) = 1
                dDescontos(iNumLinhasDoc) = dr("TxDesc")
                sDescontos(iNumLinhasDoc) = dr("Desconto")
                sArmazemAnt = UCase(dr("Armazem").ToString)
                sTerceiro = sSetorDest
            Else
                iNumLinhasDoc = iNumLinhasDoc + 1
                ReDim Preserve sArtigos(0 To iNumLinhasDoc)
                ReDim Preserve dQtd(0 To iNumLinhasDoc)
                ReDim Preserve dPrUnit(0 To iNumLinhasDoc)
                ReDim Preserve sDescr(0 To iNumLinhasDoc)
                ReDim Preserve sArmazem(0 To iNumLinhasDoc)
                ReDim Preserve iTipoLinhas(0 To iNumLinhasDoc)
                ReDim Preserve dDescontos(0 To iNumLinhasDoc)
                ReDim Preserve sDescontos(0 To iNumLinhasDoc)
                sArtigos(iNumLinhasDoc) = dr("Artigo").ToString
                dQtd(iNumLinhasDoc) = dr("Quant")
                dPrUnit(iNumLinhasDoc) = dr("Prunit")
                sDescr(iNumLinhasDoc) = dr("Nome").ToString
                sArmazem(iNumLinhasDoc) = dr("Armazem").ToString
                iTipoLinhas(iNumLinhasDoc) = 1
                dDescontos(iNumLinhasDoc) = dr("TxDesc")
                sDescontos(iNumLinhasDoc) = dr("Desconto")
                sTerceiro = sSetorDest
                sArmazemAnt = UCase(dr("Armazem").ToString)
            End If
            iCont = iCont + 1
            PB.Value = iCont
        Next

        ' Flushes the last warehouse; an empty stock table creates nothing.
        If iNumLinhasDoc >= 1 Then
            CriaDOC(sTipo, iTpTerc, sTerceiro, sSetorDest, sTpdocDest, sSerieDest, lnumDoc, sArtigos, sDescr, dQtd, dPrUnit, sArmazem, iTipoLinhas, dDescontos, sDescontos, "", "", dDataDest, 1, 0, False)
        End If

        PB.Visible = False
        lb_Texto.Visible = False

    End Sub

    ''' <summary>
    ''' Each row is one open balance and becomes a line with article sDescritor, quantity 1, price
    ''' Prunit and text "Saldo Inicial"; rows sharing TpDoc/NNumdoc/Serie/Ano form one document
    ''' whose total is their sum. Mode 1 (clients) matches by type and series, keeps the source
    ''' number and lifts the client's credit settings around the insert. Mode 2 (suppliers) matches
    ''' by type only and lets the API number the document.
    ''' </summary>
    Sub ProcessaPendentes(ByVal sTipo As String, ByVal iTpTerc As Short, ByVal iModo As Short, ByVal sDocOrig() As String, ByVal sSerieOrig() As String, ByVal sDocDestino(,) As String, ByVal sDescritor As String, ByVal sOpera As String)
        Dim myRegisto As New Cl_Dados
        Dim TabelaDados As New DataTable
        Dim iNumLinhasDoc As Int16
        Dim lnumDoc As Long = 0
        Dim sVnumAnt As String = ""
        Dim sTpDocAnt As String = ""
        Dim sTerceiro As String = ""
        Dim sArtigos() As String
        Dim dQtd(), dPrUnit() As Decimal
        Dim sDescr(), sArmazem() As String
        Dim iTipoLinhas() As Short
        Dim dDescontos() As Decimal
        Dim sDescontos() As String
        Dim sTpDocanterior As String = ""
        Dim iNumDirecto As Short = 0
        Dim iCont As Long
        Dim iOrigem As Int16
        Dim lDocuExternoAnt As Long
        Dim lDocExterno As Long
        Dim TBCred As DataTable
        Dim OldTpcredito As Short
        Dim OldInactivo As Short
        Dim TbSaft As DataTable
        Dim bRetif As Boolean
        Dim sSerie As String = ""

        ReDim sArtigos(0), dQtd(0), dPrUnit(0), sDescr(0), sArmazem(0), iTipoLinhas(0), dDescontos(0), sDescontos(0)


        ' Any other mode leaves the table empty, so nothing is created.
        Select Case iModo
            Case 1
                TabelaDados = myRegisto.LerPendentesCli
                iOrigem = 2
            Case 2
                TabelaDados = myRegisto.LerPendentesForn
                iOrigem = 1
        End Select

        PB.Minimum = 0
        PB.Maximum = TabelaDados.Rows.Count
        PB.Visible = True
        lb_Texto.Text = sOpera
        lb_Texto.Visible = True

        For Each dr As DataRow In TabelaDados.Rows

            Dim sDocA As String = UCase(sVnumAnt)
            ' The same grouping rule as ProcessaDocs, using the TpDoc column.
            If sDocA <> UCase(dr("TpDoc").ToString) & "/" & dr("NNumdoc") & "/" & UCase(dr("Serie")) & "/" & dr("Ano") And sVnumAnt <> "" Then
                iNumDirecto = 0
                If iOrigem = 1 Then
                    ' The lookup uses sTpDocanterior and sSerie, the type and series of the
                    ' buffered document, not of the current row.
                    DescobreDestino(sDocOrig, sTpDocanterior, iNumDirecto)
                Else
                    DescobreDestinoCli(sDocOrig, sSerieOrig, sTpDocanterior, sSerie, iNumDirecto)
                End If

                If iNumDirecto > 0 Then
                    sTpdocDest = sDocDestino(iNumDirecto, 1)
                    sSerieDest = sDocDestino(iNumDirecto, 2)

                    If iOrigem = 2 Then
                        ' Descobre se o Documento destino é uma Factura de Serviços 
                        TbSaft = myRegisto.LerDocumento(sTpdocDest, myConnectionString)

                        ' A target type that returns no row is treated as not rectifying.
                        If TbSaft.Rows.Count > 0 Then
                            If TbSaft.Rows(0)("TpdSaft") = 2 Then ' 2 - Prestação de Serviços
                                bRetif = True
                            Else
                                bRetif = False
                            End If
                        Else
                            bRetif = False
                        End If

                        ' Martela limites de credito e valores vincendos 
                        lDocuExternoAnt = lDocExterno
                        ' lDocuExternoAnt takes the buffered document's source number for external
                        ' numbering; TpCred and Inactivo are saved before MartelaCredito so that
                        ' DesMartelaCredito can restore them, and Rows(0) needs the client to
                        ' exist in the new database.
                        TBCred = myRegisto.LerCliente(sTerceiro, myConnectionString)
                        OldTpcredito = TBCred.Rows(0)("TpCred")
                        OldInactivo = TBCred.Rows(0)("Inactivo")

                        myRegisto.MartelaCredito(sTerceiro, myConnectionString)

                    ElseIf iOrigem = 1 Then
                        lDocuExternoAnt = 0
                        bRetif = False
                    End If

                    Try
                        ' The exception filter restores credit settings before rethrowing only on
                        ' client runs; on supplier runs the exception propagates directly, since
                        ' nothing was changed.
                        CriaDOC(sTipo, iTpTerc, sTerceiro, sSetorDest, sTpdocDest, sSerieDest, lnumDoc, sArtigos, sDescr, dQtd, dPrUnit, sArmazem, iTipoLinhas, dDescontos, sDescontos, sVnumAnt, sTpDocAnt, dDataDest, iOrigem, lDocuExternoAnt, bRetif)
                    Catch ex As Exception When iOrigem = 2
                        myRegisto.DesMartelaCredito(sTerceiro, OldTpcredito, OldInactivo, myConnectionString)
                        Throw
                    End Try

                    If iOrigem = 2 Then
                        ' Runs even when CriaDOC reported a failure, because CriaDOC shows the
                        ' message instead of throwing. An exception from CriaDOC restores the
                        ' credit settings before it propagates.
                        myRegisto.DesMartelaCredito(sTerceiro, OldTpcredito, OldInactivo, myConnectionString)
                        ' Atualizadoc receives the target type, the year of the document date, the
                        ' series and lnumDoc, which CriaDOC updates only when the insert succeeds.
                        myRegisto.Atualizadoc(sTpdocDest, CShort(Year(dDataDest)), sSerieDest, lnumDoc, myConnectionString)
                    End If


                End If
                ' The buffer restarts with the current row as its only line.
                iNumLinhasDoc = 1
                ReDim Preserve sArtigos(0 To iNumLinhasDoc)
                ReDim Preserve dQtd(0 To iNumLinhasDoc)
                ReDim Preserve dPrUnit(0 To iNumLinhasDoc)
                ReDim Preserve sDescr(0 To iNumLinhasDoc)
                ReDim Preserve sArmazem(0 To iNumLinhasDoc)
                ReDim Preserve iTipoLinhas(0 To iNumLinhasDoc)
                ReDim Preserve dDescontos(0 To iNumLinhasDoc)
                ReDim Preserve sDescontos(0 To iNumLinhasDoc)

                ' The balance amount goes in the unit price with quantity 1, so the line total
                ' equals the row's Prunit.
                sArtigos(iNumLinhasDoc) = sDescritor
                dQtd(iNumLinhasDoc) = 1
                dPrUnit(iNumLinhasDoc) = dr("Prunit")
                sDescr(iNumLinhasDoc) = "Saldo Inicial"
                sArmazem(iNumLinhasDoc) = ""
                iTipoLinhas(iNumLinhasDoc) = 1
                dDescontos(iNumLinhasDoc) = 0
                sDescontos(iNumLinhasDoc) = "0"
                ' Key, third party, type, VNum, date and source number are kept from this row;
                ' sSerie is not uppercased, so mapping series must match the data exactly.
                sVnumAnt = UCase(dr("TpDoc").ToString) & "/" & dr("NNumdoc") & "/" & UCase(dr("Serie")) & "/" & dr("Ano")
                sTerceiro = dr("Terceiro")
                sTpDocanterior = UCase(dr("TpDoc").ToString)
                sTpDocAnt = dr("VNum")
                ' Each document ends up with the DataDoc of its last row.
                dDataDest = dr("DataDoc")
                lDocExterno = dr("NNumdoc")
                sSerie = dr("Serie")
            Else
                iNumLinhasDoc = iNumLinhasDoc + 1
                ReDim Preserve sArtigos(0 To iNumLinhasDoc)
                ReDim Preserve dQtd(0 To iNumLinhasDoc)
                ReDim Preserve dPrUnit(0 To iNumLinhasDoc)
                ReDim Preserve sDescr(0 To iNumLinhasDoc)
                ReDim Preserve sArmazem(0 To iNumLinhasDoc)
                ReDim Preserve iTipoLinhas(0 To iNumLinhasDoc)
                ReDim Preserve dDescontos(0 To iNumLinhasDoc)
                ReDim Preserve sDescontos(0 To iNumLinhasDoc)
                sArtigos(iNumLinhasDoc) = sDescritor
                dQtd(iNumLinhasDoc) = 1
                dPrUnit(iNumLinhasDoc) = dr("Prunit")
                sDescr(iNumLinhasDoc) = "Saldo Inicial"
                sArmazem(iNumLinhasDoc) = ""
                iTipoLinhas(iNumLinhasDoc) = 1
                dDescontos(iNumLinhasDoc) = 0
                sDescontos(iNumLinhasDoc) = "0"
                sTerceiro = dr("Terceiro")
                sVnumAnt = UCase(dr("TpDoc").ToString) & "/" & dr("NNumdoc") & "/" & UCase(dr("Serie")) & "/" & dr("Ano")
                sTpDocanterior = UCase(dr("TpDoc").ToString)
                sTpDocAnt = dr("VNum")
                dDataDest = dr("DataDoc")
                lDocExterno = dr("NNumdoc")
                sSerie = dr("Serie")
            End If
            iCont = iCont + 1
            PB.Value = iCont
        Next
        ' Flushes the last buffered document with the same mapping, credit and numbering steps as
        ' inside the loop.
        If iNumLinhasDoc >= 1 Then
            iNumDirecto = 0
            If iOrigem = 1 Then
                DescobreDestino(sDocOrig, sTpDocanterior, iNumDirecto)
            Else
                DescobreDestinoCli(sDocOrig, sSerieOrig, sTpDocanterior, sSerie, iNumDirecto)
            End If

            If iNumDirecto > 0 Then
                sTpdocDest = sDocDestino(iNumDirecto, 1)
                sSerieDest = sDocDestino(iNumDirecto, 2)

                If iOrigem = 2 Then
                    ' Descobre se o Documento destino é uma Factura de Serviços
                    TbSaft = myRegisto.LerDocumento(sTpdocDest, myConnectionString)

                    If TbSaft.Rows.Count > 0 Then
                        If TbSaft.Rows(0)("TpdSaft") = 2 Then ' 2 - Prestação de Serviços
                            bRetif = True
                        Else
                            bRetif = False
                        End If
                    Else
                        bRetif = False
                    End If

                    ' Martela limites de credito e valores vincendos 
                    lDocuExternoAnt = lDocExterno
                    TBCred = myRegisto.LerCliente(sTerceiro, myConnectionString)
                    OldTpcredito = TBCred.Rows(0)("TpCred")
                    OldInactivo = TBCred.Rows(0)("Inactivo")
                    myRegisto.MartelaCredito(sTerceiro, myConnectionString)
                ElseIf iOrigem = 1 Then
                    lDocuExternoAnt = 0
                    bRetif = False
                End If

                Try
                    CriaDOC(sTipo, iTpTerc, sTerceiro, sSetorDest, sTpdocDest, sSerieDest, lnumDoc, sArtigos, sDescr, dQtd, dPrUnit, sArmazem, iTipoLinhas, dDescontos, sDescontos, sVnumAnt, sTpDocAnt, dDataDest, iOrigem, lDocuExternoAnt, bRetif)
                Catch ex As Exception When iOrigem = 2
                    myRegisto.DesMartelaCredito(sTerceiro, OldTpcredito, OldInactivo, myConnectionString)
                    Throw
                End Try

                If iOrigem = 2 Then
                    myRegisto.DesMartelaCredito(sTerceiro, OldTpcredito, OldInactivo, myConnectionString)
                    myRegisto.Atualizadoc(sTpdocDest, CShort(Year(dDataDest)), sSerieDest, lnumDoc, myConnectionString)
                End If

            End If
        End If

        PB.Visible = False
        lb_Texto.Visible = False
    End Sub

    ''' <summary>
    ''' Searches slots 1 to UBound in order for an exact, case-sensitive type match; the first match
    ''' wins, and 0 means none. Callers pass uppercase types, so a mapping entry "ft" never matches
    ''' "FT".
    ''' </summary>
    Sub DescobreDestino(ByVal DocOrig() As String, ByVal sTp As String, ByRef iPos As Short)
        Dim i As Short
        For i = 1 To UBound(DocOrig)
            If sTp = DocOrig(i) Then
                iPos = i
                Exit Sub
            End If
        Next
        iPos = 0
    End Sub

    ''' <summary>
    ''' Two passes: exact type and series first, then the same type with an empty series as a
    ''' fallback. With slot 1 FT/A and slot 2 FT/(empty), FT/A gives 1, FT/B gives 2 and NC/A gives
    ''' 0.
    ''' </summary>
    Sub DescobreDestinoCli(ByVal DocOrig() As String, ByVal SerieOrig() As String, ByVal sTp As String, ByVal sSerie As String, ByRef iPos As Short)
        Dim i As Short
        For i = 1 To UBound(DocOrig)
            If sTp = DocOrig(i) And sSerie = SerieOrig(i) Then
                iPos = i
                Exit Sub
            End If
        Next

        For i = 1 To UBound(DocOrig)
            If sTp = DocOrig(i) And SerieOrig(i) = "" Then
                iPos = i
                Exit Sub
            End If
        Next
        iPos = 0
    End Sub

#End Region

#Region "Licenciamento"

    ''' <summary>
    ''' If VerificaLicenca fails, the message is shown and Close and End stop the process during
    ''' Load; otherwise Info loads the licence details.
    ''' </summary>
    Public Sub Licenciamento()
        Dim mValida As Geral.Licenca
        Dim lDias As Long

        mValida = New Geral.Licenca()
        With mValida
            .Aplicacao = 67
            .VersaoApp = My.Application.Info.Version.ToString
        End With

        ' ''' A validar Licença - ponto 1
        If Not mValida.VerificaLicenca Then
            MsgBox(mValida.Mensagem, vbCritical, "Documentos Iniciais")
            Me.Close()
            End
        Else
            ' OK licença Válida
            mValida.Info()
            ' DateDiff with "d" counts day boundaries from now to DataValidade; 15 or fewer,
            ' including 0, shows the warning, so an expiry 10 days ahead shows "Faltam 10
            ' dias...".
            lDias = DateDiff("d", Now, mValida.DataValidade)
            If lDias <= 15 Then ' mostra mensagem quando a licença está a expirar
                MsgBox("Faltam " & lDias & " dias para terminar a licença!", vbInformation, "Documentos Iniciais")
            End If
            ' Licensee and version are kept for the form labels.
            sLicenciamento = mValida.Cliente
            sVersaoAPP = mValida.Versao
        End If

    End Sub

#End Region
    ''' <summary>
    ''' Lists TpDoc, Serie and Ano of each LerDocsCli row in one message box, one row per line,
    ''' separated by tabs; an empty result shows a notice instead.
    ''' </summary>
    Private Sub bt_DocCli_Click(sender As Object, e As EventArgs) Handles bt_DocCli.Click
        Dim mybd As New Cl_Dados
        Dim mDocs As DataTable
        Dim msg As String = "Documentos Cliente:" & vbNewLine & vbNewLine
        msg = msg & "TpDoc" & vbTab & "Serie" & vbTab & "Ano" & vbNewLine & vbNewLine

        mDocs = mybd.LerDocsCli
        If mDocs.Rows.Count > 0 Then
            For Each Dr As DataRow In mDocs.Rows
                msg = msg & Dr("TpDoc") & vbTab & Dr("Serie") & vbTab & Dr("Ano") & vbTab & vbCrLf
            Next
            MsgBox(msg, vbInformation, "Documentos Iniciais")
        Else
            MsgBox("Não existem documentos!", vbInformation, "Documentos Iniciais")
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Same listing for the rows of LerDocsForn.
    ''' </summary>
    Private Sub bt_DocForn_Click(sender As Object, e As EventArgs) Handles bt_DocForn.Click
        Dim mybd As New Cl_Dados
        Dim mDocs As DataTable
        Dim msg As String = "Documentos Fornecedor:" & vbNewLine & vbNewLine
        msg = msg & "TpDoc" & vbTab & "Serie" & vbTab & "Ano" & vbNewLine & vbNewLine

        mDocs = mybd.LerDocsForn
        If mDocs.Rows.Count > 0 Then
            For Each Dr As DataRow In mDocs.Rows
                msg = msg & Dr("TpDoc") & vbTab & Dr("Serie") & vbTab & Dr("Ano") & vbTab & vbCrLf
            Next
            MsgBox(msg, vbInformation, "Documentos Iniciais")
        Else
            MsgBox("Não existem documentos!", vbInformation, "Documentos Iniciais")
            Exit Sub
        End If

    End Sub
End Class
