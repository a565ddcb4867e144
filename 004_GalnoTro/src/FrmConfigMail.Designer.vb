<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmConfigMail
    Inherits System.Windows.Forms.Form

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Tb_Emissor = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Tb_Password = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Tb_Servidor = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Tb_Porta = New System.Windows.Forms.TextBox()
        Me.Cb_Ssl = New System.Windows.Forms.CheckBox()
        Me.Bt_Conf = New System.Windows.Forms.Button()
        Me.bt_sair = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Text = "e-mail Emissor"
        '
        'Tb_Emissor
        '
        Me.Tb_Emissor.Location = New System.Drawing.Point(110, 12)
        Me.Tb_Emissor.Name = "Tb_Emissor"
        Me.Tb_Emissor.Size = New System.Drawing.Size(260, 20)
        Me.Tb_Emissor.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 41)
        Me.Label2.Name = "Label2"
        Me.Label2.Text = "Password"
        '
        'Tb_Password
        '
        Me.Tb_Password.Location = New System.Drawing.Point(110, 38)
        Me.Tb_Password.Name = "Tb_Password"
        Me.Tb_Password.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.Tb_Password.Size = New System.Drawing.Size(160, 20)
        Me.Tb_Password.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 67)
        Me.Label3.Name = "Label3"
        Me.Label3.Text = "Servidor SMTP"
        '
        'Tb_Servidor
        '
        Me.Tb_Servidor.Location = New System.Drawing.Point(110, 64)
        Me.Tb_Servidor.Name = "Tb_Servidor"
        Me.Tb_Servidor.Size = New System.Drawing.Size(260, 20)
        Me.Tb_Servidor.TabIndex = 2
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 93)
        Me.Label4.Name = "Label4"
        Me.Label4.Text = "Porta"
        '
        'Tb_Porta
        '
        Me.Tb_Porta.Location = New System.Drawing.Point(110, 90)
        Me.Tb_Porta.Name = "Tb_Porta"
        Me.Tb_Porta.Size = New System.Drawing.Size(60, 20)
        Me.Tb_Porta.TabIndex = 3
        '
        'Cb_Ssl
        '
        Me.Cb_Ssl.AutoSize = True
        Me.Cb_Ssl.Location = New System.Drawing.Point(190, 92)
        Me.Cb_Ssl.Name = "Cb_Ssl"
        Me.Cb_Ssl.TabIndex = 4
        Me.Cb_Ssl.Text = "SSL / TLS"
        Me.Cb_Ssl.UseVisualStyleBackColor = True
        '
        'Bt_Conf
        '
        Me.Bt_Conf.Location = New System.Drawing.Point(12, 125)
        Me.Bt_Conf.Name = "Bt_Conf"
        Me.Bt_Conf.Size = New System.Drawing.Size(75, 23)
        Me.Bt_Conf.TabIndex = 5
        Me.Bt_Conf.Text = "&Confirmar"
        Me.Bt_Conf.UseVisualStyleBackColor = True
        '
        'bt_sair
        '
        Me.bt_sair.CausesValidation = False
        Me.bt_sair.Location = New System.Drawing.Point(295, 125)
        Me.bt_sair.Name = "bt_sair"
        Me.bt_sair.Size = New System.Drawing.Size(75, 23)
        Me.bt_sair.TabIndex = 6
        Me.bt_sair.Text = "&Sair"
        Me.bt_sair.UseVisualStyleBackColor = True
        '
        'FrmConfigMail
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(384, 160)
        Me.Controls.Add(Me.bt_sair)
        Me.Controls.Add(Me.Bt_Conf)
        Me.Controls.Add(Me.Cb_Ssl)
        Me.Controls.Add(Me.Tb_Porta)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Tb_Servidor)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Tb_Password)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Tb_Emissor)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmConfigMail"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Configuração do e-mail (SMTP)"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents Tb_Emissor As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Tb_Password As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents Tb_Servidor As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents Tb_Porta As TextBox
    Friend WithEvents Cb_Ssl As CheckBox
    Friend WithEvents Bt_Conf As Button
    Friend WithEvents bt_sair As Button
End Class
