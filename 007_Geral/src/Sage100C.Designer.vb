<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Sage100C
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
        Me.lb_PercursoSage = New System.Windows.Forms.Label()
        Me.tb_PercursoSage = New System.Windows.Forms.TextBox()
        Me.lb_PercursoLog = New System.Windows.Forms.Label()
        Me.tb_PercursoLog = New System.Windows.Forms.TextBox()
        Me.lb_Empresa = New System.Windows.Forms.Label()
        Me.tb_Empresa = New System.Windows.Forms.TextBox()
        Me.lb_User = New System.Windows.Forms.Label()
        Me.tb_User = New System.Windows.Forms.TextBox()
        Me.lb_Password = New System.Windows.Forms.Label()
        Me.tb_Password = New System.Windows.Forms.TextBox()
        Me.bt_Confirmar = New System.Windows.Forms.Button()
        Me.bt_Cancelar = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lb_PercursoSage
        '
        Me.lb_PercursoSage.AutoSize = True
        Me.lb_PercursoSage.Location = New System.Drawing.Point(12, 15)
        Me.lb_PercursoSage.Name = "lb_PercursoSage"
        Me.lb_PercursoSage.Text = "Percurso do ERP"
        '
        'tb_PercursoSage
        '
        Me.tb_PercursoSage.Location = New System.Drawing.Point(150, 12)
        Me.tb_PercursoSage.Name = "tb_PercursoSage"
        Me.tb_PercursoSage.Size = New System.Drawing.Size(358, 20)
        Me.tb_PercursoSage.TabIndex = 0
        '
        'lb_PercursoLog
        '
        Me.lb_PercursoLog.AutoSize = True
        Me.lb_PercursoLog.Location = New System.Drawing.Point(12, 41)
        Me.lb_PercursoLog.Name = "lb_PercursoLog"
        Me.lb_PercursoLog.Text = "Percurso dos logs"
        '
        'tb_PercursoLog
        '
        Me.tb_PercursoLog.Location = New System.Drawing.Point(150, 38)
        Me.tb_PercursoLog.Name = "tb_PercursoLog"
        Me.tb_PercursoLog.Size = New System.Drawing.Size(358, 20)
        Me.tb_PercursoLog.TabIndex = 1
        '
        'lb_Empresa
        '
        Me.lb_Empresa.AutoSize = True
        Me.lb_Empresa.Location = New System.Drawing.Point(12, 67)
        Me.lb_Empresa.Name = "lb_Empresa"
        Me.lb_Empresa.Text = "Empresa"
        '
        'tb_Empresa
        '
        Me.tb_Empresa.Location = New System.Drawing.Point(150, 64)
        Me.tb_Empresa.Name = "tb_Empresa"
        Me.tb_Empresa.Size = New System.Drawing.Size(358, 20)
        Me.tb_Empresa.TabIndex = 2
        '
        'lb_User
        '
        Me.lb_User.AutoSize = True
        Me.lb_User.Location = New System.Drawing.Point(12, 93)
        Me.lb_User.Name = "lb_User"
        Me.lb_User.Text = "Utilizador"
        '
        'tb_User
        '
        Me.tb_User.Location = New System.Drawing.Point(150, 90)
        Me.tb_User.Name = "tb_User"
        Me.tb_User.Size = New System.Drawing.Size(358, 20)
        Me.tb_User.TabIndex = 3
        '
        'lb_Password
        '
        Me.lb_Password.AutoSize = True
        Me.lb_Password.Location = New System.Drawing.Point(12, 119)
        Me.lb_Password.Name = "lb_Password"
        Me.lb_Password.Text = "Password"
        '
        'tb_Password
        '
        Me.tb_Password.Location = New System.Drawing.Point(150, 116)
        Me.tb_Password.Name = "tb_Password"
        Me.tb_Password.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.tb_Password.Size = New System.Drawing.Size(358, 20)
        Me.tb_Password.TabIndex = 4
        '
        'bt_Confirmar
        '
        Me.bt_Confirmar.Location = New System.Drawing.Point(346, 150)
        Me.bt_Confirmar.Name = "bt_Confirmar"
        Me.bt_Confirmar.Size = New System.Drawing.Size(75, 25)
        Me.bt_Confirmar.TabIndex = 5
        Me.bt_Confirmar.Text = "Confirmar"
        '
        'bt_Cancelar
        '
        Me.bt_Cancelar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.bt_Cancelar.Location = New System.Drawing.Point(427, 150)
        Me.bt_Cancelar.Name = "bt_Cancelar"
        Me.bt_Cancelar.Size = New System.Drawing.Size(75, 25)
        Me.bt_Cancelar.TabIndex = 6
        Me.bt_Cancelar.Text = "Cancelar"
        '
        'Sage100C
        '
        Me.AcceptButton = Me.bt_Confirmar
        Me.CancelButton = Me.bt_Cancelar
        Me.ClientSize = New System.Drawing.Size(520, 187)
        Me.Controls.Add(Me.lb_PercursoSage)
        Me.Controls.Add(Me.tb_PercursoSage)
        Me.Controls.Add(Me.lb_PercursoLog)
        Me.Controls.Add(Me.tb_PercursoLog)
        Me.Controls.Add(Me.lb_Empresa)
        Me.Controls.Add(Me.tb_Empresa)
        Me.Controls.Add(Me.lb_User)
        Me.Controls.Add(Me.tb_User)
        Me.Controls.Add(Me.lb_Password)
        Me.Controls.Add(Me.tb_Password)
        Me.Controls.Add(Me.bt_Confirmar)
        Me.Controls.Add(Me.bt_Cancelar)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Sage100C"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Configuração da API"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lb_PercursoSage As System.Windows.Forms.Label
    Friend WithEvents tb_PercursoSage As System.Windows.Forms.TextBox
    Friend WithEvents lb_PercursoLog As System.Windows.Forms.Label
    Friend WithEvents tb_PercursoLog As System.Windows.Forms.TextBox
    Friend WithEvents lb_Empresa As System.Windows.Forms.Label
    Friend WithEvents tb_Empresa As System.Windows.Forms.TextBox
    Friend WithEvents lb_User As System.Windows.Forms.Label
    Friend WithEvents tb_User As System.Windows.Forms.TextBox
    Friend WithEvents lb_Password As System.Windows.Forms.Label
    Friend WithEvents tb_Password As System.Windows.Forms.TextBox
    Friend WithEvents bt_Confirmar As System.Windows.Forms.Button
    Friend WithEvents bt_Cancelar As System.Windows.Forms.Button
End Class
