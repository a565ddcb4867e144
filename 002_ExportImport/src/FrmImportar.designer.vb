<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmImportar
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
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmImportar))
		Me.GroupBox1 = New System.Windows.Forms.GroupBox()
		Me.Label6 = New System.Windows.Forms.Label()
		Me.Bt_Setor = New System.Windows.Forms.Button()
		Me.Tb_Setor = New System.Windows.Forms.TextBox()
		Me.Label5 = New System.Windows.Forms.Label()
		Me.Bt_Arm = New System.Windows.Forms.Button()
		Me.Tb_Arm = New System.Windows.Forms.TextBox()
		Me.Label4 = New System.Windows.Forms.Label()
		Me.lb_Pasta = New System.Windows.Forms.Label()
		Me.Bt_Folder = New System.Windows.Forms.Button()
		Me.Tb_Folder = New System.Windows.Forms.TextBox()
		Me.Tb_Serie = New System.Windows.Forms.TextBox()
		Me.Label3 = New System.Windows.Forms.Label()
		Me.Bt_TpDoc = New System.Windows.Forms.Button()
		Me.Tb_TpDoc = New System.Windows.Forms.TextBox()
		Me.Label2 = New System.Windows.Forms.Label()
		Me.Desc_Forn_1 = New System.Windows.Forms.Label()
		Me.Bt_Lista_Forn = New System.Windows.Forms.Button()
		Me.Tb_Forn = New System.Windows.Forms.TextBox()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.lb_PrData = New System.Windows.Forms.Label()
		Me.dtp_PrData = New System.Windows.Forms.DateTimePicker()
		Me.Grid = New Syncfusion.Windows.Forms.Grid.Grouping.GridGroupingControl()
		Me.Bt_sair = New System.Windows.Forms.Button()
		Me.btCancGerar = New System.Windows.Forms.Button()
		Me.BtGerar = New System.Windows.Forms.Button()
		Me.GroupBox1.SuspendLayout()
		CType(Me.Grid, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'GroupBox1
		'
		Me.GroupBox1.Controls.Add(Me.Label6)
		Me.GroupBox1.Controls.Add(Me.Bt_Setor)
		Me.GroupBox1.Controls.Add(Me.Tb_Setor)
		Me.GroupBox1.Controls.Add(Me.Label5)
		Me.GroupBox1.Controls.Add(Me.Bt_Arm)
		Me.GroupBox1.Controls.Add(Me.Tb_Arm)
		Me.GroupBox1.Controls.Add(Me.Label4)
		Me.GroupBox1.Controls.Add(Me.lb_Pasta)
		Me.GroupBox1.Controls.Add(Me.Bt_Folder)
		Me.GroupBox1.Controls.Add(Me.Tb_Folder)
		Me.GroupBox1.Controls.Add(Me.Tb_Serie)
		Me.GroupBox1.Controls.Add(Me.Label3)
		Me.GroupBox1.Controls.Add(Me.Bt_TpDoc)
		Me.GroupBox1.Controls.Add(Me.Tb_TpDoc)
		Me.GroupBox1.Controls.Add(Me.Label2)
		Me.GroupBox1.Controls.Add(Me.Desc_Forn_1)
		Me.GroupBox1.Controls.Add(Me.Bt_Lista_Forn)
		Me.GroupBox1.Controls.Add(Me.Tb_Forn)
		Me.GroupBox1.Controls.Add(Me.Label1)
		Me.GroupBox1.Controls.Add(Me.lb_PrData)
		Me.GroupBox1.Controls.Add(Me.dtp_PrData)
		Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
		Me.GroupBox1.Name = "GroupBox1"
		Me.GroupBox1.Size = New System.Drawing.Size(953, 185)
		Me.GroupBox1.TabIndex = 2
		Me.GroupBox1.TabStop = False
		'
		'Label6
		'
		Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label6.Location = New System.Drawing.Point(811, 25)
		Me.Label6.Name = "Label6"
		Me.Label6.Size = New System.Drawing.Size(103, 15)
		Me.Label6.TabIndex = 823
		Me.Label6.Text = "Pasta"
		'
		'Bt_Setor
		'
		Me.Bt_Setor.CausesValidation = False
		Me.Bt_Setor.Location = New System.Drawing.Point(628, 109)
		Me.Bt_Setor.Name = "Bt_Setor"
		Me.Bt_Setor.Size = New System.Drawing.Size(21, 22)
		Me.Bt_Setor.TabIndex = 797
		Me.Bt_Setor.TabStop = False
		Me.Bt_Setor.Text = "..."
		Me.Bt_Setor.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Bt_Setor.UseVisualStyleBackColor = True
		'
		'Tb_Setor
		'
		Me.Tb_Setor.Location = New System.Drawing.Point(575, 110)
		Me.Tb_Setor.MaxLength = 3
		Me.Tb_Setor.Name = "Tb_Setor"
		Me.Tb_Setor.Size = New System.Drawing.Size(52, 20)
		Me.Tb_Setor.TabIndex = 796
		'
		'Label5
		'
		Me.Label5.Location = New System.Drawing.Point(538, 110)
		Me.Label5.Name = "Label5"
		Me.Label5.Size = New System.Drawing.Size(63, 20)
		Me.Label5.TabIndex = 795
		Me.Label5.Text = "Setor"
		'
		'Bt_Arm
		'
		Me.Bt_Arm.CausesValidation = False
		Me.Bt_Arm.Location = New System.Drawing.Point(410, 109)
		Me.Bt_Arm.Name = "Bt_Arm"
		Me.Bt_Arm.Size = New System.Drawing.Size(21, 22)
		Me.Bt_Arm.TabIndex = 794
		Me.Bt_Arm.TabStop = False
		Me.Bt_Arm.Text = "..."
		Me.Bt_Arm.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Bt_Arm.UseVisualStyleBackColor = True
		'
		'Tb_Arm
		'
		Me.Tb_Arm.Location = New System.Drawing.Point(358, 110)
		Me.Tb_Arm.MaxLength = 6
		Me.Tb_Arm.Name = "Tb_Arm"
		Me.Tb_Arm.Size = New System.Drawing.Size(52, 20)
		Me.Tb_Arm.TabIndex = 793
		'
		'Label4
		'
		Me.Label4.Location = New System.Drawing.Point(302, 110)
		Me.Label4.Name = "Label4"
		Me.Label4.Size = New System.Drawing.Size(63, 20)
		Me.Label4.TabIndex = 792
		Me.Label4.Text = "Armazém"
		'
		'lb_Pasta
		'
		Me.lb_Pasta.Location = New System.Drawing.Point(10, 150)
		Me.lb_Pasta.Name = "lb_Pasta"
		Me.lb_Pasta.Size = New System.Drawing.Size(69, 20)
		Me.lb_Pasta.TabIndex = 791
		Me.lb_Pasta.Text = "Excel"
		'
		'Bt_Folder
		'
		Me.Bt_Folder.CausesValidation = False
		Me.Bt_Folder.Location = New System.Drawing.Point(551, 149)
		Me.Bt_Folder.Name = "Bt_Folder"
		Me.Bt_Folder.Size = New System.Drawing.Size(21, 22)
		Me.Bt_Folder.TabIndex = 797
		Me.Bt_Folder.TabStop = False
		Me.Bt_Folder.Text = "..."
		Me.Bt_Folder.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Bt_Folder.UseVisualStyleBackColor = True
		'
		'Tb_Folder
		'
		Me.Tb_Folder.Enabled = False
		Me.Tb_Folder.Location = New System.Drawing.Point(95, 150)
		Me.Tb_Folder.MaxLength = 0
		Me.Tb_Folder.Name = "Tb_Folder"
		Me.Tb_Folder.Size = New System.Drawing.Size(455, 20)
		Me.Tb_Folder.TabIndex = 789
		'
		'Tb_Serie
		'
		Me.Tb_Serie.Location = New System.Drawing.Point(95, 110)
		Me.Tb_Serie.MaxLength = 10
		Me.Tb_Serie.Name = "Tb_Serie"
		Me.Tb_Serie.Size = New System.Drawing.Size(73, 20)
		Me.Tb_Serie.TabIndex = 786
		'
		'Label3
		'
		Me.Label3.Location = New System.Drawing.Point(10, 110)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(63, 20)
		Me.Label3.TabIndex = 784
		Me.Label3.Text = "Série"
		'
		'Bt_TpDoc
		'
		Me.Bt_TpDoc.CausesValidation = False
		Me.Bt_TpDoc.Location = New System.Drawing.Point(147, 79)
		Me.Bt_TpDoc.Name = "Bt_TpDoc"
		Me.Bt_TpDoc.Size = New System.Drawing.Size(21, 22)
		Me.Bt_TpDoc.TabIndex = 785
		Me.Bt_TpDoc.TabStop = False
		Me.Bt_TpDoc.Text = "..."
		Me.Bt_TpDoc.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Bt_TpDoc.UseVisualStyleBackColor = True
		'
		'Tb_TpDoc
		'
		Me.Tb_TpDoc.Location = New System.Drawing.Point(95, 80)
		Me.Tb_TpDoc.MaxLength = 3
		Me.Tb_TpDoc.Name = "Tb_TpDoc"
		Me.Tb_TpDoc.Size = New System.Drawing.Size(52, 20)
		Me.Tb_TpDoc.TabIndex = 784
		'
		'Label2
		'
		Me.Label2.Location = New System.Drawing.Point(10, 80)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(63, 20)
		Me.Label2.TabIndex = 783
		Me.Label2.Text = "Tipo Doc."
		'
		'Desc_Forn_1
		'
		Me.Desc_Forn_1.Location = New System.Drawing.Point(250, 49)
		Me.Desc_Forn_1.Name = "Desc_Forn_1"
		Me.Desc_Forn_1.Size = New System.Drawing.Size(447, 20)
		Me.Desc_Forn_1.TabIndex = 778
		Me.Desc_Forn_1.Text = "Desc_Forn_1"
		Me.Desc_Forn_1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'Bt_Lista_Forn
		'
		Me.Bt_Lista_Forn.CausesValidation = False
		Me.Bt_Lista_Forn.Location = New System.Drawing.Point(212, 49)
		Me.Bt_Lista_Forn.Name = "Bt_Lista_Forn"
		Me.Bt_Lista_Forn.Size = New System.Drawing.Size(21, 22)
		Me.Bt_Lista_Forn.TabIndex = 774
		Me.Bt_Lista_Forn.TabStop = False
		Me.Bt_Lista_Forn.Text = "..."
		Me.Bt_Lista_Forn.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Bt_Lista_Forn.UseVisualStyleBackColor = True
		'
		'Tb_Forn
		'
		Me.Tb_Forn.Location = New System.Drawing.Point(95, 50)
		Me.Tb_Forn.MaxLength = 15
		Me.Tb_Forn.Name = "Tb_Forn"
		Me.Tb_Forn.Size = New System.Drawing.Size(116, 20)
		Me.Tb_Forn.TabIndex = 772
		'
		'Label1
		'
		Me.Label1.Location = New System.Drawing.Point(10, 50)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(63, 20)
		Me.Label1.TabIndex = 773
		Me.Label1.Text = "Fornecedor"
		'
		'lb_PrData
		'
		Me.lb_PrData.Location = New System.Drawing.Point(10, 20)
		Me.lb_PrData.Name = "lb_PrData"
		Me.lb_PrData.Size = New System.Drawing.Size(69, 20)
		Me.lb_PrData.TabIndex = 746
		Me.lb_PrData.Text = "Data "
		'
		'dtp_PrData
		'
		Me.dtp_PrData.Checked = False
		Me.dtp_PrData.CustomFormat = "dd-MM-yyyy"
		Me.dtp_PrData.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
		Me.dtp_PrData.Location = New System.Drawing.Point(95, 20)
		Me.dtp_PrData.MinDate = New Date(1900, 1, 1, 0, 0, 0, 0)
		Me.dtp_PrData.Name = "dtp_PrData"
		Me.dtp_PrData.Size = New System.Drawing.Size(100, 20)
		Me.dtp_PrData.TabIndex = 744
		'
		'Grid
		'
		Me.Grid.AlphaBlendSelectionColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(120, Byte), Integer), CType(CType(215, Byte), Integer))
		Me.Grid.BackColor = System.Drawing.SystemColors.Control
		Me.Grid.Location = New System.Drawing.Point(12, 208)
		Me.Grid.Name = "Grid"
		Me.Grid.ShowCurrentCellBorderBehavior = Syncfusion.Windows.Forms.Grid.GridShowCurrentCellBorder.GlowOnEntered
		Me.Grid.Size = New System.Drawing.Size(953, 357)
		Me.Grid.TabIndex = 3
		Me.Grid.Text = "GridGroupingControl1"
		Me.Grid.TopLevelGroupOptions.ShowAddNewRecordAfterDetails = False
		Me.Grid.TopLevelGroupOptions.ShowAddNewRecordBeforeDetails = False
		Me.Grid.UseRightToLeftCompatibleTextBox = True
		Me.Grid.VersionInfo = "16.4460.0.42"
		'
		'Bt_sair
		'
		Me.Bt_sair.CausesValidation = False
		Me.Bt_sair.Location = New System.Drawing.Point(890, 573)
		Me.Bt_sair.Name = "Bt_sair"
		Me.Bt_sair.Size = New System.Drawing.Size(75, 23)
		Me.Bt_sair.TabIndex = 800
		Me.Bt_sair.Text = "&Sair"
		Me.Bt_sair.UseVisualStyleBackColor = True
		'
		'btCancGerar
		'
		Me.btCancGerar.Location = New System.Drawing.Point(96, 573)
		Me.btCancGerar.Name = "btCancGerar"
		Me.btCancGerar.Size = New System.Drawing.Size(75, 23)
		Me.btCancGerar.TabIndex = 799
		Me.btCancGerar.Text = "Ca&ncelar"
		Me.btCancGerar.UseVisualStyleBackColor = True
		'
		'BtGerar
		'
		Me.BtGerar.Location = New System.Drawing.Point(12, 573)
		Me.BtGerar.Name = "BtGerar"
		Me.BtGerar.Size = New System.Drawing.Size(75, 23)
		Me.BtGerar.TabIndex = 798
		Me.BtGerar.Text = "&Gerar"
		Me.BtGerar.UseVisualStyleBackColor = True
		'
		'FrmImportar
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(972, 604)
		Me.Controls.Add(Me.Bt_sair)
		Me.Controls.Add(Me.btCancGerar)
		Me.Controls.Add(Me.BtGerar)
		Me.Controls.Add(Me.Grid)
		Me.Controls.Add(Me.GroupBox1)
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Name = "FrmImportar"
		Me.Text = "Importar Documentos"
		Me.GroupBox1.ResumeLayout(False)
		Me.GroupBox1.PerformLayout()
		CType(Me.Grid, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub

	Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
	Friend WithEvents lb_Pasta As System.Windows.Forms.Label
	Friend WithEvents Bt_Folder As System.Windows.Forms.Button
	Friend WithEvents Tb_Folder As System.Windows.Forms.TextBox
	Friend WithEvents Tb_Serie As System.Windows.Forms.TextBox
	Friend WithEvents Label3 As System.Windows.Forms.Label
	Friend WithEvents Bt_TpDoc As System.Windows.Forms.Button
	Friend WithEvents Tb_TpDoc As System.Windows.Forms.TextBox
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents Desc_Forn_1 As System.Windows.Forms.Label
	Friend WithEvents Bt_Lista_Forn As System.Windows.Forms.Button
	Friend WithEvents Tb_Forn As System.Windows.Forms.TextBox
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents lb_PrData As System.Windows.Forms.Label
	Friend WithEvents dtp_PrData As System.Windows.Forms.DateTimePicker
	Friend WithEvents Grid As Syncfusion.Windows.Forms.Grid.Grouping.GridGroupingControl
	Friend WithEvents Bt_sair As System.Windows.Forms.Button
	Friend WithEvents btCancGerar As System.Windows.Forms.Button
	Friend WithEvents BtGerar As System.Windows.Forms.Button
	Friend WithEvents Bt_Arm As System.Windows.Forms.Button
	Friend WithEvents Tb_Arm As System.Windows.Forms.TextBox
	Friend WithEvents Label4 As System.Windows.Forms.Label
	Friend WithEvents Bt_Setor As System.Windows.Forms.Button
	Friend WithEvents Tb_Setor As System.Windows.Forms.TextBox
	Friend WithEvents Label5 As Label
	Friend WithEvents Label6 As Label
End Class
