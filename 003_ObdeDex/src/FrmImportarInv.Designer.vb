<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmImportarInv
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Bt_Fic_Ar = New System.Windows.Forms.Button()
        Me.Tb_Fic_Ar = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.PB = New System.Windows.Forms.ProgressBar()
        Me.Bt_Conf = New System.Windows.Forms.Button()
        Me.Bt_sair = New System.Windows.Forms.Button()
        Me.Bt_Cancelar = New System.Windows.Forms.Button()
        Me.Dtp_Data = New System.Windows.Forms.DateTimePicker()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Dtp_Data)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Bt_Fic_Ar)
        Me.GroupBox1.Controls.Add(Me.Tb_Fic_Ar)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Location = New System.Drawing.Point(5, 5)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(732, 158)
        Me.GroupBox1.TabIndex = 785
        Me.GroupBox1.TabStop = False
        '
        'Bt_Fic_Ar
        '
        Me.Bt_Fic_Ar.CausesValidation = False
        Me.Bt_Fic_Ar.Location = New System.Drawing.Point(632, 66)
        Me.Bt_Fic_Ar.Name = "Bt_Fic_Ar"
        Me.Bt_Fic_Ar.Size = New System.Drawing.Size(21, 22)
        Me.Bt_Fic_Ar.TabIndex = 764
        Me.Bt_Fic_Ar.TabStop = False
        Me.Bt_Fic_Ar.Text = "..."
        Me.Bt_Fic_Ar.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Bt_Fic_Ar.UseVisualStyleBackColor = True
        '
        'Tb_Fic_Ar
        '
        Me.Tb_Fic_Ar.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Tb_Fic_Ar.Enabled = False
        Me.Tb_Fic_Ar.Location = New System.Drawing.Point(92, 67)
        Me.Tb_Fic_Ar.MaxLength = 0
        Me.Tb_Fic_Ar.Name = "Tb_Fic_Ar"
        Me.Tb_Fic_Ar.Size = New System.Drawing.Size(538, 20)
        Me.Tb_Fic_Ar.TabIndex = 763
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(15, 66)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(58, 20)
        Me.Label2.TabIndex = 757
        Me.Label2.Text = "Inventário"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PB
        '
        Me.PB.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.PB.Location = New System.Drawing.Point(255, 175)
        Me.PB.Name = "PB"
        Me.PB.Size = New System.Drawing.Size(233, 19)
        Me.PB.TabIndex = 879
        Me.PB.Visible = False
        '
        'Bt_Conf
        '
        Me.Bt_Conf.Location = New System.Drawing.Point(5, 172)
        Me.Bt_Conf.Name = "Bt_Conf"
        Me.Bt_Conf.Size = New System.Drawing.Size(75, 23)
        Me.Bt_Conf.TabIndex = 876
        Me.Bt_Conf.Text = "&Confirmar"
        Me.Bt_Conf.UseVisualStyleBackColor = True
        '
        'Bt_sair
        '
        Me.Bt_sair.CausesValidation = False
        Me.Bt_sair.Location = New System.Drawing.Point(662, 172)
        Me.Bt_sair.Name = "Bt_sair"
        Me.Bt_sair.Size = New System.Drawing.Size(75, 23)
        Me.Bt_sair.TabIndex = 878
        Me.Bt_sair.Text = "&Sair"
        Me.Bt_sair.UseVisualStyleBackColor = True
        '
        'Bt_Cancelar
        '
        Me.Bt_Cancelar.Location = New System.Drawing.Point(86, 172)
        Me.Bt_Cancelar.Name = "Bt_Cancelar"
        Me.Bt_Cancelar.Size = New System.Drawing.Size(75, 23)
        Me.Bt_Cancelar.TabIndex = 877
        Me.Bt_Cancelar.Text = "Ca&ncelar"
        Me.Bt_Cancelar.UseVisualStyleBackColor = True
        '
        'Dtp_Data
        '
        Me.Dtp_Data.Checked = False
        Me.Dtp_Data.CustomFormat = "dd-MM-yyyy"
        Me.Dtp_Data.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.Dtp_Data.Location = New System.Drawing.Point(92, 30)
        Me.Dtp_Data.MinDate = New Date(1900, 1, 1, 0, 0, 0, 0)
        Me.Dtp_Data.Name = "Dtp_Data"
        Me.Dtp_Data.Size = New System.Drawing.Size(100, 20)
        Me.Dtp_Data.TabIndex = 773
        Me.Dtp_Data.Visible = False
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(15, 28)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(61, 22)
        Me.Label5.TabIndex = 772
        Me.Label5.Text = "Data"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label5.Visible = False
        '
        'FrmImportarInv
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(743, 206)
        Me.Controls.Add(Me.PB)
        Me.Controls.Add(Me.Bt_Conf)
        Me.Controls.Add(Me.Bt_sair)
        Me.Controls.Add(Me.Bt_Cancelar)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmImportarInv"
        Me.Text = "Importar Inventário"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Bt_Fic_Ar As System.Windows.Forms.Button
    Friend WithEvents Tb_Fic_Ar As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents PB As System.Windows.Forms.ProgressBar
    Friend WithEvents Bt_Conf As System.Windows.Forms.Button
    Friend WithEvents Bt_sair As System.Windows.Forms.Button
    Friend WithEvents Bt_Cancelar As System.Windows.Forms.Button
    Friend WithEvents Dtp_Data As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label5 As System.Windows.Forms.Label
End Class
