<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmExportar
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmExportar))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.lb_Pasta = New System.Windows.Forms.Label
        Me.Bt_Folder = New System.Windows.Forms.Button
        Me.Tb_Folder = New System.Windows.Forms.TextBox
        Me.Tb_NoDoc = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Tb_Serie = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Bt_TpDoc = New System.Windows.Forms.Button
        Me.Tb_TpDoc = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Desc_Forn_1 = New System.Windows.Forms.Label
        Me.Bt_Lista_Cli = New System.Windows.Forms.Button
        Me.Tb_Cli = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.lb_UltData = New System.Windows.Forms.Label
        Me.lb_PrData = New System.Windows.Forms.Label
        Me.dtp_UltData = New System.Windows.Forms.DateTimePicker
        Me.dtp_PrData = New System.Windows.Forms.DateTimePicker
        Me.btCancGerar = New System.Windows.Forms.Button
        Me.BtGerar = New System.Windows.Forms.Button
        Me.Bt_sair = New System.Windows.Forms.Button
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.lb_Pasta)
        Me.GroupBox1.Controls.Add(Me.Bt_Folder)
        Me.GroupBox1.Controls.Add(Me.Tb_Folder)
        Me.GroupBox1.Controls.Add(Me.Tb_NoDoc)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Tb_Serie)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Bt_TpDoc)
        Me.GroupBox1.Controls.Add(Me.Tb_TpDoc)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Desc_Forn_1)
        Me.GroupBox1.Controls.Add(Me.Bt_Lista_Cli)
        Me.GroupBox1.Controls.Add(Me.Tb_Cli)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.lb_UltData)
        Me.GroupBox1.Controls.Add(Me.lb_PrData)
        Me.GroupBox1.Controls.Add(Me.dtp_UltData)
        Me.GroupBox1.Controls.Add(Me.dtp_PrData)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(598, 307)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(469, 25)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(103, 15)
        Me.Label6.TabIndex = 824
        Me.Label6.Text = "Pasta"
        '
        'lb_Pasta
        '
        Me.lb_Pasta.Location = New System.Drawing.Point(10, 258)
        Me.lb_Pasta.Name = "lb_Pasta"
        Me.lb_Pasta.Size = New System.Drawing.Size(69, 20)
        Me.lb_Pasta.TabIndex = 791
        Me.lb_Pasta.Text = "Excel"
        '
        'Bt_Folder
        '
        Me.Bt_Folder.CausesValidation = False
        Me.Bt_Folder.Location = New System.Drawing.Point(551, 258)
        Me.Bt_Folder.Name = "Bt_Folder"
        Me.Bt_Folder.Size = New System.Drawing.Size(21, 22)
        Me.Bt_Folder.TabIndex = 790
        Me.Bt_Folder.TabStop = False
        Me.Bt_Folder.Text = "..."
        Me.Bt_Folder.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Bt_Folder.UseVisualStyleBackColor = True
        '
        'Tb_Folder
        '
        Me.Tb_Folder.Enabled = False
        Me.Tb_Folder.Location = New System.Drawing.Point(95, 259)
        Me.Tb_Folder.MaxLength = 0
        Me.Tb_Folder.Name = "Tb_Folder"
        Me.Tb_Folder.Size = New System.Drawing.Size(455, 20)
        Me.Tb_Folder.TabIndex = 789
        '
        'Tb_NoDoc
        '
        Me.Tb_NoDoc.Location = New System.Drawing.Point(95, 197)
        Me.Tb_NoDoc.MaxLength = 10
        Me.Tb_NoDoc.Name = "Tb_NoDoc"
        Me.Tb_NoDoc.Size = New System.Drawing.Size(100, 20)
        Me.Tb_NoDoc.TabIndex = 788
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(10, 197)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(63, 20)
        Me.Label4.TabIndex = 787
        Me.Label4.Text = "No. Doc."
        '
        'Tb_Serie
        '
        Me.Tb_Serie.Location = New System.Drawing.Point(95, 166)
        Me.Tb_Serie.MaxLength = 10
        Me.Tb_Serie.Name = "Tb_Serie"
        Me.Tb_Serie.Size = New System.Drawing.Size(74, 20)
        Me.Tb_Serie.TabIndex = 786
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(10, 166)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(63, 20)
        Me.Label3.TabIndex = 784
        Me.Label3.Text = "Série"
        '
        'Bt_TpDoc
        '
        Me.Bt_TpDoc.CausesValidation = False
        Me.Bt_TpDoc.Location = New System.Drawing.Point(148, 134)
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
        Me.Tb_TpDoc.Location = New System.Drawing.Point(95, 135)
        Me.Tb_TpDoc.MaxLength = 3
        Me.Tb_TpDoc.Name = "Tb_TpDoc"
        Me.Tb_TpDoc.Size = New System.Drawing.Size(52, 20)
        Me.Tb_TpDoc.TabIndex = 784
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(10, 135)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(63, 20)
        Me.Label2.TabIndex = 783
        Me.Label2.Text = "Tipo Doc."
        '
        'Desc_Forn_1
        '
        Me.Desc_Forn_1.Location = New System.Drawing.Point(250, 90)
        Me.Desc_Forn_1.Name = "Desc_Forn_1"
        Me.Desc_Forn_1.Size = New System.Drawing.Size(300, 20)
        Me.Desc_Forn_1.TabIndex = 778
        Me.Desc_Forn_1.Text = "Desc_Forn_1"
        Me.Desc_Forn_1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Bt_Lista_Cli
        '
        Me.Bt_Lista_Cli.CausesValidation = False
        Me.Bt_Lista_Cli.Location = New System.Drawing.Point(212, 89)
        Me.Bt_Lista_Cli.Name = "Bt_Lista_Cli"
        Me.Bt_Lista_Cli.Size = New System.Drawing.Size(21, 22)
        Me.Bt_Lista_Cli.TabIndex = 774
        Me.Bt_Lista_Cli.TabStop = False
        Me.Bt_Lista_Cli.Text = "..."
        Me.Bt_Lista_Cli.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Bt_Lista_Cli.UseVisualStyleBackColor = True
        '
        'Tb_Cli
        '
        Me.Tb_Cli.Location = New System.Drawing.Point(95, 90)
        Me.Tb_Cli.MaxLength = 15
        Me.Tb_Cli.Name = "Tb_Cli"
        Me.Tb_Cli.Size = New System.Drawing.Size(116, 20)
        Me.Tb_Cli.TabIndex = 772
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(10, 90)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(63, 20)
        Me.Label1.TabIndex = 773
        Me.Label1.Text = "Cliente"
        '
        'lb_UltData
        '
        Me.lb_UltData.Location = New System.Drawing.Point(10, 50)
        Me.lb_UltData.Name = "lb_UltData"
        Me.lb_UltData.Size = New System.Drawing.Size(69, 20)
        Me.lb_UltData.TabIndex = 747
        Me.lb_UltData.Text = "Data Final"
        '
        'lb_PrData
        '
        Me.lb_PrData.Location = New System.Drawing.Point(10, 20)
        Me.lb_PrData.Name = "lb_PrData"
        Me.lb_PrData.Size = New System.Drawing.Size(69, 20)
        Me.lb_PrData.TabIndex = 746
        Me.lb_PrData.Text = "Data Inicial"
        '
        'dtp_UltData
        '
        Me.dtp_UltData.Checked = False
        Me.dtp_UltData.CustomFormat = "dd-MM-yyyy"
        Me.dtp_UltData.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtp_UltData.Location = New System.Drawing.Point(95, 50)
        Me.dtp_UltData.MinDate = New Date(1900, 1, 1, 0, 0, 0, 0)
        Me.dtp_UltData.Name = "dtp_UltData"
        Me.dtp_UltData.Size = New System.Drawing.Size(100, 20)
        Me.dtp_UltData.TabIndex = 745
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
        'btCancGerar
        '
        Me.btCancGerar.Location = New System.Drawing.Point(96, 330)
        Me.btCancGerar.Name = "btCancGerar"
        Me.btCancGerar.Size = New System.Drawing.Size(75, 23)
        Me.btCancGerar.TabIndex = 794
        Me.btCancGerar.Text = "Ca&ncelar"
        Me.btCancGerar.UseVisualStyleBackColor = True
        '
        'BtGerar
        '
        Me.BtGerar.Location = New System.Drawing.Point(12, 330)
        Me.BtGerar.Name = "BtGerar"
        Me.BtGerar.Size = New System.Drawing.Size(75, 23)
        Me.BtGerar.TabIndex = 793
        Me.BtGerar.Text = "&Gerar"
        Me.BtGerar.UseVisualStyleBackColor = True
        '
        'Bt_sair
        '
        Me.Bt_sair.CausesValidation = False
        Me.Bt_sair.Location = New System.Drawing.Point(535, 330)
        Me.Bt_sair.Name = "Bt_sair"
        Me.Bt_sair.Size = New System.Drawing.Size(75, 23)
        Me.Bt_sair.TabIndex = 795
        Me.Bt_sair.Text = "&Sair"
        Me.Bt_sair.UseVisualStyleBackColor = True
        '
        'FrmExportar
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(616, 358)
        Me.Controls.Add(Me.Bt_sair)
        Me.Controls.Add(Me.btCancGerar)
        Me.Controls.Add(Me.BtGerar)
        Me.Controls.Add(Me.GroupBox1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FrmExportar"
        Me.Text = "Exportar Documentos"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Tb_NoDoc As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Tb_Serie As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Bt_TpDoc As System.Windows.Forms.Button
    Friend WithEvents Tb_TpDoc As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Desc_Forn_1 As System.Windows.Forms.Label
    Friend WithEvents Bt_Lista_Cli As System.Windows.Forms.Button
    Friend WithEvents Tb_Cli As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lb_UltData As System.Windows.Forms.Label
    Friend WithEvents lb_PrData As System.Windows.Forms.Label
    Friend WithEvents dtp_UltData As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtp_PrData As System.Windows.Forms.DateTimePicker
    Friend WithEvents lb_Pasta As System.Windows.Forms.Label
    Friend WithEvents Bt_Folder As System.Windows.Forms.Button
    Friend WithEvents Tb_Folder As System.Windows.Forms.TextBox
    Friend WithEvents btCancGerar As System.Windows.Forms.Button
    Friend WithEvents BtGerar As System.Windows.Forms.Button
    Friend WithEvents Bt_sair As System.Windows.Forms.Button
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents Label6 As System.Windows.Forms.Label
End Class
