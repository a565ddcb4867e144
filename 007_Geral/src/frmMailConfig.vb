Option Explicit On
''' <summary>
''' Mail settings dialog for Mail.Configurar: edits section [eMail] of the INI file in Percurso,
''' the keys Mail.Enviar reads (Servidor, ssl, Porta, Autenticacao, Utilizador, Password, De, Bcc).
''' ssl and Autenticacao are written as "1" or "0"; the password is written encrypted.
''' </summary>
Public Class frmMailConfig

    ''' <summary>
    ''' Every read and write in this form goes to this one section.
    ''' </summary>
    Private Const Grupo As String = "eMail"
    Private myPercurso As String = String.Empty

    Public Property Percurso As String
        Get
            Return myPercurso
        End Get
        Set(ByVal value As String)
            myPercurso = value
        End Set
    End Property

    ''' <summary>
    ''' Each Ler re-reads the file, and a missing file, section or key gives "", so on first use the
    ''' boxes come up empty. A box is checked only when its key holds exactly "1".
    ''' </summary>
    Private Sub frmMailConfig_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim oIni As New ini With {.FicheiroIni = myPercurso}
        Dim oBase As New Base
        tb_Servidor.Text = oIni.Ler(Grupo, "Servidor")
        chk_SSL.Checked = (oIni.Ler(Grupo, "ssl") = "1")
        tb_Porta.Text = oIni.Ler(Grupo, "Porta")
        chk_Autenticacao.Checked = (oIni.Ler(Grupo, "Autenticacao") = "1")
        tb_Utilizador.Text = oIni.Ler(Grupo, "Utilizador")
        tb_Password.Text = oBase.Desencripta(oIni.Ler(Grupo, "Password"))
        tb_De.Text = oIni.Ler(Grupo, "De")
        tb_Bcc.Text = oIni.Ler(Grupo, "Bcc")
    End Sub

    ''' <summary>
    ''' Each Escrever reads and rewrites the whole file, so the eight keys are saved one by one. If
    ''' one throws, the keys before it are already written, and the form stays open with the
    ''' message. Only the password is written untrimmed.
    ''' </summary>
    Private Sub bt_Confirmar_Click(sender As Object, e As EventArgs) Handles bt_Confirmar.Click
        Try
            Dim oIni As New ini With {.FicheiroIni = myPercurso}
            Dim oBase As New Base
            oIni.Escrever(Grupo, "Servidor", tb_Servidor.Text.Trim)
            oIni.Escrever(Grupo, "ssl", If(chk_SSL.Checked, "1", "0"))
            oIni.Escrever(Grupo, "Porta", tb_Porta.Text.Trim)
            oIni.Escrever(Grupo, "Autenticacao", If(chk_Autenticacao.Checked, "1", "0"))
            oIni.Escrever(Grupo, "Utilizador", tb_Utilizador.Text.Trim)
            oIni.Escrever(Grupo, "Password", oBase.Encripta(tb_Password.Text))
            oIni.Escrever(Grupo, "De", tb_De.Text.Trim)
            oIni.Escrever(Grupo, "Bcc", tb_Bcc.Text.Trim)
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        Catch ex As Exception
            MsgBox(ex.Message.ToString, MsgBoxStyle.Critical, "Configuração do correio")
        End Try
    End Sub

    ''' <summary>
    ''' Close without a DialogResult gives Cancel to a ShowDialog caller, and nothing is written.
    ''' </summary>
    Private Sub bt_Cancelar_Click(sender As Object, e As EventArgs) Handles bt_Cancelar.Click
        Me.Close()
    End Sub

End Class
