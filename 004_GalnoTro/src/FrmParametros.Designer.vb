<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmParametros
    Inherits System.Windows.Forms.Form

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Tb_Setor = New System.Windows.Forms.TextBox()
        Me.Tb_ArmMP = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Tb_SeEnc = New System.Windows.Forms.TextBox()
        Me.Tb_TpEnc = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.bt_cancelar = New System.Windows.Forms.Button()
        Me.bt_Anular = New System.Windows.Forms.Button()
        Me.bt_sair = New System.Windows.Forms.Button()
        Me.Bt_Conf = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Tb_Percurso = New System.Windows.Forms.TextBox()
        Me.Tb_Modelo = New System.Windows.Forms.TextBox()
        Me.Bt_EMail = New System.Windows.Forms.Button()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Tb_Assunto = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Tb_BCC = New System.Windows.Forms.TextBox()
        Me.Tb_CC = New System.Windows.Forms.TextBox()
        Me.Tb_Para = New System.Windows.Forms.TextBox()
        Me.Tb_Remete = New System.Windows.Forms.TextBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Tb_SeOrc = New System.Windows.Forms.TextBox()
        Me.Tb_TpOrc = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Tb_Setor)
        Me.GroupBox1.Controls.Add(Me.Tb_ArmMP)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(311, 90)
        Me.GroupBox1.TabIndex = 5
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Diversos"
        '
        'Tb_Setor
        '
        Me.Tb_Setor.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Tb_Setor.Location = New System.Drawing.Point(66, 26)
        Me.Tb_Setor.MaxLength = 3
        Me.Tb_Setor.Name = "Tb_Setor"
        Me.Tb_Setor.Size = New System.Drawing.Size(46, 20)
        Me.Tb_Setor.TabIndex = 100
        '
        'Tb_ArmMP
        '
        Me.Tb_ArmMP.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Tb_ArmMP.Location = New System.Drawing.Point(66, 56)
        Me.Tb_ArmMP.MaxLength = 6
        Me.Tb_ArmMP.Name = "Tb_ArmMP"
        Me.Tb_ArmMP.Size = New System.Drawing.Size(46, 20)
        Me.Tb_ArmMP.TabIndex = 110
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(6, 56)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(69, 20)
        Me.Label2.TabIndex = 808
        Me.Label2.Text = "Armazém"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(6, 26)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(69, 20)
        Me.Label1.TabIndex = 807
        Me.Label1.Text = "Setor"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Tb_SeEnc)
        Me.GroupBox3.Controls.Add(Me.Tb_TpEnc)
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Controls.Add(Me.Label7)
        Me.GroupBox3.Location = New System.Drawing.Point(12, 111)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(150, 90)
        Me.GroupBox3.TabIndex = 115
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Encomenda"
        '
        'Tb_SeEnc
        '
        Me.Tb_SeEnc.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Tb_SeEnc.Location = New System.Drawing.Point(62, 53)
        Me.Tb_SeEnc.MaxLength = 10
        Me.Tb_SeEnc.Name = "Tb_SeEnc"
        Me.Tb_SeEnc.Size = New System.Drawing.Size(80, 20)
        Me.Tb_SeEnc.TabIndex = 170
        '
        'Tb_TpEnc
        '
        Me.Tb_TpEnc.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Tb_TpEnc.Location = New System.Drawing.Point(62, 23)
        Me.Tb_TpEnc.MaxLength = 3
        Me.Tb_TpEnc.Name = "Tb_TpEnc"
        Me.Tb_TpEnc.Size = New System.Drawing.Size(46, 20)
        Me.Tb_TpEnc.TabIndex = 160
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
        'bt_cancelar
        '
        Me.bt_cancelar.Location = New System.Drawing.Point(94, 293)
        Me.bt_cancelar.Name = "bt_cancelar"
        Me.bt_cancelar.Size = New System.Drawing.Size(75, 23)
        Me.bt_cancelar.TabIndex = 818
        Me.bt_cancelar.Text = "Ca&ncelar"
        Me.bt_cancelar.UseVisualStyleBackColor = True
        '
        'bt_Anular
        '
        Me.bt_Anular.Location = New System.Drawing.Point(177, 293)
        Me.bt_Anular.Name = "bt_Anular"
        Me.bt_Anular.Size = New System.Drawing.Size(75, 23)
        Me.bt_Anular.TabIndex = 819
        Me.bt_Anular.Text = "&Anular"
        Me.bt_Anular.UseVisualStyleBackColor = True
        '
        'bt_sair
        '
        Me.bt_sair.CausesValidation = False
        Me.bt_sair.Location = New System.Drawing.Point(778, 293)
        Me.bt_sair.Name = "bt_sair"
        Me.bt_sair.Size = New System.Drawing.Size(75, 23)
        Me.bt_sair.TabIndex = 820
        Me.bt_sair.Text = "&Sair"
        Me.bt_sair.UseVisualStyleBackColor = True
        '
        'Bt_Conf
        '
        Me.Bt_Conf.Location = New System.Drawing.Point(12, 293)
        Me.Bt_Conf.Name = "Bt_Conf"
        Me.Bt_Conf.Size = New System.Drawing.Size(75, 23)
        Me.Bt_Conf.TabIndex = 817
        Me.Bt_Conf.Text = "&Confirmar"
        Me.Bt_Conf.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label13)
        Me.GroupBox2.Controls.Add(Me.Label14)
        Me.GroupBox2.Controls.Add(Me.Tb_Percurso)
        Me.GroupBox2.Controls.Add(Me.Tb_Modelo)
        Me.GroupBox2.Controls.Add(Me.Bt_EMail)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Controls.Add(Me.Tb_Assunto)
        Me.GroupBox2.Controls.Add(Me.Label10)
        Me.GroupBox2.Controls.Add(Me.Label11)
        Me.GroupBox2.Controls.Add(Me.Label17)
        Me.GroupBox2.Controls.Add(Me.Label18)
        Me.GroupBox2.Controls.Add(Me.Tb_BCC)
        Me.GroupBox2.Controls.Add(Me.Tb_CC)
        Me.GroupBox2.Controls.Add(Me.Tb_Para)
        Me.GroupBox2.Controls.Add(Me.Tb_Remete)
        Me.GroupBox2.Location = New System.Drawing.Point(335, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(518, 275)
        Me.GroupBox2.TabIndex = 821
        Me.GroupBox2.TabStop = False
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(6, 199)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(96, 20)
        Me.Label13.TabIndex = 723
        Me.Label13.Text = "Percurso Modelos"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label13.Visible = False
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(6, 169)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(78, 20)
        Me.Label14.TabIndex = 722
        Me.Label14.Text = "Modelo"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label14.Visible = False
        '
        'Tb_Percurso
        '
        Me.Tb_Percurso.Location = New System.Drawing.Point(109, 199)
        Me.Tb_Percurso.MaxLength = 0
        Me.Tb_Percurso.Name = "Tb_Percurso"
        Me.Tb_Percurso.Size = New System.Drawing.Size(382, 20)
        Me.Tb_Percurso.TabIndex = 721
        Me.Tb_Percurso.Visible = False
        '
        'Tb_Modelo
        '
        Me.Tb_Modelo.Location = New System.Drawing.Point(109, 169)
        Me.Tb_Modelo.MaxLength = 0
        Me.Tb_Modelo.Name = "Tb_Modelo"
        Me.Tb_Modelo.Size = New System.Drawing.Size(382, 20)
        Me.Tb_Modelo.TabIndex = 720
        Me.Tb_Modelo.Visible = False
        '
        'Bt_EMail
        '
        Me.Bt_EMail.Location = New System.Drawing.Point(9, 239)
        Me.Bt_EMail.Name = "Bt_EMail"
        Me.Bt_EMail.Size = New System.Drawing.Size(75, 23)
        Me.Bt_EMail.TabIndex = 719
        Me.Bt_EMail.Text = "&e-mail"
        Me.Bt_EMail.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(6, 79)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(78, 20)
        Me.Label9.TabIndex = 718
        Me.Label9.Text = "Assunto"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Tb_Assunto
        '
        Me.Tb_Assunto.Location = New System.Drawing.Point(109, 79)
        Me.Tb_Assunto.MaxLength = 0
        Me.Tb_Assunto.Name = "Tb_Assunto"
        Me.Tb_Assunto.Size = New System.Drawing.Size(382, 20)
        Me.Tb_Assunto.TabIndex = 717
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(6, 139)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(78, 20)
        Me.Label10.TabIndex = 716
        Me.Label10.Text = "BCC"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(6, 109)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(78, 20)
        Me.Label11.TabIndex = 715
        Me.Label11.Text = "CC"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(6, 49)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(78, 20)
        Me.Label17.TabIndex = 712
        Me.Label17.Text = "Para"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label18
        '
        Me.Label18.Location = New System.Drawing.Point(6, 19)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(78, 20)
        Me.Label18.TabIndex = 711
        Me.Label18.Text = "Remetente"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Tb_BCC
        '
        Me.Tb_BCC.Location = New System.Drawing.Point(109, 139)
        Me.Tb_BCC.MaxLength = 0
        Me.Tb_BCC.Name = "Tb_BCC"
        Me.Tb_BCC.Size = New System.Drawing.Size(382, 20)
        Me.Tb_BCC.TabIndex = 710
        '
        'Tb_CC
        '
        Me.Tb_CC.Location = New System.Drawing.Point(109, 109)
        Me.Tb_CC.MaxLength = 0
        Me.Tb_CC.Name = "Tb_CC"
        Me.Tb_CC.Size = New System.Drawing.Size(382, 20)
        Me.Tb_CC.TabIndex = 709
        '
        'Tb_Para
        '
        Me.Tb_Para.Location = New System.Drawing.Point(109, 49)
        Me.Tb_Para.MaxLength = 0
        Me.Tb_Para.Name = "Tb_Para"
        Me.Tb_Para.Size = New System.Drawing.Size(382, 20)
        Me.Tb_Para.TabIndex = 706
        '
        'Tb_Remete
        '
        Me.Tb_Remete.Location = New System.Drawing.Point(109, 19)
        Me.Tb_Remete.MaxLength = 0
        Me.Tb_Remete.Name = "Tb_Remete"
        Me.Tb_Remete.Size = New System.Drawing.Size(382, 20)
        Me.Tb_Remete.TabIndex = 705
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Tb_SeOrc)
        Me.GroupBox4.Controls.Add(Me.Tb_TpOrc)
        Me.GroupBox4.Controls.Add(Me.Label19)
        Me.GroupBox4.Controls.Add(Me.Label20)
        Me.GroupBox4.Location = New System.Drawing.Point(173, 111)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(150, 85)
        Me.GroupBox4.TabIndex = 171
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Orçamento"
        '
        'Tb_SeOrc
        '
        Me.Tb_SeOrc.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Tb_SeOrc.Location = New System.Drawing.Point(64, 53)
        Me.Tb_SeOrc.MaxLength = 10
        Me.Tb_SeOrc.Name = "Tb_SeOrc"
        Me.Tb_SeOrc.Size = New System.Drawing.Size(80, 20)
        Me.Tb_SeOrc.TabIndex = 175
        '
        'Tb_TpOrc
        '
        Me.Tb_TpOrc.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Tb_TpOrc.Location = New System.Drawing.Point(64, 23)
        Me.Tb_TpOrc.MaxLength = 3
        Me.Tb_TpOrc.Name = "Tb_TpOrc"
        Me.Tb_TpOrc.Size = New System.Drawing.Size(46, 20)
        Me.Tb_TpOrc.TabIndex = 172
        '
        'Label19
        '
        Me.Label19.Location = New System.Drawing.Point(6, 56)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(69, 20)
        Me.Label19.TabIndex = 811
        Me.Label19.Text = "Série"
        '
        'Label20
        '
        Me.Label20.Location = New System.Drawing.Point(6, 26)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(69, 20)
        Me.Label20.TabIndex = 810
        Me.Label20.Text = "Tipo Doc."
        '
        'FrmParametros
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(861, 323)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.bt_cancelar)
        Me.Controls.Add(Me.bt_Anular)
        Me.Controls.Add(Me.bt_sair)
        Me.Controls.Add(Me.Bt_Conf)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmParametros"
        Me.Text = "Parâmetros"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents Tb_Setor As TextBox
    Friend WithEvents Tb_ArmMP As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents Tb_SeEnc As TextBox
    Friend WithEvents Tb_TpEnc As TextBox
    Friend WithEvents Label6 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents bt_cancelar As Button
    Friend WithEvents bt_Anular As Button
    Friend WithEvents bt_sair As Button
    Friend WithEvents Bt_Conf As Button
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents Label9 As Label
    Friend WithEvents Tb_Assunto As TextBox
    Friend WithEvents Label10 As Label
    Friend WithEvents Label11 As Label
    Friend WithEvents Label17 As Label
    Friend WithEvents Label18 As Label
    Friend WithEvents Tb_BCC As TextBox
    Friend WithEvents Tb_CC As TextBox
    Friend WithEvents Tb_Para As TextBox
    Friend WithEvents Tb_Remete As TextBox
    Friend WithEvents Bt_EMail As Button
    Friend WithEvents Label13 As Label
    Friend WithEvents Label14 As Label
    Friend WithEvents Tb_Percurso As TextBox
    Friend WithEvents Tb_Modelo As TextBox
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents Tb_SeOrc As TextBox
    Friend WithEvents Tb_TpOrc As TextBox
    Friend WithEvents Label19 As Label
    Friend WithEvents Label20 As Label
End Class
