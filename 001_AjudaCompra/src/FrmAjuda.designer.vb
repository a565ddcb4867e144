Partial Class FrmAjuda
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmAjuda))
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.bt_Marcar = New System.Windows.Forms.Button()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.Cb_Ctrl = New System.Windows.Forms.CheckBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Bt_Param = New System.Windows.Forms.Button()
        Me.Tb_Ajust = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Cb_Opcao = New System.Windows.Forms.ComboBox()
        Me.bt_Atual = New System.Windows.Forms.Button()
        Me.lb_Opcao = New System.Windows.Forms.Label()
        Me.Cb_ENF = New System.Windows.Forms.CheckBox()
        Me.labelENF = New System.Windows.Forms.Label()
        Me.Cb_Stk = New System.Windows.Forms.CheckBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.GB_6 = New System.Windows.Forms.GroupBox()
        Me.dtp_UltData = New System.Windows.Forms.DateTimePicker()
        Me.dtp_PrData = New System.Windows.Forms.DateTimePicker()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.cb_Contr = New System.Windows.Forms.ComboBox()
        Me.Bt_Arm = New System.Windows.Forms.Button()
        Me.Tb_Arm = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Dtp_Enc_2 = New System.Windows.Forms.DateTimePicker()
        Me.Lb_Enc_2 = New System.Windows.Forms.Label()
        Me.dtp_Enc_1 = New System.Windows.Forms.DateTimePicker()
        Me.Lb_Enc_1 = New System.Windows.Forms.Label()
        Me.Bt_SubFam = New System.Windows.Forms.Button()
        Me.Bt_Fam = New System.Windows.Forms.Button()
        Me.Bt_Grupo = New System.Windows.Forms.Button()
        Me.Tb_Fam = New System.Windows.Forms.TextBox()
        Me.Tb_SubFam = New System.Windows.Forms.TextBox()
        Me.Tb_Grupo = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Bt_UltArt = New System.Windows.Forms.Button()
        Me.bt_PrArtigo = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Tb_UltArtigo = New System.Windows.Forms.TextBox()
        Me.Tb_PrArtigo = New System.Windows.Forms.TextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Bt_Forn = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lb_Prev = New System.Windows.Forms.Label()
        Me.lb_DataEnc = New System.Windows.Forms.Label()
        Me.Tb_Fornecedor = New System.Windows.Forms.TextBox()
        Me.Dtp_DataEnc = New System.Windows.Forms.DateTimePicker()
        Me.Dtp_DataPrev = New System.Windows.Forms.DateTimePicker()
        Me.btCancGerar = New System.Windows.Forms.Button()
        Me.BtConf = New System.Windows.Forms.Button()
        Me.Bt_sair = New System.Windows.Forms.Button()
        Me.Grid = New Syncfusion.Windows.Forms.Grid.Grouping.GridGroupingControl()
        Me.PB = New System.Windows.Forms.ProgressBar()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Bt_Excel = New System.Windows.Forms.Button()
        Me.lb_SoEnc = New System.Windows.Forms.Label()
        Me.Cb_SoEnc = New System.Windows.Forms.CheckBox()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GB_6.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.Grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        'Label3
        Me.Label3.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(365, 701)
        Me.Label3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(152, 17)
        Me.Label3.TabIndex = 839
        Me.Label3.Text = "Pasta"
        'Label1
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(570, 701)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(220, 19)
        Me.Label1.TabIndex = 840
        Me.Label1.Text = "Pasta"
        'GroupBox1
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.BackColor = System.Drawing.SystemColors.Window
        Me.GroupBox1.Controls.Add(Me.bt_Marcar)
        Me.GroupBox1.Controls.Add(Me.GroupBox5)
        Me.GroupBox1.Controls.Add(Me.GB_6)
        Me.GroupBox1.Controls.Add(Me.GroupBox4)
        Me.GroupBox1.Controls.Add(Me.GroupBox3)
        Me.GroupBox1.Controls.Add(Me.GroupBox2)
        Me.GroupBox1.Location = New System.Drawing.Point(5, 5)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(1728, 108)
        Me.GroupBox1.TabIndex = 841
        Me.GroupBox1.TabStop = False
        'bt_Marcar
        Me.bt_Marcar.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_Marcar.Location = New System.Drawing.Point(1647, 68)
        Me.bt_Marcar.Name = "bt_Marcar"
        Me.bt_Marcar.Size = New System.Drawing.Size(75, 23)
        Me.bt_Marcar.TabIndex = 892
        Me.bt_Marcar.Text = "&Marcar"
        Me.bt_Marcar.UseVisualStyleBackColor = True
        'GroupBox5
        Me.GroupBox5.Controls.Add(Me.Cb_Ctrl)
        Me.GroupBox5.Controls.Add(Me.Label17)
        Me.GroupBox5.Controls.Add(Me.Bt_Param)
        Me.GroupBox5.Controls.Add(Me.Tb_Ajust)
        Me.GroupBox5.Controls.Add(Me.Label12)
        Me.GroupBox5.Controls.Add(Me.Cb_Opcao)
        Me.GroupBox5.Controls.Add(Me.bt_Atual)
        Me.GroupBox5.Controls.Add(Me.lb_Opcao)
        Me.GroupBox5.Controls.Add(Me.Cb_ENF)
        Me.GroupBox5.Controls.Add(Me.labelENF)
        Me.GroupBox5.Controls.Add(Me.Cb_Stk)
        Me.GroupBox5.Controls.Add(Me.Label10)
        Me.GroupBox5.Location = New System.Drawing.Point(1214, 7)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(401, 90)
        Me.GroupBox5.TabIndex = 5
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Decisão"
        'Cb_Ctrl
        Me.Cb_Ctrl.AutoSize = True
        Me.Cb_Ctrl.Location = New System.Drawing.Point(89, 65)
        Me.Cb_Ctrl.Name = "Cb_Ctrl"
        Me.Cb_Ctrl.Size = New System.Drawing.Size(15, 14)
        Me.Cb_Ctrl.TabIndex = 893
        Me.Cb_Ctrl.UseVisualStyleBackColor = True
        'Label17
        Me.Label17.Location = New System.Drawing.Point(7, 65)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(74, 20)
        Me.Label17.TabIndex = 892
        Me.Label17.Text = "Controlados"
        'Bt_Param
        Me.Bt_Param.Location = New System.Drawing.Point(313, 61)
        Me.Bt_Param.Name = "Bt_Param"
        Me.Bt_Param.Size = New System.Drawing.Size(75, 23)
        Me.Bt_Param.TabIndex = 891
        Me.Bt_Param.Text = "&Parâmetros"
        Me.Bt_Param.UseVisualStyleBackColor = True
        'Tb_Ajust
        Me.Tb_Ajust.Location = New System.Drawing.Point(197, 15)
        Me.Tb_Ajust.MaxLength = 6
        Me.Tb_Ajust.Name = "Tb_Ajust"
        Me.Tb_Ajust.Size = New System.Drawing.Size(60, 20)
        Me.Tb_Ajust.TabIndex = 882
        Me.Tb_Ajust.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        'Label12
        Me.Label12.Location = New System.Drawing.Point(115, 15)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(91, 20)
        Me.Label12.TabIndex = 866
        Me.Label12.Text = "Ajustar StkMin"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        'Cb_Opcao
        Me.Cb_Opcao.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cb_Opcao.FormattingEnabled = True
        Me.Cb_Opcao.Location = New System.Drawing.Point(195, 40)
        Me.Cb_Opcao.Name = "Cb_Opcao"
        Me.Cb_Opcao.Size = New System.Drawing.Size(90, 21)
        Me.Cb_Opcao.TabIndex = 890
        'bt_Atual
        Me.bt_Atual.Location = New System.Drawing.Point(313, 10)
        Me.bt_Atual.Name = "bt_Atual"
        Me.bt_Atual.Size = New System.Drawing.Size(75, 23)
        Me.bt_Atual.TabIndex = 859
        Me.bt_Atual.Text = "&Atualizar"
        Me.bt_Atual.UseVisualStyleBackColor = True
        'lb_Opcao
        Me.lb_Opcao.Location = New System.Drawing.Point(115, 40)
        Me.lb_Opcao.Name = "lb_Opcao"
        Me.lb_Opcao.Size = New System.Drawing.Size(74, 20)
        Me.lb_Opcao.TabIndex = 864
        Me.lb_Opcao.Text = "Opção"
        Me.lb_Opcao.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        'Cb_ENF
        Me.Cb_ENF.AutoSize = True
        Me.Cb_ENF.Location = New System.Drawing.Point(89, 40)
        Me.Cb_ENF.Name = "Cb_ENF"
        Me.Cb_ENF.Size = New System.Drawing.Size(15, 14)
        Me.Cb_ENF.TabIndex = 885
        Me.Cb_ENF.UseVisualStyleBackColor = True
        'labelENF
        Me.labelENF.Location = New System.Drawing.Point(7, 40)
        Me.labelENF.Name = "labelENF"
        Me.labelENF.Size = New System.Drawing.Size(74, 20)
        Me.labelENF.TabIndex = 862
        Me.labelENF.Text = "Gerar ENF"
        'Cb_Stk
        Me.Cb_Stk.AutoSize = True
        Me.Cb_Stk.Location = New System.Drawing.Point(89, 15)
        Me.Cb_Stk.Name = "Cb_Stk"
        Me.Cb_Stk.Size = New System.Drawing.Size(15, 14)
        Me.Cb_Stk.TabIndex = 861
        Me.Cb_Stk.UseVisualStyleBackColor = True
        'Label10
        Me.Label10.Location = New System.Drawing.Point(7, 15)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(74, 20)
        Me.Label10.TabIndex = 880
        Me.Label10.Text = "Stock Mínimo"
        'GB_6
        Me.GB_6.Controls.Add(Me.dtp_UltData)
        Me.GB_6.Controls.Add(Me.dtp_PrData)
        Me.GB_6.Controls.Add(Me.Label14)
        Me.GB_6.Controls.Add(Me.Label13)
        Me.GB_6.Location = New System.Drawing.Point(1032, 7)
        Me.GB_6.Name = "GB_6"
        Me.GB_6.Size = New System.Drawing.Size(172, 90)
        Me.GB_6.TabIndex = 3
        Me.GB_6.TabStop = False
        'dtp_UltData
        Me.dtp_UltData.Checked = False
        Me.dtp_UltData.CustomFormat = "dd-MM-yyyy"
        Me.dtp_UltData.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtp_UltData.Location = New System.Drawing.Point(62, 30)
        Me.dtp_UltData.MinDate = New Date(1900, 1, 1, 0, 0, 0, 0)
        Me.dtp_UltData.Name = "dtp_UltData"
        Me.dtp_UltData.Size = New System.Drawing.Size(92, 20)
        Me.dtp_UltData.TabIndex = 872
        'dtp_PrData
        Me.dtp_PrData.Checked = False
        Me.dtp_PrData.CustomFormat = "dd-MM-yyyy"
        Me.dtp_PrData.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtp_PrData.Location = New System.Drawing.Point(62, 4)
        Me.dtp_PrData.MinDate = New Date(1900, 1, 1, 0, 0, 0, 0)
        Me.dtp_PrData.Name = "dtp_PrData"
        Me.dtp_PrData.Size = New System.Drawing.Size(92, 20)
        Me.dtp_PrData.TabIndex = 870
        'Label14
        Me.Label14.Location = New System.Drawing.Point(6, 30)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(50, 20)
        Me.Label14.TabIndex = 848
        Me.Label14.Text = "Ult. Data"
        'Label13
        Me.Label13.Location = New System.Drawing.Point(6, 5)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(50, 20)
        Me.Label13.TabIndex = 847
        Me.Label13.Text = "1ª Data"
        'GroupBox4
        Me.GroupBox4.Controls.Add(Me.cb_Contr)
        Me.GroupBox4.Controls.Add(Me.Bt_Arm)
        Me.GroupBox4.Controls.Add(Me.Tb_Arm)
        Me.GroupBox4.Controls.Add(Me.Label11)
        Me.GroupBox4.Controls.Add(Me.Label9)
        Me.GroupBox4.Location = New System.Drawing.Point(783, 7)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(242, 90)
        Me.GroupBox4.TabIndex = 2
        Me.GroupBox4.TabStop = False
        'cb_Contr
        Me.cb_Contr.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_Contr.FormattingEnabled = True
        Me.cb_Contr.Location = New System.Drawing.Point(88, 30)
        Me.cb_Contr.Name = "cb_Contr"
        Me.cb_Contr.Size = New System.Drawing.Size(112, 21)
        Me.cb_Contr.TabIndex = 868
        'Bt_Arm
        Me.Bt_Arm.CausesValidation = False
        Me.Bt_Arm.Location = New System.Drawing.Point(148, 4)
        Me.Bt_Arm.Name = "Bt_Arm"
        Me.Bt_Arm.Size = New System.Drawing.Size(21, 22)
        Me.Bt_Arm.TabIndex = 857
        Me.Bt_Arm.TabStop = False
        Me.Bt_Arm.Text = "..."
        Me.Bt_Arm.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Bt_Arm.UseVisualStyleBackColor = True
        'Tb_Arm
        Me.Tb_Arm.Location = New System.Drawing.Point(88, 5)
        Me.Tb_Arm.MaxLength = 6
        Me.Tb_Arm.Name = "Tb_Arm"
        Me.Tb_Arm.Size = New System.Drawing.Size(60, 20)
        Me.Tb_Arm.TabIndex = 865
        'Label11
        Me.Label11.Location = New System.Drawing.Point(6, 30)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(74, 20)
        Me.Label11.TabIndex = 853
        Me.Label11.Text = "Controlados"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        'Label9
        Me.Label9.Location = New System.Drawing.Point(6, 5)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(60, 20)
        Me.Label9.TabIndex = 851
        Me.Label9.Text = "Armazém"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        'GroupBox3
        Me.GroupBox3.Controls.Add(Me.Cb_SoEnc)
        Me.GroupBox3.Controls.Add(Me.lb_SoEnc)
        Me.GroupBox3.Controls.Add(Me.Dtp_Enc_2)
        Me.GroupBox3.Controls.Add(Me.Lb_Enc_2)
        Me.GroupBox3.Controls.Add(Me.dtp_Enc_1)
        Me.GroupBox3.Controls.Add(Me.Lb_Enc_1)
        Me.GroupBox3.Controls.Add(Me.Bt_SubFam)
        Me.GroupBox3.Controls.Add(Me.Bt_Fam)
        Me.GroupBox3.Controls.Add(Me.Bt_Grupo)
        Me.GroupBox3.Controls.Add(Me.Tb_Fam)
        Me.GroupBox3.Controls.Add(Me.Tb_SubFam)
        Me.GroupBox3.Controls.Add(Me.Tb_Grupo)
        Me.GroupBox3.Controls.Add(Me.Label8)
        Me.GroupBox3.Controls.Add(Me.Label7)
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Controls.Add(Me.Bt_UltArt)
        Me.GroupBox3.Controls.Add(Me.bt_PrArtigo)
        Me.GroupBox3.Controls.Add(Me.Label5)
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Controls.Add(Me.Tb_UltArtigo)
        Me.GroupBox3.Controls.Add(Me.Tb_PrArtigo)
        Me.GroupBox3.Location = New System.Drawing.Point(251, 7)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(526, 90)
        Me.GroupBox3.TabIndex = 1
        Me.GroupBox3.TabStop = False
        'Dtp_Enc_2
        Me.Dtp_Enc_2.Checked = False
        Me.Dtp_Enc_2.CustomFormat = "dd-MM-yyyy"
        Me.Dtp_Enc_2.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.Dtp_Enc_2.Location = New System.Drawing.Point(428, 31)
        Me.Dtp_Enc_2.MinDate = New Date(1900, 1, 1, 0, 0, 0, 0)
        Me.Dtp_Enc_2.Name = "Dtp_Enc_2"
        Me.Dtp_Enc_2.Size = New System.Drawing.Size(92, 20)
        Me.Dtp_Enc_2.TabIndex = 874
        Me.Dtp_Enc_2.Visible = False
        'Lb_Enc_2
        Me.Lb_Enc_2.Location = New System.Drawing.Point(372, 31)
        Me.Lb_Enc_2.Name = "Lb_Enc_2"
        Me.Lb_Enc_2.Size = New System.Drawing.Size(50, 20)
        Me.Lb_Enc_2.TabIndex = 873
        Me.Lb_Enc_2.Text = "Dt Enc 2"
        Me.Lb_Enc_2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Lb_Enc_2.Visible = False
        'dtp_Enc_1
        Me.dtp_Enc_1.Checked = False
        Me.dtp_Enc_1.CustomFormat = "dd-MM-yyyy"
        Me.dtp_Enc_1.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtp_Enc_1.Location = New System.Drawing.Point(428, 5)
        Me.dtp_Enc_1.MinDate = New Date(1900, 1, 1, 0, 0, 0, 0)
        Me.dtp_Enc_1.Name = "dtp_Enc_1"
        Me.dtp_Enc_1.Size = New System.Drawing.Size(92, 20)
        Me.dtp_Enc_1.TabIndex = 872
        Me.dtp_Enc_1.Visible = False
        'Lb_Enc_1
        Me.Lb_Enc_1.Location = New System.Drawing.Point(372, 6)
        Me.Lb_Enc_1.Name = "Lb_Enc_1"
        Me.Lb_Enc_1.Size = New System.Drawing.Size(50, 20)
        Me.Lb_Enc_1.TabIndex = 871
        Me.Lb_Enc_1.Text = "Dt Enc 1"
        Me.Lb_Enc_1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Lb_Enc_1.Visible = False
        'Bt_SubFam
        Me.Bt_SubFam.CausesValidation = False
        Me.Bt_SubFam.Location = New System.Drawing.Point(341, 54)
        Me.Bt_SubFam.Name = "Bt_SubFam"
        Me.Bt_SubFam.Size = New System.Drawing.Size(21, 22)
        Me.Bt_SubFam.TabIndex = 858
        Me.Bt_SubFam.TabStop = False
        Me.Bt_SubFam.Text = "..."
        Me.Bt_SubFam.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Bt_SubFam.UseVisualStyleBackColor = True
        'Bt_Fam
        Me.Bt_Fam.CausesValidation = False
        Me.Bt_Fam.Location = New System.Drawing.Point(341, 29)
        Me.Bt_Fam.Name = "Bt_Fam"
        Me.Bt_Fam.Size = New System.Drawing.Size(21, 22)
        Me.Bt_Fam.TabIndex = 857
        Me.Bt_Fam.TabStop = False
        Me.Bt_Fam.Text = "..."
        Me.Bt_Fam.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Bt_Fam.UseVisualStyleBackColor = True
        'Bt_Grupo
        Me.Bt_Grupo.CausesValidation = False
        Me.Bt_Grupo.Location = New System.Drawing.Point(341, 4)
        Me.Bt_Grupo.Name = "Bt_Grupo"
        Me.Bt_Grupo.Size = New System.Drawing.Size(21, 22)
        Me.Bt_Grupo.TabIndex = 856
        Me.Bt_Grupo.TabStop = False
        Me.Bt_Grupo.Text = "..."
        Me.Bt_Grupo.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Bt_Grupo.UseVisualStyleBackColor = True
        'Tb_Fam
        Me.Tb_Fam.Location = New System.Drawing.Point(281, 30)
        Me.Tb_Fam.MaxLength = 6
        Me.Tb_Fam.Name = "Tb_Fam"
        Me.Tb_Fam.Size = New System.Drawing.Size(60, 20)
        Me.Tb_Fam.TabIndex = 855
        'Tb_SubFam
        Me.Tb_SubFam.Location = New System.Drawing.Point(281, 55)
        Me.Tb_SubFam.MaxLength = 6
        Me.Tb_SubFam.Name = "Tb_SubFam"
        Me.Tb_SubFam.Size = New System.Drawing.Size(60, 20)
        Me.Tb_SubFam.TabIndex = 857
        'Tb_Grupo
        Me.Tb_Grupo.Location = New System.Drawing.Point(281, 5)
        Me.Tb_Grupo.MaxLength = 6
        Me.Tb_Grupo.Name = "Tb_Grupo"
        Me.Tb_Grupo.Size = New System.Drawing.Size(60, 20)
        Me.Tb_Grupo.TabIndex = 853
        'Label8
        Me.Label8.Location = New System.Drawing.Point(215, 55)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(60, 20)
        Me.Label8.TabIndex = 852
        Me.Label8.Text = "SubFamília"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        'Label7
        Me.Label7.Location = New System.Drawing.Point(215, 30)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(60, 20)
        Me.Label7.TabIndex = 851
        Me.Label7.Text = "Família"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        'Label6
        Me.Label6.Location = New System.Drawing.Point(215, 5)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(60, 20)
        Me.Label6.TabIndex = 850
        Me.Label6.Text = "Grupo"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        'Bt_UltArt
        Me.Bt_UltArt.CausesValidation = False
        Me.Bt_UltArt.Location = New System.Drawing.Point(173, 29)
        Me.Bt_UltArt.Name = "Bt_UltArt"
        Me.Bt_UltArt.Size = New System.Drawing.Size(21, 22)
        Me.Bt_UltArt.TabIndex = 849
        Me.Bt_UltArt.TabStop = False
        Me.Bt_UltArt.Text = "..."
        Me.Bt_UltArt.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Bt_UltArt.UseVisualStyleBackColor = True
        'bt_PrArtigo
        Me.bt_PrArtigo.CausesValidation = False
        Me.bt_PrArtigo.Location = New System.Drawing.Point(173, 4)
        Me.bt_PrArtigo.Name = "bt_PrArtigo"
        Me.bt_PrArtigo.Size = New System.Drawing.Size(21, 22)
        Me.bt_PrArtigo.TabIndex = 848
        Me.bt_PrArtigo.TabStop = False
        Me.bt_PrArtigo.Text = "..."
        Me.bt_PrArtigo.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.bt_PrArtigo.UseVisualStyleBackColor = True
        'Label5
        Me.Label5.Location = New System.Drawing.Point(6, 30)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(60, 20)
        Me.Label5.TabIndex = 847
        Me.Label5.Text = "Ult.  Artigo"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        'Label2
        Me.Label2.Location = New System.Drawing.Point(6, 5)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(60, 20)
        Me.Label2.TabIndex = 846
        Me.Label2.Text = "1º Artigo"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        'Tb_UltArtigo
        Me.Tb_UltArtigo.Location = New System.Drawing.Point(72, 30)
        Me.Tb_UltArtigo.MaxLength = 15
        Me.Tb_UltArtigo.Name = "Tb_UltArtigo"
        Me.Tb_UltArtigo.Size = New System.Drawing.Size(101, 20)
        Me.Tb_UltArtigo.TabIndex = 844
        'Tb_PrArtigo
        Me.Tb_PrArtigo.Location = New System.Drawing.Point(72, 5)
        Me.Tb_PrArtigo.MaxLength = 15
        Me.Tb_PrArtigo.Name = "Tb_PrArtigo"
        Me.Tb_PrArtigo.Size = New System.Drawing.Size(101, 20)
        Me.Tb_PrArtigo.TabIndex = 843
        'GroupBox2
        Me.GroupBox2.Controls.Add(Me.Bt_Forn)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.lb_Prev)
        Me.GroupBox2.Controls.Add(Me.lb_DataEnc)
        Me.GroupBox2.Controls.Add(Me.Tb_Fornecedor)
        Me.GroupBox2.Controls.Add(Me.Dtp_DataEnc)
        Me.GroupBox2.Controls.Add(Me.Dtp_DataPrev)
        Me.GroupBox2.Location = New System.Drawing.Point(0, 7)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(245, 90)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        'Bt_Forn
        Me.Bt_Forn.CausesValidation = False
        Me.Bt_Forn.Location = New System.Drawing.Point(189, 4)
        Me.Bt_Forn.Name = "Bt_Forn"
        Me.Bt_Forn.Size = New System.Drawing.Size(21, 22)
        Me.Bt_Forn.TabIndex = 858
        Me.Bt_Forn.TabStop = False
        Me.Bt_Forn.Text = "..."
        Me.Bt_Forn.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Bt_Forn.UseVisualStyleBackColor = True
        'Label4
        Me.Label4.Location = New System.Drawing.Point(6, 5)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(69, 20)
        Me.Label4.TabIndex = 845
        Me.Label4.Text = "Fornecedor"
        'lb_Prev
        Me.lb_Prev.Location = New System.Drawing.Point(6, 55)
        Me.lb_Prev.Name = "lb_Prev"
        Me.lb_Prev.Size = New System.Drawing.Size(76, 20)
        Me.lb_Prev.TabIndex = 844
        Me.lb_Prev.Text = "Data Entrega"
        'lb_DataEnc
        Me.lb_DataEnc.Location = New System.Drawing.Point(6, 30)
        Me.lb_DataEnc.Name = "lb_DataEnc"
        Me.lb_DataEnc.Size = New System.Drawing.Size(69, 20)
        Me.lb_DataEnc.TabIndex = 843
        Me.lb_DataEnc.Text = "Data Enc."
        'Tb_Fornecedor
        Me.Tb_Fornecedor.Location = New System.Drawing.Point(88, 5)
        Me.Tb_Fornecedor.MaxLength = 15
        Me.Tb_Fornecedor.Name = "Tb_Fornecedor"
        Me.Tb_Fornecedor.Size = New System.Drawing.Size(101, 20)
        Me.Tb_Fornecedor.TabIndex = 740
        'Dtp_DataEnc
        Me.Dtp_DataEnc.Checked = False
        Me.Dtp_DataEnc.CustomFormat = "dd-MM-yyyy"
        Me.Dtp_DataEnc.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.Dtp_DataEnc.Location = New System.Drawing.Point(89, 30)
        Me.Dtp_DataEnc.MinDate = New Date(1900, 1, 1, 0, 0, 0, 0)
        Me.Dtp_DataEnc.Name = "Dtp_DataEnc"
        Me.Dtp_DataEnc.Size = New System.Drawing.Size(100, 20)
        Me.Dtp_DataEnc.TabIndex = 741
        'Dtp_DataPrev
        Me.Dtp_DataPrev.Checked = False
        Me.Dtp_DataPrev.CustomFormat = "dd-MM-yyyy"
        Me.Dtp_DataPrev.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.Dtp_DataPrev.Location = New System.Drawing.Point(89, 55)
        Me.Dtp_DataPrev.MinDate = New Date(1900, 1, 1, 0, 0, 0, 0)
        Me.Dtp_DataPrev.Name = "Dtp_DataPrev"
        Me.Dtp_DataPrev.Size = New System.Drawing.Size(100, 20)
        Me.Dtp_DataPrev.TabIndex = 745
        'btCancGerar
        Me.btCancGerar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btCancGerar.Location = New System.Drawing.Point(86, 693)
        Me.btCancGerar.Name = "btCancGerar"
        Me.btCancGerar.Size = New System.Drawing.Size(75, 23)
        Me.btCancGerar.TabIndex = 844
        Me.btCancGerar.Text = "Ca&ncelar"
        Me.btCancGerar.UseVisualStyleBackColor = True
        'BtConf
        Me.BtConf.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtConf.Location = New System.Drawing.Point(5, 693)
        Me.BtConf.Name = "BtConf"
        Me.BtConf.Size = New System.Drawing.Size(75, 23)
        Me.BtConf.TabIndex = 843
        Me.BtConf.Text = "&Confirmar"
        Me.BtConf.UseVisualStyleBackColor = True
        'Bt_sair
        Me.Bt_sair.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Bt_sair.CausesValidation = False
        Me.Bt_sair.Location = New System.Drawing.Point(1658, 693)
        Me.Bt_sair.Name = "Bt_sair"
        Me.Bt_sair.Size = New System.Drawing.Size(75, 23)
        Me.Bt_sair.TabIndex = 842
        Me.Bt_sair.Text = "&Sair"
        Me.Bt_sair.UseVisualStyleBackColor = True
        'Grid
        Me.Grid.AlphaBlendSelectionColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(120, Byte), Integer), CType(CType(215, Byte), Integer))
        Me.Grid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Grid.BackColor = System.Drawing.SystemColors.Window
        Me.Grid.Location = New System.Drawing.Point(5, 119)
        Me.Grid.Name = "Grid"
        Me.Grid.ShowCurrentCellBorderBehavior = Syncfusion.Windows.Forms.Grid.GridShowCurrentCellBorder.HideAlways
        Me.Grid.Size = New System.Drawing.Size(1728, 557)
        Me.Grid.TabIndex = 845
        Me.Grid.Text = "GridGroupingControl1"
        Me.Grid.TopLevelGroupOptions.ShowAddNewRecordAfterDetails = False
        Me.Grid.TopLevelGroupOptions.ShowAddNewRecordBeforeDetails = False
        Me.Grid.UseRightToLeftCompatibleTextBox = True
        Me.Grid.VersionInfo = "16.4460.0.42"
        'PB
        Me.PB.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PB.Location = New System.Drawing.Point(993, 693)
        Me.PB.Name = "PB"
        Me.PB.Size = New System.Drawing.Size(233, 19)
        Me.PB.TabIndex = 846
        Me.PB.Visible = False
        'Label15
        Me.Label15.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.Label15.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(1456, 701)
        Me.Label15.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(164, 19)
        Me.Label15.TabIndex = 847
        Me.Label15.Text = "Pasta"
        'Bt_Excel
        Me.Bt_Excel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Bt_Excel.CausesValidation = False
        Me.Bt_Excel.Enabled = False
        Me.Bt_Excel.Location = New System.Drawing.Point(166, 693)
        Me.Bt_Excel.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Bt_Excel.Name = "Bt_Excel"
        Me.Bt_Excel.Size = New System.Drawing.Size(74, 23)
        Me.Bt_Excel.TabIndex = 871
        Me.Bt_Excel.Text = "&Excel"
        Me.Bt_Excel.UseVisualStyleBackColor = True
        'lb_SoEnc
        Me.lb_SoEnc.Location = New System.Drawing.Point(372, 61)
        Me.lb_SoEnc.Name = "lb_SoEnc"
        Me.lb_SoEnc.Size = New System.Drawing.Size(113, 20)
        Me.lb_SoEnc.TabIndex = 893
        Me.lb_SoEnc.Text = "Só Artigos com ENC"
        Me.lb_SoEnc.Visible = False
        'Cb_SoEnc
        Me.Cb_SoEnc.AutoSize = True
        Me.Cb_SoEnc.Location = New System.Drawing.Point(490, 63)
        Me.Cb_SoEnc.Name = "Cb_SoEnc"
        Me.Cb_SoEnc.Size = New System.Drawing.Size(15, 14)
        Me.Cb_SoEnc.TabIndex = 894
        Me.Cb_SoEnc.UseVisualStyleBackColor = True
        Me.Cb_SoEnc.Visible = False
        'FrmAjuda
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(1745, 725)
        Me.Controls.Add(Me.Bt_Excel)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.PB)
        Me.Controls.Add(Me.Grid)
        Me.Controls.Add(Me.btCancGerar)
        Me.Controls.Add(Me.BtConf)
        Me.Controls.Add(Me.Bt_sair)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label3)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FrmAjuda"
        Me.Text = "Ajuda à Compra"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GB_6.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.Grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
