<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmDocumentos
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmDocumentos))
        Me.Bt_sair = New System.Windows.Forms.Button()
        Me.btCancGerar = New System.Windows.Forms.Button()
        Me.BtGerar = New System.Windows.Forms.Button()
        Me.Cb_PC = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Bt_API = New System.Windows.Forms.Button()
        Me.Bt_SQL = New System.Windows.Forms.Button()
        Me.Cb_MC = New System.Windows.Forms.CheckBox()
        Me.Cb_EF = New System.Windows.Forms.CheckBox()
        Me.Cb_DI = New System.Windows.Forms.CheckBox()
        Me.Cb_Inv = New System.Windows.Forms.CheckBox()
        Me.Cb_PF = New System.Windows.Forms.CheckBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Bt_Sair_SQL = New System.Windows.Forms.Button()
        Me.Bt_Conf_SQL = New System.Windows.Forms.Button()
        Me.Tb_Empresa = New System.Windows.Forms.TextBox()
        Me.Tb_Senha = New System.Windows.Forms.TextBox()
        Me.Tb_Utilizador = New System.Windows.Forms.TextBox()
        Me.Tb_Servidor = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lb_Ano = New System.Windows.Forms.Label()
        Me.Bt_Sair_API = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Bt_Conf_API = New System.Windows.Forms.Button()
        Me.Bt_PercLog = New System.Windows.Forms.Button()
        Me.bt_Perc100c = New System.Windows.Forms.Button()
        Me.tb_Password = New System.Windows.Forms.TextBox()
        Me.Tb_ApiUser = New System.Windows.Forms.TextBox()
        Me.Tb_ApiEmp = New System.Windows.Forms.TextBox()
        Me.tb_Log = New System.Windows.Forms.TextBox()
        Me.tb_Percurso = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.lb_Titulo = New System.Windows.Forms.Label()
        Me.EscolheDirectoria = New System.Windows.Forms.FolderBrowserDialog()
        Me.PB = New System.Windows.Forms.ProgressBar()
        Me.lb_Texto = New System.Windows.Forms.Label()
        Me.lb_Versao = New System.Windows.Forms.Label()
        Me.lb_Lic = New System.Windows.Forms.Label()
        Me.bt_DocCli = New System.Windows.Forms.Button()
        Me.bt_DocForn = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'Bt_sair
        '
        Me.Bt_sair.CausesValidation = False
        Me.Bt_sair.Location = New System.Drawing.Point(366, 387)
        Me.Bt_sair.Name = "Bt_sair"
        Me.Bt_sair.Size = New System.Drawing.Size(75, 23)
        Me.Bt_sair.TabIndex = 803
        Me.Bt_sair.Text = "&Sair"
        Me.Bt_sair.UseVisualStyleBackColor = True
        '
        'btCancGerar
        '
        Me.btCancGerar.Location = New System.Drawing.Point(93, 387)
        Me.btCancGerar.Name = "btCancGerar"
        Me.btCancGerar.Size = New System.Drawing.Size(75, 23)
        Me.btCancGerar.TabIndex = 802
        Me.btCancGerar.Text = "Ca&ncelar"
        Me.btCancGerar.UseVisualStyleBackColor = True
        '
        'BtGerar
        '
        Me.BtGerar.Location = New System.Drawing.Point(12, 387)
        Me.BtGerar.Name = "BtGerar"
        Me.BtGerar.Size = New System.Drawing.Size(75, 23)
        Me.BtGerar.TabIndex = 801
        Me.BtGerar.Text = "&Gerar"
        Me.BtGerar.UseVisualStyleBackColor = True
        '
        'Cb_PC
        '
        Me.Cb_PC.AutoSize = True
        Me.Cb_PC.Location = New System.Drawing.Point(52, 19)
        Me.Cb_PC.Name = "Cb_PC"
        Me.Cb_PC.Size = New System.Drawing.Size(127, 17)
        Me.Cb_PC.TabIndex = 804
        Me.Cb_PC.Text = "Pendentes de Cliente"
        Me.Cb_PC.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.bt_DocForn)
        Me.GroupBox1.Controls.Add(Me.bt_DocCli)
        Me.GroupBox1.Controls.Add(Me.Bt_API)
        Me.GroupBox1.Controls.Add(Me.Bt_SQL)
        Me.GroupBox1.Controls.Add(Me.Cb_MC)
        Me.GroupBox1.Controls.Add(Me.Cb_EF)
        Me.GroupBox1.Controls.Add(Me.Cb_DI)
        Me.GroupBox1.Controls.Add(Me.Cb_Inv)
        Me.GroupBox1.Controls.Add(Me.Cb_PF)
        Me.GroupBox1.Controls.Add(Me.Cb_PC)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(429, 240)
        Me.GroupBox1.TabIndex = 805
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Entidades a Gerar"
        '
        'Bt_API
        '
        Me.Bt_API.Location = New System.Drawing.Point(323, 52)
        Me.Bt_API.Name = "Bt_API"
        Me.Bt_API.Size = New System.Drawing.Size(75, 23)
        Me.Bt_API.TabIndex = 811
        Me.Bt_API.Text = "&API"
        Me.Bt_API.UseVisualStyleBackColor = True
        '
        'Bt_SQL
        '
        Me.Bt_SQL.Location = New System.Drawing.Point(323, 15)
        Me.Bt_SQL.Name = "Bt_SQL"
        Me.Bt_SQL.Size = New System.Drawing.Size(75, 23)
        Me.Bt_SQL.TabIndex = 810
        Me.Bt_SQL.Text = "&SQL"
        Me.Bt_SQL.UseVisualStyleBackColor = True
        '
        'Cb_MC
        '
        Me.Cb_MC.AutoSize = True
        Me.Cb_MC.Location = New System.Drawing.Point(52, 181)
        Me.Cb_MC.Name = "Cb_MC"
        Me.Cb_MC.Size = New System.Drawing.Size(155, 17)
        Me.Cb_MC.TabIndex = 809
        Me.Cb_MC.Text = "Movimentos Contabilísticos"
        Me.Cb_MC.UseVisualStyleBackColor = True
        Me.Cb_MC.Visible = False
        '
        'Cb_EF
        '
        Me.Cb_EF.AutoSize = True
        Me.Cb_EF.Location = New System.Drawing.Point(52, 148)
        Me.Cb_EF.Name = "Cb_EF"
        Me.Cb_EF.Size = New System.Drawing.Size(154, 17)
        Me.Cb_EF.TabIndex = 808
        Me.Cb_EF.Text = "Encomendas a Fornecedor"
        Me.Cb_EF.UseVisualStyleBackColor = True
        '
        'Cb_DI
        '
        Me.Cb_DI.AutoSize = True
        Me.Cb_DI.Location = New System.Drawing.Point(52, 116)
        Me.Cb_DI.Name = "Cb_DI"
        Me.Cb_DI.Size = New System.Drawing.Size(127, 17)
        Me.Cb_DI.TabIndex = 807
        Me.Cb_DI.Text = "Documentos Internos"
        Me.Cb_DI.UseVisualStyleBackColor = True
        '
        'Cb_Inv
        '
        Me.Cb_Inv.AutoSize = True
        Me.Cb_Inv.Location = New System.Drawing.Point(52, 85)
        Me.Cb_Inv.Name = "Cb_Inv"
        Me.Cb_Inv.Size = New System.Drawing.Size(103, 17)
        Me.Cb_Inv.TabIndex = 806
        Me.Cb_Inv.Text = "Inventário Inicial"
        Me.Cb_Inv.UseVisualStyleBackColor = True
        '
        'Cb_PF
        '
        Me.Cb_PF.AutoSize = True
        Me.Cb_PF.Location = New System.Drawing.Point(52, 52)
        Me.Cb_PF.Name = "Cb_PF"
        Me.Cb_PF.Size = New System.Drawing.Size(149, 17)
        Me.Cb_PF.TabIndex = 805
        Me.Cb_PF.Text = "Pendentes de Fornecedor"
        Me.Cb_PF.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Bt_Sair_SQL)
        Me.GroupBox2.Controls.Add(Me.Bt_Conf_SQL)
        Me.GroupBox2.Controls.Add(Me.Tb_Empresa)
        Me.GroupBox2.Controls.Add(Me.Tb_Senha)
        Me.GroupBox2.Controls.Add(Me.Tb_Utilizador)
        Me.GroupBox2.Controls.Add(Me.Tb_Servidor)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.lb_Ano)
        Me.GroupBox2.Location = New System.Drawing.Point(465, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(429, 233)
        Me.GroupBox2.TabIndex = 806
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "SQL BD (Nova)"
        Me.GroupBox2.Visible = False
        '
        'Bt_Sair_SQL
        '
        Me.Bt_Sair_SQL.CausesValidation = False
        Me.Bt_Sair_SQL.Location = New System.Drawing.Point(230, 192)
        Me.Bt_Sair_SQL.Name = "Bt_Sair_SQL"
        Me.Bt_Sair_SQL.Size = New System.Drawing.Size(75, 23)
        Me.Bt_Sair_SQL.TabIndex = 909
        Me.Bt_Sair_SQL.Text = "&Sair"
        Me.Bt_Sair_SQL.UseVisualStyleBackColor = True
        '
        'Bt_Conf_SQL
        '
        Me.Bt_Conf_SQL.Location = New System.Drawing.Point(12, 189)
        Me.Bt_Conf_SQL.Name = "Bt_Conf_SQL"
        Me.Bt_Conf_SQL.Size = New System.Drawing.Size(75, 23)
        Me.Bt_Conf_SQL.TabIndex = 907
        Me.Bt_Conf_SQL.Text = "&Confirmar"
        Me.Bt_Conf_SQL.UseVisualStyleBackColor = True
        '
        'Tb_Empresa
        '
        Me.Tb_Empresa.Location = New System.Drawing.Point(122, 146)
        Me.Tb_Empresa.MaxLength = 50
        Me.Tb_Empresa.Name = "Tb_Empresa"
        Me.Tb_Empresa.Size = New System.Drawing.Size(183, 20)
        Me.Tb_Empresa.TabIndex = 830
        '
        'Tb_Senha
        '
        Me.Tb_Senha.Location = New System.Drawing.Point(122, 105)
        Me.Tb_Senha.MaxLength = 50
        Me.Tb_Senha.Name = "Tb_Senha"
        Me.Tb_Senha.Size = New System.Drawing.Size(183, 20)
        Me.Tb_Senha.TabIndex = 829
        Me.Tb_Senha.UseSystemPasswordChar = True
        '
        'Tb_Utilizador
        '
        Me.Tb_Utilizador.Location = New System.Drawing.Point(122, 66)
        Me.Tb_Utilizador.MaxLength = 50
        Me.Tb_Utilizador.Name = "Tb_Utilizador"
        Me.Tb_Utilizador.Size = New System.Drawing.Size(183, 20)
        Me.Tb_Utilizador.TabIndex = 828
        '
        'Tb_Servidor
        '
        Me.Tb_Servidor.Location = New System.Drawing.Point(122, 24)
        Me.Tb_Servidor.MaxLength = 50
        Me.Tb_Servidor.Name = "Tb_Servidor"
        Me.Tb_Servidor.Size = New System.Drawing.Size(183, 20)
        Me.Tb_Servidor.TabIndex = 827
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(22, 145)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(86, 20)
        Me.Label3.TabIndex = 187
        Me.Label3.Text = "Empresa (BD)"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(22, 105)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 20)
        Me.Label2.TabIndex = 186
        Me.Label2.Text = "Senha"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(22, 65)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 20)
        Me.Label1.TabIndex = 185
        Me.Label1.Text = "Utilizador"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lb_Ano
        '
        Me.lb_Ano.Location = New System.Drawing.Point(22, 23)
        Me.lb_Ano.Name = "lb_Ano"
        Me.lb_Ano.Size = New System.Drawing.Size(65, 20)
        Me.lb_Ano.TabIndex = 184
        Me.lb_Ano.Text = "Servidor"
        Me.lb_Ano.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Bt_Sair_API
        '
        Me.Bt_Sair_API.CausesValidation = False
        Me.Bt_Sair_API.Location = New System.Drawing.Point(335, 308)
        Me.Bt_Sair_API.Name = "Bt_Sair_API"
        Me.Bt_Sair_API.Size = New System.Drawing.Size(75, 23)
        Me.Bt_Sair_API.TabIndex = 908
        Me.Bt_Sair_API.Text = "&Sair"
        Me.Bt_Sair_API.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Bt_Sair_API)
        Me.GroupBox3.Controls.Add(Me.Bt_Conf_API)
        Me.GroupBox3.Controls.Add(Me.Bt_PercLog)
        Me.GroupBox3.Controls.Add(Me.bt_Perc100c)
        Me.GroupBox3.Controls.Add(Me.tb_Password)
        Me.GroupBox3.Controls.Add(Me.Tb_ApiUser)
        Me.GroupBox3.Controls.Add(Me.Tb_ApiEmp)
        Me.GroupBox3.Controls.Add(Me.tb_Log)
        Me.GroupBox3.Controls.Add(Me.tb_Percurso)
        Me.GroupBox3.Controls.Add(Me.Label5)
        Me.GroupBox3.Controls.Add(Me.Label4)
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Controls.Add(Me.Label7)
        Me.GroupBox3.Controls.Add(Me.lb_Titulo)
        Me.GroupBox3.Location = New System.Drawing.Point(928, 15)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(429, 344)
        Me.GroupBox3.TabIndex = 807
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "API BD(Nova)"
        Me.GroupBox3.Visible = False
        '
        'Bt_Conf_API
        '
        Me.Bt_Conf_API.Location = New System.Drawing.Point(9, 308)
        Me.Bt_Conf_API.Name = "Bt_Conf_API"
        Me.Bt_Conf_API.Size = New System.Drawing.Size(75, 23)
        Me.Bt_Conf_API.TabIndex = 908
        Me.Bt_Conf_API.Text = "&Confirmar"
        Me.Bt_Conf_API.UseVisualStyleBackColor = True
        '
        'Bt_PercLog
        '
        Me.Bt_PercLog.Location = New System.Drawing.Point(386, 113)
        Me.Bt_PercLog.Name = "Bt_PercLog"
        Me.Bt_PercLog.Size = New System.Drawing.Size(24, 24)
        Me.Bt_PercLog.TabIndex = 26
        Me.Bt_PercLog.Text = "..."
        Me.Bt_PercLog.UseVisualStyleBackColor = True
        '
        'bt_Perc100c
        '
        Me.bt_Perc100c.Location = New System.Drawing.Point(386, 60)
        Me.bt_Perc100c.Name = "bt_Perc100c"
        Me.bt_Perc100c.Size = New System.Drawing.Size(24, 24)
        Me.bt_Perc100c.TabIndex = 25
        Me.bt_Perc100c.Text = "..."
        Me.bt_Perc100c.UseVisualStyleBackColor = True
        '
        'tb_Password
        '
        Me.tb_Password.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tb_Password.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tb_Password.Location = New System.Drawing.Point(9, 266)
        Me.tb_Password.Name = "tb_Password"
        Me.tb_Password.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.tb_Password.Size = New System.Drawing.Size(135, 22)
        Me.tb_Password.TabIndex = 24
        '
        'Tb_ApiUser
        '
        Me.Tb_ApiUser.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Tb_ApiUser.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Tb_ApiUser.Location = New System.Drawing.Point(9, 215)
        Me.Tb_ApiUser.Name = "Tb_ApiUser"
        Me.Tb_ApiUser.Size = New System.Drawing.Size(135, 22)
        Me.Tb_ApiUser.TabIndex = 23
        '
        'Tb_ApiEmp
        '
        Me.Tb_ApiEmp.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Tb_ApiEmp.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Tb_ApiEmp.Location = New System.Drawing.Point(9, 164)
        Me.Tb_ApiEmp.Name = "Tb_ApiEmp"
        Me.Tb_ApiEmp.Size = New System.Drawing.Size(135, 22)
        Me.Tb_ApiEmp.TabIndex = 22
        '
        'tb_Log
        '
        Me.tb_Log.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tb_Log.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tb_Log.Location = New System.Drawing.Point(9, 113)
        Me.tb_Log.Name = "tb_Log"
        Me.tb_Log.Size = New System.Drawing.Size(375, 22)
        Me.tb_Log.TabIndex = 21
        '
        'tb_Percurso
        '
        Me.tb_Percurso.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tb_Percurso.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tb_Percurso.Location = New System.Drawing.Point(9, 62)
        Me.tb_Percurso.Name = "tb_Percurso"
        Me.tb_Percurso.Size = New System.Drawing.Size(375, 22)
        Me.tb_Percurso.TabIndex = 20
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(9, 240)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(135, 23)
        Me.Label5.TabIndex = 19
        Me.Label5.Text = "Password"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(9, 189)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(135, 23)
        Me.Label4.TabIndex = 18
        Me.Label4.Text = "Utilizador"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(9, 87)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(135, 23)
        Me.Label6.TabIndex = 17
        Me.Label6.Text = "Percurso Log"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(9, 138)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(135, 23)
        Me.Label7.TabIndex = 16
        Me.Label7.Text = "Código de Empresa"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lb_Titulo
        '
        Me.lb_Titulo.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lb_Titulo.Location = New System.Drawing.Point(9, 36)
        Me.lb_Titulo.Name = "lb_Titulo"
        Me.lb_Titulo.Size = New System.Drawing.Size(135, 23)
        Me.lb_Titulo.TabIndex = 15
        Me.lb_Titulo.Text = "Percurso 100C"
        Me.lb_Titulo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PB
        '
        Me.PB.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PB.Location = New System.Drawing.Point(12, 297)
        Me.PB.Name = "PB"
        Me.PB.Size = New System.Drawing.Size(429, 19)
        Me.PB.TabIndex = 847
        Me.PB.Visible = False
        '
        'lb_Texto
        '
        Me.lb_Texto.Location = New System.Drawing.Point(12, 270)
        Me.lb_Texto.Name = "lb_Texto"
        Me.lb_Texto.Size = New System.Drawing.Size(429, 20)
        Me.lb_Texto.TabIndex = 848
        Me.lb_Texto.Text = "Operação"
        Me.lb_Texto.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lb_Texto.Visible = False
        '
        'lb_Versao
        '
        Me.lb_Versao.Location = New System.Drawing.Point(12, 350)
        Me.lb_Versao.Name = "lb_Versao"
        Me.lb_Versao.Size = New System.Drawing.Size(124, 20)
        Me.lb_Versao.TabIndex = 846
        Me.lb_Versao.Text = "Fornecedor"
        '
        'lb_Lic
        '
        Me.lb_Lic.Location = New System.Drawing.Point(215, 350)
        Me.lb_Lic.Name = "lb_Lic"
        Me.lb_Lic.Size = New System.Drawing.Size(226, 20)
        Me.lb_Lic.TabIndex = 849
        Me.lb_Lic.Text = "Fornecedor"
        '
        'bt_DocCli
        '
        Me.bt_DocCli.Location = New System.Drawing.Point(323, 165)
        Me.bt_DocCli.Name = "bt_DocCli"
        Me.bt_DocCli.Size = New System.Drawing.Size(75, 23)
        Me.bt_DocCli.TabIndex = 812
        Me.bt_DocCli.Text = "&Doc. Cli"
        Me.bt_DocCli.UseVisualStyleBackColor = True
        '
        'bt_DocForn
        '
        Me.bt_DocForn.Location = New System.Drawing.Point(323, 202)
        Me.bt_DocForn.Name = "bt_DocForn"
        Me.bt_DocForn.Size = New System.Drawing.Size(75, 23)
        Me.bt_DocForn.TabIndex = 813
        Me.bt_DocForn.Text = "&Doc. Forn."
        Me.bt_DocForn.UseVisualStyleBackColor = True
        '
        'FrmDocumentos
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(453, 422)
        Me.Controls.Add(Me.lb_Lic)
        Me.Controls.Add(Me.lb_Versao)
        Me.Controls.Add(Me.lb_Texto)
        Me.Controls.Add(Me.PB)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Bt_sair)
        Me.Controls.Add(Me.btCancGerar)
        Me.Controls.Add(Me.BtGerar)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmDocumentos"
        Me.Text = "Documentos Iniciais"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Bt_sair As System.Windows.Forms.Button
    Friend WithEvents btCancGerar As System.Windows.Forms.Button
    Friend WithEvents BtGerar As System.Windows.Forms.Button
    Friend WithEvents Cb_PC As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Cb_MC As System.Windows.Forms.CheckBox
    Friend WithEvents Cb_EF As System.Windows.Forms.CheckBox
    Friend WithEvents Cb_DI As System.Windows.Forms.CheckBox
    Friend WithEvents Cb_Inv As System.Windows.Forms.CheckBox
    Friend WithEvents Cb_PF As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Bt_Sair_API As System.Windows.Forms.Button
    Friend WithEvents Bt_Conf_SQL As System.Windows.Forms.Button
    Friend WithEvents Tb_Empresa As System.Windows.Forms.TextBox
    Friend WithEvents Tb_Senha As System.Windows.Forms.TextBox
    Friend WithEvents Tb_Utilizador As System.Windows.Forms.TextBox
    Friend WithEvents Tb_Servidor As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lb_Ano As System.Windows.Forms.Label
    Friend WithEvents Bt_SQL As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Bt_PercLog As System.Windows.Forms.Button
    Friend WithEvents bt_Perc100c As System.Windows.Forms.Button
    Friend WithEvents tb_Password As System.Windows.Forms.TextBox
    Friend WithEvents Tb_ApiUser As System.Windows.Forms.TextBox
    Friend WithEvents Tb_ApiEmp As System.Windows.Forms.TextBox
    Friend WithEvents tb_Log As System.Windows.Forms.TextBox
    Friend WithEvents tb_Percurso As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents lb_Titulo As System.Windows.Forms.Label
    Friend WithEvents Bt_Conf_API As System.Windows.Forms.Button
    Friend WithEvents Bt_Sair_SQL As System.Windows.Forms.Button
    Friend WithEvents EscolheDirectoria As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents Bt_API As System.Windows.Forms.Button
    Friend WithEvents PB As System.Windows.Forms.ProgressBar
    Friend WithEvents lb_Texto As System.Windows.Forms.Label
    Friend WithEvents lb_Versao As System.Windows.Forms.Label
    Friend WithEvents lb_Lic As System.Windows.Forms.Label
    Friend WithEvents bt_DocCli As System.Windows.Forms.Button
    Friend WithEvents bt_DocForn As System.Windows.Forms.Button

End Class
