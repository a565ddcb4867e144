' Windows form that replaces stock items: for each queued pair of old and new codes it checks the
' old code, copies the item and its related tables to the new code, and moves the stock out of the
' old code and into the new one through two API-built stock documents. Finally it updates the old
' code. On load it works out the .isi settings file from the command line or the public folder. It
' then connects to SQL Server, starts the mApiXGCO API and fills the sector, document type and
' series boxes from that file. Bt_Artigos_Click drives a run: Processamento checks each queued
' row, then for each row calls LerArmazens, DuplicarArtigo, DuplicarTabelas, GravaDocumentos, the
' Martela and Atualiza methods, and FinaisArtigoAntigo, in that order. Stock per warehouse, lot or
' serial number travels between these steps in parallel arrays filled from index 1, and most
' database work goes through the oImportar field.
Imports Geral
Imports System.Data.SqlClient
Imports System.IO

Imports brileVex
Imports evbeVia


Public Class FrmProcessar

    ''' <summary>
    ''' Data-access object shared by the load, the checks in Processamento and every copy and update
    ''' step; the Validating handlers create their own Cl_Dados_Geral instead.
    ''' </summary>
    Dim oImportar As New Cl_Dados_Geral

    ''' <summary>
    ''' Name of the settings file: a fixed base name without extension when there is no command
    ''' line, otherwise the text after the last backslash of the command line, extension included.
    ''' </summary>
    Dim sFicheiroisi As String
    ''' <summary>
    ''' Full path of the settings file, set at the end of LigaBD; the load reads the document boxes
    ''' from it and GravaDados_isi writes them back to it.
    ''' </summary>
    Dim sPercurso As String
    ''' <summary>
    ''' Code passed to AtualizaCLART for the old item in FinaisArtigoAntigo, used only when Cb_PTID
    ''' is ticked and this value is not empty.
    ''' </summary>
    Dim sPTID As String

    Dim myQueroSair As Boolean = False
    ''' <summary>
    ''' Gate for the Validating handlers. KeyDown sets it for any key except Escape, and a pick from
    ''' a list sets or clears it. Each Validating handler clears it after running, so a check runs
    ''' at most once for each such event.
    ''' </summary>
    Dim bValidar As Boolean = False
    ''' <summary>
    ''' Flags from the Diversos section; DuplicarTabelas copies the matching U_ARTIGOS, U_ARTIGOS2
    ''' or U_ARTIGOS3 table only when its flag is exactly "S".
    ''' </summary>
    Dim U_Art As String
    Dim U_Art_2 As String
    Dim U_Art_3 As String
    ''' <summary>
    ''' When exactly "S", Processamento checks pending internal documents and may update them
    ''' through AtualizaPendentesInternos; any other value skips both.
    ''' </summary>
    Dim U_Ein As String

    Dim sCmdLineStr As String
    ''' <summary>
    ''' Folder part of the command line, trailing backslash included, so sPercursoAlt &amp;
    ''' sFicheiroisi rebuilds the full path given.
    ''' </summary>
    Dim sPercursoAlt As String
    Private Const SageConf_Bisiness_win As String = "Business.win"
    Private Const SageConf_100c_win As String = "100c.win"
    ''' <summary>
    ''' Holds the DocumentoComercial of the latest CriaDOC call; each call replaces it with a new
    ''' one bound to mApiXGCO.
    ''' </summary>
    Private mDocCom As DocumentoComercial = Nothing


    ''' <summary>
    ''' Startup order matters. LigaBD connects and starts the API, or ends the program, and it sets
    ''' sPercurso. Only after that are the table check, the company label and the document settings
    ''' read.
    ''' </summary>
    Private Sub FrmProcessar_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim dt As DataTable
        Dim sSetor As String

        ' Command returns the command-line arguments as one string; when present it is taken as
        ' the full path of the settings file.
        sCmdLineStr = Command()

        If sCmdLineStr <> "" Then

            Dim index As Int16
            Dim cmdlen As Int16
            Dim oChar As String

            cmdlen = Len(sCmdLineStr)

            ' Scanning from the end splits at the last backslash: for X:\Cfg\Loja.isi,
            ' sPercursoAlt becomes X:\Cfg\ and sFicheiroisi becomes Loja.isi. Text with no
            ' backslash leaves both unset.
            For index = cmdlen To 1 Step -1
                oChar = Mid(sCmdLineStr, index, 1)
                If oChar = "\" Then
                    sPercursoAlt = Mid(sCmdLineStr, 1, index)
                    sFicheiroisi = Mid(sCmdLineStr, index + 1)
                    Exit For
                End If
            Next


        Else
            ' Default base name; LigaBD adds the .isi extension and places it in the LORVENO
            ' folder under the PUBLIC folder.
            sFicheiroisi = "isiSubstituirArtigos"

        End If


        Call LigaBD()
        Call CriaTabelas()


        ' Centers the form in the screen's working area with integer division: a 1040-pixel-high
        ' area and a 400-pixel-high form give Top = 520 - 200 = 320.
        Top = (My.Computer.Screen.WorkingArea.Height \ 2) - (Me.Height \ 2)
        Left = (My.Computer.Screen.WorkingArea.Width \ 2) - (Me.Width \ 2)

        Call Limpar()

        Lb_Versao.Text = "Versão: " & My.Application.Info.Version.ToString

        ' Only the first company row is shown; no row leaves the label blank.
        dt = oImportar.LerEmpresa

        If dt.Rows.Count > 0 Then
            Lb_Empresa.Text = dt.Rows(0)("Sigla")

        Else
            Lb_Empresa.Text = ""

        End If

        Dim Ler_ini As New Geral.ini
        ' sPercurso was set inside LigaBD, so this reads the same file the connection settings
        ' came from.
        Ler_ini.FicheiroIni = sPercurso

        ' These flags are later compared with "S"; any other value disables the related copy or
        ' check.
        U_Art = Ler_ini.Ler("Diversos", "U_Artigos", False)
        U_Art_2 = Ler_ini.Ler("Diversos", "U_Artigos2", False)
        U_Art_3 = Ler_ini.Ler("Diversos", "U_Artigos3", False)
        U_Ein = Ler_ini.Ler("Diversos", "U_Ein_Pst", False)

        sPTID = Ler_ini.Ler("Diversos", "PTID", False)

        ' The six document settings saved by the last run that went ahead (see GravaDados_isi)
        ' prefill the sector, type and series boxes; they are not validated at load.
        sSetor = Ler_ini.Ler("Docs", "Setor_Ent", False)
        Tb_Set_Ent.Text = sSetor

        sSetor = Ler_ini.Ler("Docs", "Doc_Ent", False)
        Tb_Doc_Ent.Text = sSetor

        sSetor = Ler_ini.Ler("Docs", "Serie_Ent", False)
        Tb_Ser_Ent.Text = sSetor

        sSetor = Ler_ini.Ler("Docs", "Setor_Sai", False)
        Tb_Set_Sai.Text = sSetor

        sSetor = Ler_ini.Ler("Docs", "Doc_Sai", False)
        Tb_Doc_Sai.Text = sSetor

        sSetor = Ler_ini.Ler("Docs", "Serie_Sai", False)
        Tb_Ser_Sai.Text = sSetor


    End Sub

    ''' <summary>
    ''' Resets the run options. The prefix defaults to B_, which FinaisArtigoAntigo puts in front of
    ''' the old item's supplier and customer references.
    ''' </summary>
    Public Sub Limpar()

        Tb_Pref.Text = "B_"
        Tb_Processo.Text = ""
        Tb_Like.Text = ""
        Cb_EIN.Checked = False
        Cb_GEF.Checked = False
        Cb_PTID.Checked = False
        Cb_DIN.Checked = False


    End Sub


    ''' <summary>
    ''' Builds the settings path and makes sure the file holds SQL settings, asking for them through
    ''' Ligacaodados_Criar when the file is missing or incomplete. It then fills mySession from
    ''' LigacaoBaseDados, makes sure the ERP settings are present and starts the API. A False from
    ''' Ligacaodados_Criar or a failed API start ends the process with End. A False from
    ''' LigacaoBaseDados only leaves mySession without connection values.
    ''' </summary>
    Public Sub LigaBD()

        Dim sPercurso1 As String = String.Empty
        Dim sServer As String = String.Empty
        Dim sUser As String = String.Empty
        Dim sPass As String = String.Empty
        Dim sBasedados As String = String.Empty


        ' Lets the form see key presses before its controls, which FrmProcessar_KeyDown needs to
        ' turn Enter and Escape into focus moves.
        KeyPreview = True

        Dim oBase As New Geral.Base

        If sCmdLineStr = "" Then

            ' Creates the folder before the file path inside it is built and used.
            oBase.Directoria_Criar(Environment.GetEnvironmentVariable("PUBLIC") & "\" & "LORVENO")
            oBase = Nothing

            sPercurso1 = Environment.GetEnvironmentVariable("PUBLIC") & "\" & "LORVENO" & "\" & sFicheiroisi & ".isi"


        Else
            ' Command-line case: the path is exactly what was given, with no extension added.
            sPercurso1 = sPercursoAlt & sFicheiroisi

        End If

        mySession = New cl_sessao
        mySession.FicheiroIni = sPercurso1

        Dim sConnectionString As String = String.Empty


        Dim Ler As New Geral.ini
        Ler.FicheiroIni = sPercurso1

        Dim so As Geral.Base

        ' A missing file opens the SQL setup before any connection is tried.
        If Not System.IO.File.Exists(mySession.FicheiroIni.ToString) Then

            so = New Geral.Base

            If so.Ligacaodados_Criar(mySession.FicheiroIni.ToString) = False Then
                so = Nothing

                End
            End If
        Else

            ' The file counts as incomplete when any of server, user, password or company is
            ' empty, which also opens the SQL setup.
            If Ler.Ler("SQL", "Servidor", False) = "" Or Ler.Ler("Sql", "Username", False) = "" Or Ler.Ler("Sql", "Password", False) = "" Or Ler.Ler("Sql", "Empresa", False) = "" Then

                so = New Geral.Base

                If so.Ligacaodados_Criar(mySession.FicheiroIni.ToString) = False Then
                    so = Nothing

                    End
                End If

            End If

        End If

        so = New Geral.Base

        ' LigacaoBaseDados fills the five variables by reference from the settings file; only on
        ' True are they copied into mySession.
        If so.LigacaoBaseDados(sConnectionString, sServer, sUser, sPass, sBasedados, mySession.FicheiroIni.ToString) = True Then

            With mySession
                .ConnectionString = sConnectionString
                .Servidor = sServer.ToString
                .SqlUser = sUser.ToString
                .SqlPassword = sPass.ToString
                .NomeBaseDados = sBasedados

                ' FicheiroIni is rebuilt the same way as sPercurso1 above, so it keeps the same
                ' path.
                If sCmdLineStr = "" Then
                    .FicheiroIni = Environment.GetEnvironmentVariable("PUBLIC") & "\" & "LORVENO" & "\" & sFicheiroisi & ".isi"
                Else
                    .FicheiroIni = sPercursoAlt & sFicheiroisi
                End If

            End With

        End If

        so = Nothing

        Dim oSistema As New Geral.Sistema
        oSistema = Nothing
        so = Nothing

        ' From here on sPercurso is the settings path used by the load and by GravaDados_isi.
        sPercurso = sPercurso1


        Dim oLerconfig As New Geral.cl_Sage100c
        With oLerconfig
            .FicheiroIni = mySession.FicheiroIni
            .Ler()

            ' Any empty value among the ERP path, password, log path, company and user opens the
            ' Sage100C settings dialog modally. ApiInicializar then reads the settings again, so
            ' values entered there are used.
            If .PercursoSage = "" Or .Password = "" Or .PercursoLog = "" Or .Empresa = "" Or .User = "" Then


                Dim ao As New Geral.Sage100C
                With ao
                    .FicheiroIni = mySession.FicheiroIni
                    .ShowDialog()
                End With
                ao = Nothing

            Else

            End If
        End With

        oLerconfig = Nothing

        Dim resul As evbeVia.Result
        ' A result other than Sucesso shows the API message and ends the program, since every
        ' document created later depends on mApiXGCO.
        resul = ApiInicializar()


        'Tratamento de erros BASE
        If resul.Tipo = evbeVia.Result.EnumResultType.Sucesso Then
        Else

            Dim msgerro As String = String.Empty

            msgerro = resul.Mensagem.ToString

            MsgBox(msgerro, MsgBoxStyle.Critical, "Substituir Artigos")
            End

        End If


        oSistema = Nothing
        so = Nothing

    End Sub

    ''' <summary>
    ''' Reads the five ERP settings fresh from the .isi file and creates mApiXGCO on first use only,
    ''' setting its version once at that point. It returns the result of Inicializar as it is.
    ''' </summary>
    Private Function ApiInicializar() As evbeVia.Result

        Dim sSage100cPath As String
        Dim sSage100cPathLog As String
        Dim sSage100cEntidade As String
        Dim sSage100cUser As String
        Dim sSage100cPass As String


        Dim oLerconfig As New Geral.cl_Sage100c
        With oLerconfig
            .FicheiroIni = mySession.FicheiroIni
            .Ler()

            sSage100cPath = .PercursoSage
            sSage100cPathLog = .PercursoLog
            sSage100cEntidade = .Empresa
            sSage100cUser = .User
            sSage100cPass = .Password
        End With
        oLerconfig = Nothing

        If IsNothing(mApiXGCO) Then
            mApiXGCO = New BaseXGCOApi()

            'Definir qual a versão do Gestão Empresarial em uso.
            'Ver documentação sobre as diferentes versões existentes: BaseXGCOApi.VersoesGestaoEmpresarial
            'Numa aplicação que use sempre a mesma versão só necessita definir a versão em uso uma vez (ex: aquando da inicialização). 
            'Aplicações que possam usar diferentes versões necessitam de definir a versão sempre que invoquem o XGCO.NET

            mApiXGCO.VersaoGestaoEmpresarial = BaseXGCOApi.VersoesGestaoEmpresarial.vg130c
        End If


        ' User and password are passed twice, filling both pairs of credentials the call takes.
        Return mApiXGCO.Inicializar(sSage100cPath, sSage100cPathLog, sSage100cEntidade, sSage100cUser, sSage100cPass, sSage100cUser, sSage100cPass)

    End Function


    ''' <summary>
    ''' Terminates mApiXGCO and always reports Sucesso; the returned result does not reflect what
    ''' Terminar did.
    ''' </summary>
    Private Function ApiFinalizar() As evbeVia.Result

        Dim isiResult As New evbeVia.Result(evbeVia.Result.EnumResultType.Sucesso, "")

        '(Opcional) fecha aplicacao do Gestão Empresarial


        mApiXGCO.Terminar()


        Return isiResult

    End Function

#Region "Funções Diversas"

    ''' <summary>
    ''' Blank or whitespace-only paths give False without touching the disk; otherwise
    ''' FileInfo.Exists answers.
    ''' </summary>
    Private Function FileExists(ByVal FileFullPath As String) As Boolean
        If Trim(FileFullPath) = "" Then Return False
        Dim file As New FileInfo(FileFullPath)
        Return file.Exists
    End Function


#End Region

    ''' <summary>
    ''' With KeyPreview on, every key on the form passes here first.
    ''' </summary>
    Private Sub FrmProcessar_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown

        ' Any key counts as a request to validate the field being left.
        bValidar = True

        If e.KeyData = Keys.Enter Then
            e.SuppressKeyPress = True

            ' Enter is swallowed and replaced by Tab, moving to the next field; with bValidar set,
            ' the field being left runs its Validating check.
            Call SendKeys.Send("{TAB}")
            bValidar = True

        End If

        If e.KeyData = Keys.Escape Then

            e.SuppressKeyPress = True

            ' Escape moves back with Shift+Tab and clears bValidar, so leaving a field backwards
            ' skips its check.
            Call SendKeys.Send("+{TAB}")
            bValidar = False

        End If

    End Sub

    ''' <summary>
    ''' Closes the form; the Closing handler then shuts the API down.
    ''' </summary>
    Private Sub Bt_sair_Click(sender As Object, e As EventArgs) Handles Bt_sair.Click

        myQueroSair = True
        Me.Close()

    End Sub

    Private Sub Bt_Cancelar_Click(sender As Object, e As EventArgs) Handles Bt_Cancelar.Click

        ' Limpar resets the filter, prefix, process and the four tick boxes; sector, type and series
        ' keep their values.
        Call Limpar()

        Tb_Set_Sai.Select()

    End Sub

    ''' <summary>
    ''' Closing is never cancelled, and ApiFinalizar runs on every close, including the window's own
    ''' close button.
    ''' </summary>
    Private Sub FrmProcessar_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        myQueroSair = True
        e.Cancel = False

        ApiFinalizar()


    End Sub

    ''' <summary>
    ''' Offers the sector list. A pick fills the box, selects it and sends Tab, so its Validating
    ''' check runs with bValidar set. An empty pick keeps focus in the box with checking off.
    ''' </summary>
    Private Sub Bt_Set_Sai_Click(sender As Object, e As EventArgs) Handles Bt_Set_Sai.Click
        Dim Lista As New cl_Listas
        Dim sSet As String

        sSet = Lista.Setores

        ' String comparison: any non-empty pick is greater than the empty string, and Nothing
        ' compares as empty in VB.
        If sSet > "" Then
            Tb_Set_Sai.Text = sSet.ToString
            Tb_Set_Sai.Select()
            Call SendKeys.Send("{TAB}")
            bValidar = True
        Else
            Tb_Set_Sai.Select()
            bValidar = False
        End If

        Lista = Nothing

    End Sub

    ''' <summary>
    ''' Ctrl+L in the box opens the same list as the button.
    ''' </summary>
    Private Sub Tb_Set_Sai_KeyUp(sender As Object, e As KeyEventArgs) Handles Tb_Set_Sai.KeyUp

        Dim sValor As Keys = e.KeyCode

        Select Case sValor
            Case Keys.L
                If e.Control Then
                    Call Bt_Set_Sai_Click(sender, e)
                End If

        End Select

    End Sub

    ''' <summary>
    ''' Checks through LerSetor that the typed sector exists. An unknown sector shows an error,
    ''' empties the box and cancels the focus change. Blank text passes here and is caught by
    ''' Bt_Artigos_Click.
    ''' </summary>
    Private Sub Tb_Set_Sai_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Tb_Set_Sai.Validating

        If bValidar Then
            If Trim(Tb_Set_Sai.Text) > "" Then

                Dim objdados As New Cl_Dados_Geral
                Dim myDtSetor As DataTable = objdados.LerSetor(Tb_Set_Sai.Text)
                If myDtSetor.Rows.Count > 0 Then
                    e.Cancel = False
                Else
                    MsgBox("Setor indicado não existe!", MsgBoxStyle.Critical, "Substituir Artigos")
                    Tb_Set_Sai.Text = ""
                    e.Cancel = True
                End If

            End If

        End If

        ' Cleared on every path, so the next check needs a new key press or list pick.
        bValidar = False

    End Sub

    ''' <summary>
    ''' Same flow as Bt_Set_Sai_Click, for the entry sector box.
    ''' </summary>
    Private Sub Bt_Set_Ent_Click(sender As Object, e As EventArgs) Handles Bt_Set_Ent.Click
        Dim Lista As New cl_Listas
        Dim sSet As String

        sSet = Lista.Setores

        If sSet > "" Then
            Tb_Set_Ent.Text = sSet.ToString
            Tb_Set_Ent.Select()
            Call SendKeys.Send("{TAB}")
            bValidar = True
        Else
            Tb_Set_Ent.Select()
            bValidar = False
        End If

        Lista = Nothing

    End Sub

    Private Sub Tb_Set_Ent_KeyUp(sender As Object, e As KeyEventArgs) Handles Tb_Set_Ent.KeyUp
        Dim sValor As Keys = e.KeyCode

        Select Case sValor
            Case Keys.L
                If e.Control Then
                    Call Bt_Set_Ent_Click(sender, e)
                End If

        End Select

    End Sub

    ''' <summary>
    ''' Same check as Tb_Set_Sai_Validating, for the entry sector box.
    ''' </summary>
    Private Sub Tb_Set_Ent_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Tb_Set_Ent.Validating

        If bValidar Then
            If Trim(Tb_Set_Ent.Text) > "" Then

                Dim objdados As New Cl_Dados_Geral
                Dim myDtSetor As DataTable = objdados.LerSetor(Tb_Set_Ent.Text)
                If myDtSetor.Rows.Count > 0 Then
                    e.Cancel = False
                Else
                    MsgBox("Setor indicado não existe!", MsgBoxStyle.Critical, "Substituir Artigos")
                    Tb_Set_Ent.Text = ""
                    e.Cancel = True
                End If

            End If

        End If

        bValidar = False

    End Sub

    ''' <summary>
    ''' Lists document types with argument 2 for the exit document; the entry button passes 1
    ''' instead.
    ''' </summary>
    Private Sub Bt_Doc_Sai_Click(sender As Object, e As EventArgs) Handles Bt_Doc_Sai.Click
        Dim Lista As New cl_Listas
        Dim sSet As String

        sSet = Lista.TiposDocumento(2)

        If sSet > "" Then
            Tb_Doc_Sai.Text = sSet.ToString
            Tb_Doc_Sai.Select()
            Call SendKeys.Send("{TAB}")
            bValidar = True
        Else
            Tb_Doc_Sai.Select()
            bValidar = False
        End If

        Lista = Nothing

    End Sub


    Private Sub Tb_Doc_Sai_KeyUp(sender As Object, e As KeyEventArgs) Handles Tb_Doc_Sai.KeyUp

        Dim sValor As Keys = e.KeyCode

        Select Case sValor
            Case Keys.L
                If e.Control Then
                    Call Bt_Doc_Sai_Click(sender, e)
                End If

        End Select

    End Sub

    ''' <summary>
    ''' Validates the exit document type through LerTpDocSai. The message covers both an unknown
    ''' type and one that lookup does not return.
    ''' </summary>
    Private Sub Tb_Doc_Sai_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Tb_Doc_Sai.Validating

        If bValidar Then
            If Trim(Tb_Doc_Sai.Text) > "" Then

                Dim objdados As New Cl_Dados_Geral
                Dim Dt As DataTable = objdados.LerTpDocSai(Tb_Doc_Sai.Text)
                If Dt.Rows.Count > 0 Then
                    e.Cancel = False
                Else
                    MsgBox("Tipo de Documento indicado não existe ou não é permitido!", MsgBoxStyle.Critical, "Substituir Artigos")
                    Tb_Doc_Sai.Text = ""
                    e.Cancel = True
                End If

            End If

        End If

        bValidar = False

    End Sub

    ''' <summary>
    ''' Entry document type list with argument 1; otherwise as Bt_Doc_Sai_Click.
    ''' </summary>
    Private Sub Bt_Doc_Ent_Click(sender As Object, e As EventArgs) Handles Bt_Doc_Ent.Click
        Dim Lista As New cl_Listas
        Dim sSet As String

        sSet = Lista.TiposDocumento(1)

        If sSet > "" Then
            Tb_Doc_Ent.Text = sSet.ToString
            Tb_Doc_Ent.Select()
            Call SendKeys.Send("{TAB}")
            bValidar = True
        Else
            Tb_Doc_Ent.Select()
            bValidar = False
        End If

        Lista = Nothing

    End Sub

    Private Sub Tb_Doc_Ent_KeyUp(sender As Object, e As KeyEventArgs) Handles Tb_Doc_Ent.KeyUp
        Dim sValor As Keys = e.KeyCode

        Select Case sValor
            Case Keys.L
                If e.Control Then
                    Call Bt_Doc_Ent_Click(sender, e)
                End If

        End Select

    End Sub

    ''' <summary>
    ''' Like Tb_Doc_Sai_Validating, but looks the type up with LerTpDocEnt.
    ''' </summary>
    Private Sub Tb_Doc_Ent_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Tb_Doc_Ent.Validating

        If bValidar Then
            If Trim(Tb_Doc_Ent.Text) > "" Then

                Dim objdados As New Cl_Dados_Geral
                Dim Dt As DataTable = objdados.LerTpDocEnt(Tb_Doc_Ent.Text)
                If Dt.Rows.Count > 0 Then
                    e.Cancel = False
                Else
                    MsgBox("Tipo de Documento indicado não existe ou não é permitido!", MsgBoxStyle.Critical, "Substituir Artigos")
                    Tb_Doc_Ent.Text = ""
                    e.Cancel = True
                End If

            End If

        End If

        bValidar = False

    End Sub

    ''' <summary>
    ''' The series list depends on the exit document type box, so the type should be chosen first;
    ''' the box text is passed as it is.
    ''' </summary>
    Private Sub Bt_Ser_Sai_Click(sender As Object, e As EventArgs) Handles Bt_Ser_Sai.Click
        Dim Lista As New cl_Listas
        Dim sSet As String

        sSet = Lista.Series(Tb_Doc_Sai.Text)

        If sSet > "" Then
            Tb_Ser_Sai.Text = sSet.ToString
            Tb_Ser_Sai.Select()
            Call SendKeys.Send("{TAB}")
            bValidar = True
        Else
            Tb_Ser_Sai.Select()
            bValidar = False
        End If

        Lista = Nothing

    End Sub
    Private Sub Tb_Ser_Sai_KeyUp(sender As Object, e As KeyEventArgs) Handles Tb_Ser_Sai.KeyUp
        Dim sValor As Keys = e.KeyCode

        Select Case sValor
            Case Keys.L
                If e.Control Then
                    Call Bt_Ser_Sai_Click(sender, e)
                End If

        End Select

    End Sub

    ''' <summary>
    ''' The series is checked together with the exit document type box. Changing the type later does
    ''' not re-check a series that was already accepted.
    ''' </summary>
    Private Sub Tb_Ser_Sai_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Tb_Ser_Sai.Validating

        If bValidar Then
            If Trim(Tb_Ser_Sai.Text) > "" Then

                Dim objdados As New Cl_Dados_Geral
                Dim Dt As DataTable = objdados.LerSerie(Tb_Doc_Sai.Text, Tb_Ser_Sai.Text)
                If Dt.Rows.Count > 0 Then
                    e.Cancel = False
                Else
                    MsgBox("Série indicada não existe ou não é permitida!", MsgBoxStyle.Critical, "Substituir Artigos")
                    Tb_Ser_Sai.Text = ""
                    e.Cancel = True
                End If

            End If

        End If

        bValidar = False

    End Sub

    ''' <summary>
    ''' Series list for the entry document type box.
    ''' </summary>
    Private Sub Bt_Ser_Ent_Click(sender As Object, e As EventArgs) Handles Bt_Ser_Ent.Click
        Dim Lista As New cl_Listas
        Dim sSet As String

        sSet = Lista.Series(Tb_Doc_Ent.Text)

        If sSet > "" Then
            Tb_Ser_Ent.Text = sSet.ToString
            Tb_Ser_Ent.Select()
            Call SendKeys.Send("{TAB}")
            bValidar = True
        Else
            Tb_Ser_Ent.Select()
            bValidar = False
        End If

        Lista = Nothing

    End Sub
    Private Sub Tb_Ser_Ent_KeyUp(sender As Object, e As KeyEventArgs) Handles Tb_Ser_Ent.KeyUp
        Dim sValor As Keys = e.KeyCode

        Select Case sValor
            Case Keys.L
                If e.Control Then
                    Call Bt_Ser_Ent_Click(sender, e)
                End If

        End Select

    End Sub

    ''' <summary>
    ''' Checks the entry series against the entry document type box.
    ''' </summary>
    Private Sub Tb_Ser_Ent_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Tb_Ser_Ent.Validating

        If bValidar Then
            If Trim(Tb_Ser_Ent.Text) > "" Then

                Dim objdados As New Cl_Dados_Geral
                Dim Dt As DataTable = objdados.LerSerie(Tb_Doc_Ent.Text, Tb_Ser_Ent.Text)
                If Dt.Rows.Count > 0 Then
                    e.Cancel = False
                Else
                    MsgBox("Série indicada não existe ou não é permitida!", MsgBoxStyle.Critical, "Substituir Artigos")
                    Tb_Ser_Ent.Text = ""
                    e.Cancel = True
                End If

            End If

        End If

        bValidar = False

    End Sub

    ''' <summary>
    ''' Runs a substitution. All six document fields are required, then Processamento runs. When it
    ''' went ahead, the document settings are saved and the pass and fail counts are reported.
    ''' </summary>
    Private Sub Bt_Artigos_Click(sender As Object, e As EventArgs) Handles Bt_Artigos.Click

        Dim bPode As Boolean
        Dim iBom As Short = 0
        Dim iMau As Short = 0

        ' Only fully empty text stops here; text made of spaces passes this test.
        If Tb_Set_Sai.Text = "" Or Tb_Set_Ent.Text = "" Or Tb_Doc_Sai.Text = "" Or Tb_Doc_Ent.Text = "" Or Tb_Ser_Sai.Text = "" Or Tb_Ser_Ent.Text = "" Then
            MsgBox("Impossível continuar!" & vbNewLine & "Falta preencher informação.", MsgBoxStyle.Critical, "Substituir Artigos")
            Exit Sub
        End If

        ' bPode, iBom and iMau come back by reference. iBom and iMau count the rows that passed or
        ' failed the checks, not the outcome of the copy and the documents.
        Call Processamento(bPode, iBom, iMau)

        If bPode = True Then

            ' Settings are saved whenever the run went ahead, even if every row failed its checks.
            Call GravaDados_isi()

            Dim sMsg As String

            ' With 5 passed and 2 failed, both lines show with a warning icon. With 0 passed, only
            ' the failure count shows, as an error. With 0 failed, only the success count shows.
            If iBom <> 0 And iMau <> 0 Then
                sMsg = " " & iBom & " Artigo(s) Substituído(s) com Sucesso !" & vbNewLine
                sMsg = sMsg & " " & iMau & " Artigo(s) processado(s) com Erro(s) !"
                MsgBox(sMsg, MsgBoxStyle.Exclamation, "Substituir Artigos")

            ElseIf iBom = 0 Then
                sMsg = " " & iMau & " Artigo(s) processado(s) com Erro(s) !"
                MsgBox(sMsg, MsgBoxStyle.Critical, "Substituir Artigos")

            ElseIf iMau = 0 Then
                sMsg = " " & iBom & " Artigo(s) Substituído(s) com Sucesso !" & vbNewLine
                MsgBox(sMsg, MsgBoxStyle.Information, "Substituir Artigos")

            End If

        End If


    End Sub


    ''' <summary>
    ''' Works in two passes over the rows LerArtigos_A_Substituir returns for the Tb_Like filter.
    ''' The first pass runs ordered checks on each row and records the first failing one with
    ''' GravaErro under the row's Id. The second pass reads the list again and substitutes each row
    ''' it returns. bPode turns False when there is nothing to do or the user answers No to either
    ''' question.
    ''' </summary>
    Public Sub Processamento(ByRef bPode As Boolean, ByRef iBom As Short, ByRef iMau As Short)
        Dim dt As DataTable
        Dim dt1 As DataTable
        Dim sMsgErro As String
        Dim bErro As Boolean = False

        bPode = True


        '-----------------------------------------
        '    VERIFICA SE HÁ ARTIGOS
        '      A PROCESSAR
        '-----------------------------------------
        dt = oImportar.LerArtigos_A_Substituir(Tb_Like.Text)
        ' No rows gives an information message and bPode False; vbDefaultButton2 makes No the
        ' default answer to the question.
        If dt.Rows.Count > 0 Then
            If MsgBox("Fazer Substituição de " & dt.Rows.Count & " Artigo(s)." & vbCrLf &
                                      "Pretende continuar?", vbQuestion + vbYesNo + vbDefaultButton2, "Substituir Artigos") = vbYes Then
            Else
                bPode = False
                Exit Sub
            End If
        Else
            MsgBox("Não existem Artigos a substituir!", vbInformation, "Substituir Artigos")
            bPode = False
            Exit Sub
        End If

        '-----------------------------------------
        '    VERIFICA ERROS NOS ARTIGOS
        '      A PROCESSAR
        '-----------------------------------------
        For Each dr As DataRow In dt.Rows

            '1. -- Verifica se "Codigo" Antigo existe
            dt1 = oImportar.LerArtigo(dr("Codigo_A").ToString)
            ' Each check that fails records its message, counts the row in iMau and moves on to
            ' the next row, so a row gets at most one error in a run.
            If dt1.Rows.Count = 0 Then
                sMsgErro = "CODIGO_A inexistente"
                oImportar.GravaErro(sMsgErro, CLng(dr("Id")))
                bErro = True
                iMau = iMau + 1
                Continue For
            End If

            '2. -- Verifica se "Codigo" Novo não existe
            dt1 = oImportar.LerArtigo(dr("Codigo_N").ToString)
            ' The new code must not exist yet, because DuplicarArtigo creates it.
            If dt1.Rows.Count > 0 Then
                sMsgErro = "CODIGO_N já existente"
                oImportar.GravaErro(sMsgErro, CLng(dr("Id")))
                bErro = True
                iMau = iMau + 1
                Continue For
            End If

            '3. -- Verifica se "Codigo" Antigo tem documentos pendentes a Clientes
            dt1 = oImportar.LerDocsPendentesCli(dr("Codigo_A").ToString)
            ' Pending customer and supplier documents always block a row; the two checks that
            ' follow block only when their tick box is clear.
            If dt1.Rows.Count > 0 Then
                sMsgErro = "CODIGO_A Documentos (ENC/GR) de Cliente Pendentes"
                oImportar.GravaErro(sMsgErro, CLng(dr("Id")))
                bErro = True
                iMau = iMau + 1
                Continue For
            End If

            '4. -- Verifica se "Codigo" Antigo tem documentos pendentes a Fornecedores
            dt1 = oImportar.LerDocsPendentesForn(dr("Codigo_A").ToString)
            If dt1.Rows.Count > 0 Then
                sMsgErro = "CODIGO_A Documentos de Fornecedor Pendentes"
                oImportar.GravaErro(sMsgErro, CLng(dr("Id")))
                bErro = True
                iMau = iMau + 1
                Continue For
            End If

            '5. -- Verifica se "Codigo" Antigo tem Guias de Entrada / Devolução Pendentes e se é para processar esses artigos
            dt1 = oImportar.LerDocsPendentesGEF(dr("Codigo_A").ToString)
            ' A ticked Cb_GEF lets items with pending entry or return guides through.
            If dt1.Rows.Count > 0 And Cb_GEF.Checked = False Then
                sMsgErro = "CODIGO_A Documentos Guias Entrada/Devolução Pendentes"
                oImportar.GravaErro(sMsgErro, CLng(dr("Id")))
                bErro = True
                iMau = iMau + 1
                Continue For
            End If

            '5. -- Verifica se "Codigo" Antigo tem Documentos (DIN/ORÇ) Pendentes e se é para processar esses artigos
            dt1 = oImportar.LerDocsPendentesCli_DINORC(dr("Codigo_A").ToString)
            ' A ticked Cb_DIN lets items with these pending customer documents through.
            If dt1.Rows.Count > 0 And Cb_DIN.Checked = False Then
                sMsgErro = "CODIGO_A Documentos (DIN/ORÇ) de Cliente Pendentes"
                oImportar.GravaErro(sMsgErro, CLng(dr("Id")))
                bErro = True
                iMau = iMau + 1
                Continue For
            End If

            '6. -- Verifica se "Codigo" Antigo tem documentos Internos e se é para processar esses artigos
            If U_Ein = "S" Then
                ' Last check, so no Continue For is needed: a row reaching here counts in iBom
                ' unless internal documents are pending and Cb_EIN is clear. With U_Ein not "S",
                ' the check is skipped and the row counts as passed.
                dt1 = oImportar.LerDocsPendentesInternas(dr("Codigo_A").ToString)
                If dt1.Rows.Count > 0 And Cb_EIN.Checked = False Then
                    sMsgErro = "CODIGO_A Documentos Internos Pendentes"
                    oImportar.GravaErro(sMsgErro, CLng(dr("Id")))
                    bErro = True
                    iMau = iMau + 1
                Else
                    iBom = iBom + 1
                End If
            Else
                iBom = iBom + 1
            End If

        Next
        '-----------------------------------------
        '   MOSTRA "MUITOS" ERROS 
        '-----------------------------------------
        If bErro Then
            ' Asked only when some row failed. Answering No stops before anything is changed, but
            ' the errors already written by GravaErro stay.
            If MsgBox("Existem problemas em alguns Artigos a substituir." & vbCrLf &
                                      "Pretende continuar?", vbQuestion + vbYesNo + vbDefaultButton2, "Substituir Artigos") = vbYes Then
            Else
                bPode = False
                Exit Sub
            End If
        End If

        '-----------------------------------------------------
        '   PASSA A ZONA DOS TEMPORARIOS, 
        '   APENAS OS ARTIGOS QUE VÃO SER PROCESSADOS
        '-----------------------------------------------------
        dt = oImportar.LerArtigos_A_Substituir(Tb_Like.Text)
        ' The list is read again after the errors were recorded, and every row this read returns
        ' is substituted.
        If dt.Rows.Count > 0 Then

            For Each dr As DataRow In dt.Rows

                Dim sArm_A() As String
                Dim dQuant_A() As Decimal
                Dim dExist_Zero() As Decimal
                Dim dVlr_Zero() As Decimal
                Dim sLocal() As String
                Dim sStcMinAr() As Decimal
                Dim sStcRepar() As Decimal
                Dim sStcMaxAr() As Decimal
                Dim dUltLiq() As Decimal
                Dim dUltBruto() As Decimal
                Dim dPcm_A() As Decimal
                Dim dCustosAD() As Decimal
                Dim NSerie_A() As String
                Dim NossoLote() As String
                Dim VossoLote() As String
                Dim Fornec() As String
                Dim DataValidade() As Date
                Dim DtEntrArm() As Date
                Dim DataEntrada() As Date
                Dim bControlaNSerie As Boolean
                Dim bControlaLotes As Boolean

                Dim lNoDocFinalCIN As Long
                Dim lNoDocFinalEPR As Long


                Dim dData As Date

                Dim bPoder As Boolean = False


                '-----------------------------------------------
                '   DECLARAÇÃO DE ARRAYS
                '-----------------------------------------------
                ReDim sArm_A(0), dQuant_A(0), NSerie_A(0), dExist_Zero(0), dVlr_Zero(0), sLocal(0), sStcMinAr(0), sStcRepar(0), sStcMaxAr(0), DtEntrArm(0), dUltLiq(0), dUltBruto(0), dPcm_A(0), dCustosAD(0)
                ' Arrays restart for each item with one slot 0 that is not used; LerArmazens fills
                ' them from index 1.
                ReDim NossoLote(0), VossoLote(0), Fornec(0), DataEntrada(0), DataValidade(0)

                bControlaNSerie = False
                bControlaLotes = False

                ' Serial-number control decides the branch in LerArmazens before lot control, so
                ' an item with both is read by serial number.
                dt1 = oImportar.LerArtigo(dr("Codigo_A").ToString)
                If dt1.Rows(0)("Controlo_NumSerie") = True Then bControlaNSerie = True
                If dt1.Rows(0)("Controlo_Lotes") = True Then bControlaLotes = True

                ' bPoder ends True only when LerArmazens filled at least one stock slot. Without
                ' stock, no documents are made, but the item is still copied and finished below.
                Call LerArmazens(dr("Codigo_A"), bPoder, sArm_A, dQuant_A, dPcm_A, NSerie_A, bControlaNSerie, NossoLote, VossoLote, DataValidade, bControlaLotes, dExist_Zero, dVlr_Zero, sLocal, sStcMinAr, sStcRepar, sStcMaxAr, DtEntrArm, Fornec, DataEntrada, dUltLiq, dUltBruto, dCustosAD)
                ' dData receives the old item's entry date, which FinaisArtigoAntigo writes back
                ' at the end.
                Call DuplicarArtigo(dr("Codigo_A").ToString, dr("Codigo_N").ToString, dr("Descr_N").ToString, dData)

                ' Related tables are copied only after DuplicarArtigo has written the new item.
                Call DuplicarTabelas(dr("Codigo_A").ToString, dr("Codigo_N").ToString)
                '--------------------------------------------
                '  PASSA DOCS EXISTENTES NA TABELA DE DOCS
                '--------------------------------------------

                If bPoder = True Then
                    ' The exit document number comes back through lNoDocFinalCIN and the entry
                    ' number through lNoDocFinalEPR; each is 0 when its insert failed.
                    lNoDocFinalEPR = 0
                    Call GravaDocumentos(dr("Codigo_A"), dr("Descr_A"), dr("Codigo_N"), dr("Descr_N"), sArm_A, dQuant_A, dPcm_A, NSerie_A, bControlaNSerie, NossoLote, VossoLote, DataValidade, bControlaLotes, lNoDocFinalEPR, lNoDocFinalCIN)
                    ' Both documents must have a number. If either insert failed, the item skips
                    ' the cost rewrite and the warehouse, lot and internal-document updates. It
                    ' also skips the digital archive step, the finishing of the old code and
                    ' GravaArtSubst_Final, while the new item and its copied tables already exist.
                    If lNoDocFinalCIN = 0 Or lNoDocFinalEPR = 0 Then Continue For
                    ' Martela_GCLIN_CIN rewrites the exit document's line values. Martela_GCLIN
                    ' does the same for the entry document and also updates the new item's
                    ' warehouses and totals.
                    If lNoDocFinalCIN > 0 Then
                        Call Martela_GCLIN_CIN(lNoDocFinalCIN, dPcm_A, sArm_A)
                    End If
                    If lNoDocFinalEPR > 0 Then
                        Call Martela_GCLIN(lNoDocFinalEPR, dr("Codigo_N").ToString, dPcm_A, sArm_A)
                    End If
                    ' Warehouse settings go to the new code first, then the saved entry dates are
                    ' written back to the old code's warehouses.
                    Call Atualiza_ArtArm(dr("Codigo_N").ToString, sArm_A, dExist_Zero, dVlr_Zero, sLocal, sStcMinAr, sStcRepar, sStcMaxAr, dUltLiq, dUltBruto, dCustosAD)
                    Call Atualiza_ArtArm_Antigo(dr("Codigo_A").ToString, sArm_A, DtEntrArm)

                    ' Lot rows are written for both codes only for lot-controlled items.
                    If bControlaLotes = True Then
                        Call Atualiza_ArtLote(dr("Codigo_A").ToString, dr("Codigo_N").ToString, sArm_A, NossoLote, VossoLote, DataEntrada, Fornec, DataValidade)

                    End If

                End If

                '-----------------------------------------------
                '   ATUALIZAR DOCS INTERNOS (ACESSO A PARTIR DE IISIGEST)
                '-----------------------------------------------
                If U_Ein = "S" And Cb_EIN.Checked = True Then
                    ' Internal documents are moved to the new code only when the feature is on and
                    ' the user ticked Cb_EIN.
                    Call AtualizaPendentesInternos(dr("Codigo_A").ToString, dr("Codigo_N").ToString)
                End If

                '-----------------------------------------------
                '   TRATAMENTO DE CÓDIGO COM GUID
                '-----------------------------------------------
                Call TrataArquivoDigital(dr("Codigo_A").ToString, dr("Codigo_N").ToString, dr("Descr_N").ToString)


                '-----------------------------------------------
                '   FINALIZAR DUPLICAÇÃO DE DADOS E ELIMINAR
                '         ARTIGO ANTIGO
                '-----------------------------------------------
                Call FinaisArtigoAntigo(dr("Codigo_A").ToString, dr("Codigo_N").ToString, Tb_Pref.Text, dData)


                ' Marks the queue row with this Id as done; reached only when the row did not
                ' leave the loop early.
                oImportar.GravaArtSubst_Final(CLng(dr("Id")))

            Next

        Else
            MsgBox("Os Artigos a substituir têm problemas." & vbCrLf &
                                      "Consulte a tabela respetiva", vbInformation, "Substituir Artigos")
        End If

    End Sub

    ''' <summary>
    ''' Creates the new item as a copy of the old one. It takes the next item number, copies the old
    ''' record under the new code, name and number, then clears the new item's fields through
    ''' LimparCamposArtigo. dDtEntr_AA returns the old item's entry date.
    ''' </summary>
    Public Sub DuplicarArtigo(sArt_Antigo As String, sArt_Novo As String, sDescr_Nova As String, ByRef dDtEntr_AA As Date)
        Dim dt As DataTable
        Dim dt1 As DataTable
        Dim dt2 As DataTable
        Dim PrxNumero As Long

        '-----------------------------
        ' Ler próximo número
        '-----------------------------
        dt = oImportar.ProximoNumeroArtigos

        ' A missing row or a null NumeroAtual counts as 0, so the new item gets number 1; a
        ' NumeroAtual of 1520 gives 1521.
        If dt.Rows.Count > 0 Then
            If IsDBNull(dt.Rows(0)("NumeroAtual")) Then
                PrxNumero = 0
            Else
                PrxNumero = dt.Rows(0)("NumeroAtual")
            End If
        Else
            PrxNumero = 0
        End If

        '----------------------------------------------
        ' Ler registo do Artigo ANTIGO
        '----------------------------------------------
        dt1 = oImportar.LerArtigo(sArt_Antigo)

        '----------------------------------------------
        ' Ler registo do Artigo NOVO
        '----------------------------------------------
        dt2 = oImportar.LerArtigo(sArt_Novo)

        ' Rows(0) relies on Processamento's first check having found the old code; a null entry
        ' date is replaced by a fixed early date.
        If IsDBNull(dt1.Rows(0)("DTENTR")) Then
            dDtEntr_AA = CDate("01-01-01")
        Else
            dDtEntr_AA = dt1.Rows(0)("DTENTR")
        End If

        '----------------------------------------------
        '    Passa registo para o Artigo NOVO
        '----------------------------------------------
        PrxNumero = PrxNumero + 1


        ' dt2 is the read of the new code, still empty because of the second check, and serves as
        ' the destination table so the new row gets the same columns.
        Call DataTableCopy(dt1, dt2, sArt_Novo, sDescr_Nova, PrxNumero)

        '----------------------------------------------
        '  Limpa saldos do Artigo "NOVO" para fiar igual
        '----------------------------------------------
        Call oImportar.LimparCamposArtigo(sArt_Novo)

    End Sub

    ''' <summary>
    ''' Copies the old code's rows in each related table to the new code. The new code's read only
    ''' serves as the destination table, and a table is skipped when the old code has no rows in it.
    ''' The three user tables are copied only when their settings flags are "S".
    ''' </summary>
    Public Sub DuplicarTabelas(sArt_Antigo As String, sArt_Novo As String)
        Dim dt1 As DataTable
        Dim dt2 As DataTable

        '----------------------------------------------
        ' AJUDAS DE COMPRA
        '----------------------------------------------

        dt1 = oImportar.LerTabelaGenerica(sArt_Antigo, "AJUDACMP")
        If dt1.Rows.Count > 0 Then
            dt2 = oImportar.LerTabelaGenerica(sArt_Novo, "AJUDACMP")
            Call DataTableCopyGeral(dt1, dt2, sArt_Novo, "AJUDACMP")
        End If

        '----------------------------------------------
        ' AJUDAS DE VENDA
        '----------------------------------------------
        dt1 = oImportar.LerTabelaGenerica(sArt_Antigo, "AJUDAVND")
        If dt1.Rows.Count > 0 Then
            dt2 = oImportar.LerTabelaGenerica(sArt_Novo, "AJUDAVND")
            Call DataTableCopyGeral(dt1, dt2, sArt_Novo, "AJUDAVND")
        End If

        '----------------------------------------------
        '   TABELA DE CÓDIGOS LIVRES
        '----------------------------------------------
        dt1 = oImportar.LerLivres(sArt_Antigo)
        If dt1.Rows.Count > 0 Then
            dt2 = oImportar.LerLivres(sArt_Novo)
            Call DataTableCopyLivres(dt1, dt2, sArt_Novo)
        End If

        '----------------------------------------------
        '   TABELA DE PRECOS
        '----------------------------------------------
        dt1 = oImportar.LerTabelaGenerica(sArt_Antigo, "PRECOS")
        If dt1.Rows.Count > 0 Then
            dt2 = oImportar.LerTabelaGenerica(sArt_Novo, "PRECOS")
            Call DataTableCopyGeral(dt1, dt2, sArt_Novo, "PRECOS")
        End If

        '----------------------------------------------
        '   TABELA DE IDIOMAS
        '----------------------------------------------
        dt1 = oImportar.LerTabelaGenerica(sArt_Antigo, "ARTIDIOM")
        If dt1.Rows.Count > 0 Then
            dt2 = oImportar.LerTabelaGenerica(sArt_Novo, "ARTIDIOM")
            Call DataTableCopyGeral(dt1, dt2, sArt_Novo, "ARTIDIOM")
        End If

        '----------------------------------------------
        ' TABELA DE ECO / EX / CEP
        '----------------------------------------------
        dt1 = oImportar.LerTabelaGenerica(sArt_Antigo, "ECOEXCEP")
        If dt1.Rows.Count > 0 Then
            dt2 = oImportar.LerTabelaGenerica(sArt_Novo, "ECOEXCEP")
            Call DataTableCopyGeral(dt1, dt2, sArt_Novo, "ECOEXCEP")
        End If

        '----------------------------------------------
        ' Exceções de descontos
        '----------------------------------------------
        dt1 = oImportar.LerTabelaGenerica(sArt_Antigo, "EXCEPDES")
        If dt1.Rows.Count > 0 Then
            dt2 = oImportar.LerTabelaGenerica(sArt_Novo, "EXCEPDES")
            Call DataTableCopyGeral(dt1, dt2, sArt_Novo, "EXCEPDES")
        End If

        '----------------------------------------------
        ' Exceções de comissões
        '----------------------------------------------
        dt1 = oImportar.LerTabelaGenerica(sArt_Antigo, "EXEPCOMI")
        If dt1.Rows.Count > 0 Then
            dt2 = oImportar.LerTabelaGenerica(sArt_Novo, "EXEPCOMI")
            Call DataTableCopyGeral(dt1, dt2, sArt_Novo, "EXEPCOMI")
        End If

        '----------------------------------------------
        ' Exceções de reservas
        '----------------------------------------------
        dt1 = oImportar.LerTabelaGenerica(sArt_Antigo, "EXCEPRSV")
        If dt1.Rows.Count > 0 Then
            dt2 = oImportar.LerTabelaGenerica(sArt_Novo, "EXCEPRSV")
            Call DataTableCopyGeral(dt1, dt2, sArt_Novo, "EXCEPRSV")
        End If

        '----------------------------------------------
        ' OPERAÇÕES A FATURAR SERVIÇOS
        '----------------------------------------------
        dt1 = oImportar.LerTabelaGenerica(sArt_Antigo, "ARTOPERA")
        If dt1.Rows.Count > 0 Then
            dt2 = oImportar.LerTabelaGenerica(sArt_Novo, "ARTOPERA")
            Call DataTableCopyGeral(dt1, dt2, sArt_Novo, "ARTOPERA")
        End If

        '----------------------------------------------
        ' OPERAÇÕES A FATURAR
        '----------------------------------------------
        dt1 = oImportar.LerTabelaGenerica(sArt_Antigo, "OPERAFAC")
        If dt1.Rows.Count > 0 Then
            dt2 = oImportar.LerTabelaGenerica(sArt_Novo, "OPERAFAC")
            Call DataTableCopyGeral(dt1, dt2, sArt_Novo, "OPERAFAC")
        End If

        '----------------------------------------------
        ' OPERAÇÕES A FATURAR Factor
        '----------------------------------------------
        dt1 = oImportar.LerOperaFac(sArt_Antigo)
        ' Operation rows that point to the old code through their factor column are copied too,
        ' with the new code put in FACTOR.
        If dt1.Rows.Count > 0 Then
            dt2 = oImportar.LerOperaFac(sArt_Novo)
            Call DataTableCopyOperaFac(dt1, dt2, sArt_Novo)
        End If

        '----------------------------------------------
        ' CÓDIGOS DE BARRAS
        '----------------------------------------------
        dt1 = oImportar.LerTabelaGenerica(sArt_Antigo, "CBARRAS")
        If dt1.Rows.Count > 0 Then
            dt2 = oImportar.LerTabelaGenerica(sArt_Novo, "CBARRAS")
            Call DataTableCopyGeral(dt1, dt2, sArt_Novo, "CBARRAS")
        End If

        '----------------------------------------------
        ' U_ARTIGOS
        '----------------------------------------------
        If U_Art = "S" Then
            ' User tables go through DataTableCopyUArtigos, which copies only the first row found.
            dt1 = oImportar.LerTabelaUArtigos(sArt_Antigo, "U_ARTIGOS")
            If dt1.Rows.Count > 0 Then
                dt2 = oImportar.LerTabelaUArtigos(sArt_Novo, "U_ARTIGOS")
                Call DataTableCopyUArtigos(dt1, dt2, sArt_Novo, "U_ARTIGOS")
            End If
        End If

        '----------------------------------------------
        ' U_ARTIGOS2
        '----------------------------------------------
        If U_Art_2 = "S" Then
            dt1 = oImportar.LerTabelaUArtigos(sArt_Antigo, "U_ARTIGOS2")
            If dt1.Rows.Count > 0 Then
                dt2 = oImportar.LerTabelaUArtigos(sArt_Novo, "U_ARTIGOS2")
                Call DataTableCopyUArtigos(dt1, dt2, sArt_Novo, "U_ARTIGOS2")
            End If
        End If

        '----------------------------------------------
        ' U_ARTIGOS3
        '----------------------------------------------
        If U_Art_3 = "S" Then
            dt1 = oImportar.LerTabelaUArtigos(sArt_Antigo, "U_ARTIGOS3")
            If dt1.Rows.Count > 0 Then
                dt2 = oImportar.LerTabelaUArtigos(sArt_Novo, "U_ARTIGOS3")
                Call DataTableCopyUArtigos(dt1, dt2, sArt_Novo, "U_ARTIGOS3")
            End If
        End If


    End Sub



''' <summary>
''' Copies only the first source row. NUMERO, CODIGO and NOME are replaced and DBTS is left unset.
''' Every other value is copied as it is (EscreverArtigo saves it through parameters).
''' </summary>
Public Sub DataTableCopy(ByRef dtOrigem As DataTable, ByRef dtDestino As DataTable, sArt_Novo As String, sDescr_Nova As String, PrxNumero As Long)
        Dim oField As String

        If dtOrigem.Rows.Count > 0 Then
            ' NewRow takes the destination's columns and every source column name is written into
            ' it, so both reads must return the same column set.
            Dim myNewRow As DataRow = dtDestino.NewRow()

            For Each dc1 As DataColumn In dtOrigem.Columns
                oField = UCase(dc1.ColumnName)
                Select Case oField

                    Case "NUMERO"

                        myNewRow(dc1.ColumnName) = PrxNumero

                    Case "CODIGO"

                        myNewRow(dc1.ColumnName) = sArt_Novo

                    Case "NOME"

                        myNewRow(dc1.ColumnName) = sDescr_Nova

                    Case "DBTS"

                    Case Else

                        If Not IsDBNull(dtOrigem.Rows(0)(dc1.ColumnName)) Then
                            If InStr(dtOrigem.Rows(0)(dc1.ColumnName), "'") > 0 Then
                                myNewRow(dc1.ColumnName) = dtOrigem.Rows(0)(dc1.ColumnName)
                            Else
                                myNewRow(dc1.ColumnName) = dtOrigem.Rows(0)(dc1.ColumnName)
                            End If
                        Else
                            myNewRow(dc1.ColumnName) = dtOrigem.Rows(0)(dc1.ColumnName)
                        End If

                End Select

            Next

            dtDestino.Rows.Add(myNewRow)

            ' EscreverArtigo gets the whole destination table, whose only row is the one just
            ' added.
            Call oImportar.EscreverArtigo(dtDestino, sArt_Novo)

        End If

    End Sub

    ''' <summary>
    ''' Copies every source row, putting the new code in FACTOR and leaving DBTS unset, then writes
    ''' them all with EscreveOperaFacFactor.
    ''' </summary>
    Public Sub DataTableCopyOperaFac(ByRef dtOrigem As DataTable, ByRef dtDestino As DataTable, sArt_Novo As String)
        Dim oField As String
        ' pos follows the row being visited, so Rows(pos) is the same row as dr.
        Dim pos As Int16 = 0

        If dtOrigem.Rows.Count > 0 Then

            For Each dr As DataRow In dtOrigem.Rows

                Dim myNewRow As DataRow = dtDestino.NewRow()

                For Each dc1 As DataColumn In dtOrigem.Columns
                    oField = UCase(dc1.ColumnName)
                    Select Case oField

                        Case "FACTOR"
                            myNewRow(dc1.ColumnName) = sArt_Novo

                        Case "DBTS"

                        Case Else

                            If Not IsDBNull(dtOrigem.Rows(pos)(dc1.ColumnName)) Then
                                myNewRow(dc1.ColumnName) = dtOrigem.Rows(pos)(dc1.ColumnName)
                            Else
                                myNewRow(dc1.ColumnName) = dtOrigem.Rows(pos)(dc1.ColumnName)
                            End If

                    End Select

                Next

                dtDestino.Rows.Add(myNewRow)
                pos = pos + 1

            Next dr

            Call oImportar.EscreveOperaFacFactor(dtDestino, sArt_Novo)

        End If

    End Sub


    ''' <summary>
    ''' Copies every source row, putting the new code in ARTIGO and leaving DBTS unset. Every other
    ''' value is copied as it is (the Escreve methods quote text through Aspas). A table name outside
    ''' the list below is copied in memory but never written.
    ''' </summary>
    Public Sub DataTableCopyGeral(ByRef dtOrigem As DataTable, ByRef dtDestino As DataTable, sArt_Novo As String, sTabela As String)
        Dim oField As String
        ' pos follows the row being visited, so Rows(pos) is the same row as dr.
        Dim pos As Int16 = 0

        If dtOrigem.Rows.Count > 0 Then

            For Each dr As DataRow In dtOrigem.Rows

                Dim myNewRow As DataRow = dtDestino.NewRow()

                For Each dc1 As DataColumn In dtOrigem.Columns
                    oField = UCase(dc1.ColumnName)
                    Select Case oField

                        Case "ARTIGO"
                            myNewRow(dc1.ColumnName) = sArt_Novo

                        Case "DBTS"

                        Case Else

                            If Not IsDBNull(dtOrigem.Rows(pos)(dc1.ColumnName)) Then
                                myNewRow(dc1.ColumnName) = dtOrigem.Rows(pos)(dc1.ColumnName)
                            Else
                                myNewRow(dc1.ColumnName) = dtOrigem.Rows(pos)(dc1.ColumnName)
                            End If

                    End Select

                Next

                dtDestino.Rows.Add(myNewRow)
                pos = pos + 1

            Next dr

            ' The copy above is the same for every table; only the writer chosen here differs by
            ' table name.
            Select Case sTabela
                Case "AJUDACMP"
                    Call oImportar.EscreveAjudaCompra(dtDestino, sArt_Novo)
                Case "AJUDAVND"
                    Call oImportar.EscreveAjudaVenda(dtDestino, sArt_Novo)
                Case "PRECOS"
                    Call oImportar.EscrevePrecos(dtDestino, sArt_Novo)
                Case "ARTIDIOM"
                    Call oImportar.EscreveArtIdioma(dtDestino, sArt_Novo)
                Case "ECOEXCEP"
                    Call oImportar.EscreveEcoExCep(dtDestino, sArt_Novo)
                Case "EXCEPDES"
                    Call oImportar.EscreveExcepDes(dtDestino, sArt_Novo)
                Case "EXEPCOMI"
                    Call oImportar.EscreveExepComi(dtDestino, sArt_Novo)
                Case "EXCEPRSV"
                    Call oImportar.EscreveExepRsv(dtDestino, sArt_Novo)
                Case "EXCEPLOT"
                    Call oImportar.EscreveExcepLot(dtDestino, sArt_Novo)
                Case "ARTOPERA"
                    Call oImportar.EscreveArtOpera(dtDestino, sArt_Novo)
                Case "OPERAFAC"
                    Call oImportar.EscreveOperaFac(dtDestino, sArt_Novo)
                Case "NSEREXEP"
                    Call oImportar.EscreveNSerExep(dtDestino, sArt_Novo)
                Case "CBARRAS"
                    Call oImportar.EscreveCBarras(dtDestino, sArt_Novo)
            End Select

        End If

    End Sub

    ''' <summary>
    ''' Copies every row of the free-codes table, putting the new code in CODIGO and leaving DBTS
    ''' unset, then writes them with EscreveLivres.
    ''' </summary>
    Public Sub DataTableCopyLivres(ByRef dtOrigem As DataTable, ByRef dtDestino As DataTable, sArt_Novo As String)
        Dim oField As String
        Dim pos As Int16 = 0

        If dtOrigem.Rows.Count > 0 Then

            For Each dr As DataRow In dtOrigem.Rows

                Dim myNewRow As DataRow = dtDestino.NewRow()

                For Each dc1 As DataColumn In dtOrigem.Columns
                    oField = UCase(dc1.ColumnName)
                    Select Case oField

                        Case "CODIGO"
                            myNewRow(dc1.ColumnName) = sArt_Novo

                        Case "DBTS"

                        Case Else

                            If Not IsDBNull(dtOrigem.Rows(pos)(dc1.ColumnName)) Then
                                myNewRow(dc1.ColumnName) = dtOrigem.Rows(pos)(dc1.ColumnName)
                            Else
                                myNewRow(dc1.ColumnName) = dtOrigem.Rows(pos)(dc1.ColumnName)
                            End If

                    End Select

                Next

                dtDestino.Rows.Add(myNewRow)
                pos = pos + 1

            Next dr

            Call oImportar.EscreveLivres(dtDestino, sArt_Novo)

        End If

    End Sub


    ''' <summary>
    ''' Copies only the first row of the given user table, putting the new code in CODIGO; unlike
    ''' the other copies, no column is skipped. EscreverUArtigos receives the table name to write
    ''' to.
    ''' </summary>
    Public Sub DataTableCopyUArtigos(ByRef dtOrigem As DataTable, ByRef dtDestino As DataTable, sArt_Novo As String, sTabela As String)
        Dim oField As String

        If dtOrigem.Rows.Count > 0 Then
            Dim myNewRow As DataRow = dtDestino.NewRow()

            For Each dc1 As DataColumn In dtOrigem.Columns
                oField = UCase(dc1.ColumnName)
                Select Case oField

                    Case "CODIGO"

                        myNewRow(dc1.ColumnName) = sArt_Novo

                    Case Else

                        If Not IsDBNull(dtOrigem.Rows(0)(dc1.ColumnName)) Then
                            If InStr(dtOrigem.Rows(0)(dc1.ColumnName), "'") > 0 Then
                                myNewRow(dc1.ColumnName) = dtOrigem.Rows(0)(dc1.ColumnName)
                            Else
                                myNewRow(dc1.ColumnName) = dtOrigem.Rows(0)(dc1.ColumnName)
                            End If
                        Else
                            myNewRow(dc1.ColumnName) = dtOrigem.Rows(0)(dc1.ColumnName)
                        End If

                End Select
            Next

            dtDestino.Rows.Add(myNewRow)

            Call oImportar.EscreverUArtigos(dtDestino, sArt_Novo, sTabela)

        End If

    End Sub


    ''' <summary>
    ''' Finishes the old code after the copy. It prefixes its supplier and customer references and
    ''' sets PTID when asked. It then writes back its entry date through AtualizaArtAntigo and calls
    ''' ApagaCBarras for it.
    ''' </summary>
    Public Sub FinaisArtigoAntigo(sArt_Antigo As String, sArt_Novo As String, sPref As String, dDataEnt As Date)
        Dim dt As DataTable
        Dim sFor As String
        Dim sRef As String

        dt = oImportar.LerAjudaCmp(sArt_Antigo)
        If dt.Rows.Count > 0 Then
            For Each dr As DataRow In dt.Rows
                sFor = dr("Forneced")
                ' The prefix goes in front of the stored reference: with B_ and RefArt X100, the
                ' old item's reference becomes B_X100, while the copy made for the new code by
                ' DuplicarTabelas keeps X100.
                sRef = sPref & dr("RefArt")
                Call oImportar.AtualizaRefAjCmp(sArt_Antigo, sFor, sRef)
            Next
        End If

        dt = oImportar.LerAjudaVenda(sArt_Antigo)
        If dt.Rows.Count > 0 Then
            For Each dr As DataRow In dt.Rows
                sFor = dr("Cliente")
                sRef = sPref & dr("RefArt")
                Call oImportar.AtualizaRefAjVnd(sArt_Antigo, sFor, sRef)
            Next
        End If

        '----------------------------------------------
        ' ATUALIZA PTID, COD ESTATISTICO NO ARTIGO ANTIGO
        ' SE ESTIVER DEFINIDO O PTID NO ficheiro *.isi 
        '----------------------------------------------
        If Cb_PTID.Checked = False Then GoTo saida

        ' Both the tick box and a PTID value in the settings file are needed; otherwise the jump
        ' goes straight to saida.
        If sPTID = "" Then GoTo saida

        Call oImportar.AtualizaCLART(sArt_Antigo, sPTID)

' Everything from here runs whether or not PTID was applied.
saida:
        '----------------------------------------------
        ' ACTUALIZAR CAMPO DTENTR DO ARTIGO ANTIGO
        '----------------------------------------------
        Call oImportar.AtualizaArtAntigo(sArt_Antigo, sArt_Novo, dDataEnt)

        ' Called for the old code last, after DuplicarTabelas has already copied its CBARRAS rows
        ' to the new code.
        Call oImportar.ApagaCBarras(sArt_Antigo)

    End Sub

    ''' <summary>
    ''' Fills the parallel arrays, one slot per stock line from index 1, from one of three sources.
    ''' Warehouse rows are used when the item has neither serial numbers nor lots, lot rows when it
    ''' has lots, and serial-number rows when it has serial numbers. Each slot carries the
    ''' warehouse, quantity, average cost and the warehouse settings later copied to the new code,
    ''' and bOk turns True once a slot is filled.
    ''' </summary>
    Public Sub LerArmazens(sArt_A As String, ByRef bOk As Boolean, ByRef sArm_A() As String, ByRef dQuant_A() As Decimal, ByRef dPcm_A() As Decimal, ByRef NSerie_A() As String, bContolaNSerie As Boolean, ByRef NossoLote() As String, ByRef VossoLote() As String, ByRef DataValidade() As Date, bControlaLotes As Boolean, ByRef dExist_Zero() As Decimal, ByRef dVlr_Zero() As Decimal, ByRef sLocal() As String, ByRef sStcMinAr() As Decimal, ByRef sStcRepar() As Decimal, ByRef sStcMaxAr() As Decimal, ByRef DtEntrArm() As Date, ByRef Fornec() As String, ByRef DataEntrada() As Date, ByRef dUltLiq() As Decimal, ByRef dUltBruto() As Decimal, ByRef dCustosAD() As Decimal)
        Dim i As Short = 0
        Dim dt As DataTable
        Dim dt1 As DataTable

        If bContolaNSerie = False Then

            If bControlaLotes = False Then
                '------------------------------------------------------
                '   PASSA LINHAS DO CONTROLO ["B_ARTIGOS ARMAZENS"]
                '   PARA ZONA DE ARRAYS [SEM CONTROLO DE LOTES]
                '------------------------------------------------------
                dt = oImportar.LerArmazens(sArt_A)
                ' No warehouse rows sets bOk False; rows that all have zero or negative stock
                ' leave bOk as it was passed in.
                If dt.Rows.Count > 0 Then
                    For Each dRow As DataRow In dt.Rows
                        ' Only warehouses with positive stock become slots.
                        If dRow.Item("Existenc") > 0 Then
                            i = i + 1
                            ReDim Preserve sArm_A(i)
                            ReDim Preserve dQuant_A(i)
                            ReDim Preserve dPcm_A(i)

                            ReDim Preserve dExist_Zero(i)
                            ReDim Preserve dVlr_Zero(i)
                            ReDim Preserve sLocal(i)
                            ReDim Preserve sStcMinAr(i)
                            ReDim Preserve sStcRepar(i)
                            ReDim Preserve sStcMaxAr(i)

                            ReDim Preserve DtEntrArm(i)
                            ReDim Preserve dUltLiq(i)
                            ReDim Preserve dUltBruto(i)

                            ReDim Preserve dCustosAD(i)

                            sArm_A(i) = dRow.Item("Armazem")
                            dQuant_A(i) = dRow.Item("Existenc")

                            If dRow.Item("Existenc") > 0 Then
                                ' Average cost is stock value divided by quantity, rounded to 6
                                ' places: a value of 10 over 3 units gives 3.333333.
                                dPcm_A(i) = Math.Round(dRow.Item("VlrExist") / dRow.Item("Existenc"), 6)
                            Else
                                dPcm_A(i) = 0
                            End If

                            dExist_Zero(i) = dRow.Item("EXISTENCIAZERAR")
                            dVlr_Zero(i) = dRow.Item("VLREXISTZERAR")
                            sLocal(i) = dRow.Item("Local")
                            sStcMinAr(i) = dRow.Item("STCMINAR")
                            sStcRepar(i) = dRow.Item("STCREPAR")
                            sStcMaxAr(i) = dRow.Item("STCMAXAR")

                            DtEntrArm(i) = dRow.Item("DtEntr")

                            dUltLiq(i) = dRow.Item("UltPrCLi")
                            dUltBruto(i) = dRow.Item("UltPrCBr")

                            dCustosAD(i) = dRow.Item("CustosAD")

                            bOk = True
                        End If
                    Next dRow

                Else
                    bOk = False
                End If
            Else

                '------------------------------------------------------
                '   PASSA LINHAS DO CONTROLO ["B_ARTIGOS ARM LOTES"]
                '   PARA ZONA DE ARRAYS [COM CONTROLO DE LOTES]
                '------------------------------------------------------
                dt = oImportar.LerArtLot(sArt_A)

                ' Every lot row is taken regardless of quantity, one input line per lot, using
                ' the average cost and settings of the lot's warehouse. When there are no lot
                ' rows, bOk stays as passed in.
                For Each dRow As DataRow In dt.Rows
                    i = i + 1
                    ReDim Preserve sArm_A(i)
                    ReDim Preserve dQuant_A(i)
                    ReDim Preserve dPcm_A(i)
                    ReDim Preserve NSerie_A(i)
                    ReDim Preserve NossoLote(i)
                    ReDim Preserve VossoLote(i)
                    ReDim Preserve DataValidade(i)

                    ReDim Preserve dExist_Zero(i)
                    ReDim Preserve dVlr_Zero(i)
                    ReDim Preserve sLocal(i)
                    ReDim Preserve sStcMinAr(i)
                    ReDim Preserve sStcRepar(i)
                    ReDim Preserve sStcMaxAr(i)

                    ReDim Preserve DtEntrArm(i)
                    ReDim Preserve dUltLiq(i)
                    ReDim Preserve dUltBruto(i)
                    ReDim Preserve Fornec(i)

                    ReDim Preserve DataEntrada(i)

                    ReDim Preserve dCustosAD(i)

                    sArm_A(i) = dRow.Item("Armazem")
                    dQuant_A(i) = dRow.Item("Qtd")
                    NossoLote(i) = dRow.Item("CodLote")
                    VossoLote(i) = dRow.Item("VossLote")

                    ' A null validity date becomes Date.MinValue, the value CriaDOC compares
                    ' against.
                    If IsDBNull(dRow.Item("Data")) = True Then
                        DataValidade(i) = CDate(Date.MinValue)
                    Else
                        DataValidade(i) = dRow.Item("Data")
                    End If

                    Fornec(i) = dRow.Item("Forneced")
                    DataEntrada(i) = dRow.Item("DtaEntra")


                    ' Average cost and settings come from the item's own row for the lot's
                    ' warehouse; zero stock there gives cost 0.
                    dt1 = oImportar.LerArmazem(sArt_A, sArm_A(i))
                    If dt1.Rows.Count > 0 Then
                        If dt1.Rows(0)("Existenc") = 0 Then
                            dPcm_A(i) = 0
                        Else
                            dPcm_A(i) = Math.Round(dt1.Rows(0)("VlrExist") / dt1.Rows(0)("Existenc"), 6)
                        End If
                    Else
                        dPcm_A(i) = 0
                    End If

                    dExist_Zero(i) = dt1.Rows(0)("EXISTENCIAZERAR")
                    dVlr_Zero(i) = dt1.Rows(0)("VLREXISTZERAR")
                    sLocal(i) = dt1.Rows(0)("Local")
                    sStcMinAr(i) = dt1.Rows(0)("STCMINAR")
                    sStcRepar(i) = dt1.Rows(0)("STCREPAR")
                    sStcMaxAr(i) = dt1.Rows(0)("STCMAXAR")

                    DtEntrArm(i) = dt1.Rows(0)("DtEntr")
                    dUltLiq(i) = dt1.Rows(0)("UltPrCLi")
                    dUltBruto(i) = dt1.Rows(0)("UltPrCBr")
                    dCustosAD(i) = dt1.Rows(0)("CustosAD")

                    bOk = True

                Next dRow


            End If

        Else

            '------------------------------------------------------
            '   PASSA LINHAS DO CONTROLO ["B_EXISTENC_NSERIE"]
            '   PARA ZONA DE ARRAYS [COM CONTROLO DE NUMERO DE SÉRIE]
            '------------------------------------------------------
            dt = oImportar.LerExistNserie(sArt_A)

            ' Each serial-number row becomes one slot of quantity 1, so a warehouse holding three
            ' serial numbers yields three slots with the same warehouse values.
            For Each dRow As DataRow In dt.Rows
                i = i + 1
                ReDim Preserve sArm_A(i)
                ReDim Preserve dQuant_A(i)
                ReDim Preserve dPcm_A(i)
                ReDim Preserve NSerie_A(i)

                ReDim Preserve dExist_Zero(i)
                ReDim Preserve dVlr_Zero(i)
                ReDim Preserve sLocal(i)
                ReDim Preserve sStcMinAr(i)
                ReDim Preserve sStcRepar(i)
                ReDim Preserve sStcMaxAr(i)

                ReDim Preserve DtEntrArm(i)
                ReDim Preserve dUltLiq(i)
                ReDim Preserve dUltBruto(i)

                ReDim Preserve dCustosAD(i)

                sArm_A(i) = dRow.Item("Armazem")
                dQuant_A(i) = 1
                NSerie_A(i) = dRow.Item("NumSer")

                ' The average cost and settings for the slot come from the item's row for that
                ' warehouse.
                dt1 = oImportar.LerArmazem(sArt_A, sArm_A(i))
                If dt1.Rows.Count > 0 Then
                    If dt1.Rows(0)("Existenc") = 0 Then
                        dPcm_A(i) = 0
                    Else
                        dPcm_A(i) = Math.Round(dt1.Rows(0)("VlrExist") / dt1.Rows(0)("Existenc"), 6)
                    End If
                Else
                    dPcm_A(i) = 0
                End If

                dExist_Zero(i) = dt1.Rows(0)("EXISTENCIAZERAR")
                dVlr_Zero(i) = dt1.Rows(0)("VLREXISTZERAR")
                sLocal(i) = dt1.Rows(0)("Local")
                sStcMinAr(i) = dt1.Rows(0)("STCMINAR")
                sStcRepar(i) = dt1.Rows(0)("STCREPAR")
                sStcMaxAr(i) = dt1.Rows(0)("STCMAXAR")

                DtEntrArm(i) = dt1.Rows(0)("DtEntr")
                dUltLiq(i) = dt1.Rows(0)("UltPrCLi")
                dUltBruto(i) = dt1.Rows(0)("UltPrCBr")

                dCustosAD(i) = dt1.Rows(0)("CustosAD")

                bOk = True

            Next dRow

        End If

    End Sub

    ''' <summary>
    ''' Builds the line arrays from LerArmazens' slots and creates two documents with the same
    ''' quantities, costs and warehouses. The first is an exit ("S") for the old code with the exit
    ''' sector, type and series. The second is an entry ("E") for the new code with the entry
    ''' fields.
    ''' </summary>
    Public Sub GravaDocumentos(sArt_A As String, sDescr_An As String, sArt_N As String, sDescr_Nv As String, ByVal sArm_A() As String, ByVal dQuant_A() As Decimal, ByVal dPcm_A() As Decimal,
                               ByVal NSerie_A() As String, bControlaNSerie As Boolean, ByVal NossoLote() As String, ByVal VossoLote() As String, ByVal DataValidade() As Date, bControlaLotes As Boolean, ByRef lNoDocFinalEPR As Long, ByRef lNoDocFinalCIN As Long)
        Dim sMsg As String = String.Empty
        Dim lNoDoc As Long

        Dim sArtigoAN(0) As String
        Dim sArtigoNv(0) As String
        Dim sQuant(0) As Decimal
        Dim dPcm(0) As Decimal
        Dim sDescricaoAn(0) As String
        Dim sDescricaoNv(0) As String
        Dim sArm(0) As String
        Dim iTipoLinha(0) As Int16
        Dim dDesconto(0) As Decimal
        Dim sDesconto(0) As String
        Dim sNumSerie(0) As String
        Dim sNossoLote(0) As String
        Dim sVossoLote(0) As String
        Dim sDataValidade(0) As Date
        Dim iControlo As Short

        ' UBound(sArm_A) equals the slot count because slot 0 is not used; the caller only gets
        ' here with at least one slot.
        For iControlo = 1 To UBound(sArm_A)

            ReDim Preserve sArtigoAN(iControlo)
            ReDim Preserve sArtigoNv(iControlo)
            ReDim Preserve sQuant(iControlo)
            ReDim Preserve dPcm(iControlo)
            ReDim Preserve sDescricaoAn(iControlo)
            ReDim Preserve sDescricaoNv(iControlo)
            ReDim Preserve sArm(iControlo)
            ReDim Preserve iTipoLinha(iControlo)
            ReDim Preserve dDesconto(iControlo)
            ReDim Preserve sDesconto(iControlo)
            ReDim Preserve sNumSerie(iControlo)
            ReDim Preserve sNossoLote(iControlo)
            ReDim Preserve sVossoLote(iControlo)
            ReDim Preserve sDataValidade(iControlo)

            sArtigoAN(iControlo) = sArt_A
            sArtigoNv(iControlo) = sArt_N
            sQuant(iControlo) = dQuant_A(iControlo)
            dPcm(iControlo) = dPcm_A(iControlo)
            sDescricaoAn(iControlo) = sDescr_An
            sDescricaoNv(iControlo) = sDescr_Nv
            sArm(iControlo) = sArm_A(iControlo)
            ' Every line is an item line with no discount.
            iTipoLinha(iControlo) = 1

            dDesconto(iControlo) = 0
            sDesconto(iControlo) = ""

            ' Serial and lot arrays are filled only when the item uses them; otherwise their slots
            ' keep default values.
            If bControlaNSerie = True Then
                sNumSerie(iControlo) = NSerie_A(iControlo)
            End If

            If bControlaLotes = True Then
                sNossoLote(iControlo) = NossoLote(iControlo)
                sVossoLote(iControlo) = VossoLote(iControlo)
                sDataValidade(iControlo) = DataValidade(iControlo)
            End If

        Next

        ' Exit document: type "S", price type 6, third-party type 3, with the exit sector as both
        ' third party and sector, and the Tb_Processo text as process.
        Call CriaDOC("S", 6, 3, Tb_Set_Sai.Text, Tb_Set_Sai.Text, Tb_Doc_Sai.Text, Tb_Ser_Sai.Text,
                     lNoDoc, sArtigoAN, sDescricaoAn, sQuant, dPcm, sArm, iTipoLinha, dDesconto, sDesconto, Tb_Processo.Text,
                     sNumSerie, bControlaNSerie, sNossoLote, sVossoLote, sDataValidade, bControlaLotes)

        ' Holds the exit number, or 0 when that insert failed, since lNoDoc started at 0.
        lNoDocFinalCIN = lNoDoc

        ' Reset before the entry insert because CriaDOC leaves the number untouched on failure;
        ' without it, a failed entry would report the exit document's number.
        lNoDoc = 0

        ' Entry document: type "E", price type 4, with the new code and description and the entry
        ' sector, type and series.
        Call CriaDOC("E", 4, 3, Tb_Set_Ent.Text, Tb_Set_Ent.Text, Tb_Doc_Ent.Text, Tb_Ser_Ent.Text,
                     lNoDoc, sArtigoNv, sDescricaoNv, sQuant, dPcm, sArm, iTipoLinha, dDesconto, sDesconto, Tb_Processo.Text,
                     sNumSerie, bControlaNSerie, sNossoLote, sVossoLote, sDataValidade, bControlaLotes)

        lNoDocFinalEPR = lNoDoc
    End Sub

    ''' <summary>
    ''' Builds and inserts one stock document through the API. Lines run from index 1 to UBound, so
    ''' slot 0 of every array is ignored. On failure the message is shown and lNumeroFinal keeps its
    ''' value, so the caller stops processing the item.
    ''' </summary>
    Public Sub CriaDOC(sQual As String, iTipoPreco As Int16, iTpterc As Int16, sForn As String, sSetor As String, sTpDoc As String, sSerie As String, ByRef lNumeroFinal As Long,
                       ByVal sArtigos() As String, ByVal sDescr() As String, ByVal dQtd() As Decimal, ByVal dPrUnit() As Decimal, ByVal sArm() As String,
                       ByVal iTipoLinha() As Short, ByVal dDesconto() As Decimal, ByVal sDesconto() As String, sProcesso As String,
                       ByVal sNumSerie() As String, bControlaNSerie As Boolean, sNossoLote() As String, sVossoLote() As String, dDataValidade() As Date, bControlaLotes As Boolean)

        Dim objDoc = New IsiDocComercial()
        Dim itmLin As IsiDocComLine
        Dim oResult As evbeVia.Result

        Dim i As Short

        '----------------------------------
        '   CABEÇALHO DO DOCUMENTO
        '----------------------------------

        objDoc.Header.TipoMovimento = sQual         'tipo movimento:  S /  E /  X    / ...
        objDoc.Header.TipoTerceiro = iTpterc         '3 -> outros / 1 -> fornecedor / 2 -> cliente
        ' Callers pass the sector box as the third party as well as the sector.
        objDoc.Header.Terceiro = sForn
        objDoc.Header.DescontoCabecalho = 0.0             'desconto do cabeçalho (%)

        objDoc.Header.TipoDocumento = sTpDoc
        objDoc.Header.Serie = sSerie

        objDoc.Header.Sector = sSetor

        objDoc.Header.Finaliza = False          'Verdadeiro -> FT   /   Falso -> FA
        objDoc.Header.NumeracaoExterna = False        'Verdadeiro -> Numeração     nos dois campos
        objDoc.Header.NossoNoDocumento = 0              ' zero ==> indicar para o gerar automáticamente
        objDoc.Header.Origem = BaseXGCOApi.NextOrigemDocumento.OutroModulo


        objDoc.Header.TipoPreco = iTipoPreco       'Qual o preço a considerar (1 a 7)

        objDoc.Header.IVAIncluido = 0        'Verdadeiro se o IVA está incluido nos preços
        ' Document and load dates are today's date as dd-MM-yyyy text.
        objDoc.Header.Data = Date.Now.ToString("dd-MM-yyyy")  'Data do Documento
        objDoc.Header.GeraMovContabilistico = False      'Gera movimentos contabilisticos?
        objDoc.Header.Imprime = False        'Documento já com impressão exigida
        objDoc.Header.Observacoes = ""       'Observações do Documento
        objDoc.Header.Processo = sProcesso
        objDoc.Header.VossoNoDocumento = ""        'Referência externa (Nosso Número)
        objDoc.Header.DataCarga = Date.Now.ToString("dd-MM-yyyy")         'Data/Hora de carga do documento
        objDoc.Header.HoraCarga = Format(DateAdd("n", 30, Now), "HH:mm")      'Hora: 30 minutos depois para entrar à frente dos Docs serializados


        '----------------------------------
        '     LINHAS DO DOCUMENTO
        '----------------------------------

        For i = 1 To UBound(sArtigos)

            ' One line for each array slot from 1; quantities and prices are converted to Double.
            itmLin = New IsiDocComLine()

            'Obrigatório
            itmLin.TipoDeLinha = iTipoLinha(i)     'Tipo de linha:1 -> Artigo, 2-> Comentário, 8 -> Mercadorias em Trânsito
            itmLin.Artigo = sArtigos(i)       'Artigo
            itmLin.Quantidade = CType(dQtd(i), Double)
            itmLin.PrecoUnitario = CType(dPrUnit(i), Double)         'Preço Unitário
            '96: Importante definir os desconto ANTES do armazem (senão os descontos não ficam definidos)
            itmLin.Armazem = sArm(i)        'Armazem
            itmLin.Desconto = sDesconto(i)         'Desconto
            itmLin.TaxaDesconto = CType(dDesconto(i), Double)

            If bControlaNSerie = True Then
                itmLin.NumeroSerie = sNumSerie(i)
            End If

            If bControlaLotes = True Then
                itmLin.NossoLote = sNossoLote(i)
                itmLin.VossoLote = sVossoLote(i)
                If dDataValidade(i) = CDate(Date.MinValue) Then
                    itmLin.DataValidadeLote = dDataValidade(i)
                Else
                    itmLin.DataValidadeLote = dDataValidade(i)
                End If

            End If


            'Facultatitvo
            itmLin.Factor = 1.0             'por omissão assume 1
            itmLin.TaxaIva = 0.0          '20 por omissão do Contexto ou da definição Empresa
            itmLin.UseDefaultUnidade = True
            itmLin.Descricao = sDescr(i)          'Coloca-se esta linha apenas se quisermos ficar assim (fica logo em segundo nivel dos docs em consulta)

            '96: Importante definir a quantidade ANTES de indicar o Preço unitário (caso contrário o  PVP do Artigo iria ser assumido  e o desconto considerado seria sobre o PVP definido na tabela de artigos
            itmLin.LinhaDeContagem = i

            ' LinhaDeContagem carries the array index.
            objDoc.Lines.Add(itmLin)

        Next i

        '----------------------------------
        '     GRAVA DOCUMENTO
        ' XPO e Windows
        '----------------------------------
        mDocCom = New DocumentoComercial(mApiXGCO)

        ' On success, the number is read back from header NossoNoDocumento, which was set to 0 to
        ' ask for automatic numbering.
        oResult = mDocCom.InsertFromIsiDoc(objDoc, Nothing)

        'Tratamento de erros
        If oResult.Tipo = evbeVia.Result.EnumResultType.Sucesso Then

            '(Opcional: apenas necessário para devolver ao Processo o No_Documento atribuído
            lNumeroFinal = CLng(objDoc.Header.NossoNoDocumento)


        Else

            Dim msgerro As String = String.Empty

            msgerro = oResult.Mensagem.ToString

            ' The error is only shown; the run carries on and the caller sees the unchanged
            ' number.
            MsgBox(msgerro, MsgBoxStyle.Critical, "Substituir Artigos")

        End If

    End Sub

    ''' <summary>
    ''' Creates isi_SUBST_ART when FaltaTabela reports it missing; runs once at load, after LigaBD.
    ''' </summary>
    Public Sub CriaTabelas()

        '-----------------------------------------------------------
        '   Verifica Tabela [isi_SUBST_ART]
        '-----------------------------------------------------------
        If oImportar.FaltaTabela("isi_SUBST_ART") Then
            Call oImportar.CriaTabela_Subst_Art()
        End If

    End Sub

    ''' <summary>
    ''' Stores the six document fields in the Docs section of the settings file, where the next load
    ''' reads them back.
    ''' </summary>
    Public Sub GravaDados_isi()
        Dim Ficheiro As New Geral.ini
        Ficheiro.FicheiroIni = sPercurso

        Call Ficheiro.Escrever("Docs", "Setor_Ent", Tb_Set_Ent.Text.ToString(), False)
        Call Ficheiro.Escrever("Docs", "Doc_Ent", Tb_Doc_Ent.Text.ToString(), False)
        Call Ficheiro.Escrever("Docs", "Serie_Ent", Tb_Ser_Ent.Text.ToString(), False)
        Call Ficheiro.Escrever("Docs", "Setor_Sai", Tb_Set_Sai.Text.ToString(), False)
        Call Ficheiro.Escrever("Docs", "Doc_Sai", Tb_Doc_Sai.Text.ToString(), False)
        Call Ficheiro.Escrever("Docs", "Serie_Sai", Tb_Ser_Sai.Text.ToString(), False)

        Ficheiro = Nothing

    End Sub

    ''' <summary>
    ''' Applies each slot's saved warehouse settings to the new code. Lot and serial-number items
    ''' can have several slots for one warehouse, which gives repeated calls with the same values
    ''' for it.
    ''' </summary>
    Public Sub Atualiza_ArtArm(sArt As String, sArm() As String, dExist_Zero() As Decimal, dVlr_Zero() As Decimal, sLocal() As String, dStcMinAr() As Decimal, dStcRepAr() As Decimal, dStcMaxAr() As Decimal, dUltPrCLi() As Decimal, dUltPrCBr() As Decimal, dCustosAD() As Decimal)
        Dim intValor As Short
        Dim x As Integer

        intValor = UBound(sArm)

        For x = 1 To intValor
            Call oImportar.AtualizaArtArm(sArt, sArm(x), dExist_Zero(x), dVlr_Zero(x), sLocal(x), dStcMinAr(x), dStcRepAr(x), dStcMaxAr(x), dUltPrCLi(x), dUltPrCBr(x), dCustosAD(x))
        Next

    End Sub

    ''' <summary>
    ''' Writes each slot's saved warehouse entry date back to the old code.
    ''' </summary>
    Public Sub Atualiza_ArtArm_Antigo(sArt As String, sArm() As String, DtEntrArm() As Date)
        Dim intValor As Short
        Dim x As Integer

        intValor = UBound(sArm)

        For x = 1 To intValor
            Call oImportar.AtualizaArtArm_Antigo(sArt, sArm(x), DtEntrArm(x))
        Next

    End Sub

    ''' <summary>
    ''' For each lot slot, updates the old code's lot row and then the new code's, with the same
    ''' warehouse, lot, supplier and dates.
    ''' </summary>
    Public Sub Atualiza_ArtLote(sArt_A As String, sArt_N As String, sArm() As String, NossoLote() As String, VossoLote() As String, DataEntrada() As Date, Fornec() As String, DataValidade() As Date)
        Dim intValor As Short
        Dim x As Integer

        intValor = UBound(sArm)

        For x = 1 To intValor
            Call oImportar.AtualizaArtLote_Antigo(sArt_A, sArm(x), NossoLote(x), VossoLote(x), DataEntrada(x), Fornec(x), DataValidade(x))
            Call oImportar.AtualizaArtLote_Novo(sArt_N, sArm(x), NossoLote(x), VossoLote(x), DataEntrada(x), Fornec(x), DataValidade(x))
        Next
    End Sub

    ''' <summary>
    ''' Reads one GUID through LerGUID_Artigos and passes it, with both codes and the new name, to
    ''' the store-items update and its log. Without a GUID row nothing is changed.
    ''' </summary>
    Public Sub TrataArquivoDigital(sArt_A As String, sArt_N As String, sNome_N As String)
        Dim dt As DataTable
        Dim sGuid As String = String.Empty

        '----------------------------------------------------
        '   LÊ A GUID DO PRODUTO WEBSALE PARA UM ARTIGO
        '----------------------------------------------------
        dt = oImportar.LerGUID_Artigos

        If dt.Rows.Count > 0 Then
            sGuid = dt.Rows(0)("GUID").ToString()

            '--------------------------------------------------
            '   ATUALIZA STORE_ITEMS COM O ID DE SÉRIE
            '   E O CÓDIGO ALTERNATIVO
            '--------------------------------------------------
            Call oImportar.AtualizaStoreItems(sArt_A, sArt_N, sNome_N, sGuid)
            Call oImportar.AtualizaStoreItemsLog(sArt_A, sArt_N, sNome_N, sGuid)

        End If

    End Sub

    ''' <summary>
    ''' Rewrites the entry document's line values with the old code's average cost for each
    ''' warehouse and updates each warehouse of the new code. It then sets the new item's total and
    ''' average cost from the sums.
    ''' </summary>
    Public Sub Martela_GCLIN(lNoDocFinalEPR As Long, sArt As String, dPcm_A() As Decimal, sArm_A() As String)
        Dim dt As DataTable
        Dim dSoma As Decimal
        Dim dDiv As Decimal
        Dim dTotal As Decimal = 0
        Dim dTotQuant As Decimal = 0
        Dim iVez As Short = 0

        ' Lines are found by entry type, series, document number and the current year.
        dt = oImportar.LerDocGCLIN(Tb_Doc_Ent.Text, Tb_Ser_Ent.Text, lNoDocFinalEPR, Year(Now))

        If dt.Rows.Count > 0 Then

            For Each dr As DataRow In dt.Rows
                ' iVez is the first entry of the line's own warehouse: the API puts consecutive lots
                ' or serial numbers of one warehouse into one line, and every entry of a warehouse
                ' carries that warehouse's average cost.
                iVez = Array.IndexOf(sArm_A, dr("Armazem"))
                ' The line value is quantity times average cost rounded to 4 places; for example 3
                ' × 41.833333 = 125.499999 is stored as 125.5000.
                dSoma = Math.Round(dr("Quant") * dPcm_A(iVez), 4)
                Call oImportar.EscreveGCLIN(Tb_Doc_Ent.Text, Tb_Ser_Ent.Text, lNoDocFinalEPR, Year(Now), dr("NumLinha"), dSoma, dPcm_A(iVez))

                ' Running totals over all lines feed AtualizaArtigo after the loop.
                dTotal = dTotal + dSoma
                dTotQuant = dTotQuant + dr("Quant")

                Call oImportar.AtualizaArmazem(dSoma, dPcm_A(iVez), dr("Armazem"), dr("Artigo"))

            Next

            ' The summed line values are rounded to 4 places again before dividing.
            dTotal = Math.Round(dTotal, 4)

            If dTotQuant = 0 Then
                dDiv = 0
            Else
                ' Lines of 2 × 10.5 = 21 and 1 × 12 = 12 give a total of 33 over 3 units, so
                ' AtualizaArtigo gets 33 and 11.000000.
                dDiv = Math.Round(dTotal / dTotQuant, 6)
            End If

            Call oImportar.AtualizaArtigo(dTotal, dDiv, sArt)

        End If

    End Sub

    ''' <summary>
    ''' Same per-line rewrite for the exit document of the old code; no warehouse or item totals are
    ''' touched.
    ''' </summary>
    Public Sub Martela_GCLIN_CIN(lNoDocFinalCIN As Long, dPcm_A() As Decimal, sArm_A() As String)
        Dim dt As DataTable
        Dim dSoma As Decimal
        Dim dTotal As Decimal = 0
        Dim dTotQuant As Decimal = 0
        Dim iVez As Short = 0

        dt = oImportar.LerDocGCLIN(Tb_Doc_Sai.Text, Tb_Ser_Sai.Text, lNoDocFinalCIN, Year(Now))

        If dt.Rows.Count > 0 Then

            For Each dr As DataRow In dt.Rows
                iVez = Array.IndexOf(sArm_A, dr("Armazem"))
                dSoma = Math.Round(dr("Quant") * dPcm_A(iVez), 4)
                Call oImportar.EscreveGCLIN(Tb_Doc_Sai.Text, Tb_Ser_Sai.Text, lNoDocFinalCIN, Year(Now), dr("NumLinha"), dSoma, dPcm_A(iVez))
            Next

        End If

    End Sub

    ''' <summary>
    ''' Runs stored procedure sp_isi_Teste with ArtInicial and ArtFinal as NVarChar parameters, on
    ''' its own connection from mySession. The rows are loaded into a local DataTable and not
    ''' returned.
    ''' </summary>
    Public Sub ExecutaStored(sArtI As String, sArtF As String)

        Dim oAcesso As New Geral.AcessoDados
        oAcesso.ConectionString = mySession.ConnectionString.ToString
        Dim Parameter(1) As SqlParameter

        Dim Dtable As New DataTable
        Parameter(0) = New SqlParameter("ArtInicial", SqlDbType.NVarChar)
        Parameter(0).Value = sArtI
        Parameter(1) = New SqlParameter("ArtFinal", SqlDbType.NVarChar)
        Parameter(1).Value = sArtF

        ' The Using blocks close the connection and dispose of the command even when the call
        ' throws.
        Using oConnection As New SqlConnection(mySession.ConnectionString)

            Using oCommand As New SqlCommand

                With oCommand

                    .Connection = oConnection
                    .CommandType = CommandType.StoredProcedure
                    .CommandText = "sp_isi_Teste"
                    .Parameters.AddRange(Parameter)
                    oConnection.Open()

                End With

                Dim oReader As SqlDataReader = oCommand.ExecuteReader()

                Dtable.Load(oReader)

                oReader.Close()

                oConnection.Close()

            End Using

        End Using

    End Sub

    ''' <summary>
    ''' Delegates to oImportar; Processamento calls it only when U_Ein is "S" and Cb_EIN is ticked.
    ''' </summary>
    Public Sub AtualizaPendentesInternos(sArt_A As String, sArt_N As String)

        Call oImportar.AtualizaPendentesInternos(sArt_A, sArt_N)

    End Sub


End Class
