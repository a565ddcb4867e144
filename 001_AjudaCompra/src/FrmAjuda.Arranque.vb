Imports System.ComponentModel
Imports Geral
Imports VB = Microsoft.VisualBasic
Imports evbeVia
Imports brileVex
Imports System.IO
Imports ISIBase
Imports isiUIComponents2022S
Imports Syncfusion.XlsIO
Imports System.Data.OleDb
Imports Syncfusion.GridExcelConverter
Imports System.Data.SqlClient
Imports System.Data.SqlDbType
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinGrid.ExcelExport
Imports System.Runtime.Versioning

Partial Public Class FrmAjuda
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Startup order matters: Licenciamento may end the process and sets sVersaoAPP, LigaBD builds
    ''' mySession, and Limpar runs only after both combo boxes are filled, because it selects their
    ''' items by index.
    ''' </summary>
    Private Sub FrmAjuda_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Teste As String

        ' VB.Command returns the command-line text after the program name, so starting with the
        ' argument Loja2 makes the settings file Loja2.isi in the folder under the user profile;
        ' with no argument the name AjudaCompra is used.
        Teste = VB.Command
        ' The comparison with the empty string is a string comparison, true for any non-empty
        ' text.
        If Teste > "" Then
            sFicheiroisi = Teste
        Else
            sFicheiroisi = "AjudaCompra"
        End If
        Licenciamento()
        LigaBD()
        LerParametros()
        LerEmpresa()
        KeyPreview = True
        bValidar = False
        Label1.Text = "Licenciado a: " & sLicenciamento
        ' An empty version from the licence is shown as "A".
        Label3.Text = "Versão: " & My.Application.Info.Version.ToString & "  (" & VB.IIf(sVersaoAPP = "", "A", sVersaoAPP) & ")"

        'Carrega listas pendentes
        cb_Contr.Items.Add("Só Controlados")
        cb_Contr.Items.Add("Não Controlados")
        cb_Contr.Items.Add("Todos")

        ' Index 1 of Cb_Opcao is the minimum-stock option that bt_Atual_Click checks before
        ' loading in version "B".
        Cb_Opcao.Items.Add("Necessidades")
        Cb_Opcao.Items.Add("Stock Mínimo")
        Cb_Opcao.Items.Add("Ambos")
        Cb_Opcao.Items.Add("Livre")

        ' Called after the items exist, because setting SelectedIndex beyond the item count throws
        ' ArgumentOutOfRangeException.
        Limpar()

        ' The supplier list is read once at startup and kept in dtFornecGrelha.
        dtFornecGrelha = oDados.ListaFornecedores

        Me.WindowState = FormWindowState.Maximized

    End Sub

    ''' <summary>
    ''' Resets every filter to its default and returns the form to its pre-load state;
    ''' btCancGerar_Click calls it too, so the version-specific layout is applied again on each
    ''' reset.
    ''' </summary>
    Public Sub Limpar()
        Tb_Fornecedor.Text = ""
        Tb_PrArtigo.Text = ""
        ' The first-article box is emptied while the last-article box gets a high string instead
        ' of being left blank.
        Tb_UltArtigo.Text = "zzzzz"
        Tb_Grupo.Text = ""
        Tb_Fam.Text = ""
        Tb_SubFam.Text = ""
        Tb_Arm.Text = ""
        Tb_Ajust.Text = ""

        Dtp_DataEnc.Value = Now
        Dtp_DataPrev.Value = Now
        dtp_UltData.Value = Now
        dtp_PrData.Value = dDataInicial
        dtp_Enc_1.Value = Now
        Dtp_Enc_2.Value = Now
        ' Only the parameter button stays enabled; export, confirm, the grid and the progress bar
        ' stay off until values are loaded again.
        Bt_Param.Enabled = True
        Bt_Excel.Enabled = False
        BtConf.Enabled = False
        Grid.Visible = False
        PB.Visible = False
        Label15.Text = ""

        ' The warehouse box is refilled with sArmazem, so a reset does not leave it empty when a
        ' default exists.
        Tb_Arm.Text = sArmazem

        bt_Marcar.Visible = False

        ' Both indexes must fall within the items added in FrmAjuda_Load, 0 to 2 for cb_Contr and
        ' 0 to 3 for Cb_Opcao, or the assignment throws.
        cb_Contr.SelectedIndex = iControlo
        Cb_Opcao.SelectedIndex = iOpcao
        ' Exactly one of the three check boxes is ticked for values 0, 1 and 2; any other value
        ' leaves the boxes as they were.
        Select Case iDecidir
            Case 0
                Cb_Stk.Checked = True
                Cb_ENF.Checked = False
                Cb_Ctrl.Checked = False
            Case 1
                Cb_Stk.Checked = False
                Cb_ENF.Checked = True
                Cb_Ctrl.Checked = False
            Case 2
                Cb_Stk.Checked = False
                Cb_ENF.Checked = False
                Cb_Ctrl.Checked = True
        End Select

        ' Version "C" shows the two order-date pickers and hides the controlled-article filter
        ' controls.
        If sVersaoAPP = "C" Then
            Lb_Enc_1.Visible = True
            Lb_Enc_2.Visible = True
            dtp_Enc_1.Visible = True
            Dtp_Enc_2.Visible = True
            Label17.Visible = False
            Cb_Ctrl.Visible = False
            Label11.Visible = False
            cb_Contr.Visible = False
        End If

        ' Version "F" shows the orders-only box, ticked by default, and hides the date range
        ' pickers and GB_6.
        If sVersaoAPP = "F" Then
            lb_SoEnc.Visible = True
            Cb_SoEnc.Visible = True
            Cb_SoEnc.Checked = True
            Label13.Visible = False
            Label14.Visible = False
            dtp_PrData.Visible = False
            dtp_UltData.Visible = False
            GB_6.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Works only because KeyPreview is True, so the form sees keys before the focused control.
    ''' KeyData is compared as a whole, so Shift+Enter or Ctrl+Escape are not matched.
    ''' </summary>
    Private Sub FrmAjuda_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        ' Enter moves to the next control, which also triggers that control's Validating handler.
        If e.KeyData = Keys.Enter Then
            e.SuppressKeyPress = True
            SendKeys.Send("{TAB}")
        End If

        ' Escape moves back to the previous control by sending Shift+Tab.
        If e.KeyData = Keys.Escape Then
            e.SuppressKeyPress = True
            SendKeys.Send("+{TAB}")
        End If

    End Sub

    ''' <summary>
    ''' Checks the licence, warns when it is close to expiry, and stores the licensed client name
    ''' and the version letter that picks the layout in Limpar and the loader in bt_Atual_Click.
    ''' </summary>
    Public Sub Licenciamento()
        Dim Dias As Long

        Dim mylicenca As New Geral.Licenca
        mylicenca.Aplicacao = Geral.Licenca.Aplicacoes.Ajuda_Compra
        mylicenca.VersaoApp = My.Application.Info.Version.ToString

        ' On failure End stops the whole process at once, so the Exit Sub after it is never
        ' reached.
        If Not mylicenca.VerificaLicenca Then
            MsgBox(mylicenca.Mensagem, MsgBoxStyle.Critical, "Ajuda à Compra")
            Me.Close()
            End
            Exit Sub
        End If

        ' DateDiff with "d" counts day boundaries crossed, so an expiry ten days ahead gives 10
        ' and the warning below shows it.
        mylicenca.Info()

        'licença
        Dias = DateDiff("d", Now, mylicenca.DataValidade)
        ' The test also holds for 0 and for negative counts, so an expiry date already passed
        ' still produces the message.
        If Dias <= 15 Then
            MsgBox("Faltam " & Dias & " dias para terminar a licença!", MsgBoxStyle.Information, "Ajuda à Compra")
        End If

        sLicenciamento = mylicenca.Cliente
        sVersaoAPP = mylicenca.Versao

    End Sub

    ''' <summary>
    ''' Ensures a settings file exists with complete SQL keys, reads the connection into mySession,
    ''' then checks the external API settings and starts the API.
    ''' </summary>
    Private Sub LigaBD()
        Dim db As String = String.Empty
        'Para a tecla Enter funcionar como o Tab
        Me.KeyPreview = True
        Dim sFicheiroicgx As String

        Dim [myBase] As New Geral.Base
        [myBase].Directoria_Criar(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile) & "\Lorveno")
        [myBase] = Nothing

        ' The settings file name comes from sFicheiroisi, set in FrmAjuda_Load from the command
        ' line.
        db = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile) & "\Lorveno\" & sFicheiroisi & ".isi"
        mySession = New cl_sessao With {.FicheiroIni = db}

        Dim StConnectionString As String = String.Empty
        Dim Servidor As String = String.Empty
        Dim SqlUser As String = String.Empty
        Dim SqlPassword As String = String.Empty
        Dim NomeBaseDados As String = String.Empty
        Dim myIni As New Geral.ini With {.FicheiroIni = db}

        ' A missing file, or one lacking any of the four SQL keys, sends the user to
        ' Ligacaodados_Criar; if that returns False the process ends.
        If Not File.Exists(mySession.FicheiroIni.ToString) Then
            Dim Base As New Geral.Base
            If Not Base.Ligacaodados_Criar(mySession.FicheiroIni.ToString) Then
                Base = Nothing
                End
            End If
        Else
            If myIni.Ler("SQL", "Servidor") = "" Or
               myIni.Ler("Sql", "Username") = "" Or
               myIni.Ler("Sql", "Password") = "" Or
               myIni.Ler("Sql", "Empresa") = "" Then

                Dim myBaseDados As New Geral.Base

                If Not myBaseDados.Ligacaodados_Criar(mySession.FicheiroIni.ToString) Then
                    myBaseDados = Nothing
                    End
                End If
            End If
        End If

        Dim myBaseDados_b As New Geral.Base
        ' The five local values are copied into mySession only when LigacaoBaseDados returns True;
        ' otherwise mySession keeps just the settings file path set above.
        If myBaseDados_b.LigacaoBaseDados(StConnectionString, Servidor, SqlUser, SqlPassword, NomeBaseDados, mySession.FicheiroIni.ToString) Then
            With mySession
                .ConnectionString = StConnectionString
                .Servidor = Servidor.ToString
                .SqlUser = SqlUser.ToString
                .SqlPassword = SqlPassword.ToString
                .NomeBaseDados = NomeBaseDados
                .FicheiroIni = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile) & "\Lorveno\" & sFicheiroisi & ".isi"
            End With
        End If
        myBaseDados_b = Nothing

        Dim mySistema As New Geral.Sistema
        mySistema = Nothing

        myBaseDados_b = Nothing

        sFicheiroicgx = db

        Dim mysage As New Geral.cl_Sage100c
        With mysage
            .FicheiroIni = mySession.FicheiroIni
            .Ler()

            ' If any one of the five API settings is empty, the settings dialog opens so they can
            ' be filled before the API is started.
            If .PercursoSage = "" Or .Password = "" Or .PercursoLog = "" Or .Empresa = "" Or .User = "" Then
                Dim frmSage As New Geral.Sage100C
                With frmSage
                    .FicheiroIni = mySession.FicheiroIni
                    .ShowDialog()
                End With
                frmSage = Nothing
            Else
            End If
        End With

        mysage = Nothing
        ' ApiInicializar reads the settings back from the file, so values saved in the dialog
        ' above are used.
        Dim apiResult As evbeVia.Result = ApiInicializar()
        ' A failed start only shows its message; loading of the form continues.
        If apiResult.Tipo <> CE_TipoResultado.TR_DadosObtidosSucesso Then
            Dim Msg As String = String.Empty

            Msg = apiResult.Mensagem.ToString()
            MsgBox(Msg, MsgBoxStyle.Critical, "Ajuda à Compra")
        End If

        mySistema = Nothing

        myBaseDados_b = Nothing

    End Sub

    ''' <summary>
    ''' Reads the five API settings from the settings file and starts the shared mApiXGCO object
    ''' with them, returning the result of Inicializar.
    ''' </summary>
    Private Function ApiInicializar() As evbeVia.Result
        ApiInicializar = Nothing
        Dim Empresa As String
        Dim PathLog As String
        Dim PathEmp As String
        Dim User As String
        Dim Password As String

        Dim mySage As New Geral.cl_Sage100c
        With mySage
            .FicheiroIni = mySession.FicheiroIni
            .Ler()

            PathEmp = .PercursoSage
            PathLog = .PercursoLog
            Empresa = .Empresa
            User = .User
            Password = .Password

        End With

        mySage = Nothing

        ' The API object is created once and reused on later calls, keeping its version setting.
        If IsNothing(mApiXGCO) Then
            mApiXGCO = New BaseXGCOApi
            mApiXGCO.VersaoGestaoEmpresarial = BaseXGCOApi.VersoesGestaoEmpresarial.PRIMAVERA2022S
        End If

        ' The user name and password are passed twice, once for each pair of credentials that
        ' Inicializar takes.
        ApiInicializar = mApiXGCO.Inicializar(PathEmp, PathLog, Empresa, User, Password, User, Password)

    End Function

    ''' <summary>
    ''' Always reports success without looking at Terminar; it needs mApiXGCO to exist, so it must
    ''' follow ApiInicializar.
    ''' </summary>
    Private Function ApiFinalizar() As evbeVia.Result
        ApiFinalizar = New evbeVia.Result(CE_TipoResultado.TR_DadosObtidosSucesso, "")
        mApiXGCO.Terminar()
    End Function

    Private Sub Bt_sair_Click(sender As Object, e As EventArgs) Handles Bt_sair.Click
        ' The flag is set before Close so it is already True when the Closing handler runs.
        Me.myQueroSair = True
        Me.Close()
    End Sub

    Private Sub btCancGerar_Click(sender As Object, e As EventArgs) Handles btCancGerar.Click
        Limpar()
        Tb_Fornecedor.Select()
    End Sub

    ''' <summary>
    ''' Closing is never cancelled here and always marks the form as leaving.
    ''' </summary>
    Private Sub FrmAjuda_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        myQueroSair = True
        e.Cancel = False
    End Sub

    ''' <summary>
    ''' Opens the supplier picker; a chosen code is written and Tab is sent so the box's Validating
    ''' handler checks it at once.
    ''' </summary>
    Private Sub Bt_Forn_Click(sender As Object, e As EventArgs) Handles Bt_Forn.Click
        Dim myLista As New Cl_Listas
        Dim Tmp As String = String.Empty

        Tmp = myLista.Fornecedores

        If Tmp > "" Then
            Tb_Fornecedor.Text = Tmp.ToString
            ' Focus is put back on the box first, so the sent Tab leaves this box and not
            ' whichever control had focus while the picker was open.
            Tb_Fornecedor.Select() 'Correção do focus
            SendKeys.Send("{TAB}")
        Else
            Tb_Fornecedor.Select()
        End If

        myLista = Nothing

    End Sub

    ''' <summary>
    ''' Ctrl+L in the box opens the same picker as the button.
    ''' </summary>
    Private Sub Tb_Fornecedor_KeyUp(sender As Object, e As KeyEventArgs) Handles Tb_Fornecedor.KeyUp
        Dim KeyCode As System.Windows.Forms.Keys = Keys.KeyCode
        Select Case e.KeyCode
            Case Keys.L
                If e.Control Then
                    Bt_Forn_Click(sender, e)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' An empty supplier is accepted without a lookup.
    ''' </summary>
    Private Sub Tb_Fornecedor_Validating(sender As Object, e As CancelEventArgs) Handles Tb_Fornecedor.Validating
        If Trim(Tb_Fornecedor.Text) = "" Then Exit Sub

        Dim myLista As List(Of String)
        Dim myVal As New Cl_Validacoes

        myLista = myVal.Fornecedores(Tb_Fornecedor.Text)
        ' A first list item of "0" means the code was not found.
        If myLista(0) = "0" Then
            ' Cancelling keeps focus in the box; the text is then cleared, so the next attempt to
            ' leave passes through the empty-text exit.
            e.Cancel = True
            MsgBox("O Fornecedor indicado não existe!", MsgBoxStyle.Information, "Ajuda à Compra")
            Tb_Fornecedor.Text = ""
        Else

            e.Cancel = False
        End If

    End Sub

    ''' <summary>
    ''' Same picker flow as the supplier button, filling the first-article box.
    ''' </summary>
    Private Sub bt_PrArtigo_Click(sender As Object, e As EventArgs) Handles bt_PrArtigo.Click
        Dim myLista As New Cl_Listas
        Dim Tmp As String = String.Empty

        Tmp = myLista.Artigos

        If Tmp > "" Then
            Tb_PrArtigo.Text = Tmp.ToString
            Tb_PrArtigo.Select() 'Correção do focus
            SendKeys.Send("{TAB}")
        Else
            Tb_PrArtigo.Select()
        End If

        myLista = Nothing

    End Sub

    ''' <summary>
    ''' Same picker flow, filling the last-article box.
    ''' </summary>
    Private Sub Bt_UltArt_Click(sender As Object, e As EventArgs) Handles Bt_UltArt.Click
        Dim myLista As New Cl_Listas
        Dim Tmp As String = String.Empty

        Tmp = myLista.Artigos

        If Tmp > "" Then
            Tb_UltArtigo.Text = Tmp.ToString
            Tb_UltArtigo.Select() 'Correção do focus
            SendKeys.Send("{TAB}")
        Else
            Tb_UltArtigo.Select()
        End If

        myLista = Nothing

    End Sub

    Private Sub Tb_UltArtigo_KeyUp(sender As Object, e As KeyEventArgs) Handles Tb_UltArtigo.KeyUp
        Dim KeyCode As System.Windows.Forms.Keys = Keys.KeyCode
        Select Case e.KeyCode
            Case Keys.L
                If e.Control Then
                    Bt_UltArt_Click(sender, e)
                End If
        End Select
    End Sub
    Private Sub Tb_PrArtigo_KeyUp(sender As Object, e As KeyEventArgs) Handles Tb_PrArtigo.KeyUp
        Dim KeyCode As System.Windows.Forms.Keys = Keys.KeyCode
        Select Case e.KeyCode
            Case Keys.L
                If e.Control Then
                    bt_PrArtigo_Click(sender, e)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Warehouse picker; bValidar is raised before the Tab and lowered again by Tb_Arm_Validating.
    ''' </summary>
    Private Sub Bt_Arm_Click(sender As Object, e As EventArgs) Handles Bt_Arm.Click
        Dim myLista As New Cl_Listas
        Dim Tmp As String

        Tmp = myLista.Armazens

        If Tmp > "" Then
            Tb_Arm.Text = Tmp.ToString
            Tb_Arm.Select() 'Correção do focus
            bValidar = True
            SendKeys.Send("{TAB}")
        Else
            Tb_Arm.Select()
        End If
        myLista = Nothing
    End Sub

    ''' <summary>
    ''' Checks a non-empty warehouse code; an empty one is accepted.
    ''' </summary>
    Private Sub Tb_Arm_Validating(sender As Object, e As CancelEventArgs) Handles Tb_Arm.Validating
        Dim myLista As List(Of String)
        Dim myVal As New Cl_Validacoes


        If Trim(Tb_Arm.Text) > "" Then

            myLista = myVal.Armazem(Tb_Arm.Text)
            If myLista(0) = "0" Then
                e.Cancel = True
                Tb_Arm.Text = ""
                MsgBox("O Armazém indicado não existe!", MsgBoxStyle.Information, "Ajuda à Compra")
            Else
                e.Cancel = False
            End If

        End If
        ' Cleared on every exit, whether the code was valid, invalid or empty.
        bValidar = False

    End Sub

    Private Sub Tb_Arm_KeyUp(sender As Object, e As KeyEventArgs) Handles Tb_Arm.KeyUp
        Dim KeyCode As System.Windows.Forms.Keys = Keys.KeyCode
        Select Case e.KeyCode
            Case Keys.L
                If e.Control Then
                    Bt_Arm_Click(sender, e)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Group picker; like the warehouse, it raises bValidar before sending Tab.
    ''' </summary>
    Private Sub Bt_Grupo_Click(sender As Object, e As EventArgs) Handles Bt_Grupo.Click
        Dim myLista As New Cl_Listas
        Dim Tmp As String

        Tmp = myLista.Grupos
        If Tmp > "" Then
            Tb_Grupo.Text = Tmp.ToString
            Tb_Grupo.Select() 'Correção do focus
            bValidar = True
            SendKeys.Send("{TAB}")
        Else
            Tb_Grupo.Select()
        End If

        myLista = Nothing

    End Sub

    Private Sub Tb_Grupo_KeyUp(sender As Object, e As KeyEventArgs) Handles Tb_Grupo.KeyUp
        Dim KeyCode As System.Windows.Forms.Keys = Keys.KeyCode
        Select Case e.KeyCode
            Case Keys.L
                If e.Control Then
                    Bt_Grupo_Click(sender, e)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Family and subfamily depend on the group, so both are cleared whenever a non-empty group is
    ''' validated, even when leaving an unchanged group.
    ''' </summary>
    Private Sub Tb_Grupo_Validating(sender As Object, e As CancelEventArgs) Handles Tb_Grupo.Validating
        Dim myLista As List(Of String)
        Dim myVal As New Cl_Validacoes

        If Trim(Tb_Grupo.Text) > "" Then

            myLista = myVal.Grupo(Tb_Grupo.Text)
            If myLista(0) = "0" Then
                e.Cancel = True
                Tb_Grupo.Text = ""
                Tb_Fam.Text = ""
                Tb_SubFam.Text = ""
                MsgBox("O Grupo indicado não existe!", MsgBoxStyle.Information, "Ajuda à Compra")

            Else
                Tb_Fam.Text = ""
                Tb_SubFam.Text = ""
                e.Cancel = False
            End If

        End If

        bValidar = False

    End Sub

    ''' <summary>
    ''' The family list is filtered by the group currently typed.
    ''' </summary>
    Private Sub Bt_Fam_Click(sender As Object, e As EventArgs) Handles Bt_Fam.Click
        Dim myLista As New Cl_Listas
        Dim Tmp As String = String.Empty

        Tmp = myLista.Familias(Tb_Grupo.Text.ToString)

        If Tmp > "" Then
            Tb_Fam.Text = Tmp.ToString
            Tb_Fam.Select() 'Correção do focus
            SendKeys.Send("{TAB}")
        Else
            Tb_Fam.Select()
        End If

        myLista = Nothing

    End Sub

    Private Sub Tb_Fam_KeyUp(sender As Object, e As KeyEventArgs) Handles Tb_Fam.KeyUp
        Dim KeyCode As System.Windows.Forms.Keys = Keys.KeyCode
        Select Case e.KeyCode
            Case Keys.L
                If e.Control Then
                    Bt_Fam_Click(sender, e)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' The family is checked together with the group, and a valid family clears the subfamily,
    ''' which depends on it.
    ''' </summary>
    Private Sub Tb_Fam_Validating(sender As Object, e As CancelEventArgs) Handles Tb_Fam.Validating
        If Trim(Tb_Fam.Text) = "" Then Exit Sub

        Dim myLista As List(Of String)
        Dim myVal As New Cl_Validacoes

        myLista = myVal.Familia(Tb_Grupo.Text.ToString, Tb_Fam.Text.ToString)
        If myLista(0) = "0" Then
            e.Cancel = True
            MsgBox("A Família indicada não existe!", MsgBoxStyle.Information, "Ajuda à Compra")
            Tb_Fam.Text = ""
            Tb_SubFam.Text = ""
        Else
            Tb_SubFam.Text = ""
            e.Cancel = False
        End If

    End Sub

    ''' <summary>
    ''' The subfamily list is filtered by both group and family.
    ''' </summary>
    Private Sub Bt_SubFam_Click(sender As Object, e As EventArgs) Handles Bt_SubFam.Click
        Dim myLista As New Cl_Listas
        Dim Tmp As String = String.Empty

        Tmp = myLista.SubFamilias(Tb_Grupo.Text.ToString, Tb_Fam.Text.ToString)

        If Tmp > "" Then
            Tb_SubFam.Text = Tmp.ToString
            Tb_SubFam.Select()
            SendKeys.Send("{TAB}")
        Else
            Tb_SubFam.Select()
        End If


        myLista = Nothing

    End Sub

    ''' <summary>
    ''' The subfamily is checked against the group and family together.
    ''' </summary>
    Private Sub Tb_SubFam_Validating(sender As Object, e As CancelEventArgs) Handles Tb_SubFam.Validating
        If Trim(Tb_SubFam.Text) = "" Then Exit Sub

        Dim myLista As List(Of String)
        Dim myVal As New Cl_Validacoes

        myLista = myVal.SubFamilia(Tb_Grupo.Text.ToString, Tb_Fam.Text.ToString, Tb_SubFam.Text.ToString)
        If myLista(0) = "0" Then
            e.Cancel = True
            MsgBox("A SubFamília indicada não existe!", MsgBoxStyle.Information, "Ajuda à Compra")
            Tb_SubFam.Text = ""
        Else
            e.Cancel = False
        End If

    End Sub

    Private Sub Tb_SubFam_KeyUp(sender As Object, e As KeyEventArgs) Handles Tb_SubFam.KeyUp
        Dim KeyCode As System.Windows.Forms.Keys = Keys.KeyCode
        Select Case e.KeyCode
            Case Keys.L
                If e.Control Then
                    Bt_SubFam_Click(sender, e)
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Lets digits, control keys and the decimal separator through, blocking letters, symbols and
    ''' other punctuation.
    ''' </summary>
    Private Sub Tb_Ajust_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Tb_Ajust.KeyPress

        If Char.IsPunctuation(e.KeyChar) And Not e.KeyChar.ToString = DecimalSeparator Then
            e.Handled = True
        ElseIf Char.IsLetter(e.KeyChar) Then
            e.Handled = True
        ElseIf Char.IsSymbol(e.KeyChar) Then
            e.Handled = True
        End If

        ' With a comma separator any punctuation key, "." included, is turned into ","; with any
        ' other separator a typed comma is turned into that separator.
        If DecimalSeparator = "," Then
            If Char.IsPunctuation(e.KeyChar) Then
                e.KeyChar = CChar(DecimalSeparator)
                e.Handled = False
            End If
        ElseIf e.KeyChar.ToString = "," Then
            e.KeyChar = CChar(DecimalSeparator)
            e.Handled = False
        End If


    End Sub

    ''' <summary>
    ''' Keeps at most one decimal separator in the box.
    ''' </summary>
    Private Sub Tb_Ajust_TextChanged(sender As Object, e As EventArgs) Handles Tb_Ajust.TextChanged
        If Tb_Ajust.Text.Contains(DecimalSeparator) Then


            Dim myPosicaoSeparadorInicio As Integer = Tb_Ajust.Text.IndexOf(DecimalSeparator)
            Dim myPosicaoSeparadorFim As Integer = Tb_Ajust.Text.LastIndexOf(DecimalSeparator)


            ' With two separators, the one just before the caret is removed if the caret follows
            ' one, else the last one. For "1,5," with the caret at the end the comma at index 3
            ' goes, giving "1,5".
            If Not myPosicaoSeparadorInicio = myPosicaoSeparadorFim Then

                Dim myAntes As Integer = Tb_Ajust.SelectionStart - 1
                If myAntes < 0 OrElse Not Tb_Ajust.Text.Substring(myAntes, 1) = DecimalSeparator Then myAntes = myPosicaoSeparadorFim
                ' Setting Text raises this handler again, which removes one more separator each
                ' time until only one is left.
                Tb_Ajust.Text = Tb_Ajust.Text.Remove(myAntes, 1)
                Tb_Ajust.SelectionStart = myAntes

            End If
        End If
    End Sub

    ''' <summary>
    ''' The typed text goes through TransformaEmDouble and is shown again with two decimals, e.g.
    ''' "12,5" becomes "12,50" under a comma culture.
    ''' </summary>
    Private Sub Tb_Ajust_LostFocus(sender As Object, e As EventArgs) Handles Tb_Ajust.LostFocus
        Dim Memoria As Decimal
        Dim Tmp As Object
        Tmp = Tb_Ajust.Text.ToString

        Memoria = TransformaEmDouble(Tmp)
        Tb_Ajust.Text = Memoria.ToString("n2")
    End Sub

    Private Sub bt_Atual_Click(sender As Object, e As EventArgs) Handles bt_Atual.Click
        ' Version "B" refuses the minimum-stock option without a warehouse; every other case loads
        ' values through the loader for the licensed version.
        If sVersaoAPP = "B" And Tb_Arm.Text = "" And Cb_Opcao.SelectedIndex = 1 Then
            MsgBox("Deve preencher o Armazém!", MsgBoxStyle.Information, "Ajuda à Compra")
        Else
            bLimpaFiltros = True

            If sVersaoAPP = "C" Then
                CarregaValores_VC()
            ElseIf sVersaoAPP = "F" Then
                CarregaValores_VF()
            Else
                CarregaValores()
            End If
        End If
        ' Reset after every click, including when only the warehouse message was shown.
        myQueroSair = False

    End Sub

End Class
