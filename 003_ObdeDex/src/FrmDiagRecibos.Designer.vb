<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmDiagRecibos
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
        Me.Grid = New Syncfusion.Windows.Forms.Grid.Grouping.GridGroupingControl()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.bt_Atual = New System.Windows.Forms.Button()
        Me.dtp_UltData = New System.Windows.Forms.DateTimePicker()
        Me.lb_UltData = New System.Windows.Forms.Label()
        Me.dtp_PrData = New System.Windows.Forms.DateTimePicker()
        Me.lb_PrData = New System.Windows.Forms.Label()
        Me.Bt_cancelar = New System.Windows.Forms.Button()
        Me.Bt_sair = New System.Windows.Forms.Button()
        Me.bt_Imp = New System.Windows.Forms.Button()
        Me.Bt_Ecra = New System.Windows.Forms.Button()
        Me.Bt_Excel = New System.Windows.Forms.Button()
        CType(Me.Grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Grid
        '
        Me.Grid.AlphaBlendSelectionColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(120, Byte), Integer), CType(CType(215, Byte), Integer))
        Me.Grid.BackColor = System.Drawing.SystemColors.Control
        Me.Grid.Location = New System.Drawing.Point(5, 122)
        Me.Grid.Name = "Grid"
        Me.Grid.ShowCurrentCellBorderBehavior = Syncfusion.Windows.Forms.Grid.GridShowCurrentCellBorder.GrayWhenLostFocus
        Me.Grid.Size = New System.Drawing.Size(1197, 420)
        Me.Grid.TabIndex = 0
        Me.Grid.Text = "GridGroupingControl1"
        Me.Grid.UseRightToLeftCompatibleTextBox = True
        Me.Grid.VersionInfo = "16.4460.0.42"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.bt_Atual)
        Me.GroupBox1.Controls.Add(Me.dtp_UltData)
        Me.GroupBox1.Controls.Add(Me.lb_UltData)
        Me.GroupBox1.Controls.Add(Me.dtp_PrData)
        Me.GroupBox1.Controls.Add(Me.lb_PrData)
        Me.GroupBox1.Location = New System.Drawing.Point(5, 5)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(1197, 104)
        Me.GroupBox1.TabIndex = 845
        Me.GroupBox1.TabStop = False
        '
        'bt_Atual
        '
        Me.bt_Atual.Location = New System.Drawing.Point(462, 26)
        Me.bt_Atual.Name = "bt_Atual"
        Me.bt_Atual.Size = New System.Drawing.Size(75, 23)
        Me.bt_Atual.TabIndex = 864
        Me.bt_Atual.Text = "&Atualizar"
        Me.bt_Atual.UseVisualStyleBackColor = True
        '
        'dtp_UltData
        '
        Me.dtp_UltData.Checked = False
        Me.dtp_UltData.CustomFormat = "dd-MM-yyyy"
        Me.dtp_UltData.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtp_UltData.Location = New System.Drawing.Point(83, 64)
        Me.dtp_UltData.MinDate = New Date(1900, 1, 1, 0, 0, 0, 0)
        Me.dtp_UltData.Name = "dtp_UltData"
        Me.dtp_UltData.Size = New System.Drawing.Size(102, 20)
        Me.dtp_UltData.TabIndex = 841
        '
        'lb_UltData
        '
        Me.lb_UltData.Location = New System.Drawing.Point(14, 64)
        Me.lb_UltData.Name = "lb_UltData"
        Me.lb_UltData.Size = New System.Drawing.Size(55, 20)
        Me.lb_UltData.TabIndex = 843
        Me.lb_UltData.Text = "Data Final"
        '
        'dtp_PrData
        '
        Me.dtp_PrData.Checked = False
        Me.dtp_PrData.CustomFormat = "dd-MM-yyyy"
        Me.dtp_PrData.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtp_PrData.Location = New System.Drawing.Point(83, 24)
        Me.dtp_PrData.MinDate = New Date(1900, 1, 1, 0, 0, 0, 0)
        Me.dtp_PrData.Name = "dtp_PrData"
        Me.dtp_PrData.Size = New System.Drawing.Size(102, 20)
        Me.dtp_PrData.TabIndex = 840
        '
        'lb_PrData
        '
        Me.lb_PrData.Location = New System.Drawing.Point(14, 26)
        Me.lb_PrData.Name = "lb_PrData"
        Me.lb_PrData.Size = New System.Drawing.Size(65, 20)
        Me.lb_PrData.TabIndex = 842
        Me.lb_PrData.Text = "Data Inicial"
        '
        'Bt_cancelar
        '
        Me.Bt_cancelar.CausesValidation = False
        Me.Bt_cancelar.Location = New System.Drawing.Point(5, 556)
        Me.Bt_cancelar.Name = "Bt_cancelar"
        Me.Bt_cancelar.Size = New System.Drawing.Size(75, 23)
        Me.Bt_cancelar.TabIndex = 855
        Me.Bt_cancelar.Text = "Ca&ncelar"
        Me.Bt_cancelar.UseVisualStyleBackColor = True
        '
        'Bt_sair
        '
        Me.Bt_sair.CausesValidation = False
        Me.Bt_sair.Location = New System.Drawing.Point(1127, 556)
        Me.Bt_sair.Name = "Bt_sair"
        Me.Bt_sair.Size = New System.Drawing.Size(75, 23)
        Me.Bt_sair.TabIndex = 854
        Me.Bt_sair.Text = "&Sair"
        Me.Bt_sair.UseVisualStyleBackColor = True
        '
        'bt_Imp
        '
        Me.bt_Imp.Location = New System.Drawing.Point(478, 554)
        Me.bt_Imp.Name = "bt_Imp"
        Me.bt_Imp.Size = New System.Drawing.Size(75, 23)
        Me.bt_Imp.TabIndex = 853
        Me.bt_Imp.Text = "&Imprimir"
        Me.bt_Imp.UseVisualStyleBackColor = True
        Me.bt_Imp.Visible = False
        '
        'Bt_Ecra
        '
        Me.Bt_Ecra.Location = New System.Drawing.Point(380, 557)
        Me.Bt_Ecra.Name = "Bt_Ecra"
        Me.Bt_Ecra.Size = New System.Drawing.Size(75, 23)
        Me.Bt_Ecra.TabIndex = 852
        Me.Bt_Ecra.Text = "&Ecrã"
        Me.Bt_Ecra.UseVisualStyleBackColor = True
        Me.Bt_Ecra.Visible = False
        '
        'Bt_Excel
        '
        Me.Bt_Excel.CausesValidation = False
        Me.Bt_Excel.Location = New System.Drawing.Point(84, 556)
        Me.Bt_Excel.Name = "Bt_Excel"
        Me.Bt_Excel.Size = New System.Drawing.Size(75, 23)
        Me.Bt_Excel.TabIndex = 856
        Me.Bt_Excel.Text = "&Excel"
        Me.Bt_Excel.UseVisualStyleBackColor = True
        '
        'FrmDiagRecibos
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1207, 586)
        Me.Controls.Add(Me.Bt_Excel)
        Me.Controls.Add(Me.Bt_cancelar)
        Me.Controls.Add(Me.Bt_sair)
        Me.Controls.Add(Me.bt_Imp)
        Me.Controls.Add(Me.Bt_Ecra)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Grid)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmDiagRecibos"
        Me.Text = "Diagnóstico Recibos"
        CType(Me.Grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Grid As Syncfusion.Windows.Forms.Grid.Grouping.GridGroupingControl
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents bt_Atual As Button
    Friend WithEvents dtp_UltData As DateTimePicker
    Friend WithEvents lb_UltData As Label
    Friend WithEvents dtp_PrData As DateTimePicker
    Friend WithEvents lb_PrData As Label
    Friend WithEvents Bt_cancelar As Button
    Friend WithEvents Bt_sair As Button
    Friend WithEvents bt_Imp As Button
    Friend WithEvents Bt_Ecra As Button
    Friend WithEvents Bt_Excel As Button
End Class
