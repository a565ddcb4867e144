<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmImportarVendas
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
        Me.Dtp_Data = New System.Windows.Forms.DateTimePicker()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Bt_Fic_VnL = New System.Windows.Forms.Button()
        Me.Lb_Lin = New System.Windows.Forms.Label()
        Me.Tb_Fic_VnL = New System.Windows.Forms.TextBox()
        Me.Bt_Fic_VnC = New System.Windows.Forms.Button()
        Me.Tb_Fic_VnC = New System.Windows.Forms.TextBox()
        Me.Bt_Fic_Ar = New System.Windows.Forms.Button()
        Me.Tb_Fic_Ar = New System.Windows.Forms.TextBox()
        Me.Bt_Fic_Cl = New System.Windows.Forms.Button()
        Me.Tb_Fic_Cl = New System.Windows.Forms.TextBox()
        Me.Lb_Cab = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lb_Terc = New System.Windows.Forms.Label()
        Me.Bt_Conf = New System.Windows.Forms.Button()
        Me.Bt_sair = New System.Windows.Forms.Button()
        Me.Bt_Cancelar = New System.Windows.Forms.Button()
        Me.PB = New System.Windows.Forms.ProgressBar()
        Me.Lb_EPR = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Dtp_Data)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Bt_Fic_VnL)
        Me.GroupBox1.Controls.Add(Me.Lb_Lin)
        Me.GroupBox1.Controls.Add(Me.Tb_Fic_VnL)
        Me.GroupBox1.Controls.Add(Me.Bt_Fic_VnC)
        Me.GroupBox1.Controls.Add(Me.Tb_Fic_VnC)
        Me.GroupBox1.Controls.Add(Me.Bt_Fic_Ar)
        Me.GroupBox1.Controls.Add(Me.Tb_Fic_Ar)
        Me.GroupBox1.Controls.Add(Me.Bt_Fic_Cl)
        Me.GroupBox1.Controls.Add(Me.Tb_Fic_Cl)
        Me.GroupBox1.Controls.Add(Me.Lb_Cab)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.lb_Terc)
        Me.GroupBox1.Location = New System.Drawing.Point(5, 5)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(732, 217)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'Dtp_Data
        '
        Me.Dtp_Data.Checked = False
        Me.Dtp_Data.CustomFormat = "dd-MM-yyyy"
        Me.Dtp_Data.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.Dtp_Data.Location = New System.Drawing.Point(92, 179)
        Me.Dtp_Data.MinDate = New Date(1900, 1, 1, 0, 0, 0, 0)
        Me.Dtp_Data.Name = "Dtp_Data"
        Me.Dtp_Data.Size = New System.Drawing.Size(100, 20)
        Me.Dtp_Data.TabIndex = 771
        Me.Dtp_Data.Visible = False
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(5, 177)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(61, 22)
        Me.Label5.TabIndex = 770
        Me.Label5.Text = "Data"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label5.Visible = False
        '
        'Bt_Fic_VnL
        '
        Me.Bt_Fic_VnL.CausesValidation = False
        Me.Bt_Fic_VnL.Location = New System.Drawing.Point(632, 142)
        Me.Bt_Fic_VnL.Name = "Bt_Fic_VnL"
        Me.Bt_Fic_VnL.Size = New System.Drawing.Size(21, 22)
        Me.Bt_Fic_VnL.TabIndex = 769
        Me.Bt_Fic_VnL.TabStop = False
        Me.Bt_Fic_VnL.Text = "..."
        Me.Bt_Fic_VnL.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Bt_Fic_VnL.UseVisualStyleBackColor = True
        '
        'Lb_Lin
        '
        Me.Lb_Lin.Location = New System.Drawing.Point(5, 143)
        Me.Lb_Lin.Name = "Lb_Lin"
        Me.Lb_Lin.Size = New System.Drawing.Size(71, 20)
        Me.Lb_Lin.TabIndex = 768
        Me.Lb_Lin.Text = "Vendas Lin."
        Me.Lb_Lin.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Tb_Fic_VnL
        '
        Me.Tb_Fic_VnL.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Tb_Fic_VnL.Enabled = False
        Me.Tb_Fic_VnL.Location = New System.Drawing.Point(92, 143)
        Me.Tb_Fic_VnL.MaxLength = 0
        Me.Tb_Fic_VnL.Name = "Tb_Fic_VnL"
        Me.Tb_Fic_VnL.Size = New System.Drawing.Size(538, 20)
        Me.Tb_Fic_VnL.TabIndex = 767
        '
        'Bt_Fic_VnC
        '
        Me.Bt_Fic_VnC.CausesValidation = False
        Me.Bt_Fic_VnC.Location = New System.Drawing.Point(632, 105)
        Me.Bt_Fic_VnC.Name = "Bt_Fic_VnC"
        Me.Bt_Fic_VnC.Size = New System.Drawing.Size(21, 22)
        Me.Bt_Fic_VnC.TabIndex = 766
        Me.Bt_Fic_VnC.TabStop = False
        Me.Bt_Fic_VnC.Text = "..."
        Me.Bt_Fic_VnC.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Bt_Fic_VnC.UseVisualStyleBackColor = True
        '
        'Tb_Fic_VnC
        '
        Me.Tb_Fic_VnC.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Tb_Fic_VnC.Enabled = False
        Me.Tb_Fic_VnC.Location = New System.Drawing.Point(92, 106)
        Me.Tb_Fic_VnC.MaxLength = 0
        Me.Tb_Fic_VnC.Name = "Tb_Fic_VnC"
        Me.Tb_Fic_VnC.Size = New System.Drawing.Size(538, 20)
        Me.Tb_Fic_VnC.TabIndex = 765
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
        'Bt_Fic_Cl
        '
        Me.Bt_Fic_Cl.CausesValidation = False
        Me.Bt_Fic_Cl.Location = New System.Drawing.Point(632, 27)
        Me.Bt_Fic_Cl.Name = "Bt_Fic_Cl"
        Me.Bt_Fic_Cl.Size = New System.Drawing.Size(21, 22)
        Me.Bt_Fic_Cl.TabIndex = 762
        Me.Bt_Fic_Cl.TabStop = False
        Me.Bt_Fic_Cl.Text = "..."
        Me.Bt_Fic_Cl.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Bt_Fic_Cl.UseVisualStyleBackColor = True
        '
        'Tb_Fic_Cl
        '
        Me.Tb_Fic_Cl.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Tb_Fic_Cl.Enabled = False
        Me.Tb_Fic_Cl.Location = New System.Drawing.Point(92, 28)
        Me.Tb_Fic_Cl.MaxLength = 0
        Me.Tb_Fic_Cl.Name = "Tb_Fic_Cl"
        Me.Tb_Fic_Cl.Size = New System.Drawing.Size(538, 20)
        Me.Tb_Fic_Cl.TabIndex = 761
        '
        'Lb_Cab
        '
        Me.Lb_Cab.Location = New System.Drawing.Point(5, 105)
        Me.Lb_Cab.Name = "Lb_Cab"
        Me.Lb_Cab.Size = New System.Drawing.Size(71, 20)
        Me.Lb_Cab.TabIndex = 758
        Me.Lb_Cab.Text = "Vendas Cab."
        Me.Lb_Cab.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(5, 66)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(58, 20)
        Me.Label2.TabIndex = 757
        Me.Label2.Text = "Artigos"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lb_Terc
        '
        Me.lb_Terc.Location = New System.Drawing.Point(5, 27)
        Me.lb_Terc.Name = "lb_Terc"
        Me.lb_Terc.Size = New System.Drawing.Size(81, 20)
        Me.lb_Terc.TabIndex = 756
        Me.lb_Terc.Text = "Clientes"
        Me.lb_Terc.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Bt_Conf
        '
        Me.Bt_Conf.Location = New System.Drawing.Point(5, 243)
        Me.Bt_Conf.Name = "Bt_Conf"
        Me.Bt_Conf.Size = New System.Drawing.Size(75, 23)
        Me.Bt_Conf.TabIndex = 770
        Me.Bt_Conf.Text = "&Confirmar"
        Me.Bt_Conf.UseVisualStyleBackColor = True
        '
        'Bt_sair
        '
        Me.Bt_sair.CausesValidation = False
        Me.Bt_sair.Location = New System.Drawing.Point(662, 243)
        Me.Bt_sair.Name = "Bt_sair"
        Me.Bt_sair.Size = New System.Drawing.Size(75, 23)
        Me.Bt_sair.TabIndex = 780
        Me.Bt_sair.Text = "&Sair"
        Me.Bt_sair.UseVisualStyleBackColor = True
        '
        'Bt_Cancelar
        '
        Me.Bt_Cancelar.Location = New System.Drawing.Point(86, 243)
        Me.Bt_Cancelar.Name = "Bt_Cancelar"
        Me.Bt_Cancelar.Size = New System.Drawing.Size(75, 23)
        Me.Bt_Cancelar.TabIndex = 775
        Me.Bt_Cancelar.Text = "Ca&ncelar"
        Me.Bt_Cancelar.UseVisualStyleBackColor = True
        '
        'PB
        '
        Me.PB.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.PB.Location = New System.Drawing.Point(216, 243)
        Me.PB.Name = "PB"
        Me.PB.Size = New System.Drawing.Size(233, 19)
        Me.PB.TabIndex = 874
        Me.PB.Visible = False
        '
        'Lb_EPR
        '
        Me.Lb_EPR.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lb_EPR.Location = New System.Drawing.Point(500, 243)
        Me.Lb_EPR.Name = "Lb_EPR"
        Me.Lb_EPR.Size = New System.Drawing.Size(97, 22)
        Me.Lb_EPR.TabIndex = 875
        Me.Lb_EPR.Text = "a gerar a EPR ..."
        Me.Lb_EPR.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Lb_EPR.Visible = False
        '
        'FrmImportarVendas
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(744, 278)
        Me.Controls.Add(Me.Lb_EPR)
        Me.Controls.Add(Me.PB)
        Me.Controls.Add(Me.Bt_Conf)
        Me.Controls.Add(Me.Bt_sair)
        Me.Controls.Add(Me.Bt_Cancelar)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmImportarVendas"
        Me.Text = "Importar Vendas"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Lb_Cab As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lb_Terc As System.Windows.Forms.Label
    Friend WithEvents Bt_Fic_VnC As System.Windows.Forms.Button
    Friend WithEvents Tb_Fic_VnC As System.Windows.Forms.TextBox
    Friend WithEvents Bt_Fic_Ar As System.Windows.Forms.Button
    Friend WithEvents Tb_Fic_Ar As System.Windows.Forms.TextBox
    Friend WithEvents Bt_Fic_Cl As System.Windows.Forms.Button
    Friend WithEvents Tb_Fic_Cl As System.Windows.Forms.TextBox
    Friend WithEvents Bt_Conf As System.Windows.Forms.Button
    Friend WithEvents Bt_sair As System.Windows.Forms.Button
    Friend WithEvents Bt_Cancelar As System.Windows.Forms.Button
    Friend WithEvents Lb_Lin As System.Windows.Forms.Label
    Friend WithEvents Tb_Fic_VnL As System.Windows.Forms.TextBox
    Friend WithEvents Bt_Fic_VnL As System.Windows.Forms.Button
    Friend WithEvents Dtp_Data As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents PB As System.Windows.Forms.ProgressBar
    Friend WithEvents Lb_EPR As System.Windows.Forms.Label
End Class
