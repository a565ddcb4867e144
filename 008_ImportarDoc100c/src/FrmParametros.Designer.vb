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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Tb_Artigo = New System.Windows.Forms.TextBox()
        Me.Lb_Artigo = New System.Windows.Forms.Label()
        Me.Lb_Msg = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Tb_Arm = New System.Windows.Forms.TextBox()
        Me.Tb_Setor = New System.Windows.Forms.TextBox()
        Me.Tb_Doc = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.BtConf = New System.Windows.Forms.Button()
        Me.Bt_sair = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Tb_Artigo)
        Me.GroupBox1.Controls.Add(Me.Lb_Artigo)
        Me.GroupBox1.Controls.Add(Me.Lb_Msg)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Tb_Arm)
        Me.GroupBox1.Controls.Add(Me.Tb_Setor)
        Me.GroupBox1.Controls.Add(Me.Tb_Doc)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Location = New System.Drawing.Point(5, 5)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(524, 202)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'Tb_Artigo
        '
        Me.Tb_Artigo.Location = New System.Drawing.Point(98, 150)
        Me.Tb_Artigo.MaxLength = 15
        Me.Tb_Artigo.Name = "Tb_Artigo"
        Me.Tb_Artigo.Size = New System.Drawing.Size(117, 20)
        Me.Tb_Artigo.TabIndex = 875
        Me.Tb_Artigo.Visible = False
        '
        'Lb_Artigo
        '
        Me.Lb_Artigo.Location = New System.Drawing.Point(7, 150)
        Me.Lb_Artigo.Name = "Lb_Artigo"
        Me.Lb_Artigo.Size = New System.Drawing.Size(74, 20)
        Me.Lb_Artigo.TabIndex = 874
        Me.Lb_Artigo.Text = "Artigo Defeito"
        Me.Lb_Artigo.Visible = False
        '
        'Lb_Msg
        '
        Me.Lb_Msg.Location = New System.Drawing.Point(360, 30)
        Me.Lb_Msg.Name = "Lb_Msg"
        Me.Lb_Msg.Size = New System.Drawing.Size(144, 20)
        Me.Lb_Msg.TabIndex = 873
        Me.Lb_Msg.Text = "Exemplo;  CCF,23;NCF,23"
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
        Me.Tb_Arm.MaxLength = 20
        Me.Tb_Arm.Name = "Tb_Arm"
        Me.Tb_Arm.Size = New System.Drawing.Size(117, 20)
        Me.Tb_Arm.TabIndex = 869
        '
        'Tb_Setor
        '
        Me.Tb_Setor.Location = New System.Drawing.Point(98, 90)
        Me.Tb_Setor.MaxLength = 6
        Me.Tb_Setor.Name = "Tb_Setor"
        Me.Tb_Setor.Size = New System.Drawing.Size(74, 20)
        Me.Tb_Setor.TabIndex = 868
        '
        'Tb_Doc
        '
        Me.Tb_Doc.Location = New System.Drawing.Point(98, 30)
        Me.Tb_Doc.MaxLength = 0
        Me.Tb_Doc.Name = "Tb_Doc"
        Me.Tb_Doc.Size = New System.Drawing.Size(234, 20)
        Me.Tb_Doc.TabIndex = 866
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(7, 90)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(74, 20)
        Me.Label2.TabIndex = 856
        Me.Label2.Text = "Setor "
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(7, 30)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(74, 20)
        Me.Label11.TabIndex = 854
        Me.Label11.Text = "Documentos"
        '
        'BtConf
        '
        Me.BtConf.Location = New System.Drawing.Point(5, 213)
        Me.BtConf.Name = "BtConf"
        Me.BtConf.Size = New System.Drawing.Size(75, 23)
        Me.BtConf.TabIndex = 871
        Me.BtConf.Text = "&Confirmar"
        Me.BtConf.UseVisualStyleBackColor = True
        '
        'Bt_sair
        '
        Me.Bt_sair.CausesValidation = False
        Me.Bt_sair.Location = New System.Drawing.Point(454, 213)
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
        Me.ClientSize = New System.Drawing.Size(536, 245)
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
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Tb_Setor As System.Windows.Forms.TextBox
    Friend WithEvents Tb_Doc As System.Windows.Forms.TextBox
    Friend WithEvents BtConf As System.Windows.Forms.Button
    Friend WithEvents Bt_sair As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Tb_Arm As System.Windows.Forms.TextBox
    Friend WithEvents Lb_Msg As System.Windows.Forms.Label
    Friend WithEvents Tb_Artigo As System.Windows.Forms.TextBox
    Friend WithEvents Lb_Artigo As System.Windows.Forms.Label
End Class
