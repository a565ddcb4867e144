<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMailConfig
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lb_Servidor = New System.Windows.Forms.Label()
        Me.tb_Servidor = New System.Windows.Forms.TextBox()
        Me.lb_Porta = New System.Windows.Forms.Label()
        Me.tb_Porta = New System.Windows.Forms.TextBox()
        Me.lb_Utilizador = New System.Windows.Forms.Label()
        Me.tb_Utilizador = New System.Windows.Forms.TextBox()
        Me.lb_Password = New System.Windows.Forms.Label()
        Me.tb_Password = New System.Windows.Forms.TextBox()
        Me.lb_De = New System.Windows.Forms.Label()
        Me.tb_De = New System.Windows.Forms.TextBox()
        Me.lb_Bcc = New System.Windows.Forms.Label()
        Me.tb_Bcc = New System.Windows.Forms.TextBox()
        Me.chk_SSL = New System.Windows.Forms.CheckBox()
        Me.chk_Autenticacao = New System.Windows.Forms.CheckBox()
        Me.bt_Confirmar = New System.Windows.Forms.Button()
        Me.bt_Cancelar = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lb_Servidor
        '
        Me.lb_Servidor.AutoSize = True
        Me.lb_Servidor.Location = New System.Drawing.Point(12, 15)
        Me.lb_Servidor.Name = "lb_Servidor"
        Me.lb_Servidor.Text = "Servidor SMTP"
        '
        'tb_Servidor
        '
        Me.tb_Servidor.Location = New System.Drawing.Point(150, 12)
        Me.tb_Servidor.Name = "tb_Servidor"
        Me.tb_Servidor.Size = New System.Drawing.Size(358, 20)
        Me.tb_Servidor.TabIndex = 0
        '
        'lb_Porta
        '
        Me.lb_Porta.AutoSize = True
        Me.lb_Porta.Location = New System.Drawing.Point(12, 41)
        Me.lb_Porta.Name = "lb_Porta"
        Me.lb_Porta.Text = "Porta"
        '
        'tb_Porta
        '
        Me.tb_Porta.Location = New System.Drawing.Point(150, 38)
        Me.tb_Porta.Name = "tb_Porta"
        Me.tb_Porta.Size = New System.Drawing.Size(358, 20)
        Me.tb_Porta.TabIndex = 1
        '
        'lb_Utilizador
        '
        Me.lb_Utilizador.AutoSize = True
        Me.lb_Utilizador.Location = New System.Drawing.Point(12, 67)
        Me.lb_Utilizador.Name = "lb_Utilizador"
        Me.lb_Utilizador.Text = "Utilizador"
        '
        'tb_Utilizador
        '
        Me.tb_Utilizador.Location = New System.Drawing.Point(150, 64)
        Me.tb_Utilizador.Name = "tb_Utilizador"
        Me.tb_Utilizador.Size = New System.Drawing.Size(358, 20)
        Me.tb_Utilizador.TabIndex = 2
        '
        'lb_Password
        '
        Me.lb_Password.AutoSize = True
        Me.lb_Password.Location = New System.Drawing.Point(12, 93)
        Me.lb_Password.Name = "lb_Password"
        Me.lb_Password.Text = "Password"
        '
        'tb_Password
        '
        Me.tb_Password.Location = New System.Drawing.Point(150, 90)
        Me.tb_Password.Name = "tb_Password"
        Me.tb_Password.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.tb_Password.Size = New System.Drawing.Size(358, 20)
        Me.tb_Password.TabIndex = 3
        '
        'lb_De
        '
        Me.lb_De.AutoSize = True
        Me.lb_De.Location = New System.Drawing.Point(12, 119)
        Me.lb_De.Name = "lb_De"
        Me.lb_De.Text = "Remetente (De)"
        '
        'tb_De
        '
        Me.tb_De.Location = New System.Drawing.Point(150, 116)
        Me.tb_De.Name = "tb_De"
        Me.tb_De.Size = New System.Drawing.Size(358, 20)
        Me.tb_De.TabIndex = 4
        '
        'lb_Bcc
        '
        Me.lb_Bcc.AutoSize = True
        Me.lb_Bcc.Location = New System.Drawing.Point(12, 145)
        Me.lb_Bcc.Name = "lb_Bcc"
        Me.lb_Bcc.Text = "Cópia oculta (Bcc)"
        '
        'tb_Bcc
        '
        Me.tb_Bcc.Location = New System.Drawing.Point(150, 142)
        Me.tb_Bcc.Name = "tb_Bcc"
        Me.tb_Bcc.Size = New System.Drawing.Size(358, 20)
        Me.tb_Bcc.TabIndex = 5
        '
        'chk_SSL
        '
        Me.chk_SSL.AutoSize = True
        Me.chk_SSL.Location = New System.Drawing.Point(150, 168)
        Me.chk_SSL.Name = "chk_SSL"
        Me.chk_SSL.TabIndex = 6
        Me.chk_SSL.Text = "SSL (STARTTLS)"
        '
        'chk_Autenticacao
        '
        Me.chk_Autenticacao.AutoSize = True
        Me.chk_Autenticacao.Location = New System.Drawing.Point(300, 168)
        Me.chk_Autenticacao.Name = "chk_Autenticacao"
        Me.chk_Autenticacao.TabIndex = 7
        Me.chk_Autenticacao.Text = "Autenticação"
        '
        'bt_Confirmar
        '
        Me.bt_Confirmar.Location = New System.Drawing.Point(346, 198)
        Me.bt_Confirmar.Name = "bt_Confirmar"
        Me.bt_Confirmar.Size = New System.Drawing.Size(75, 25)
        Me.bt_Confirmar.TabIndex = 8
        Me.bt_Confirmar.Text = "Confirmar"
        '
        'bt_Cancelar
        '
        Me.bt_Cancelar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.bt_Cancelar.Location = New System.Drawing.Point(427, 198)
        Me.bt_Cancelar.Name = "bt_Cancelar"
        Me.bt_Cancelar.Size = New System.Drawing.Size(75, 25)
        Me.bt_Cancelar.TabIndex = 9
        Me.bt_Cancelar.Text = "Cancelar"
        '
        'frmMailConfig
        '
        Me.AcceptButton = Me.bt_Confirmar
        Me.CancelButton = Me.bt_Cancelar
        Me.ClientSize = New System.Drawing.Size(520, 235)
        Me.Controls.Add(Me.lb_Servidor)
        Me.Controls.Add(Me.tb_Servidor)
        Me.Controls.Add(Me.lb_Porta)
        Me.Controls.Add(Me.tb_Porta)
        Me.Controls.Add(Me.lb_Utilizador)
        Me.Controls.Add(Me.tb_Utilizador)
        Me.Controls.Add(Me.lb_Password)
        Me.Controls.Add(Me.tb_Password)
        Me.Controls.Add(Me.lb_De)
        Me.Controls.Add(Me.tb_De)
        Me.Controls.Add(Me.lb_Bcc)
        Me.Controls.Add(Me.tb_Bcc)
        Me.Controls.Add(Me.chk_SSL)
        Me.Controls.Add(Me.chk_Autenticacao)
        Me.Controls.Add(Me.bt_Confirmar)
        Me.Controls.Add(Me.bt_Cancelar)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMailConfig"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Configuração do correio"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lb_Servidor As System.Windows.Forms.Label
    Friend WithEvents tb_Servidor As System.Windows.Forms.TextBox
    Friend WithEvents lb_Porta As System.Windows.Forms.Label
    Friend WithEvents tb_Porta As System.Windows.Forms.TextBox
    Friend WithEvents lb_Utilizador As System.Windows.Forms.Label
    Friend WithEvents tb_Utilizador As System.Windows.Forms.TextBox
    Friend WithEvents lb_Password As System.Windows.Forms.Label
    Friend WithEvents tb_Password As System.Windows.Forms.TextBox
    Friend WithEvents lb_De As System.Windows.Forms.Label
    Friend WithEvents tb_De As System.Windows.Forms.TextBox
    Friend WithEvents lb_Bcc As System.Windows.Forms.Label
    Friend WithEvents tb_Bcc As System.Windows.Forms.TextBox
    Friend WithEvents chk_SSL As System.Windows.Forms.CheckBox
    Friend WithEvents chk_Autenticacao As System.Windows.Forms.CheckBox
    Friend WithEvents bt_Confirmar As System.Windows.Forms.Button
    Friend WithEvents bt_Cancelar As System.Windows.Forms.Button
End Class
