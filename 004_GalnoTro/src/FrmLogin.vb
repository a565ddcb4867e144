Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.IO
Imports System.Security.Cryptography
Imports evbeVia
Imports brileVex

#Region "Estruturas"

#End Region

''' <summary>
''' Runs the application's startup checks and then logs a user in. When first shown, the form steps
''' through licence checking, creating and reading the settings file, database connection, Sage 100C
''' API setup, version check and database update, then pre-fills the last saved user name. The OK
''' button checks the credentials, copies the user's details into the shared mySession, sets
''' PodeSeguir and hides the form; the exit button shuts the API down and hides with PodeSeguir
''' False. Load must run before Shown, because it creates mySession and sets sFicheiroisi, which
''' Shown, GravaLogin and ApiInicializar all depend on.
''' </summary>
Public Class FrmLogin
#Region "variaveis"
    ''' <summary>
    ''' Set True only after a successful login and False on exit; both paths hide rather than close
    ''' the form, so this public flag stays readable afterwards.
    ''' </summary>
    Public PodeSeguir As Boolean = False
    Dim myDataTable As DataTable

    ''' <summary>
    ''' Set by the exit button; once True, the user-name Validating handler never cancels.
    ''' </summary>
    Private myQueroSair As Boolean = False


    ''' <summary>
    ''' Base name of the .isi settings file, taken in Load from the command line or the product
    ''' name; Load, Shown and GravaLogin each build the same path from it.
    ''' </summary>
    Private sFicheiroisi As String

    Private Const SageConf_Bisiness_win As String = "Business.win"
    Private Const SageConf_100c_win As String = "100c.win"
#End Region


#Region "Botoes"
    ''' <summary>
    ''' Ordinary users are checked through Cl_Utilizadores; on success, the name, level, company and
    ''' email values left in the locals passed to it are copied into mySession before the form
    ''' hides.
    ''' </summary>
    Private Sub bt_ok_Click(sender As Object, e As EventArgs) Handles bt_ok.Click
        Dim Utilizador_Nome As String = String.Empty
        Dim Utilizador_Nivel As Integer = 0
        Dim Utilizador_Code_Empresa As String = String.Empty
        Dim Utilizador_Nome_Empresa As String = String.Empty
        Dim Utilizador_Email As String = String.Empty

        ' The special user name bypasses the user table: it gets level 99 and no company, and its
        ' name is not saved by GravaLogin.
        If tb_Utilizador.Text.ToString = "LORVENO" Then
            Dim myPassword As String
            myPassword = CStr(Now.Year + Now.Month + Now.Day)
            If tb_password.Text = myPassword Then
                mySession.User_Id = tb_Utilizador.Text.ToString
                mySession.User_Name = tb_Utilizador.Text.ToString
                mySession.User_Nivel = 99
                PodeSeguir = True
                Me.Hide()
            Else
                MsgBox("Password errada", MsgBoxStyle.Critical, "Login")
            End If
        Else
            Dim myUti As New Cl_Utilizadores
            If myUti.Utilizador_ValidarPassword(tb_Utilizador.Text, tb_password.Text, Utilizador_Nome, Utilizador_Nivel, Utilizador_Code_Empresa, Utilizador_Nome_Empresa, Utilizador_Email) = True Then
                mySession.User_Id = tb_Utilizador.Text.ToString
                mySession.User_Name = Utilizador_Nome.ToString
                mySession.User_Nivel = Utilizador_Nivel
                mySession.Empresa_Uso = Utilizador_Code_Empresa.ToString
                mySession.Empresa_Uso_Nome = Utilizador_Nome_Empresa.ToString
                mySession.User_Mail = Utilizador_Email
                PodeSeguir = True
                Me.Hide()
                ' Saving the name lets Shown pre-fill the user box and focus the password box on
                ' the next start.
                GravaLogin()
            Else
                MsgBox("Password errada", MsgBoxStyle.Critical, "Login")

            End If
        End If

    End Sub

    ''' <summary>
    ''' Writes the current user name under section Diversos, key Login, of the same .isi file that
    ''' Load assigned to mySession.
    ''' </summary>
    Public Sub GravaLogin()
        Dim fic As String
        fic = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile) & "\LORVENO\" & sFicheiroisi & ".isi"
        Dim Obj_Ini As New Geral.ini
        Obj_Ini.FicheiroIni = fic
        Dim sRet As String = Obj_Ini.Ler("Diversos", "Login", False)
        Obj_Ini.Escrever("Diversos", "Login", tb_Utilizador.Text, False)
        Obj_Ini = Nothing
    End Sub

    ''' <summary>
    ''' Finishes the Sage API session through ApiFinalizar; Shown also calls this handler directly
    ''' when API start-up fails.
    ''' </summary>
    Private Sub bt_Sair_Click(sender As Object, e As EventArgs) Handles bt_Sair.Click
        myQueroSair = True
        PodeSeguir = False
        Dim result As evbeVia.Result
        result = ApiFinalizar()
        Me.Hide()
    End Sub

#End Region

#Region "Formulario"
    ''' <summary>
    ''' Turns Enter into Tab, so leaving the user box with Enter still triggers its Validating
    ''' check; SuppressKeyPress keeps the Enter key from reaching the focused control.
    ''' </summary>
    Private Sub FrmLogin_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyData = Keys.Enter Then
            e.SuppressKeyPress = True
            SendKeys.Send("{TAB}")
        End If
    End Sub
    Private Sub FrmLogin_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim fic As String = String.Empty

        ' Needed so the form receives KeyDown before its child controls.
        KeyPreview = True
        lb_LorveNo.Text = My.Application.Info.CompanyName.ToString
        lb_LorveNo.Links.Add(0, lb_LorveNo.Text.Length(), "www.lorveno.example")
        lb_NomeAplicacao.Text = My.Application.Info.Description.ToString
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        lb_copywrite.Text = "Copyright LorveNo, lda  ©" & "2005 - " & Now.Year.ToString
        lb_versao.Text = "Versão: " & My.Application.Info.Version.ToString

        With pb_Progresso
            ' Shown later raises Maximum to 5, matching its five progress steps.
            .Maximum = 3
            .Minimum = 0
            .Value = 0
        End With

        ' Command() returns the whole argument string; for example, starting with the argument
        ' Obra gives the file LORVENO\Obra.isi under the user profile.
        Dim sValorLinha As String = Command()
        If sValorLinha <> "" Then
            sFicheiroisi = sValorLinha
        Else
            sFicheiroisi = Application.ProductName
        End If
        fic = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile) & "\LORVENO\" & sFicheiroisi & ".isi"
        ' The session is created here, so every later handler that touches mySession depends on
        ' Load having run first.
        mySession = New cl_sessao
        mySession.FicheiroIni = fic
    End Sub


    ''' <summary>
    ''' Each stage adds one to the progress bar, and the five increments take it from 0 to the
    ''' Maximum of 5; an invalid licence ends the process, and a failed API start exits through the
    ''' exit handler.
    ''' </summary>
    Private Sub FrmLogin_Show(sender As Object, e As EventArgs) Handles MyBase.Shown
        Dim Mysvr As String = String.Empty
        Dim myuser As String = String.Empty
        Dim mypassword As String = String.Empty
        Dim mydatabase As String = String.Empty
        Dim Myconn_String As String = String.Empty


        Refresh()

#Region "Licença"
        pb_Progresso.Maximum = 5

        pb_Progresso.Value = pb_Progresso.Value + 1
        lb_Progresso.Text = "Verificar Licenciamento"
        Dim myDiasLicenca As Long
        Dim mylicenca As New Geral.Licenca
        mylicenca.Aplicacao = 77
        mylicenca.VersaoApp = My.Application.Info.Version.ToString
        ' Close alone would not stop the remaining startup code, so End then terminates the whole
        ' process.
        If mylicenca.VerificaLicenca = False Then
            MsgBox(mylicenca.Mensagem, MsgBoxStyle.Critical, "Projetos STEP")
            Me.Close()
            End
        Else
            mylicenca.Info()
            ' DateDiff with "d" counts whole days from now to expiry; 16 days left shows nothing,
            ' while 15, 3 or a negative count all show the warning.
            myDiasLicenca = DateDiff("d", Now, mylicenca.DataValidade)
            If Not (myDiasLicenca > 15) Then
                MsgBox("Faltam " & myDiasLicenca & " dias para terminar a licença!", MsgBoxStyle.Information, "Projetos STEP")
            End If
            lb_Licenciamento.Text = mylicenca.Cliente
            lb_Licenciamento.Visible = True
            mySession.Versao = mylicenca.Versao
            mySession.Modulos = mylicenca.Modulos
        End If

        Refresh()

        Dim myprojecto As New Geral.Base
        ' Windows paths ignore case, so this is the same folder that holds the .isi file, and it
        ' must exist before the default settings file is created below.
        myprojecto.Directoria_Criar(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile) & "\Lorveno")
        myprojecto = Nothing

#End Region

#Region "Sistema"

        pb_Progresso.Value = pb_Progresso.Value + 1
        lb_Progresso.Text = "Verificar de configurações"
        Refresh()

        ' When no settings file exists yet, a default one is created so the reads below have
        ' something to read.
        If System.IO.File.Exists(mySession.FicheiroIni.ToString) = False Then
            Dim [myBase] As New Geral.Base
            [myBase].Ligacaodados_Criar(mySession.FicheiroIni.ToString)
            [myBase] = Nothing
        End If


        pb_Progresso.Value = pb_Progresso.Value + 1
        lb_Progresso.Text = "Verificar ligação à base de dados"
        Dim myPrj As New Geral.Base
        ' The connection details are read from the .isi file into the locals and stored in the
        ' session only when the read succeeds.
        If myPrj.LigacaoBaseDados(Myconn_String, Mysvr, myuser, mypassword, mydatabase, mySession.FicheiroIni.ToString) = True Then
            With mySession
                .ConnectionString = Myconn_String
                .Servidor = Mysvr.ToString
                .SqlUser = myuser.ToString
                .SqlPassword = mypassword.ToString
                .NomeBaseDados = mydatabase
                .FicheiroIni = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile) & "\LORVENO\" & sFicheiroisi & ".isi"
            End With
        End If
        myPrj = Nothing

#End Region

        pb_Progresso.Value = pb_Progresso.Value + 1
        lb_Progresso.Text = "Verificar ligação à API"
        '----------------  VERIFICAÇÃO DO INI PARA O SAGE 100C -------------------

        Dim myIni As New Geral.cl_Sage100c
        With myIni
            .FicheiroIni = mySession.FicheiroIni
            .Ler()

            ' If any Sage value is blank, the settings dialog edits the .isi file; this object is
            ' not re-read, but ApiInicializar reads the file again.
            If .PercursoSage = "" Or .Password = "" Or .PercursoLog = "" Or .Empresa = "" Or .User = "" Then
                Dim myfrmSage As New Geral.Sage100C
                myfrmSage.FicheiroIni = mySession.FicheiroIni
                myfrmSage.ShowDialog()
                myfrmSage = Nothing
            Else
            End If
        End With

        myIni = Nothing
        ' Only an Information result counts as success; any other type shows its message and runs
        ' the exit handler.
        Dim myResult As evbeVia.Result = ApiInicializar()
        If myResult.Tipo = evbeVia.Result.EnumResultType.Information Then
        Else

            Dim mensagem As String = String.Empty
            mensagem = myResult.Mensagem.ToString

            MsgBox(mensagem, MsgBoxStyle.Critical, "Projetos STEP")
            bt_Sair_Click(sender, e)
            Exit Sub

        End If

#Region "Sistema"

        pb_Progresso.Value = pb_Progresso.Value + 1
        lb_Progresso.Text = "Verificar a Versão"

        Dim mySistema As New Geral.Sistema
        mySistema.sistema(iNumeroAplicacao, My.Application.Info.Version.ToString, mySession.ConnectionString.ToString)
        mySistema = Nothing

#End Region
        '----------------  APLICAR ALTERAÇÕES NA BD ------------------------------
        myPrj = Nothing
        lb_Progresso.Visible = False
        pb_Progresso.Visible = False

        pa_Painel.Visible = True

        Dim myUpdate As New cl_DataBaseUpdate
        Dim iNovaVersao As Integer = 2
        myUpdate.dbUpdate(iNovaVersao)

        ' Verificar se está gravado no Inifile o User.
        Dim myIniLogin As New Geral.ini
        With myIniLogin
            .FicheiroIni = mySession.FicheiroIni
            ' A saved name means the user only has to type the password, so focus goes straight to
            ' that box.
            Dim sLogin As String = .Ler("Diversos", "Login", False)

            If sLogin <> "" Then        'SE ESTIVER POSICIONADO NO PASSWORD
                tb_Utilizador.Text = sLogin
                tb_password.Select()
            Else
                tb_Utilizador.Select()  'SE ESTIVER POSICIONADO NO NOME...
            End If
            myIniLogin = Nothing


        End With

    End Sub

    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lb_LorveNo.LinkClicked
        System.Diagnostics.Process.Start(e.Link.LinkData.ToString())
    End Sub
    Private Sub OK_Click(sender As Object, e As EventArgs)
        Me.Close()
    End Sub

#End Region


#Region "Validating"

    Private Sub tb_password_Validating(sender As Object, e As CancelEventArgs) Handles tb_password.Validating

    End Sub

    ''' <summary>
    ''' An empty name cancels silently; the special name skips the lookup; an unknown code shows a
    ''' message and cancels; a lookup exception shows its message but lets focus leave.
    ''' </summary>
    Private Sub tb_Utilizador_Validating(sender As Object, e As CancelEventArgs) Handles tb_Utilizador.Validating
        If myQueroSair = True Then
            e.Cancel = False
        Else
            If tb_Utilizador.Text.Trim() = "" Then
                e.Cancel = True
            Else
                Try
                    If tb_Utilizador.Text = "LORVENO" Then
                        Exit Try
                    End If

                    Dim Uti As New Cl_Utilizadores
                    myDataTable = Uti.Utilizador_Get_Light(tb_Utilizador.Text)
                    If myDataTable.Rows.Count = 0 Then
                        MsgBox("O código indicado não existe.", vbInformation, )
                        e.Cancel = True
                    End If
                    Uti = Nothing
                Catch ex As Exception
                    MsgBox(ex.Message, vbCritical, )
                    e.Cancel = False
                Finally
                End Try
            End If
        End If
    End Sub
#End Region


    ''' <summary>
    ''' Reads the Sage settings and the database settings from the .isi file, copies the database
    ''' settings into the shared brileVex.GcHlpDb fields, then starts the API with the Sage user and
    ''' password passed twice.
    ''' </summary>
    Private Function ApiInicializar() As evbeVia.Result


        Dim myPercursoSage, myPercursoLog, myEmpresa, myUser, myPassword As String

        Dim Mysvr As String = String.Empty
        Dim mySqlUser As String = String.Empty
        Dim mySqlPassword As String = String.Empty
        Dim mydatabase As String = String.Empty
        Dim Myconn_String As String = String.Empty


        '----------------  LEITURA DA CONFIGURAÇÃO -------------------------------
        Dim myIni As New Geral.cl_Sage100c
        With myIni
            .FicheiroIni = mySession.FicheiroIni
            .Ler()
            myPercursoSage = .PercursoSage
            myPercursoLog = .PercursoLog
            myEmpresa = .Empresa
            myUser = .User
            myPassword = .Password
        End With


        '----------------  LIGAÇÃO À BASE DE DADOS -------------------
        Dim Bs As New Geral.Base

        If Bs.LigacaoBaseDados(Myconn_String, Mysvr, mySqlUser, mySqlPassword, mydatabase, mySession.FicheiroIni.ToString) = True Then

            brileVex.GcHlpDb.mDbServer = Mysvr
            brileVex.GcHlpDb.mDbDataBase = mydatabase
            brileVex.GcHlpDb.mDbUserId = mySqlUser
            brileVex.GcHlpDb.mDbPassword = mySqlPassword
            brileVex.GcHlpDb.mModulo = "M22S"

        End If
        Bs = Nothing
        ' Inicializar o objeto XGCO, também é possível inicializar pela aplicação principal e
        ' adicionar uma referência ao MDI, antes de chamar a MDI da DLL.

        If IsNothing(mApiXGCO) Then
            ' The API object is created only once and reused on later calls, with the Sage 100C
            ' version set before Inicializar.
            mApiXGCO = New brileVex.BaseXGCOApi
            mApiXGCO.VersaoGestaoEmpresarial = brileVex.BaseXGCOApi.VersoesGestaoEmpresarial.Sage_100C
        End If

        ' Inicializar a ligação à API pelo nome da Empresa
        Return mApiXGCO.Inicializar(myPercursoSage, myPercursoLog, myEmpresa, myUser, myPassword, myUser, myPassword)
    End Function

    ''' <summary>
    ''' Returns False for a blank or whitespace-only path without building a FileInfo; otherwise
    ''' returns FileInfo.Exists.
    ''' </summary>
    Private Function FileExists(ByVal FileFullPath As String) As Boolean
        Dim bExiste As Boolean
        Dim oFile As FileInfo

        If (Trim(FileFullPath) = "") Then
            bExiste = False
        Else
            oFile = New FileInfo(FileFullPath)
            bExiste = oFile.Exists
        End If
        Return bExiste
    End Function
    ''' <summary>
    ''' Always returns an Information result with an empty message, whatever Terminar does.
    ''' </summary>
    Private Function ApiFinalizar() As evbeVia.Result
        Dim result As evbeVia.Result

        result = New evbeVia.Result(evbeVia.Result.EnumResultType.Information, "")

        mApiXGCO.Terminar()

        Return result
    End Function

End Class
