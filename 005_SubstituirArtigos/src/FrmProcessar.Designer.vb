<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmProcessar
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmProcessar))
        Me.Lb_Versao = New System.Windows.Forms.Label()
        Me.Lb_Empresa = New System.Windows.Forms.Label()
        Me.Bt_Set_Sai = New System.Windows.Forms.Button()
        Me.Tb_Set_Sai = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Bt_Artigos = New System.Windows.Forms.Button()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Bt_Doc_Sai = New System.Windows.Forms.Button()
        Me.Tb_Doc_Sai = New System.Windows.Forms.TextBox()
        Me.Bt_Ser_Sai = New System.Windows.Forms.Button()
        Me.Tb_Ser_Sai = New System.Windows.Forms.TextBox()
        Me.Bt_Ser_Ent = New System.Windows.Forms.Button()
        Me.Tb_Ser_Ent = New System.Windows.Forms.TextBox()
        Me.Bt_Doc_Ent = New System.Windows.Forms.Button()
        Me.Tb_Doc_Ent = New System.Windows.Forms.TextBox()
        Me.Bt_Set_Ent = New System.Windows.Forms.Button()
        Me.Tb_Set_Ent = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Lb_CB = New System.Windows.Forms.Label()
        Me.Tb_Pref = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Cb_PTID = New System.Windows.Forms.CheckBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Tb_Processo = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Cb_GEF = New System.Windows.Forms.CheckBox()
        Me.Cb_EIN = New System.Windows.Forms.CheckBox()
        Me.Bt_sair = New System.Windows.Forms.Button()
        Me.Bt_Cancelar = New System.Windows.Forms.Button()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Tb_Like = New System.Windows.Forms.TextBox()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.Cb_DIN = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'Lb_Versao
        '
        Me.Lb_Versao.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lb_Versao.Location = New System.Drawing.Point(16, 9)
        Me.Lb_Versao.Name = "Lb_Versao"
        Me.Lb_Versao.Size = New System.Drawing.Size(128, 19)
        Me.Lb_Versao.TabIndex = 765
        Me.Lb_Versao.Text = "Versão"
        Me.Lb_Versao.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Lb_Empresa
        '
        Me.Lb_Empresa.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lb_Empresa.Location = New System.Drawing.Point(898, 9)
        Me.Lb_Empresa.Name = "Lb_Empresa"
        Me.Lb_Empresa.Size = New System.Drawing.Size(170, 19)
        Me.Lb_Empresa.TabIndex = 766
        Me.Lb_Empresa.Text = "Empresa"
        Me.Lb_Empresa.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Bt_Set_Sai
        '
        Me.Bt_Set_Sai.CausesValidation = False
        Me.Bt_Set_Sai.Location = New System.Drawing.Point(244, 305)
        Me.Bt_Set_Sai.Name = "Bt_Set_Sai"
        Me.Bt_Set_Sai.Size = New System.Drawing.Size(21, 22)
        Me.Bt_Set_Sai.TabIndex = 816
        Me.Bt_Set_Sai.TabStop = False
        Me.Bt_Set_Sai.Text = "..."
        Me.Bt_Set_Sai.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Bt_Set_Sai.UseVisualStyleBackColor = True
        '
        'Tb_Set_Sai
        '
        Me.Tb_Set_Sai.Location = New System.Drawing.Point(150, 306)
        Me.Tb_Set_Sai.MaxLength = 3
        Me.Tb_Set_Sai.Name = "Tb_Set_Sai"
        Me.Tb_Set_Sai.Size = New System.Drawing.Size(94, 20)
        Me.Tb_Set_Sai.TabIndex = 815
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 26.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(12, 15)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(1056, 45)
        Me.Label4.TabIndex = 817
        Me.Label4.Text = "Substituição de Artigos"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.Red
        Me.Label5.Location = New System.Drawing.Point(12, 89)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(1056, 22)
        Me.Label5.TabIndex = 818
        Me.Label5.Text = "Antes de realizar esta operação, efetue RECONSTRUÇÃO de CUSTO MÉDIO dos ARTIGOS a " & _
            "SUBSTITUIR  -  para garantir que os Stocks estão corretos e bem valorizados!"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(170, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(12, 131)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(1056, 30)
        Me.Label1.TabIndex = 819
        Me.Label1.Text = "Lista  de  ARTIGOS a SUBSTITUIR  na tabela  "" isi_SUBST_ART ""    [ registos co" & _
            "m FEITO = 0 ]"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(170, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(54, 184)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(224, 35)
        Me.Label2.TabIndex = 820
        Me.Label2.Text = "CÓDIGO ""ANTIGO"" "
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(170, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(428, 183)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(224, 35)
        Me.Label3.TabIndex = 821
        Me.Label3.Text = "CÓDIGO ""NOVO"" "
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Bt_Artigos
        '
        Me.Bt_Artigos.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(170, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.Bt_Artigos.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Bt_Artigos.ForeColor = System.Drawing.Color.White
        Me.Bt_Artigos.Location = New System.Drawing.Point(792, 216)
        Me.Bt_Artigos.Name = "Bt_Artigos"
        Me.Bt_Artigos.Size = New System.Drawing.Size(183, 34)
        Me.Bt_Artigos.TabIndex = 822
        Me.Bt_Artigos.Text = "&SUBSTITUIR ARTIGOS"
        Me.Bt_Artigos.UseVisualStyleBackColor = False
        '
        'Label29
        '
        Me.Label29.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label29.Location = New System.Drawing.Point(85, 308)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(59, 15)
        Me.Label29.TabIndex = 823
        Me.Label29.Text = "Setor"
        Me.Label29.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(56, 269)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(124, 19)
        Me.Label6.TabIndex = 824
        Me.Label6.Text = "SAÍDA de Stock"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(430, 269)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(152, 19)
        Me.Label7.TabIndex = 825
        Me.Label7.Text = "ENTRADA de Stock"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label8
        '
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(85, 340)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(59, 15)
        Me.Label8.TabIndex = 826
        Me.Label8.Text = "TpDoc"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label9
        '
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(85, 372)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(59, 15)
        Me.Label9.TabIndex = 827
        Me.Label9.Text = "Série"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label10
        '
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(456, 372)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(59, 15)
        Me.Label10.TabIndex = 830
        Me.Label10.Text = "Série"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label11
        '
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(456, 340)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(59, 15)
        Me.Label11.TabIndex = 829
        Me.Label11.Text = "TpDoc"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label12
        '
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(456, 308)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(59, 15)
        Me.Label12.TabIndex = 828
        Me.Label12.Text = "Setor"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Bt_Doc_Sai
        '
        Me.Bt_Doc_Sai.CausesValidation = False
        Me.Bt_Doc_Sai.Location = New System.Drawing.Point(244, 337)
        Me.Bt_Doc_Sai.Name = "Bt_Doc_Sai"
        Me.Bt_Doc_Sai.Size = New System.Drawing.Size(21, 22)
        Me.Bt_Doc_Sai.TabIndex = 832
        Me.Bt_Doc_Sai.TabStop = False
        Me.Bt_Doc_Sai.Text = "..."
        Me.Bt_Doc_Sai.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Bt_Doc_Sai.UseVisualStyleBackColor = True
        '
        'Tb_Doc_Sai
        '
        Me.Tb_Doc_Sai.Location = New System.Drawing.Point(150, 338)
        Me.Tb_Doc_Sai.MaxLength = 3
        Me.Tb_Doc_Sai.Name = "Tb_Doc_Sai"
        Me.Tb_Doc_Sai.Size = New System.Drawing.Size(94, 20)
        Me.Tb_Doc_Sai.TabIndex = 831
        '
        'Bt_Ser_Sai
        '
        Me.Bt_Ser_Sai.CausesValidation = False
        Me.Bt_Ser_Sai.Location = New System.Drawing.Point(244, 371)
        Me.Bt_Ser_Sai.Name = "Bt_Ser_Sai"
        Me.Bt_Ser_Sai.Size = New System.Drawing.Size(21, 22)
        Me.Bt_Ser_Sai.TabIndex = 834
        Me.Bt_Ser_Sai.TabStop = False
        Me.Bt_Ser_Sai.Text = "..."
        Me.Bt_Ser_Sai.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Bt_Ser_Sai.UseVisualStyleBackColor = True
        '
        'Tb_Ser_Sai
        '
        Me.Tb_Ser_Sai.Location = New System.Drawing.Point(150, 372)
        Me.Tb_Ser_Sai.MaxLength = 10
        Me.Tb_Ser_Sai.Name = "Tb_Ser_Sai"
        Me.Tb_Ser_Sai.Size = New System.Drawing.Size(94, 20)
        Me.Tb_Ser_Sai.TabIndex = 833
        '
        'Bt_Ser_Ent
        '
        Me.Bt_Ser_Ent.CausesValidation = False
        Me.Bt_Ser_Ent.Location = New System.Drawing.Point(613, 371)
        Me.Bt_Ser_Ent.Name = "Bt_Ser_Ent"
        Me.Bt_Ser_Ent.Size = New System.Drawing.Size(21, 22)
        Me.Bt_Ser_Ent.TabIndex = 840
        Me.Bt_Ser_Ent.TabStop = False
        Me.Bt_Ser_Ent.Text = "..."
        Me.Bt_Ser_Ent.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Bt_Ser_Ent.UseVisualStyleBackColor = True
        '
        'Tb_Ser_Ent
        '
        Me.Tb_Ser_Ent.Location = New System.Drawing.Point(519, 372)
        Me.Tb_Ser_Ent.MaxLength = 10
        Me.Tb_Ser_Ent.Name = "Tb_Ser_Ent"
        Me.Tb_Ser_Ent.Size = New System.Drawing.Size(94, 20)
        Me.Tb_Ser_Ent.TabIndex = 839
        '
        'Bt_Doc_Ent
        '
        Me.Bt_Doc_Ent.CausesValidation = False
        Me.Bt_Doc_Ent.Location = New System.Drawing.Point(613, 337)
        Me.Bt_Doc_Ent.Name = "Bt_Doc_Ent"
        Me.Bt_Doc_Ent.Size = New System.Drawing.Size(21, 22)
        Me.Bt_Doc_Ent.TabIndex = 838
        Me.Bt_Doc_Ent.TabStop = False
        Me.Bt_Doc_Ent.Text = "..."
        Me.Bt_Doc_Ent.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Bt_Doc_Ent.UseVisualStyleBackColor = True
        '
        'Tb_Doc_Ent
        '
        Me.Tb_Doc_Ent.Location = New System.Drawing.Point(519, 338)
        Me.Tb_Doc_Ent.MaxLength = 3
        Me.Tb_Doc_Ent.Name = "Tb_Doc_Ent"
        Me.Tb_Doc_Ent.Size = New System.Drawing.Size(94, 20)
        Me.Tb_Doc_Ent.TabIndex = 837
        '
        'Bt_Set_Ent
        '
        Me.Bt_Set_Ent.CausesValidation = False
        Me.Bt_Set_Ent.Location = New System.Drawing.Point(613, 305)
        Me.Bt_Set_Ent.Name = "Bt_Set_Ent"
        Me.Bt_Set_Ent.Size = New System.Drawing.Size(21, 22)
        Me.Bt_Set_Ent.TabIndex = 836
        Me.Bt_Set_Ent.TabStop = False
        Me.Bt_Set_Ent.Text = "..."
        Me.Bt_Set_Ent.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Bt_Set_Ent.UseVisualStyleBackColor = True
        '
        'Tb_Set_Ent
        '
        Me.Tb_Set_Ent.Location = New System.Drawing.Point(519, 306)
        Me.Tb_Set_Ent.MaxLength = 3
        Me.Tb_Set_Ent.Name = "Tb_Set_Ent"
        Me.Tb_Set_Ent.Size = New System.Drawing.Size(94, 20)
        Me.Tb_Set_Ent.TabIndex = 835
        '
        'Label13
        '
        Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(56, 434)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(202, 19)
        Me.Label13.TabIndex = 841
        Me.Label13.Text = "Prefixo REF AjCmp / AjVnd "
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Lb_CB
        '
        Me.Lb_CB.Enabled = False
        Me.Lb_CB.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lb_CB.Location = New System.Drawing.Point(38, 453)
        Me.Lb_CB.Name = "Lb_CB"
        Me.Lb_CB.Size = New System.Drawing.Size(240, 17)
        Me.Lb_CB.TabIndex = 842
        Me.Lb_CB.Text = "( para não coincidir com REF do Código ""Novo"" )"
        Me.Lb_CB.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Tb_Pref
        '
        Me.Tb_Pref.Location = New System.Drawing.Point(92, 485)
        Me.Tb_Pref.MaxLength = 10
        Me.Tb_Pref.Name = "Tb_Pref"
        Me.Tb_Pref.Size = New System.Drawing.Size(112, 20)
        Me.Tb_Pref.TabIndex = 843
        '
        'Label14
        '
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(67, 545)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(111, 19)
        Me.Label14.TabIndex = 844
        Me.Label14.Text = "Apaga [PTID] "
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label15
        '
        Me.Label15.Enabled = False
        Me.Label15.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(67, 564)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(211, 15)
        Me.Label15.TabIndex = 845
        Me.Label15.Text = "( para PTID estar só no Código ""Novo"" )"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Cb_PTID
        '
        Me.Cb_PTID.AutoSize = True
        Me.Cb_PTID.Location = New System.Drawing.Point(189, 548)
        Me.Cb_PTID.Name = "Cb_PTID"
        Me.Cb_PTID.Size = New System.Drawing.Size(15, 14)
        Me.Cb_PTID.TabIndex = 846
        Me.Cb_PTID.UseVisualStyleBackColor = True
        '
        'Label16
        '
        Me.Label16.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.Location = New System.Drawing.Point(432, 434)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(80, 19)
        Me.Label16.TabIndex = 847
        Me.Label16.Text = "Processo"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Tb_Processo
        '
        Me.Tb_Processo.Location = New System.Drawing.Point(521, 433)
        Me.Tb_Processo.MaxLength = 30
        Me.Tb_Processo.Name = "Tb_Processo"
        Me.Tb_Processo.Size = New System.Drawing.Size(166, 20)
        Me.Tb_Processo.TabIndex = 848
        '
        'Label17
        '
        Me.Label17.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(170, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.Label17.Location = New System.Drawing.Point(428, 485)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(240, 35)
        Me.Label17.TabIndex = 849
        Me.Label17.Text = "FLAGS de CONTROLO "
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Cb_GEF
        '
        Me.Cb_GEF.AutoSize = True
        Me.Cb_GEF.Location = New System.Drawing.Point(435, 540)
        Me.Cb_GEF.Name = "Cb_GEF"
        Me.Cb_GEF.Size = New System.Drawing.Size(230, 17)
        Me.Cb_GEF.TabIndex = 850
        Me.Cb_GEF.Text = "Substituir Artigos com GEF/GVF pendentes"
        Me.Cb_GEF.UseVisualStyleBackColor = True
        '
        'Cb_EIN
        '
        Me.Cb_EIN.AutoSize = True
        Me.Cb_EIN.Location = New System.Drawing.Point(435, 572)
        Me.Cb_EIN.Name = "Cb_EIN"
        Me.Cb_EIN.Size = New System.Drawing.Size(201, 17)
        Me.Cb_EIN.TabIndex = 851
        Me.Cb_EIN.Text = "Substituir Artigos com EIN pendentes"
        Me.Cb_EIN.UseVisualStyleBackColor = True
        '
        'Bt_sair
        '
        Me.Bt_sair.CausesValidation = False
        Me.Bt_sair.Location = New System.Drawing.Point(993, 638)
        Me.Bt_sair.Name = "Bt_sair"
        Me.Bt_sair.Size = New System.Drawing.Size(75, 23)
        Me.Bt_sair.TabIndex = 852
        Me.Bt_sair.Text = "&Sair"
        Me.Bt_sair.UseVisualStyleBackColor = True
        '
        'Bt_Cancelar
        '
        Me.Bt_Cancelar.Location = New System.Drawing.Point(19, 638)
        Me.Bt_Cancelar.Name = "Bt_Cancelar"
        Me.Bt_Cancelar.Size = New System.Drawing.Size(75, 23)
        Me.Bt_Cancelar.TabIndex = 853
        Me.Bt_Cancelar.Text = "&Cancelar"
        Me.Bt_Cancelar.UseVisualStyleBackColor = True
        '
        'Label18
        '
        Me.Label18.Enabled = False
        Me.Label18.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.Location = New System.Drawing.Point(730, 284)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(310, 19)
        Me.Label18.TabIndex = 854
        Me.Label18.Text = "SUBSTITUIÇÃO de um ARTIGO só é executada SE:"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label19
        '
        Me.Label19.Enabled = False
        Me.Label19.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.Location = New System.Drawing.Point(771, 322)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(297, 33)
        Me.Label19.TabIndex = 855
        Me.Label19.Text = "Artigo não estiver presente em Documentos Internos e Orçamentos pendentes de Clie" & _
            "ntes"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label20
        '
        Me.Label20.Enabled = False
        Me.Label20.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.Location = New System.Drawing.Point(771, 420)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(269, 33)
        Me.Label20.TabIndex = 856
        Me.Label20.Text = "Artigo não estiver em Orçamentos e Encomendas " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "pendentes a F" & _
            "ornecedores"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label21
        '
        Me.Label21.Enabled = False
        Me.Label21.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.Location = New System.Drawing.Point(771, 473)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(269, 33)
        Me.Label21.TabIndex = 857
        Me.Label21.Text = "Artigo não estiver em Guias de Entrada/Devolução " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "pendentes a Fornecedores "
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label22
        '
        Me.Label22.Enabled = False
        Me.Label22.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label22.Location = New System.Drawing.Point(771, 518)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(269, 33)
        Me.Label22.TabIndex = 858
        Me.Label22.Text = "Artigo não estiver em Encomendas Internas" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "pendentes "
        Me.Label22.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label23
        '
        Me.Label23.Enabled = False
        Me.Label23.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label23.Location = New System.Drawing.Point(745, 325)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(20, 18)
        Me.Label23.TabIndex = 859
        Me.Label23.Text = "1."
        Me.Label23.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label24
        '
        Me.Label24.Enabled = False
        Me.Label24.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label24.Location = New System.Drawing.Point(745, 421)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(20, 18)
        Me.Label24.TabIndex = 860
        Me.Label24.Text = "3."
        Me.Label24.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label25
        '
        Me.Label25.Enabled = False
        Me.Label25.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label25.Location = New System.Drawing.Point(745, 474)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(20, 18)
        Me.Label25.TabIndex = 861
        Me.Label25.Text = "4."
        Me.Label25.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label26
        '
        Me.Label26.Enabled = False
        Me.Label26.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label26.Location = New System.Drawing.Point(745, 519)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(20, 18)
        Me.Label26.TabIndex = 862
        Me.Label26.Text = "5."
        Me.Label26.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label27
        '
        Me.Label27.Enabled = False
        Me.Label27.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label27.Location = New System.Drawing.Point(67, 581)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(247, 20)
        Me.Label27.TabIndex = 863
        Me.Label27.Text = "( localização do PTID definida no Fich. Config. )"
        Me.Label27.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label28
        '
        Me.Label28.BackColor = System.Drawing.Color.Transparent
        Me.Label28.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label28.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(170, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.Label28.Location = New System.Drawing.Point(902, 489)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(129, 12)
        Me.Label28.TabIndex = 864
        Me.Label28.Text = "[se flag desativada]"
        Me.Label28.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label30
        '
        Me.Label30.BackColor = System.Drawing.Color.Transparent
        Me.Label30.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label30.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(170, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.Label30.Location = New System.Drawing.Point(829, 534)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(129, 12)
        Me.Label30.TabIndex = 865
        Me.Label30.Text = "[se flag desativada]"
        Me.Label30.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Tb_Like
        '
        Me.Tb_Like.Location = New System.Drawing.Point(150, 229)
        Me.Tb_Like.MaxLength = 30
        Me.Tb_Like.Name = "Tb_Like"
        Me.Tb_Like.Size = New System.Drawing.Size(166, 20)
        Me.Tb_Like.TabIndex = 866
        '
        'Label31
        '
        Me.Label31.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label31.Location = New System.Drawing.Point(67, 230)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(67, 16)
        Me.Label31.TabIndex = 867
        Me.Label31.Text = "Artigo Like"
        Me.Label31.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label32
        '
        Me.Label32.Enabled = False
        Me.Label32.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label32.Location = New System.Drawing.Point(771, 373)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(269, 33)
        Me.Label32.TabIndex = 868
        Me.Label32.Text = "Artigo não estiver presente em Encomendas e Guias de Remessa / Devolução pendente" & _
            "s de Clientes"
        Me.Label32.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label33
        '
        Me.Label33.Enabled = False
        Me.Label33.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label33.Location = New System.Drawing.Point(745, 375)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(20, 18)
        Me.Label33.TabIndex = 869
        Me.Label33.Text = "2."
        Me.Label33.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label34
        '
        Me.Label34.BackColor = System.Drawing.Color.Transparent
        Me.Label34.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label34.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(170, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.Label34.Location = New System.Drawing.Point(941, 338)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(129, 12)
        Me.Label34.TabIndex = 870
        Me.Label34.Text = "[se flag desativada]"
        Me.Label34.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Cb_DIN
        '
        Me.Cb_DIN.AutoSize = True
        Me.Cb_DIN.Location = New System.Drawing.Point(435, 604)
        Me.Cb_DIN.Name = "Cb_DIN"
        Me.Cb_DIN.Size = New System.Drawing.Size(230, 17)
        Me.Cb_DIN.TabIndex = 871
        Me.Cb_DIN.Text = "Substituir Artigos com DIN/ORÇ pendentes"
        Me.Cb_DIN.UseVisualStyleBackColor = True
        '
        'FrmProcessar
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1080, 670)
        Me.Controls.Add(Me.Cb_DIN)
        Me.Controls.Add(Me.Label34)
        Me.Controls.Add(Me.Label33)
        Me.Controls.Add(Me.Label32)
        Me.Controls.Add(Me.Label31)
        Me.Controls.Add(Me.Tb_Like)
        Me.Controls.Add(Me.Label30)
        Me.Controls.Add(Me.Label28)
        Me.Controls.Add(Me.Label27)
        Me.Controls.Add(Me.Label26)
        Me.Controls.Add(Me.Label25)
        Me.Controls.Add(Me.Label24)
        Me.Controls.Add(Me.Label23)
        Me.Controls.Add(Me.Label22)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.Label20)
        Me.Controls.Add(Me.Label19)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.Bt_Cancelar)
        Me.Controls.Add(Me.Bt_sair)
        Me.Controls.Add(Me.Cb_EIN)
        Me.Controls.Add(Me.Cb_GEF)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.Tb_Processo)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.Cb_PTID)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Tb_Pref)
        Me.Controls.Add(Me.Lb_CB)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Bt_Ser_Ent)
        Me.Controls.Add(Me.Tb_Ser_Ent)
        Me.Controls.Add(Me.Bt_Doc_Ent)
        Me.Controls.Add(Me.Tb_Doc_Ent)
        Me.Controls.Add(Me.Bt_Set_Ent)
        Me.Controls.Add(Me.Tb_Set_Ent)
        Me.Controls.Add(Me.Bt_Ser_Sai)
        Me.Controls.Add(Me.Tb_Ser_Sai)
        Me.Controls.Add(Me.Bt_Doc_Sai)
        Me.Controls.Add(Me.Tb_Doc_Sai)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label29)
        Me.Controls.Add(Me.Bt_Artigos)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Bt_Set_Sai)
        Me.Controls.Add(Me.Tb_Set_Sai)
        Me.Controls.Add(Me.Lb_Empresa)
        Me.Controls.Add(Me.Lb_Versao)
        Me.Controls.Add(Me.Label4)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FrmProcessar"
        Me.Text = "Substituição de Artigos"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Lb_Versao As Label
    Friend WithEvents Lb_Empresa As Label
    Friend WithEvents Bt_Set_Sai As Button
    Friend WithEvents Tb_Set_Sai As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Bt_Artigos As Button
    Friend WithEvents Label29 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents Label9 As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents Label11 As Label
    Friend WithEvents Label12 As Label
    Friend WithEvents Bt_Doc_Sai As Button
    Friend WithEvents Tb_Doc_Sai As TextBox
    Friend WithEvents Bt_Ser_Sai As Button
    Friend WithEvents Tb_Ser_Sai As TextBox
    Friend WithEvents Bt_Ser_Ent As Button
    Friend WithEvents Tb_Ser_Ent As TextBox
    Friend WithEvents Bt_Doc_Ent As Button
    Friend WithEvents Tb_Doc_Ent As TextBox
    Friend WithEvents Bt_Set_Ent As Button
    Friend WithEvents Tb_Set_Ent As TextBox
    Friend WithEvents Label13 As Label
    Friend WithEvents Lb_CB As Label
    Friend WithEvents Tb_Pref As TextBox
    Friend WithEvents Label14 As Label
    Friend WithEvents Label15 As Label
    Friend WithEvents Cb_PTID As CheckBox
    Friend WithEvents Label16 As Label
    Friend WithEvents Tb_Processo As TextBox
    Friend WithEvents Label17 As Label
    Friend WithEvents Cb_GEF As CheckBox
    Friend WithEvents Cb_EIN As CheckBox
    Friend WithEvents Bt_sair As Button
    Friend WithEvents Bt_Cancelar As Button
    Friend WithEvents Label18 As Label
    Friend WithEvents Label19 As Label
    Friend WithEvents Label20 As Label
    Friend WithEvents Label21 As Label
    Friend WithEvents Label22 As Label
    Friend WithEvents Label23 As Label
    Friend WithEvents Label24 As Label
    Friend WithEvents Label25 As Label
    Friend WithEvents Label26 As Label
    Friend WithEvents Label27 As Label
    Friend WithEvents Label28 As Label
    Friend WithEvents Label30 As Label
    Friend WithEvents Tb_Like As TextBox
    Friend WithEvents Label31 As Label
    Friend WithEvents Label32 As Label
    Friend WithEvents Label33 As Label
    Friend WithEvents Label34 As Label
    Friend WithEvents Cb_DIN As CheckBox
End Class
