' Sets up an import form that loads a spreadsheet or CSV file into a grid, checks it, and lets the
' user confirm it, with behaviour that depends on the licensed edition (A to E). Licenciamento
' supplies that edition in sVersaoAPP. LigaBD then prepares the SQL connection in mySession and
' starts the business-management API held in mApiXGCO. The LerParametros_V* routines read the
' edition's settings from the user's .isi file into shared fields. Those fields are checked by
' Bt_Folder_Click and used by CarregaGrelha. Limpar resets the screen whenever the parameters,
' database or loaded file stop being valid.
Imports Syncfusion.XlsIO

Partial Public Class FrmImportar
    Inherits System.Windows.Forms.Form

#Region "Variaveis Locais"

    'Para Versao 1

    'Para Versao 3

    ' Para Versao 4

    'PARA A VERSAO 5

#End Region 'Fim das Declaraçoes

    ''' <summary>
    ''' Resets the form for the current edition, so sVersaoAPP must already be set by Licenciamento.
    ''' Each edition changes only the controls it names: edition A, for example, leaves lb_PrData's
    ''' visibility as it was. The final steps apply to every edition and disable confirmation until
    ''' CarregaGrelha enables it again.
    ''' </summary>
    Public Sub Limpar()
        'CONSOANTE A VERSAO LIGA OS OBJECTOS
        Select Case sVersaoAPP
            Case "B" 'Versao B - Vem informação de fora. Num TXT, Num Excel, noutro software...
                lb_PrData.Visible = False
                dtp_PrData.Visible = False
                Bt_Param.Visible = True

            Case "A" 'Versao A - Documentos Saida pela descrição e com a data actual
                dtp_PrData.Value = Now()
                Bt_Param.Visible = False

            Case "C" 'Versao C - Documentos Saida pela descrição mas com a data do ficheiro
                lb_PrData.Visible = True
                dtp_PrData.Value = Now()
                Bt_Param.Visible = True
                Label2.Visible = False
                cb_Doc.Visible = False

            Case "D" 'Versao D - Ficheiro CSV com escolha da base de dados
                lb_PrData.Visible = False
                dtp_PrData.Visible = False
                Bt_Param.Visible = True
                Label2.Visible = False
                cb_Doc.Visible = False
                Lb_BD.Visible = True
                cb_BD.Visible = True
                Label3.Visible = True

            Case "E" 'Versao Premium Compras
                Label2.Visible = False
                cb_Doc.Visible = False

        End Select

        ' Clearing the path together with hiding the grid forces the user to pick and check a file
        ' again before BtConf can be used.
        Tb_Folder.Text = "" 'Limpamos o caminho do ficheiro a importar
        BtConf.Enabled = False 'Desliga o botão para confirmar

        'LIMPA GRELHA
        Grid.Visible = False
        Bt_Excel.Visible = False

    End Sub

    ''' <summary>
    ''' Sets up the SQL connection and the API in order: folder and .isi path, SQL settings,
    ''' connection test, API settings, then API start. A missing .isi file, or a blank SQL server,
    ''' username, password or company key, opens the configuration step. If that step returns False,
    ''' End stops the whole process at once.
    ''' </summary>
    Private Sub LigaBD()
        Dim Fich As String = String.Empty
        Me.KeyPreview = True
        ' VERIFICAMOS SE A PASTA LORVENO NO USERPROFILE EXISTE, CASO CONTRÁRIO CRIAMOS
        Dim GeralObj As New Geral.Base
        ' The .isi file lives in this folder under the user profile, so it has to exist before any
        ' configuration can be written there.
        GeralObj.Directoria_Criar(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile) & "\Lorveno")
        GeralObj = Nothing

        ' CONSTRUÇÃO DO PATH DO FICHEIRO ISI QUE QUEREMOS TRATAR
        Fich = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile) & "\Lorveno\" & sFicheiroisi & ".isi"

        'LIMPA MEMÓRIA 
        mySession = New cl_sessao With {.FicheiroIni = Fich}
        Dim sServidor As String = String.Empty
        Dim sConnStr As String = String.Empty
        Dim sUser As String = String.Empty
        Dim sPass As String = String.Empty
        Dim sDB As String = String.Empty

        ' LER FICHEIRO ISI 
        Dim FichIni As New Geral.ini

        ' FichIni is used only to test the four SQL keys below; mySession.FicheiroIni holds the
        ' same path.
        FichIni.FicheiroIni = Fich
        ' VERIFICAR SE O FICHEIRO EXISTE 
        If IO.File.Exists(mySession.FicheiroIni.ToString) = False Then
            ' CASO SEJA A PRIMEIRA VEZ ABRIMOS O SPLASH PARA CONFIGURAÇÕES
            Dim Base As New Geral.Base
            If Base.Ligacaodados_Criar(mySession.FicheiroIni.ToString) = False Then
                Base = Nothing
                ' Acabamos com o programa
                End
            End If
        Else
            ' CASO SEJA A PRIMEIRA VEZ ABRIMOS O SPLASH PARA CONFIGURAÇÕES
            If FichIni.Ler("SQL", "Servidor", False) = "" _
                Or FichIni.Ler("Sql", "Username", False) = "" _
                Or FichIni.Ler("Sql", "Password", False) = "" _
            Or FichIni.Ler("Sql", "Empresa", False) = "" Then
                Dim Base As New Geral.Base
                If Base.Ligacaodados_Criar(mySession.FicheiroIni.ToString) = False Then
                    Base = Nothing
                    ' Acabamos com o programa
                    End
                End If
            End If
        End If

        'VERIFICAMOS A LIGAÇÃO A BASE DE DADOS
        Dim Base2 As New Geral.Base
        ' Only a successful test copies the connection values into mySession. On failure the
        ' session keeps only its .isi path, and its connection string is left as it was.
        If Base2.LigacaoBaseDados(sConnStr, sServidor, sUser, sPass, sDB, mySession.FicheiroIni.ToString) = True Then
            With mySession
                .ConnectionString = sConnStr
                .Servidor = sServidor.ToString
                .SqlUser = sUser.ToString
                .SqlPassword = sPass.ToString
                .NomeBaseDados = sDB
                ' Sets the same path that Fich already holds.
                .FicheiroIni = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile) & "\Lorveno\" & sFicheiroisi & ".isi"
            End With

        End If
        Base2 = Nothing

        'VERIFICAMOS A LIGAÇÃO AO SAGE
        Dim Sistema As New Geral.Sistema
        Sistema = Nothing
        Base2 = Nothing
        Dim sFich As String
        sFich = Fich

        ' Reads the API settings from the .isi file. If any of the five values is blank, the
        ' configuration dialog opens so the user can fill them in before ApiInicializar reads them
        ' again.
        Dim objSage As New Geral.cl_Sage100c
        With objSage
            .FicheiroIni = mySession.FicheiroIni
            .Ler()

            'VALIDAR
            If .PercursoSage = "" Or .Password = "" Or .PercursoLog = "" Or .Empresa = "" Or .User = "" Then
                Dim F As New Geral.Sage100C
                With F
                    .FicheiroIni = mySession.FicheiroIni
                    .ShowDialog()
                End With
                F = Nothing
            Else
            End If
        End With
        objSage = Nothing

        'load
        Dim rApi As evbeVia.Result = ApiInicializar()
        ' A failed API start shows the message and the form carries on, so later API calls depend
        ' on the user having fixed the settings.
        If rApi.Tipo = evbeVia.Result.EnumResultType.Sucesso Then
            'Continua

        Else
            Dim mes As String = String.Empty
            mes = rApi.Mensagem.ToString
            MsgBox(mes, MsgBoxStyle.Critical, "Importar Doc 100c")
            'Continua
        End If
        Sistema = Nothing
        Base2 = Nothing
    End Sub

    ''' <summary>
    ''' sEmpresa, when given, replaces the INI company: edition D's choice of database (cb_BD).
    ''' </summary>
    Private Function ApiInicializar(Optional ByVal sEmpresa As String = "") As evbeVia.Result
        'UTILIZA API SEMPRE
        'ESCREVER O Ini path aqui: Para o Código

        Dim objSage As New Geral.cl_Sage100c

        'Aqui coloca-se o isi para Apanhar os dados do Sage
        Dim sPath As String = mySession.FicheiroIni
        Dim sDadosSage As String
        Dim sDadosLogs As String
        Dim sComp As String
        Dim sUser As String
        Dim sPass As String

        'VALIDAÇÃO DOS DADOS
        With objSage
            .FicheiroIni = sPath
            .Ler()
            sDadosSage = .PercursoSage
            sDadosLogs = .PercursoLog
            sComp = .Empresa
            sUser = .User
            sPass = .Password
        End With
        objSage = Nothing
        ' A non-empty argument wins: for example, choosing a database called X in cb_BD logs in to
        ' company X, whatever Empresa holds in the .isi file.
        If sEmpresa > "" Then sComp = sEmpresa

        'VER SE A APLICAÇÃO ESTA A SER UTILIZADA - INISIALIZAR A API
        If IsNothing(mApiXGCO) Then
            mApiXGCO = New brileVex.BaseXGCOApi
            mApiXGCO.VersaoGestaoEmpresarial = brileVex.BaseXGCOApi.VersoesGestaoEmpresarial.VSAGE100c
        End If

        ' The same user and password pair is passed twice, once for each of the two login slots of
        ' Inicializar.
        Return mApiXGCO.Inicializar(sDadosSage, sDadosLogs, sComp, sUser, sPass, sUser, sPass) 'LOGIN Sage

    End Function

    ''' <summary>
    ''' Always reports success, whatever Terminar does; callers use it to close the current API
    ''' session before the form closes or the database changes.
    ''' </summary>
    Private Function ApiFinalizar() As evbeVia.Result
        Dim R As New evbeVia.Result(evbeVia.Result.EnumResultType.Sucesso, "")
        mApiXGCO.Terminar()
        Return R
    End Function

    ''' <summary>
    ''' Checks the licence for iNumeroAplicacao and the running version. It warns when the licence
    ''' is near expiry and stores the client and the edition that drive the rest of the form.
    ''' </summary>
    Public Sub Licenciamento()
        Dim Dias As Long

        Dim mylicenca As New Geral.Licenca
        mylicenca.Aplicacao = iNumeroAplicacao
        mylicenca.VersaoApp = My.Application.Info.Version.ToString

        ' An invalid licence shows its message, closes the form and ends the process, so nothing
        ' after this runs without a licence.
        If Not mylicenca.VerificaLicenca Then
            MsgBox(mylicenca.Mensagem, MsgBoxStyle.Critical, "Importar Doc 100c")
            myQueroSair = True
            Me.Close()
            End
        End If

        mylicenca.Info()

        'licença
        Dias = DateDiff("d", Now, mylicenca.DataValidade)
        If Dias <= 15 Then
            MsgBox("Faltam " & Dias & " dias para terminar a licença!", MsgBoxStyle.Information, "Importar Doc 100c")
        End If

        sLicenciamento = mylicenca.Cliente
        ' The edition (A to E) comes with the licence.
        sVersaoAPP = mylicenca.Versao

    End Sub

#Region "Botões"

    ''' <summary>
    ''' Ends the API session whenever the form closes, whether through Bt_sair or the window's close
    ''' box, and never cancels the close.
    ''' </summary>
    Private Sub FrmImportar_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Dim rApi As evbeVia.Result = ApiFinalizar()

        myQueroSair = True
        e.Cancel = False
    End Sub

    Private Sub Bt_sair_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_sair.Click
        myQueroSair = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Cancels the current import by resetting the screen; the loaded parameters and the API
    ''' session stay as they are.
    ''' </summary>
    Private Sub btCancGerar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancGerar.Click
        myQueroSair = True
        Limpar()

    End Sub

    Private Sub Bt_Param_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_Param.Click
        ' The parameters form is told the edition so it can edit the matching settings; inGrava
        ' reports whether the user saved.
        Dim F As New FrmParametros
        F.inVersao = sVersaoAPP
        F.ShowDialog()

        ' Only a save re-reads the parameters of the edition and clears the loaded file.
        If F.inGrava Then
            Select Case sVersaoAPP
                Case "A"
                    LerParametros_VA()
                Case "B"
                    LerParametros_VB()
                Case "C"
                    LerParametros_VC()
                Case "D"
                    LerParametros_VD()
                Case "E"
                    LerParametros_VE()
            End Select
            Limpar()
        End If
        F = Nothing
    End Sub

    Private Sub Bt_Excel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_Excel.Click
        ' The open-file dialog is used to pick the output name; it does not require the file to
        ' exist, so a new name can be typed.
        Dim sNomeFicheiro As String = OpenFile_Excel()

        ' A cancelled dialog returns Nothing, so nothing is exported.
        If sNomeFicheiro <> "" Then
            ' A name without .xls or .xlsx gets .xlsx.
            If UCase(IO.Path.GetExtension(sNomeFicheiro)) <> ".XLS" And UCase(IO.Path.GetExtension(sNomeFicheiro)) <> ".XLSX" Then
                ' For example, "relatorio" becomes "relatorio.xlsx", and "dados.xlsm" becomes
                ' "dados.xlsm.xlsx".
                sNomeFicheiro = sNomeFicheiro & ".xlsx"
            End If
            Try
                ' The visible columns and the records that pass the filter, as shown.
                Dim ExcelConverter As New Syncfusion.GroupingGridExcelConverter.GridGroupingExcelConverterControl
                ' Cell styles from the grid are carried into the workbook.
                ExcelConverter.ExportStyle = True
                ExcelConverter.ExportToExcel(Grid, sNomeFicheiro, New Syncfusion.GroupingGridExcelConverter.ExcelExportingOptions)
                MsgBox("Ficheiro exportado: " & sNomeFicheiro, MsgBoxStyle.Information, "Importar Doc 100c")
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Critical, "Importar Doc 100c")
            End Try
        End If
    End Sub

    Private Sub cb_Doc_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cb_Doc.SelectedIndexChanged
        ' Combo index n is sDocs(n + 1), slot 0 being empty.
        If cb_Doc.SelectedIndex >= 0 Then
            ' For example, with the documents parameter "X1,S1;X2,S2", choosing the second entry
            ' (index 1) sets sTpDoc to X2 and sSerie to S2.
            sTpDoc = sDocs(cb_Doc.SelectedIndex + 1)
            sSerie = sSeries(cb_Doc.SelectedIndex + 1)
        End If
    End Sub

    ''' <summary>
    ''' Edition D: moves the SQL connection and the API to the chosen database, shows that company's
    ''' name in Label3, and clears any loaded file.
    ''' </summary>
    Private Sub cb_BD_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cb_BD.SelectedIndexChanged
        'ESCOLHA DA BASE DE DADOS (VERSAO D): A LIGAÇÃO SQL E A API PASSAM PARA A BASE ESCOLHIDA
        If cb_BD.SelectedIndex < 0 Then Exit Sub

        ' Only the catalog is replaced; server and credentials stay as LigaBD built them, so
        ' mySession.ConnectionString must already be a valid connection string.
        Dim csb As New SqlClient.SqlConnectionStringBuilder(mySession.ConnectionString)
        csb.InitialCatalog = cb_BD.Text
        mySession.ConnectionString = csb.ConnectionString
        mySession.NomeBaseDados = cb_BD.Text

        ' The old API session is ended before the new login, and clearing mApiXGCO makes
        ' ApiInicializar create a fresh instance for the chosen company.
        If Not IsNothing(mApiXGCO) Then ApiFinalizar()
        mApiXGCO = Nothing
        Dim rApi As evbeVia.Result = ApiInicializar(cb_BD.Text)
        If rApi.Tipo <> evbeVia.Result.EnumResultType.Sucesso Then
            MsgBox(rApi.Mensagem.ToString, MsgBoxStyle.Critical, "Importar Doc 100c")
        End If

        ' Reads the company record through the data layer; if it returns no rows, Label3 keeps its
        ' previous text.
        Dim tblEmp As DataTable = oDados.LerEmpresa()
        If tblEmp.Rows.Count > 0 Then Label3.Text = CStr(tblEmp.Rows(0).Item("Nome"))

        ' A file checked against the previous database has to be loaded again.
        Limpar()
    End Sub

#End Region 'Fim dos botões

#Region "Leitura de Parametros & Impressoras"

    ''' <summary>
    ''' Edition A reads the warehouse, sector, the list of output documents and the single entry
    ''' document, then fills cb_Doc. Missing documents or entry document are fatal: the form closes
    ''' and the process ends.
    ''' </summary>
    Public Sub LerParametros_VA()
        ' Slot 0 of sDocs and sSeries stays empty, so list entry n is stored at index n (starting
        ' at 1).
        ReDim sDocs(0)
        ReDim sSeries(0)

        Dim FichIni As New Geral.ini

        Dim Fich As String = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile) & "\Lorveno\" & sFicheiroisi & ".isi"
        FichIni.FicheiroIni = Fich

        sArmazem = FichIni.Ler("Diversos", "Armazem", False)
        sSetor = FichIni.Ler("Diversos", "Setor", False)

        Dim sEscolhaDoc As String = FichIni.Ler("Diversos", "Documentos", False)
        Dim sDocEntrada As String = FichIni.Ler("Diversos", "DocumentoEntrada", False)

        ' Each ";" entry must have the form "document,series", because index 1 of the split is
        ' read without a check; "X1,S1;X2,S2" fills slots 1 and 2.
        If sEscolhaDoc > "" And sDocEntrada > "" Then
            Dim sListaDocs() As String = Split(sEscolhaDoc, ";")
            Dim lPosDoc As Short = 0
            Dim Ndocs() As String


            For i As Short = 0 To UBound(sListaDocs)
                Ndocs = Split(sListaDocs(i), ",")
                lPosDoc = lPosDoc + 1
                ReDim Preserve sDocs(lPosDoc)
                ReDim Preserve sSeries(lPosDoc)
                sDocs(lPosDoc) = Ndocs(0)
                sSeries(lPosDoc) = Ndocs(1)
            Next

            'Carrega os docs
            cb_Doc.Items.Clear()
            For i As Short = 1 To UBound(sDocs)
                cb_Doc.Items.Add(sDocs(i))
            Next
            ' Selecting the first item raises cb_Doc_SelectedIndexChanged, which sets sTpDoc and
            ' sSerie to slot 1.
            cb_Doc.SelectedIndex = 0

            'DOC ENTRADA
            Dim NDocsEN() As String = Split(sDocEntrada, ",")
            sTpDocEP = NDocsEN(0)
            sSerieEP = NDocsEN(1)
        Else
            MsgBox("Parâmetros mal configurados!", MsgBoxStyle.Information, "Importar Doc 100c")
            myQueroSair = True
            Me.Close()
            End
        End If
    End Sub

    ''' <summary>
    ''' Edition B also requires the warehouse and sector. A bad configuration only shows a message
    ''' and the application stays open.
    ''' </summary>
    Public Sub LerParametros_VB()
        ReDim sDocs(0)
        ReDim sSeries(0)

        Dim FichIni As New Geral.ini

        Dim Fich As String = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile) & "\Lorveno\" & sFicheiroisi & ".isi"
        FichIni.FicheiroIni = Fich

        sArmazem = FichIni.Ler("Diversos", "Armazem", False)
        sSetor = FichIni.Ler("Diversos", "Setor", False)

        Dim sEscolhaDoc As String = FichIni.Ler("Diversos", "Documentos", False)

        If sEscolhaDoc > "" And sArmazem > "" And sSetor > "" Then
            Dim sListaDocs() As String = Split(sEscolhaDoc, ";")
            Dim lPosDoc As Short = 0
            Dim Ndocs() As String

            For i As Short = 0 To UBound(sListaDocs)
                Ndocs = Split(sListaDocs(i), ",")
                lPosDoc = lPosDoc + 1
                ReDim Preserve sDocs(lPosDoc)
                ReDim Preserve sSeries(lPosDoc)
                sDocs(lPosDoc) = Ndocs(0)
                sSeries(lPosDoc) = Ndocs(1)
            Next

            'Carrega os docs
            cb_Doc.Items.Clear()
            For i As Short = 1 To UBound(sDocs)
                cb_Doc.Items.Add(sDocs(i))
            Next
            cb_Doc.SelectedIndex = 0

        Else
            MsgBox("Parâmetros mal configurados!", MsgBoxStyle.Information, "Importar Doc 100c")
        End If

    End Sub

    ''' <summary>
    ''' Edition C also reads the default item into sArtDef and fills sDocs and sSeries, but not
    ''' cb_Doc, which Limpar hides for this edition.
    ''' </summary>
    Public Sub LerParametros_VC()
        ReDim sDocs(0)
        ReDim sSeries(0)

        Dim FichIni As New Geral.ini

        Dim Fich As String = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile) & "\Lorveno\" & sFicheiroisi & ".isi"
        FichIni.FicheiroIni = Fich

        sArmazem = FichIni.Ler("Diversos", "Armazem", False)
        sSetor = FichIni.Ler("Diversos", "Setor", False)
        sArtDef = FichIni.Ler("Diversos", "ArtDef", False)

        Dim sEscolhaDoc As String = FichIni.Ler("Diversos", "Documentos", False)

        If sEscolhaDoc > "" And sArmazem > "" And sSetor > "" Then
            Dim sListaDocs() As String = Split(sEscolhaDoc, ";")
            Dim lPosDoc As Short = 0
            Dim Ndocs() As String

            For i As Short = 0 To UBound(sListaDocs)
                Ndocs = Split(sListaDocs(i), ",")
                lPosDoc = lPosDoc + 1
                ReDim Preserve sDocs(lPosDoc)
                ReDim Preserve sSeries(lPosDoc)
                sDocs(lPosDoc) = Ndocs(0)
                sSeries(lPosDoc) = Ndocs(1)
            Next

        Else
            MsgBox("Parâmetros mal configurados!", MsgBoxStyle.Information, "Importar Doc 100c")
        End If

    End Sub

    ''' <summary>
    ''' Edition D takes sArtDef from the Descritor key and splits the Fornec value on commas into
    ''' sNIF. sNIF is filled even when the other checks fail.
    ''' </summary>
    Public Sub LerParametros_VD()
        ReDim sDocs(0)
        ReDim sSeries(0)
        ReDim sNIF(0)

        Dim FichIni As New Geral.ini
        Dim Fich As String = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile) & "\Lorveno\" & sFicheiroisi & ".isi"
        FichIni.FicheiroIni = Fich

        sArmazem = FichIni.Ler("Diversos", "Armazem", False)
        sSetor = FichIni.Ler("Diversos", "Setor", False)
        sArtDef = FichIni.Ler("Diversos", "Descritor", False)

        Dim sEscolhaDoc As String = FichIni.Ler("Diversos", "Documentos", False)

        Dim sFornec As String = FichIni.Ler("Diversos", "Fornec", False)

        ' For example, "500,600" gives sNIF(0) "500" and sNIF(1) "600"; an empty value gives one
        ' empty element.
        sNIF = Split(sFornec, ",")

        If sEscolhaDoc > "" And sArmazem > "" And sSetor > "" Then

            Dim sListaDocs() As String = Split(sEscolhaDoc, ";")
            Dim lPosDoc As Short = 0
            Dim Ndocs() As String

            For i As Short = 0 To UBound(sListaDocs)
                Ndocs = Split(sListaDocs(i), ",")
                lPosDoc = lPosDoc + 1
                ReDim Preserve sDocs(lPosDoc)
                ReDim Preserve sSeries(lPosDoc)
                sDocs(lPosDoc) = Ndocs(0)
                sSeries(lPosDoc) = Ndocs(1)
            Next

            'Carrega os docs
            cb_Doc.Items.Clear()
            For i As Short = 1 To UBound(sDocs)
                cb_Doc.Items.Add(sDocs(i))
            Next
            cb_Doc.SelectedIndex = 0

        Else
            MsgBox("Parâmetros mal configurados!", MsgBoxStyle.Information, "Importar Doc 100c")
        End If
    End Sub

    ''' <summary>
    ''' Edition E reads two comma pairs: Armazem as origin and destination warehouse, and Documentos
    ''' as one document and its series. They are stored in the _E fields that Bt_Folder_Click
    ''' checks.
    ''' </summary>
    Public Sub LerParametros_VE()
        ' These local arrays hide the form's sArmazem and sDocs, so the split results only reach
        ' the _E fields below.
        Dim sArmazem() As String
        Dim sDocs() As String
        ReDim sDocs(0)
        ReDim sSeries(0)

        Dim FichIni As New Geral.ini
        'Abrir o ficheiro ISI
        Dim Fich As String = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile) & "\Lorveno\" & sFicheiroisi & ".isi"

        'Daqui ->
        FichIni.FicheiroIni = Fich
        Dim sArm As String = FichIni.Ler("Diversos", "Armazem", False)
        sArmazem = Split(sArm, ",")
        sSetor_E = FichIni.Ler("Diversos", "Setor", False)

        Dim sEscolhaDoc As String = FichIni.Ler("Diversos", "Documentos", False)
        'Até Aqui -< são os parametros


        sDocs = Split(sEscolhaDoc, ",")

        ' Index 1 is read without a check, so each of the two values must contain a comma.
        sArm_Or_E = sArmazem(0)
        sArm_Ds_E = sArmazem(1)
        sDoc_E = sDocs(0)
        sSerie_E = sDocs(1)

    End Sub

    ''' <summary>
    ''' Fills cb_BD from the keys BD01 to BD20 of the [BD] section, skipping blank ones.
    ''' </summary>
    Public Sub CarregarBD()
        Dim aBD() As String 'Array das bases de dados
        Dim i As Short
        Dim sBD As String = ""
        Dim sBasesDados As String
        Dim Fich As String = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile) & "\Lorveno\" & sFicheiroisi & ".isi"
        Dim FichIni As New Geral.ini
        FichIni.FicheiroIni = Fich
        sBasesDados = ""
        For i = 1 To 20
            ' Pads the counter to two digits: i = 3 gives "BD03", i = 12 gives "BD12".
            sBD = "BD" & Microsoft.VisualBasic.Right("00" & i, 2)
            Dim sTempBD As String = FichIni.Ler("BD", sBD, False)
            If sTempBD > "" Then
                sBasesDados = sBasesDados & sTempBD & ","
            End If
        Next
        ' Each name is followed by a comma, so the split ends with an empty element and the loop
        ' stops one short of UBound. With no names, UBound is 0 and nothing is added.
        aBD = Split(sBasesDados, ",")
        For i = 0 To UBound(aBD) - 1
            cb_BD.Items.Add(aBD(i))
        Next
    End Sub

#End Region 'Fim Leitura de parametros & impressoras

#Region "Gestão do Ficheiros de Excel"

    ''' <summary>
    ''' Checks the edition's required parameters before a file can be chosen. C and D need sArtDef
    ''' to be set and to exist as an item in the database; E needs all five _E values.
    ''' </summary>
    Private Sub Bt_Folder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_Folder.Click
        'Validações
        If sVersaoAPP = "C" Then
            If sArtDef = "" Then
                'Avisar que o Artigo Defeito não está parametrizado!
                MsgBox("O Artigo Defeito não está parametrizado!", MsgBoxStyle.Information, "Importar Doc 100c")
                Exit Sub
            Else
                'Validar se o artigo defeito existe na BD
                Dim dtArt As DataTable = oDados.LerArtigo(sArtDef)
                If dtArt.Rows.Count = 0 Then
                    MsgBox("O Artigo Defeito não está criado!", MsgBoxStyle.Information, "Importar Doc 100c")
                    Exit Sub
                End If
            End If
        ElseIf sVersaoAPP = "D" Then
            If sArtDef = "" Then
                'Avisar que o Descritor não está parametrizado!
                MsgBox("O Descritor não está parametrizado!", MsgBoxStyle.Information, "Importar Doc 100c")
                Exit Sub
            Else
                'Validar se o descritor existe na BD
                Dim dtArt As DataTable = oDados.LerArtigo(sArtDef)
                If dtArt.Rows.Count = 0 Then
                    MsgBox("O Descritor não está criado!", MsgBoxStyle.Information, "Importar Doc 100c")
                    Exit Sub
                End If
            End If

        ElseIf sVersaoAPP = "E" Then
            If sArm_Ds_E = "" Or sArm_Or_E = "" Or sSetor_E = "" Or sDoc_E = "" Or sSerie_E = "" Then
                'Avisar que o texto está mal
                MsgBox("Parâmetros errados!", MsgBoxStyle.Information, "Importar Doc 100c")
                Exit Sub
            End If

        End If

        EscolheFolder()
    End Sub

    ''' <summary>
    ''' Loads the chosen file into dtExcel (CSV with a header row for edition D, the first worksheet
    ''' otherwise) and shows it in the grid when it has rows.
    ''' </summary>
    Public Sub EscolheFolder()
        Dim sFich As String = OpenFile_Excel()

        Try
            ' A cancelled dialog returns Nothing, which compares equal to "", so the current file
            ' and grid stay as they were.
            If sFich <> "" Then
                Tb_Folder.Text = sFich

                If sVersaoAPP = "D" Then
                    dtExcel = CSVParaDataTable(Tb_Folder.Text, True) 'Formatar Excel
                Else
                    AbrirExcel(sFich) 'Formatar Excel
                End If

                If dtExcel.Rows.Count > 0 Then
                    CarregaGrelha()
                Else
                    MsgBox("Ficheiro sem conteúdo!", MsgBoxStyle.Critical, "Importar Doc 100c")
                End If

            End If
        Catch ex As Exception
            'TRATAR AS EXCEPCÕES AQUI
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Importar Doc 100c")
            ' Any error while reading or loading clears the path and returns focus to the browse
            ' button.
            Tb_Folder.Text = ""
            Bt_Folder.Select()

        End Try

    End Sub

    ''' <summary>
    ''' Shared by importing and exporting; returns the chosen path, or Nothing when the dialog is
    ''' cancelled.
    ''' </summary>
    Public Function OpenFile_Excel() As String
        'Chamar a caixa de dialogo para tratar de dizer qual é o ficheiro a tratar
        Dim FicheiroImportar As New OpenFileDialog
        With FicheiroImportar
            .AddExtension = True
            ' "*.xls*" matches .xls, .xlsx and other extensions starting with .xls.
            .Filter = "Excel |*.xls*"

            'DIFERENTE PARA A VERSAO D (POIS É EM CSV)
            If sVersaoAPP = "D" Then
                .Filter = "CSV |*.csv"
            End If

            .Multiselect = False
            .Title = "Selecione um Ficheiro"
            .CheckFileExists = False
            .CheckPathExists = True
            .FileName = ""
        End With
        If FicheiroImportar.ShowDialog() = DialogResult.OK Then
            Return FicheiroImportar.FileName
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Reads the whole used range of the first worksheet into dtExcel, using its first row as
    ''' column names.
    ''' </summary>
    Public Sub AbrirExcel(ByVal sFile As String)
        'Abrir EXCEL
        Dim excelEngine As New ExcelEngine
        Try
            Dim application As IApplication = excelEngine.Excel
            Dim workbooks As IWorkbook = application.Workbooks.Open(sFile)
            Dim worksheet As IWorksheet = workbooks.Worksheets(0)

            dtExcel = worksheet.ExportDataTable(worksheet.UsedRange, ExcelExportDataTableOptions.ColumnNames)

            workbooks.Close()
        Finally
            ' The engine is always disposed, even on error; turning off ThrowNotSavedOnDestroy
            ' stops disposal from raising an error for the workbook, which is opened only for
            ' reading.
            excelEngine.ThrowNotSavedOnDestroy = False
            excelEngine.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Reads a ";" separated file (fields may be quoted) into a table of text columns. With
    ''' bCabecalho the first line names the columns; a blank or repeated name becomes ColunaN.
    ''' </summary>
    Public Function CSVParaDataTable(ByVal sFicheiro As String, ByVal bCabecalho As Boolean) As DataTable
        Dim dt As New DataTable
        Dim aCampos() As String

        ' Reads the file as UTF-8; quoted fields may contain the ";" separator.
        Using oLeitor As New Microsoft.VisualBasic.FileIO.TextFieldParser(sFicheiro, System.Text.Encoding.UTF8)
            oLeitor.TextFieldType = FileIO.FieldType.Delimited
            oLeitor.SetDelimiters(";")
            oLeitor.HasFieldsEnclosedInQuotes = True

            While Not oLeitor.EndOfData
                aCampos = oLeitor.ReadFields()

                ' Columns are added as the widest line needs them.
                For i As Integer = dt.Columns.Count To UBound(aCampos)
                    Dim sNome As String = "Coluna" & i
                    ' dt.Rows.Count is 0 only before any data line, so names come from the header
                    ' line alone. A blank or already used header cell keeps its ColunaN name, for
                    ' example two "Ref" cells give Ref and Coluna1.
                    If bCabecalho And dt.Rows.Count = 0 Then
                        If Trim(aCampos(i)) > "" And Not dt.Columns.Contains(Trim(aCampos(i))) Then sNome = Trim(aCampos(i))
                    End If
                    dt.Columns.Add(sNome, System.Type.GetType("System.String"))
                Next

                ' The flag is cleared after the first line, so that line names the columns and is
                ' never added as data.
                If bCabecalho Then
                    bCabecalho = False
                Else
                    dt.Rows.Add(aCampos)
                End If
            End While
        End Using

        Return dt
    End Function

    ''' <summary>
    ''' Builds the edition's table from dtExcel, binds and formats the grid, and then decides
    ''' whether confirmation is allowed. It reads myExcel and bTudoOk once the edition's four steps
    ''' have run.
    ''' </summary>
    Public Sub CarregaGrelha()
        'Atualizo a grelha com os dados do ficheiro importado
        Grid.Visible = True
        Bt_Excel.Visible = True
        Dim sVersao As String = sVersaoAPP

        ' CODIGO EXCEL/SQL TEXTO PARA IMPORTAR DOCUMENTOS
        Select Case sVersao
            Case "A"
                CriaExcel_VA()
                PreencheExcel_VA()
                ActGrelha(bPodeAdicionar:=False, bPodeEditar:=False, bPodeApagar:=False)
                ActGrelhaCampos_VA()

            Case "B"
                CriaExcel_VB()
                PreencheExcel_VB()
                ActGrelha(bPodeAdicionar:=False, bPodeEditar:=False, bPodeApagar:=False)
                ActGrelhaCampos_VB()

            Case "C"
                CriaExcel_VC()
                PreencheExcel_VC()
                ActGrelha(bPodeAdicionar:=False, bPodeEditar:=False, bPodeApagar:=False)
                ActGrelhaCampos_VC()

            Case "D"
                CriaExcel_VD()
                PreencheExcel_VD()
                ActGrelha(bPodeAdicionar:=False, bPodeEditar:=False, bPodeApagar:=False)
                ActGrelhaCampos_VD()

            Case "E"
                CriaExcel_VE()
                PreencheExcel_VE()
                ActGrelha(bPodeAdicionar:=False, bPodeEditar:=False, bPodeApagar:=False)
                ActGrelhaCampos_VE()

        End Select

        If myExcel.Rows.Count > 0 Then
            ' With anomalies, only edition B still enables BtConf; every other edition keeps
            ' confirmation off until a clean file is loaded.
            If bTudoOk = False Then
                MsgBox("Existem anomalias na importação!", MsgBoxStyle.Critical, "Importar Doc 100c")
                If sVersaoAPP = "A" Or sVersaoAPP = "C" Or sVersaoAPP = "D" Or sVersaoAPP = "E" Then
                    BtConf.Enabled = False
                Else
                    BtConf.Enabled = True
                End If
            Else

                Grid.Visible = True
                BtConf.Enabled = True

            End If

        Else
            ' BtConf is left as Limpar set it when the table has no rows.
            MsgBox("Não existem linhas a importar!", MsgBoxStyle.Critical, "Importar Doc 100c")
        End If
    End Sub


#End Region 'Fim dos ficheiros de excel

#Region "Gestão da Grelha"

    ''' <summary>
    ''' Applies the grid's look and permissions; callers pass named arguments, so the parameter
    ''' order does not matter. Disabling counters lightens the engine for read-only display, and
    ''' selection is limited to one record at a time.
    ''' </summary>
    Public Sub ActGrelha(ByVal bPodeAdicionar As Boolean, ByVal bPodeApagar As Boolean, ByVal bPodeEditar As Boolean)

        With Grid
            .GridVisualStyles = Syncfusion.Windows.Forms.GridVisualStyles.Office2007Blue
            .EnableAutoSize = True
            .Table.DefaultRecordRowHeight = 20
            .Table.DefaultColumnHeaderRowHeight = 20
            .AllowedOptimizations = Syncfusion.Grouping.EngineOptimizations.DisableCounters
            .TableOptions.ListBoxSelectionMode = SelectionMode.One
            .TableOptions.ListBoxSelectionColorOptions = Syncfusion.Windows.Forms.Grid.Grouping.GridListBoxSelectionColorOptions.ApplySelectionColor
            .TableDescriptor.AllowEdit = bPodeEditar
            .TableDescriptor.AllowNew = bPodeAdicionar
            .TableDescriptor.AllowRemove = bPodeApagar
            .TopLevelGroupOptions.ShowCaption = False
            .BorderStyle = BorderStyle.None
        End With

    End Sub

#End Region 'Fim gestão da grelha


End Class 'FIM...
