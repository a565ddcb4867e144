<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmParametros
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
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Tb_SeNC = New System.Windows.Forms.TextBox()
        Me.Tb_TpNC = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Tb_FornDef = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Tb_Setor = New System.Windows.Forms.TextBox()
        Me.Tb_ArtDef = New System.Windows.Forms.TextBox()
        Me.Tb_CliDef = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Tb_ArmMP = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Tb_SeFt = New System.Windows.Forms.TextBox()
        Me.Tb_TpFt = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Tb_SeRec = New System.Windows.Forms.TextBox()
        Me.Tb_TpRec = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.bt_cancelar = New System.Windows.Forms.Button()
        Me.bt_Anular = New System.Windows.Forms.Button()
        Me.bt_sair = New System.Windows.Forms.Button()
        Me.Bt_Conf = New System.Windows.Forms.Button()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.Tb_SeEPR = New System.Windows.Forms.TextBox()
        Me.Tb_TpEPR = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Tb_Cli = New System.Windows.Forms.TextBox()
        Me.Tb_Art = New System.Windows.Forms.TextBox()
        Me.Tb_Cab = New System.Windows.Forms.TextBox()
        Me.Tb_Lin = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.Tb_SeFtForn = New System.Windows.Forms.TextBox()
        Me.Tb_TpFtForn = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.Tb_SeNCForn = New System.Windows.Forms.TextBox()
        Me.Tb_TpNCForn = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Tb_Art_Forn = New System.Windows.Forms.TextBox()
        Me.Tb_Forn = New System.Windows.Forms.TextBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Tb_Lin_Forn = New System.Windows.Forms.TextBox()
        Me.Tb_Cab_Forn = New System.Windows.Forms.TextBox()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.Tb_SeInv = New System.Windows.Forms.TextBox()
        Me.Tb_TpDocInv = New System.Windows.Forms.TextBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.Tb_SerTRF = New System.Windows.Forms.TextBox()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Tb_SerNum = New System.Windows.Forms.TextBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Grid = New Syncfusion.Windows.Forms.Grid.Grouping.GridGroupingControl()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        CType(Me.Grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Tb_SeNC)
        Me.GroupBox2.Controls.Add(Me.Tb_TpNC)
        Me.GroupBox2.Controls.Add(Me.Label10)
        Me.GroupBox2.Controls.Add(Me.Label11)
        Me.GroupBox2.Location = New System.Drawing.Point(452, 10)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(196, 92)
        Me.GroupBox2.TabIndex = 300
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Nota Crédito Cliente"
        '
        'Tb_SeNC
        '
        Me.Tb_SeNC.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Tb_SeNC.Location = New System.Drawing.Point(79, 53)
        Me.Tb_SeNC.MaxLength = 10
        Me.Tb_SeNC.Name = "Tb_SeNC"
        Me.Tb_SeNC.Size = New System.Drawing.Size(80, 20)
        Me.Tb_SeNC.TabIndex = 320
        '
        'Tb_TpNC
        '
        Me.Tb_TpNC.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Tb_TpNC.Location = New System.Drawing.Point(79, 23)
        Me.Tb_TpNC.MaxLength = 3
        Me.Tb_TpNC.Name = "Tb_TpNC"
        Me.Tb_TpNC.Size = New System.Drawing.Size(46, 20)
        Me.Tb_TpNC.TabIndex = 310
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(6, 56)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(69, 20)
        Me.Label10.TabIndex = 811
        Me.Label10.Text = "Série"
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(6, 26)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(69, 20)
        Me.Label11.TabIndex = 810
        Me.Label11.Text = "Tipo Doc."
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Tb_FornDef)
        Me.GroupBox1.Controls.Add(Me.Label17)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.Tb_Setor)
        Me.GroupBox1.Controls.Add(Me.Tb_ArtDef)
        Me.GroupBox1.Controls.Add(Me.Tb_CliDef)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Tb_ArmMP)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Location = New System.Drawing.Point(10, 10)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(217, 190)
        Me.GroupBox1.TabIndex = 815
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Diversos"
        '
        'Tb_FornDef
        '
        Me.Tb_FornDef.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Tb_FornDef.Location = New System.Drawing.Point(85, 140)
        Me.Tb_FornDef.MaxLength = 15
        Me.Tb_FornDef.Name = "Tb_FornDef"
        Me.Tb_FornDef.Size = New System.Drawing.Size(106, 20)
        Me.Tb_FornDef.TabIndex = 140
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(6, 140)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(82, 20)
        Me.Label17.TabIndex = 815
        Me.Label17.Text = "Forn. Defeito"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(6, 56)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(69, 20)
        Me.Label1.TabIndex = 814
        Me.Label1.Text = "Setor"
        '
        'Tb_Setor
        '
        Me.Tb_Setor.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Tb_Setor.Location = New System.Drawing.Point(85, 56)
        Me.Tb_Setor.MaxLength = 3
        Me.Tb_Setor.Name = "Tb_Setor"
        Me.Tb_Setor.Size = New System.Drawing.Size(46, 20)
        Me.Tb_Setor.TabIndex = 115
        '
        'Tb_ArtDef
        '
        Me.Tb_ArtDef.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Tb_ArtDef.Location = New System.Drawing.Point(85, 111)
        Me.Tb_ArtDef.MaxLength = 15
        Me.Tb_ArtDef.Name = "Tb_ArtDef"
        Me.Tb_ArtDef.Size = New System.Drawing.Size(106, 20)
        Me.Tb_ArtDef.TabIndex = 130
        '
        'Tb_CliDef
        '
        Me.Tb_CliDef.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Tb_CliDef.Location = New System.Drawing.Point(85, 83)
        Me.Tb_CliDef.MaxLength = 15
        Me.Tb_CliDef.Name = "Tb_CliDef"
        Me.Tb_CliDef.Size = New System.Drawing.Size(106, 20)
        Me.Tb_CliDef.TabIndex = 120
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(6, 114)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(82, 20)
        Me.Label4.TabIndex = 810
        Me.Label4.Text = "Artigo Defeito"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(6, 83)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(82, 20)
        Me.Label3.TabIndex = 809
        Me.Label3.Text = "Cliente Defeito"
        '
        'Tb_ArmMP
        '
        Me.Tb_ArmMP.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Tb_ArmMP.Location = New System.Drawing.Point(85, 27)
        Me.Tb_ArmMP.MaxLength = 6
        Me.Tb_ArmMP.Name = "Tb_ArmMP"
        Me.Tb_ArmMP.Size = New System.Drawing.Size(46, 20)
        Me.Tb_ArmMP.TabIndex = 110
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(6, 30)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(69, 20)
        Me.Label2.TabIndex = 808
        Me.Label2.Text = "Armazém"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Tb_SeFt)
        Me.GroupBox3.Controls.Add(Me.Tb_TpFt)
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Controls.Add(Me.Label7)
        Me.GroupBox3.Location = New System.Drawing.Point(245, 10)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(193, 92)
        Me.GroupBox3.TabIndex = 200
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Fatura Venda"
        '
        'Tb_SeFt
        '
        Me.Tb_SeFt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Tb_SeFt.Location = New System.Drawing.Point(79, 53)
        Me.Tb_SeFt.MaxLength = 10
        Me.Tb_SeFt.Name = "Tb_SeFt"
        Me.Tb_SeFt.Size = New System.Drawing.Size(80, 20)
        Me.Tb_SeFt.TabIndex = 220
        '
        'Tb_TpFt
        '
        Me.Tb_TpFt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Tb_TpFt.Location = New System.Drawing.Point(79, 23)
        Me.Tb_TpFt.MaxLength = 3
        Me.Tb_TpFt.Name = "Tb_TpFt"
        Me.Tb_TpFt.Size = New System.Drawing.Size(46, 20)
        Me.Tb_TpFt.TabIndex = 210
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(6, 56)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(69, 20)
        Me.Label6.TabIndex = 811
        Me.Label6.Text = "Série"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(6, 26)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(69, 20)
        Me.Label7.TabIndex = 810
        Me.Label7.Text = "Tipo Doc."
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Tb_SeRec)
        Me.GroupBox4.Controls.Add(Me.Tb_TpRec)
        Me.GroupBox4.Controls.Add(Me.Label5)
        Me.GroupBox4.Controls.Add(Me.Label8)
        Me.GroupBox4.Location = New System.Drawing.Point(245, 108)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(196, 92)
        Me.GroupBox4.TabIndex = 400
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Recebimento"
        '
        'Tb_SeRec
        '
        Me.Tb_SeRec.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Tb_SeRec.Location = New System.Drawing.Point(79, 53)
        Me.Tb_SeRec.MaxLength = 10
        Me.Tb_SeRec.Name = "Tb_SeRec"
        Me.Tb_SeRec.Size = New System.Drawing.Size(80, 20)
        Me.Tb_SeRec.TabIndex = 420
        Me.Tb_SeRec.Visible = False
        '
        'Tb_TpRec
        '
        Me.Tb_TpRec.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Tb_TpRec.Location = New System.Drawing.Point(79, 23)
        Me.Tb_TpRec.MaxLength = 3
        Me.Tb_TpRec.Name = "Tb_TpRec"
        Me.Tb_TpRec.Size = New System.Drawing.Size(46, 20)
        Me.Tb_TpRec.TabIndex = 410
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(6, 56)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(69, 20)
        Me.Label5.TabIndex = 811
        Me.Label5.Text = "Série"
        Me.Label5.Visible = False
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(6, 26)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(69, 20)
        Me.Label8.TabIndex = 810
        Me.Label8.Text = "Tipo Doc."
        '
        'bt_cancelar
        '
        Me.bt_cancelar.Location = New System.Drawing.Point(92, 470)
        Me.bt_cancelar.Name = "bt_cancelar"
        Me.bt_cancelar.Size = New System.Drawing.Size(75, 23)
        Me.bt_cancelar.TabIndex = 819
        Me.bt_cancelar.Text = "Ca&ncelar"
        Me.bt_cancelar.UseVisualStyleBackColor = True
        '
        'bt_Anular
        '
        Me.bt_Anular.Location = New System.Drawing.Point(175, 470)
        Me.bt_Anular.Name = "bt_Anular"
        Me.bt_Anular.Size = New System.Drawing.Size(75, 23)
        Me.bt_Anular.TabIndex = 820
        Me.bt_Anular.Text = "&Anular"
        Me.bt_Anular.UseVisualStyleBackColor = True
        '
        'bt_sair
        '
        Me.bt_sair.CausesValidation = False
        Me.bt_sair.Location = New System.Drawing.Point(1070, 470)
        Me.bt_sair.Name = "bt_sair"
        Me.bt_sair.Size = New System.Drawing.Size(75, 23)
        Me.bt_sair.TabIndex = 821
        Me.bt_sair.Text = "&Sair"
        Me.bt_sair.UseVisualStyleBackColor = True
        '
        'Bt_Conf
        '
        Me.Bt_Conf.Location = New System.Drawing.Point(10, 470)
        Me.Bt_Conf.Name = "Bt_Conf"
        Me.Bt_Conf.Size = New System.Drawing.Size(75, 23)
        Me.Bt_Conf.TabIndex = 818
        Me.Bt_Conf.Text = "&Confirmar"
        Me.Bt_Conf.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.Tb_SeEPR)
        Me.GroupBox5.Controls.Add(Me.Tb_TpEPR)
        Me.GroupBox5.Controls.Add(Me.Label9)
        Me.GroupBox5.Controls.Add(Me.Label12)
        Me.GroupBox5.Location = New System.Drawing.Point(452, 108)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(196, 92)
        Me.GroupBox5.TabIndex = 822
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Entrada Produção"
        '
        'Tb_SeEPR
        '
        Me.Tb_SeEPR.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Tb_SeEPR.Location = New System.Drawing.Point(79, 53)
        Me.Tb_SeEPR.MaxLength = 10
        Me.Tb_SeEPR.Name = "Tb_SeEPR"
        Me.Tb_SeEPR.Size = New System.Drawing.Size(80, 20)
        Me.Tb_SeEPR.TabIndex = 440
        '
        'Tb_TpEPR
        '
        Me.Tb_TpEPR.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Tb_TpEPR.Location = New System.Drawing.Point(79, 23)
        Me.Tb_TpEPR.MaxLength = 3
        Me.Tb_TpEPR.Name = "Tb_TpEPR"
        Me.Tb_TpEPR.Size = New System.Drawing.Size(46, 20)
        Me.Tb_TpEPR.TabIndex = 430
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(6, 56)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(69, 20)
        Me.Label9.TabIndex = 811
        Me.Label9.Text = "Série"
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(6, 26)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(69, 20)
        Me.Label12.TabIndex = 810
        Me.Label12.Text = "Tipo Doc."
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(16, 215)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(57, 20)
        Me.Label13.TabIndex = 823
        Me.Label13.Text = "Clientes"
        '
        'Tb_Cli
        '
        Me.Tb_Cli.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Tb_Cli.Location = New System.Drawing.Point(79, 212)
        Me.Tb_Cli.MaxLength = 100
        Me.Tb_Cli.Name = "Tb_Cli"
        Me.Tb_Cli.Size = New System.Drawing.Size(448, 20)
        Me.Tb_Cli.TabIndex = 824
        '
        'Tb_Art
        '
        Me.Tb_Art.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Tb_Art.Location = New System.Drawing.Point(79, 238)
        Me.Tb_Art.MaxLength = 100
        Me.Tb_Art.Name = "Tb_Art"
        Me.Tb_Art.Size = New System.Drawing.Size(448, 20)
        Me.Tb_Art.TabIndex = 825
        '
        'Tb_Cab
        '
        Me.Tb_Cab.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Tb_Cab.Location = New System.Drawing.Point(79, 264)
        Me.Tb_Cab.MaxLength = 100
        Me.Tb_Cab.Name = "Tb_Cab"
        Me.Tb_Cab.Size = New System.Drawing.Size(448, 20)
        Me.Tb_Cab.TabIndex = 826
        '
        'Tb_Lin
        '
        Me.Tb_Lin.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Tb_Lin.Location = New System.Drawing.Point(79, 290)
        Me.Tb_Lin.MaxLength = 100
        Me.Tb_Lin.Name = "Tb_Lin"
        Me.Tb_Lin.Size = New System.Drawing.Size(448, 20)
        Me.Tb_Lin.TabIndex = 827
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(16, 238)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(57, 20)
        Me.Label14.TabIndex = 828
        Me.Label14.Text = "Artigos"
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(16, 264)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(57, 20)
        Me.Label15.TabIndex = 829
        Me.Label15.Text = "Cab."
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(16, 290)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(57, 20)
        Me.Label16.TabIndex = 830
        Me.Label16.Text = "Linhas"
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.Tb_SeFtForn)
        Me.GroupBox6.Controls.Add(Me.Tb_TpFtForn)
        Me.GroupBox6.Controls.Add(Me.Label18)
        Me.GroupBox6.Controls.Add(Me.Label19)
        Me.GroupBox6.Location = New System.Drawing.Point(657, 10)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(196, 92)
        Me.GroupBox6.TabIndex = 831
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Fatura Compra"
        '
        'Tb_SeFtForn
        '
        Me.Tb_SeFtForn.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Tb_SeFtForn.Location = New System.Drawing.Point(79, 53)
        Me.Tb_SeFtForn.MaxLength = 10
        Me.Tb_SeFtForn.Name = "Tb_SeFtForn"
        Me.Tb_SeFtForn.Size = New System.Drawing.Size(80, 20)
        Me.Tb_SeFtForn.TabIndex = 455
        '
        'Tb_TpFtForn
        '
        Me.Tb_TpFtForn.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Tb_TpFtForn.Location = New System.Drawing.Point(79, 23)
        Me.Tb_TpFtForn.MaxLength = 3
        Me.Tb_TpFtForn.Name = "Tb_TpFtForn"
        Me.Tb_TpFtForn.Size = New System.Drawing.Size(46, 20)
        Me.Tb_TpFtForn.TabIndex = 450
        '
        'Label18
        '
        Me.Label18.Location = New System.Drawing.Point(6, 56)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(69, 20)
        Me.Label18.TabIndex = 811
        Me.Label18.Text = "Série"
        '
        'Label19
        '
        Me.Label19.Location = New System.Drawing.Point(6, 26)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(69, 20)
        Me.Label19.TabIndex = 810
        Me.Label19.Text = "Tipo Doc."
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.Tb_SeNCForn)
        Me.GroupBox7.Controls.Add(Me.Tb_TpNCForn)
        Me.GroupBox7.Controls.Add(Me.Label20)
        Me.GroupBox7.Controls.Add(Me.Label21)
        Me.GroupBox7.Location = New System.Drawing.Point(657, 108)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(196, 92)
        Me.GroupBox7.TabIndex = 832
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Nota Crédito Fornecedor"
        '
        'Tb_SeNCForn
        '
        Me.Tb_SeNCForn.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Tb_SeNCForn.Location = New System.Drawing.Point(79, 53)
        Me.Tb_SeNCForn.MaxLength = 10
        Me.Tb_SeNCForn.Name = "Tb_SeNCForn"
        Me.Tb_SeNCForn.Size = New System.Drawing.Size(80, 20)
        Me.Tb_SeNCForn.TabIndex = 470
        '
        'Tb_TpNCForn
        '
        Me.Tb_TpNCForn.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Tb_TpNCForn.Location = New System.Drawing.Point(79, 23)
        Me.Tb_TpNCForn.MaxLength = 3
        Me.Tb_TpNCForn.Name = "Tb_TpNCForn"
        Me.Tb_TpNCForn.Size = New System.Drawing.Size(46, 20)
        Me.Tb_TpNCForn.TabIndex = 460
        '
        'Label20
        '
        Me.Label20.Location = New System.Drawing.Point(6, 56)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(69, 20)
        Me.Label20.TabIndex = 811
        Me.Label20.Text = "Série"
        '
        'Label21
        '
        Me.Label21.Location = New System.Drawing.Point(6, 26)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(69, 20)
        Me.Label21.TabIndex = 810
        Me.Label21.Text = "Tipo Doc."
        '
        'Label22
        '
        Me.Label22.Location = New System.Drawing.Point(16, 375)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(57, 20)
        Me.Label22.TabIndex = 836
        Me.Label22.Text = "Artigos"
        '
        'Tb_Art_Forn
        '
        Me.Tb_Art_Forn.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Tb_Art_Forn.Location = New System.Drawing.Point(79, 375)
        Me.Tb_Art_Forn.MaxLength = 100
        Me.Tb_Art_Forn.Name = "Tb_Art_Forn"
        Me.Tb_Art_Forn.Size = New System.Drawing.Size(448, 20)
        Me.Tb_Art_Forn.TabIndex = 835
        '
        'Tb_Forn
        '
        Me.Tb_Forn.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Tb_Forn.Location = New System.Drawing.Point(79, 349)
        Me.Tb_Forn.MaxLength = 100
        Me.Tb_Forn.Name = "Tb_Forn"
        Me.Tb_Forn.Size = New System.Drawing.Size(448, 20)
        Me.Tb_Forn.TabIndex = 834
        '
        'Label23
        '
        Me.Label23.Location = New System.Drawing.Point(16, 352)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(57, 20)
        Me.Label23.TabIndex = 833
        Me.Label23.Text = "Fornec."
        '
        'Label24
        '
        Me.Label24.Location = New System.Drawing.Point(16, 429)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(57, 20)
        Me.Label24.TabIndex = 840
        Me.Label24.Text = "Linhas"
        '
        'Label25
        '
        Me.Label25.Location = New System.Drawing.Point(16, 403)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(57, 20)
        Me.Label25.TabIndex = 839
        Me.Label25.Text = "Cab."
        '
        'Tb_Lin_Forn
        '
        Me.Tb_Lin_Forn.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Tb_Lin_Forn.Location = New System.Drawing.Point(79, 429)
        Me.Tb_Lin_Forn.MaxLength = 100
        Me.Tb_Lin_Forn.Name = "Tb_Lin_Forn"
        Me.Tb_Lin_Forn.Size = New System.Drawing.Size(448, 20)
        Me.Tb_Lin_Forn.TabIndex = 838
        '
        'Tb_Cab_Forn
        '
        Me.Tb_Cab_Forn.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Tb_Cab_Forn.Location = New System.Drawing.Point(79, 403)
        Me.Tb_Cab_Forn.MaxLength = 100
        Me.Tb_Cab_Forn.Name = "Tb_Cab_Forn"
        Me.Tb_Cab_Forn.Size = New System.Drawing.Size(448, 20)
        Me.Tb_Cab_Forn.TabIndex = 837
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.Tb_SeInv)
        Me.GroupBox8.Controls.Add(Me.Tb_TpDocInv)
        Me.GroupBox8.Controls.Add(Me.Label26)
        Me.GroupBox8.Controls.Add(Me.Label27)
        Me.GroupBox8.Location = New System.Drawing.Point(866, 10)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(196, 92)
        Me.GroupBox8.TabIndex = 841
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Inventário"
        '
        'Tb_SeInv
        '
        Me.Tb_SeInv.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Tb_SeInv.Location = New System.Drawing.Point(79, 53)
        Me.Tb_SeInv.MaxLength = 10
        Me.Tb_SeInv.Name = "Tb_SeInv"
        Me.Tb_SeInv.Size = New System.Drawing.Size(80, 20)
        Me.Tb_SeInv.TabIndex = 470
        '
        'Tb_TpDocInv
        '
        Me.Tb_TpDocInv.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Tb_TpDocInv.Location = New System.Drawing.Point(79, 23)
        Me.Tb_TpDocInv.MaxLength = 3
        Me.Tb_TpDocInv.Name = "Tb_TpDocInv"
        Me.Tb_TpDocInv.Size = New System.Drawing.Size(46, 20)
        Me.Tb_TpDocInv.TabIndex = 460
        '
        'Label26
        '
        Me.Label26.Location = New System.Drawing.Point(6, 56)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(69, 20)
        Me.Label26.TabIndex = 811
        Me.Label26.Text = "Série"
        '
        'Label27
        '
        Me.Label27.Location = New System.Drawing.Point(6, 26)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(69, 20)
        Me.Label27.TabIndex = 810
        Me.Label27.Text = "Tipo Doc."
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.Tb_SerTRF)
        Me.GroupBox9.Controls.Add(Me.Label30)
        Me.GroupBox9.Controls.Add(Me.Tb_SerNum)
        Me.GroupBox9.Controls.Add(Me.Label28)
        Me.GroupBox9.Location = New System.Drawing.Point(866, 108)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(196, 92)
        Me.GroupBox9.TabIndex = 842
        Me.GroupBox9.TabStop = False
        Me.GroupBox9.Text = "Séries"
        Me.GroupBox9.Visible = False
        '
        'Tb_SerTRF
        '
        Me.Tb_SerTRF.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Tb_SerTRF.Location = New System.Drawing.Point(79, 48)
        Me.Tb_SerTRF.MaxLength = 10
        Me.Tb_SerTRF.Name = "Tb_SerTRF"
        Me.Tb_SerTRF.Size = New System.Drawing.Size(80, 20)
        Me.Tb_SerTRF.TabIndex = 813
        '
        'Label30
        '
        Me.Label30.Location = New System.Drawing.Point(6, 51)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(69, 20)
        Me.Label30.TabIndex = 815
        Me.Label30.Text = "Série TRF"
        '
        'Tb_SerNum
        '
        Me.Tb_SerNum.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Tb_SerNum.Location = New System.Drawing.Point(79, 20)
        Me.Tb_SerNum.MaxLength = 10
        Me.Tb_SerNum.Name = "Tb_SerNum"
        Me.Tb_SerNum.Size = New System.Drawing.Size(80, 20)
        Me.Tb_SerNum.TabIndex = 470
        '
        'Label28
        '
        Me.Label28.Location = New System.Drawing.Point(6, 23)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(69, 20)
        Me.Label28.TabIndex = 811
        Me.Label28.Text = "Série Num."
        '
        'Grid
        '
        Me.Grid.AlphaBlendSelectionColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(120, Byte), Integer), CType(CType(215, Byte), Integer))
        Me.Grid.BackColor = System.Drawing.SystemColors.Control
        Me.Grid.Location = New System.Drawing.Point(549, 212)
        Me.Grid.Name = "Grid"
        Me.Grid.ShowCurrentCellBorderBehavior = Syncfusion.Windows.Forms.Grid.GridShowCurrentCellBorder.GrayWhenLostFocus
        Me.Grid.Size = New System.Drawing.Size(596, 237)
        Me.Grid.TabIndex = 843
        Me.Grid.Text = "GridGroupingControl1"
        Me.Grid.TopLevelGroupOptions.ShowAddNewRecordAfterDetails = True
        Me.Grid.TopLevelGroupOptions.ShowAddNewRecordBeforeDetails = False
        Me.Grid.UseRightToLeftCompatibleTextBox = True
        Me.Grid.VersionInfo = "16.4460.0.42"
        '
        'FrmParametros
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1157, 500)
        Me.Controls.Add(Me.Grid)
        Me.Controls.Add(Me.GroupBox9)
        Me.Controls.Add(Me.GroupBox8)
        Me.Controls.Add(Me.Label24)
        Me.Controls.Add(Me.Label25)
        Me.Controls.Add(Me.Tb_Lin_Forn)
        Me.Controls.Add(Me.Tb_Cab_Forn)
        Me.Controls.Add(Me.Label22)
        Me.Controls.Add(Me.Tb_Art_Forn)
        Me.Controls.Add(Me.Tb_Forn)
        Me.Controls.Add(Me.Label23)
        Me.Controls.Add(Me.GroupBox7)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Tb_Lin)
        Me.Controls.Add(Me.Tb_Cab)
        Me.Controls.Add(Me.Tb_Art)
        Me.Controls.Add(Me.Tb_Cli)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.bt_cancelar)
        Me.Controls.Add(Me.bt_Anular)
        Me.Controls.Add(Me.bt_sair)
        Me.Controls.Add(Me.Bt_Conf)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox3)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmParametros"
        Me.Text = "Parâmetros"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        CType(Me.Grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Tb_SeNC As System.Windows.Forms.TextBox
    Friend WithEvents Tb_TpNC As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Tb_ArmMP As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Tb_SeFt As System.Windows.Forms.TextBox
    Friend WithEvents Tb_TpFt As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Tb_Setor As System.Windows.Forms.TextBox
    Friend WithEvents Tb_ArtDef As System.Windows.Forms.TextBox
    Friend WithEvents Tb_CliDef As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Tb_SeRec As System.Windows.Forms.TextBox
    Friend WithEvents Tb_TpRec As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents bt_cancelar As System.Windows.Forms.Button
    Friend WithEvents bt_Anular As System.Windows.Forms.Button
    Friend WithEvents bt_sair As System.Windows.Forms.Button
    Friend WithEvents Bt_Conf As System.Windows.Forms.Button
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents Tb_SeEPR As System.Windows.Forms.TextBox
    Friend WithEvents Tb_TpEPR As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Tb_Cli As System.Windows.Forms.TextBox
    Friend WithEvents Tb_Art As System.Windows.Forms.TextBox
    Friend WithEvents Tb_Cab As System.Windows.Forms.TextBox
    Friend WithEvents Tb_Lin As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Tb_FornDef As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents Tb_SeFtForn As System.Windows.Forms.TextBox
    Friend WithEvents Tb_TpFtForn As System.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents Tb_SeNCForn As System.Windows.Forms.TextBox
    Friend WithEvents Tb_TpNCForn As System.Windows.Forms.TextBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Tb_Art_Forn As System.Windows.Forms.TextBox
    Friend WithEvents Tb_Forn As System.Windows.Forms.TextBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents Tb_Lin_Forn As System.Windows.Forms.TextBox
    Friend WithEvents Tb_Cab_Forn As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents Tb_SeInv As System.Windows.Forms.TextBox
    Friend WithEvents Tb_TpDocInv As System.Windows.Forms.TextBox
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents GroupBox9 As System.Windows.Forms.GroupBox
    Friend WithEvents Tb_SerNum As System.Windows.Forms.TextBox
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents Tb_SerTRF As System.Windows.Forms.TextBox
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents Grid As Syncfusion.Windows.Forms.Grid.Grouping.GridGroupingControl
End Class
