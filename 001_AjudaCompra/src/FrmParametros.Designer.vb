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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Tb_BD = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.cb_Datas = New System.Windows.Forms.ComboBox
        Me.Cb_Decidir = New System.Windows.Forms.ComboBox
        Me.Cb_Opcao = New System.Windows.Forms.ComboBox
        Me.cb_Contr = New System.Windows.Forms.ComboBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Tb_Arm = New System.Windows.Forms.TextBox
        Me.Tb_Livre = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Tb_Setor = New System.Windows.Forms.TextBox
        Me.Tb_Serie = New System.Windows.Forms.TextBox
        Me.Tb_Doc = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.BtConf = New System.Windows.Forms.Button
        Me.Bt_sair = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.SystemColors.Window
        Me.GroupBox1.Controls.Add(Me.Tb_BD)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.cb_Datas)
        Me.GroupBox1.Controls.Add(Me.Cb_Decidir)
        Me.GroupBox1.Controls.Add(Me.Cb_Opcao)
        Me.GroupBox1.Controls.Add(Me.cb_Contr)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Tb_Arm)
        Me.GroupBox1.Controls.Add(Me.Tb_Livre)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Tb_Setor)
        Me.GroupBox1.Controls.Add(Me.Tb_Serie)
        Me.GroupBox1.Controls.Add(Me.Tb_Doc)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Location = New System.Drawing.Point(5, 5)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(524, 234)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'Tb_BD
        '
        Me.Tb_BD.Location = New System.Drawing.Point(98, 193)
        Me.Tb_BD.MaxLength = 0
        Me.Tb_BD.Name = "Tb_BD"
        Me.Tb_BD.Size = New System.Drawing.Size(148, 20)
        Me.Tb_BD.TabIndex = 878
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(7, 193)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(74, 20)
        Me.Label9.TabIndex = 877
        Me.Label9.Text = "BD Histórico"
        '
        'cb_Datas
        '
        Me.cb_Datas.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_Datas.FormattingEnabled = True
        Me.cb_Datas.Location = New System.Drawing.Point(348, 30)
        Me.cb_Datas.Name = "cb_Datas"
        Me.cb_Datas.Size = New System.Drawing.Size(90, 21)
        Me.cb_Datas.TabIndex = 871
        '
        'Cb_Decidir
        '
        Me.Cb_Decidir.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cb_Decidir.FormattingEnabled = True
        Me.Cb_Decidir.Location = New System.Drawing.Point(348, 60)
        Me.Cb_Decidir.Name = "Cb_Decidir"
        Me.Cb_Decidir.Size = New System.Drawing.Size(90, 21)
        Me.Cb_Decidir.TabIndex = 872
        '
        'Cb_Opcao
        '
        Me.Cb_Opcao.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cb_Opcao.FormattingEnabled = True
        Me.Cb_Opcao.Location = New System.Drawing.Point(348, 90)
        Me.Cb_Opcao.Name = "Cb_Opcao"
        Me.Cb_Opcao.Size = New System.Drawing.Size(90, 21)
        Me.Cb_Opcao.TabIndex = 873
        '
        'cb_Contr
        '
        Me.cb_Contr.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_Contr.FormattingEnabled = True
        Me.cb_Contr.Location = New System.Drawing.Point(348, 120)
        Me.cb_Contr.Name = "cb_Contr"
        Me.cb_Contr.Size = New System.Drawing.Size(112, 21)
        Me.cb_Contr.TabIndex = 874
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(244, 120)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(92, 20)
        Me.Label8.TabIndex = 876
        Me.Label8.Text = "Controlados"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(244, 90)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(92, 20)
        Me.Label7.TabIndex = 875
        Me.Label7.Text = "Opção"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(244, 60)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(92, 20)
        Me.Label6.TabIndex = 874
        Me.Label6.Text = "Decisão"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(244, 30)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(92, 20)
        Me.Label5.TabIndex = 873
        Me.Label5.Text = "Intervalo Análise"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(7, 120)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(74, 20)
        Me.Label4.TabIndex = 872
        Me.Label4.Text = "Armazém"
        '
        'Tb_Arm
        '
        Me.Tb_Arm.Location = New System.Drawing.Point(98, 120)
        Me.Tb_Arm.MaxLength = 6
        Me.Tb_Arm.Name = "Tb_Arm"
        Me.Tb_Arm.Size = New System.Drawing.Size(74, 20)
        Me.Tb_Arm.TabIndex = 869
        '
        'Tb_Livre
        '
        Me.Tb_Livre.Location = New System.Drawing.Point(98, 160)
        Me.Tb_Livre.MaxLength = 6
        Me.Tb_Livre.Name = "Tb_Livre"
        Me.Tb_Livre.Size = New System.Drawing.Size(74, 20)
        Me.Tb_Livre.TabIndex = 870
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(7, 160)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(74, 20)
        Me.Label3.TabIndex = 869
        Me.Label3.Text = "Campo Livre"
        '
        'Tb_Setor
        '
        Me.Tb_Setor.Location = New System.Drawing.Point(98, 90)
        Me.Tb_Setor.MaxLength = 6
        Me.Tb_Setor.Name = "Tb_Setor"
        Me.Tb_Setor.Size = New System.Drawing.Size(74, 20)
        Me.Tb_Setor.TabIndex = 868
        '
        'Tb_Serie
        '
        Me.Tb_Serie.Location = New System.Drawing.Point(98, 60)
        Me.Tb_Serie.MaxLength = 10
        Me.Tb_Serie.Name = "Tb_Serie"
        Me.Tb_Serie.Size = New System.Drawing.Size(74, 20)
        Me.Tb_Serie.TabIndex = 867
        '
        'Tb_Doc
        '
        Me.Tb_Doc.Location = New System.Drawing.Point(98, 30)
        Me.Tb_Doc.MaxLength = 6
        Me.Tb_Doc.Name = "Tb_Doc"
        Me.Tb_Doc.Size = New System.Drawing.Size(74, 20)
        Me.Tb_Doc.TabIndex = 866
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(7, 90)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(74, 20)
        Me.Label2.TabIndex = 856
        Me.Label2.Text = "Setor  ENF"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(7, 60)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(74, 20)
        Me.Label1.TabIndex = 855
        Me.Label1.Text = "Série  ENF"
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(7, 30)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(74, 20)
        Me.Label11.TabIndex = 854
        Me.Label11.Text = "Doc ENF"
        '
        'BtConf
        '
        Me.BtConf.Location = New System.Drawing.Point(5, 245)
        Me.BtConf.Name = "BtConf"
        Me.BtConf.Size = New System.Drawing.Size(75, 23)
        Me.BtConf.TabIndex = 871
        Me.BtConf.Text = "&Confirmar"
        Me.BtConf.UseVisualStyleBackColor = True
        '
        'Bt_sair
        '
        Me.Bt_sair.CausesValidation = False
        Me.Bt_sair.Location = New System.Drawing.Point(454, 245)
        Me.Bt_sair.Name = "Bt_sair"
        Me.Bt_sair.Size = New System.Drawing.Size(75, 23)
        Me.Bt_sair.TabIndex = 872
        Me.Bt_sair.Text = "&Sair"
        Me.Bt_sair.UseVisualStyleBackColor = True
        '
        'FrmParametros
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(536, 274)
        Me.Controls.Add(Me.Bt_sair)
        Me.Controls.Add(Me.BtConf)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmParametros"
        Me.Text = "Parâmetros"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Tb_Livre As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Tb_Setor As System.Windows.Forms.TextBox
    Friend WithEvents Tb_Serie As System.Windows.Forms.TextBox
    Friend WithEvents Tb_Doc As System.Windows.Forms.TextBox
    Friend WithEvents BtConf As System.Windows.Forms.Button
    Friend WithEvents Bt_sair As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Tb_Arm As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cb_Contr As System.Windows.Forms.ComboBox
    Friend WithEvents Cb_Opcao As System.Windows.Forms.ComboBox
    Friend WithEvents cb_Datas As System.Windows.Forms.ComboBox
    Friend WithEvents Cb_Decidir As System.Windows.Forms.ComboBox
    Friend WithEvents Tb_BD As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
End Class
