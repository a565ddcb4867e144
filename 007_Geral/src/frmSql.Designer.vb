<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSql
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
        Me.cb_Servidor = New System.Windows.Forms.ComboBox()
        Me.lb_Username = New System.Windows.Forms.Label()
        Me.campo_username = New System.Windows.Forms.TextBox()
        Me.lb_Password = New System.Windows.Forms.Label()
        Me.campo_password = New System.Windows.Forms.TextBox()
        Me.lb_BaseDeDados = New System.Windows.Forms.Label()
        Me.cb_BaseDeDados = New System.Windows.Forms.ComboBox()
        Me.bt_Confirmar = New System.Windows.Forms.Button()
        Me.bt_Cancelar = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lb_Servidor
        '
        Me.lb_Servidor.AutoSize = True
        Me.lb_Servidor.Location = New System.Drawing.Point(12, 15)
        Me.lb_Servidor.Name = "lb_Servidor"
        Me.lb_Servidor.Text = "Servidor"
        '
        'cb_Servidor
        '
        Me.cb_Servidor.Location = New System.Drawing.Point(120, 12)
        Me.cb_Servidor.Name = "cb_Servidor"
        Me.cb_Servidor.Size = New System.Drawing.Size(250, 21)
        Me.cb_Servidor.TabIndex = 0
        '
        'lb_Username
        '
        Me.lb_Username.AutoSize = True
        Me.lb_Username.Location = New System.Drawing.Point(12, 42)
        Me.lb_Username.Name = "lb_Username"
        Me.lb_Username.Text = "Utilizador"
        '
        'campo_username
        '
        Me.campo_username.Location = New System.Drawing.Point(120, 39)
        Me.campo_username.Name = "campo_username"
        Me.campo_username.Size = New System.Drawing.Size(250, 20)
        Me.campo_username.TabIndex = 1
        '
        'lb_Password
        '
        Me.lb_Password.AutoSize = True
        Me.lb_Password.Location = New System.Drawing.Point(12, 68)
        Me.lb_Password.Name = "lb_Password"
        Me.lb_Password.Text = "Password"
        '
        'campo_password
        '
        Me.campo_password.Location = New System.Drawing.Point(120, 65)
        Me.campo_password.Name = "campo_password"
        Me.campo_password.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.campo_password.Size = New System.Drawing.Size(250, 20)
        Me.campo_password.TabIndex = 2
        '
        'lb_BaseDeDados
        '
        Me.lb_BaseDeDados.AutoSize = True
        Me.lb_BaseDeDados.Location = New System.Drawing.Point(12, 94)
        Me.lb_BaseDeDados.Name = "lb_BaseDeDados"
        Me.lb_BaseDeDados.Text = "Base de dados"
        '
        'cb_BaseDeDados
        '
        Me.cb_BaseDeDados.Location = New System.Drawing.Point(120, 91)
        Me.cb_BaseDeDados.Name = "cb_BaseDeDados"
        Me.cb_BaseDeDados.Size = New System.Drawing.Size(250, 21)
        Me.cb_BaseDeDados.TabIndex = 3
        '
        'bt_Confirmar
        '
        Me.bt_Confirmar.Location = New System.Drawing.Point(214, 126)
        Me.bt_Confirmar.Name = "bt_Confirmar"
        Me.bt_Confirmar.Size = New System.Drawing.Size(75, 25)
        Me.bt_Confirmar.TabIndex = 4
        Me.bt_Confirmar.Text = "Confirmar"
        '
        'bt_Cancelar
        '
        Me.bt_Cancelar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.bt_Cancelar.Location = New System.Drawing.Point(295, 126)
        Me.bt_Cancelar.Name = "bt_Cancelar"
        Me.bt_Cancelar.Size = New System.Drawing.Size(75, 25)
        Me.bt_Cancelar.TabIndex = 5
        Me.bt_Cancelar.Text = "Cancelar"
        '
        'frmSql
        '
        Me.AcceptButton = Me.bt_Confirmar
        Me.CancelButton = Me.bt_Cancelar
        Me.ClientSize = New System.Drawing.Size(384, 163)
        Me.Controls.Add(Me.lb_Servidor)
        Me.Controls.Add(Me.cb_Servidor)
        Me.Controls.Add(Me.lb_Username)
        Me.Controls.Add(Me.campo_username)
        Me.Controls.Add(Me.lb_Password)
        Me.Controls.Add(Me.campo_password)
        Me.Controls.Add(Me.lb_BaseDeDados)
        Me.Controls.Add(Me.cb_BaseDeDados)
        Me.Controls.Add(Me.bt_Confirmar)
        Me.Controls.Add(Me.bt_Cancelar)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSql"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Ligação ao SQL Server"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lb_Servidor As System.Windows.Forms.Label
    Friend WithEvents cb_Servidor As System.Windows.Forms.ComboBox
    Friend WithEvents lb_Username As System.Windows.Forms.Label
    Friend WithEvents campo_username As System.Windows.Forms.TextBox
    Friend WithEvents lb_Password As System.Windows.Forms.Label
    Friend WithEvents campo_password As System.Windows.Forms.TextBox
    Friend WithEvents lb_BaseDeDados As System.Windows.Forms.Label
    Friend WithEvents cb_BaseDeDados As System.Windows.Forms.ComboBox
    Friend WithEvents bt_Confirmar As System.Windows.Forms.Button
    Friend WithEvents bt_Cancelar As System.Windows.Forms.Button
End Class
