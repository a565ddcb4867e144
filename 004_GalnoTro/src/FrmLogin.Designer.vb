<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmLogin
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmLogin))
        Me.lb_LorveNo = New System.Windows.Forms.LinkLabel()
        Me.lb_NomeAplicacao = New System.Windows.Forms.Label()
        Me.pa_Painel = New System.Windows.Forms.Panel()
        Me.bt_Sair = New System.Windows.Forms.Button()
        Me.bt_ok = New System.Windows.Forms.Button()
        Me.tb_password = New System.Windows.Forms.TextBox()
        Me.PasswordLabel = New System.Windows.Forms.Label()
        Me.tb_Utilizador = New System.Windows.Forms.TextBox()
        Me.UsernameLabel = New System.Windows.Forms.Label()
        Me.lb_Progresso = New System.Windows.Forms.Label()
        Me.pb_Progresso = New System.Windows.Forms.ProgressBar()
        Me.lb_copywrite = New System.Windows.Forms.Label()
        Me.lb_Licenciamento = New System.Windows.Forms.Label()
        Me.lb_versao = New System.Windows.Forms.Label()
        Me.pa_Painel.SuspendLayout()
        Me.SuspendLayout()
        '
        'lb_LorveNo
        '
        Me.lb_LorveNo.AutoSize = True
        Me.lb_LorveNo.BackColor = System.Drawing.Color.Transparent
        Me.lb_LorveNo.Font = New System.Drawing.Font("Calibri", 10.0!)
        Me.lb_LorveNo.ForeColor = System.Drawing.Color.White
        Me.lb_LorveNo.LinkColor = System.Drawing.Color.White
        Me.lb_LorveNo.Location = New System.Drawing.Point(13, 13)
        Me.lb_LorveNo.Name = "lb_LorveNo"
        Me.lb_LorveNo.Size = New System.Drawing.Size(61, 17)
        Me.lb_LorveNo.TabIndex = 6
        Me.lb_LorveNo.TabStop = True
        Me.lb_LorveNo.Text = "LorveNo Lda"
        '
        'lb_NomeAplicacao
        '
        Me.lb_NomeAplicacao.BackColor = System.Drawing.Color.Transparent
        Me.lb_NomeAplicacao.Font = New System.Drawing.Font("Calibri", 35.0!)
        Me.lb_NomeAplicacao.ForeColor = System.Drawing.Color.White
        Me.lb_NomeAplicacao.Location = New System.Drawing.Point(17, 63)
        Me.lb_NomeAplicacao.Name = "lb_NomeAplicacao"
        Me.lb_NomeAplicacao.Size = New System.Drawing.Size(513, 52)
        Me.lb_NomeAplicacao.TabIndex = 7
        Me.lb_NomeAplicacao.Text = "Label1"
        Me.lb_NomeAplicacao.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pa_Painel
        '
        Me.pa_Painel.BackColor = System.Drawing.Color.Transparent
        Me.pa_Painel.Controls.Add(Me.bt_Sair)
        Me.pa_Painel.Controls.Add(Me.bt_ok)
        Me.pa_Painel.Controls.Add(Me.tb_password)
        Me.pa_Painel.Controls.Add(Me.PasswordLabel)
        Me.pa_Painel.Controls.Add(Me.tb_Utilizador)
        Me.pa_Painel.Controls.Add(Me.UsernameLabel)
        Me.pa_Painel.Location = New System.Drawing.Point(139, 157)
        Me.pa_Painel.Name = "pa_Painel"
        Me.pa_Painel.Size = New System.Drawing.Size(270, 92)
        Me.pa_Painel.TabIndex = 9
        Me.pa_Painel.Visible = False
        '
        'bt_Sair
        '
        Me.bt_Sair.BackColor = System.Drawing.SystemColors.Control
        Me.bt_Sair.CausesValidation = False
        Me.bt_Sair.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.bt_Sair.Location = New System.Drawing.Point(173, 62)
        Me.bt_Sair.Name = "bt_Sair"
        Me.bt_Sair.Size = New System.Drawing.Size(94, 23)
        Me.bt_Sair.TabIndex = 14
        Me.bt_Sair.Text = "&Sair"
        Me.bt_Sair.UseVisualStyleBackColor = False
        '
        'bt_ok
        '
        Me.bt_ok.BackColor = System.Drawing.SystemColors.Control
        Me.bt_ok.Location = New System.Drawing.Point(6, 62)
        Me.bt_ok.Name = "bt_ok"
        Me.bt_ok.Size = New System.Drawing.Size(94, 23)
        Me.bt_ok.TabIndex = 13
        Me.bt_ok.Text = "&Confirmar"
        Me.bt_ok.UseVisualStyleBackColor = False
        '
        'tb_password
        '
        Me.tb_password.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tb_password.Location = New System.Drawing.Point(101, 27)
        Me.tb_password.Name = "tb_password"
        Me.tb_password.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.tb_password.Size = New System.Drawing.Size(166, 20)
        Me.tb_password.TabIndex = 12
        '
        'PasswordLabel
        '
        Me.PasswordLabel.Font = New System.Drawing.Font("Calibri", 9.75!)
        Me.PasswordLabel.ForeColor = System.Drawing.Color.White
        Me.PasswordLabel.Location = New System.Drawing.Point(3, 25)
        Me.PasswordLabel.Name = "PasswordLabel"
        Me.PasswordLabel.Size = New System.Drawing.Size(92, 23)
        Me.PasswordLabel.TabIndex = 11
        Me.PasswordLabel.Text = "Password"
        Me.PasswordLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tb_Utilizador
        '
        Me.tb_Utilizador.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tb_Utilizador.Location = New System.Drawing.Point(101, 2)
        Me.tb_Utilizador.Name = "tb_Utilizador"
        Me.tb_Utilizador.Size = New System.Drawing.Size(166, 20)
        Me.tb_Utilizador.TabIndex = 10
        '
        'UsernameLabel
        '
        Me.UsernameLabel.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UsernameLabel.ForeColor = System.Drawing.Color.White
        Me.UsernameLabel.Location = New System.Drawing.Point(3, 0)
        Me.UsernameLabel.Name = "UsernameLabel"
        Me.UsernameLabel.Size = New System.Drawing.Size(92, 23)
        Me.UsernameLabel.TabIndex = 9
        Me.UsernameLabel.Text = "Código Utilizador"
        Me.UsernameLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lb_Progresso
        '
        Me.lb_Progresso.BackColor = System.Drawing.Color.Transparent
        Me.lb_Progresso.Font = New System.Drawing.Font("Calibri", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lb_Progresso.ForeColor = System.Drawing.Color.White
        Me.lb_Progresso.Location = New System.Drawing.Point(12, 252)
        Me.lb_Progresso.Name = "lb_Progresso"
        Me.lb_Progresso.Size = New System.Drawing.Size(242, 20)
        Me.lb_Progresso.TabIndex = 11
        Me.lb_Progresso.Text = "Progresso"
        Me.lb_Progresso.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pb_Progresso
        '
        Me.pb_Progresso.Location = New System.Drawing.Point(13, 275)
        Me.pb_Progresso.Name = "pb_Progresso"
        Me.pb_Progresso.Size = New System.Drawing.Size(241, 10)
        Me.pb_Progresso.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.pb_Progresso.TabIndex = 12
        '
        'lb_copywrite
        '
        Me.lb_copywrite.BackColor = System.Drawing.Color.Transparent
        Me.lb_copywrite.Font = New System.Drawing.Font("Calibri", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lb_copywrite.ForeColor = System.Drawing.Color.White
        Me.lb_copywrite.Location = New System.Drawing.Point(288, 14)
        Me.lb_copywrite.Name = "lb_copywrite"
        Me.lb_copywrite.Size = New System.Drawing.Size(242, 20)
        Me.lb_copywrite.TabIndex = 13
        Me.lb_copywrite.Text = "Copywrite LorveNo  © 2005 - 2018"
        Me.lb_copywrite.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lb_Licenciamento
        '
        Me.lb_Licenciamento.BackColor = System.Drawing.Color.Transparent
        Me.lb_Licenciamento.Font = New System.Drawing.Font("Calibri", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lb_Licenciamento.ForeColor = System.Drawing.Color.White
        Me.lb_Licenciamento.Location = New System.Drawing.Point(17, 115)
        Me.lb_Licenciamento.Name = "lb_Licenciamento"
        Me.lb_Licenciamento.Size = New System.Drawing.Size(513, 20)
        Me.lb_Licenciamento.TabIndex = 14
        Me.lb_Licenciamento.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lb_versao
        '
        Me.lb_versao.BackColor = System.Drawing.Color.Transparent
        Me.lb_versao.Font = New System.Drawing.Font("Calibri", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lb_versao.ForeColor = System.Drawing.Color.White
        Me.lb_versao.Location = New System.Drawing.Point(288, 275)
        Me.lb_versao.Name = "lb_versao"
        Me.lb_versao.Size = New System.Drawing.Size(242, 20)
        Me.lb_versao.TabIndex = 15
        Me.lb_versao.Text = "Copywrite LorveNo  © 2005 - 2018"
        Me.lb_versao.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'FrmLogin
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.ClientSize = New System.Drawing.Size(542, 310)
        Me.Controls.Add(Me.lb_versao)
        Me.Controls.Add(Me.lb_Licenciamento)
        Me.Controls.Add(Me.lb_copywrite)
        Me.Controls.Add(Me.pb_Progresso)
        Me.Controls.Add(Me.lb_Progresso)
        Me.Controls.Add(Me.pa_Painel)
        Me.Controls.Add(Me.lb_NomeAplicacao)
        Me.Controls.Add(Me.lb_LorveNo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmLogin"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Controlo de Obras"
        Me.pa_Painel.ResumeLayout(False)
        Me.pa_Painel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lb_LorveNo As System.Windows.Forms.LinkLabel
    Friend WithEvents lb_NomeAplicacao As System.Windows.Forms.Label
    Friend WithEvents gb_Login As System.Windows.Forms.GroupBox
    Friend WithEvents tb_password As System.Windows.Forms.TextBox
    Friend WithEvents PasswordLabel As System.Windows.Forms.Label
    Friend WithEvents tb_Utilizador As System.Windows.Forms.TextBox
    Friend WithEvents UsernameLabel As System.Windows.Forms.Label
    Friend WithEvents bt_Sair As System.Windows.Forms.Button
    Friend WithEvents bt_ok As System.Windows.Forms.Button
    Friend WithEvents pa_Painel As System.Windows.Forms.Panel
    Friend WithEvents lb_Progresso As System.Windows.Forms.Label
    Friend WithEvents pb_Progresso As System.Windows.Forms.ProgressBar
    Friend WithEvents lb_copywrite As System.Windows.Forms.Label
    Friend WithEvents lb_Licenciamento As System.Windows.Forms.Label
    Friend WithEvents lb_versao As System.Windows.Forms.Label
End Class
