<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmMovimentos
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
    Me.Dtp_Data = New System.Windows.Forms.DateTimePicker()
    Me.GroupBox1 = New System.Windows.Forms.GroupBox()
    Me.lb_Orcamento = New System.Windows.Forms.Label()
    Me.Bt_Orc = New System.Windows.Forms.Button()
    Me.Lb_Moeda = New System.Windows.Forms.Label()
    Me.Tb_Moeda = New System.Windows.Forms.TextBox()
    Me.Bt_Importar = New System.Windows.Forms.Button()
    Me.lb_DocSeg = New System.Windows.Forms.Label()
    Me.lb_IdDoc = New System.Windows.Forms.Label()
    Me.Lb_Forn = New System.Windows.Forms.Label()
    Me.lb_Anulado = New System.Windows.Forms.Label()
    Me.Label3 = New System.Windows.Forms.Label()
    Me.Tb_Ref = New System.Windows.Forms.TextBox()
    Me.Lb_Estado = New System.Windows.Forms.Label()
    Me.Bt_Forn = New System.Windows.Forms.Button()
    Me.lb_Fornec = New System.Windows.Forms.Label()
    Me.Tb_Forn = New System.Windows.Forms.TextBox()
    Me.Label1 = New System.Windows.Forms.Label()
    Me.Bt_Pedidos = New System.Windows.Forms.Button()
    Me.Tb_Numero = New System.Windows.Forms.TextBox()
    Me.Label15 = New System.Windows.Forms.Label()
    Me.Grid = New Syncfusion.Windows.Forms.Grid.Grouping.GridGroupingControl()
    Me.bt_cancelar = New System.Windows.Forms.Button()
    Me.bt_Anular = New System.Windows.Forms.Button()
    Me.bt_sair = New System.Windows.Forms.Button()
    Me.Bt_Conf = New System.Windows.Forms.Button()
    Me.GroupBox2 = New System.Windows.Forms.GroupBox()
    Me.bt_NaoAprov = New System.Windows.Forms.Button()
    Me.bt_Aprov = New System.Windows.Forms.Button()
    Me.bt_Copiar = New System.Windows.Forms.Button()
    Me.GroupBox3 = New System.Windows.Forms.GroupBox()
    Me.Bt_Validar = New System.Windows.Forms.Button()
    Me.Bt_SairNotas = New System.Windows.Forms.Button()
    Me.Tb_Notas = New System.Windows.Forms.TextBox()
    Me.Bt_Fechar = New System.Windows.Forms.Button()
    Me.BtExcel = New System.Windows.Forms.Button()
    Me.Lb_Aprovado = New System.Windows.Forms.Label()
    Me.GroupBox1.SuspendLayout()
    CType(Me.Grid, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.GroupBox2.SuspendLayout()
    Me.GroupBox3.SuspendLayout()
    Me.SuspendLayout()
    '
    'Dtp_Data
    '
    Me.Dtp_Data.Checked = False
    Me.Dtp_Data.CustomFormat = "dd-MM-yyyy"
    Me.Dtp_Data.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
    Me.Dtp_Data.Location = New System.Drawing.Point(82, 5)
    Me.Dtp_Data.MinDate = New Date(1900, 1, 1, 0, 0, 0, 0)
    Me.Dtp_Data.Name = "Dtp_Data"
    Me.Dtp_Data.Size = New System.Drawing.Size(100, 20)
    Me.Dtp_Data.TabIndex = 743
    '
    'GroupBox1
    '
    Me.GroupBox1.Controls.Add(Me.lb_Orcamento)
    Me.GroupBox1.Controls.Add(Me.Bt_Orc)
    Me.GroupBox1.Controls.Add(Me.Lb_Moeda)
    Me.GroupBox1.Controls.Add(Me.Tb_Moeda)
    Me.GroupBox1.Controls.Add(Me.Bt_Importar)
    Me.GroupBox1.Controls.Add(Me.lb_DocSeg)
    Me.GroupBox1.Controls.Add(Me.lb_IdDoc)
    Me.GroupBox1.Controls.Add(Me.Lb_Forn)
    Me.GroupBox1.Controls.Add(Me.lb_Anulado)
    Me.GroupBox1.Controls.Add(Me.Label3)
    Me.GroupBox1.Controls.Add(Me.Tb_Ref)
    Me.GroupBox1.Controls.Add(Me.Lb_Estado)
    Me.GroupBox1.Controls.Add(Me.Bt_Forn)
    Me.GroupBox1.Controls.Add(Me.lb_Fornec)
    Me.GroupBox1.Controls.Add(Me.Tb_Forn)
    Me.GroupBox1.Controls.Add(Me.Label1)
    Me.GroupBox1.Controls.Add(Me.Bt_Pedidos)
    Me.GroupBox1.Controls.Add(Me.Tb_Numero)
    Me.GroupBox1.Controls.Add(Me.Label15)
    Me.GroupBox1.Controls.Add(Me.Dtp_Data)
    Me.GroupBox1.Location = New System.Drawing.Point(5, 5)
    Me.GroupBox1.Name = "GroupBox1"
    Me.GroupBox1.Size = New System.Drawing.Size(994, 145)
    Me.GroupBox1.TabIndex = 744
    Me.GroupBox1.TabStop = False
    '
    'lb_Orcamento
    '
    Me.lb_Orcamento.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lb_Orcamento.Location = New System.Drawing.Point(550, 106)
    Me.lb_Orcamento.Name = "lb_Orcamento"
    Me.lb_Orcamento.Size = New System.Drawing.Size(250, 29)
    Me.lb_Orcamento.TabIndex = 905
    Me.lb_Orcamento.Text = "Orc a tratar"
    Me.lb_Orcamento.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    '
    'Bt_Orc
    '
    Me.Bt_Orc.Location = New System.Drawing.Point(541, 7)
    Me.Bt_Orc.Name = "Bt_Orc"
    Me.Bt_Orc.Size = New System.Drawing.Size(75, 23)
    Me.Bt_Orc.TabIndex = 904
    Me.Bt_Orc.Text = "&Orçamentos"
    Me.Bt_Orc.UseVisualStyleBackColor = True
    '
    'Lb_Moeda
    '
    Me.Lb_Moeda.Location = New System.Drawing.Point(15, 115)
    Me.Lb_Moeda.Name = "Lb_Moeda"
    Me.Lb_Moeda.Size = New System.Drawing.Size(62, 20)
    Me.Lb_Moeda.TabIndex = 903
    Me.Lb_Moeda.Text = "Moeda"
    Me.Lb_Moeda.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'Tb_Moeda
    '
    Me.Tb_Moeda.Location = New System.Drawing.Point(82, 115)
    Me.Tb_Moeda.MaxLength = 15
    Me.Tb_Moeda.Name = "Tb_Moeda"
    Me.Tb_Moeda.Size = New System.Drawing.Size(79, 20)
    Me.Tb_Moeda.TabIndex = 902
    '
    'Bt_Importar
    '
    Me.Bt_Importar.Location = New System.Drawing.Point(432, 7)
    Me.Bt_Importar.Name = "Bt_Importar"
    Me.Bt_Importar.Size = New System.Drawing.Size(75, 23)
    Me.Bt_Importar.TabIndex = 901
    Me.Bt_Importar.Text = "&Importar"
    Me.Bt_Importar.UseVisualStyleBackColor = True
    '
    'lb_DocSeg
    '
    Me.lb_DocSeg.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lb_DocSeg.Location = New System.Drawing.Point(850, 71)
    Me.lb_DocSeg.Name = "lb_DocSeg"
    Me.lb_DocSeg.Size = New System.Drawing.Size(132, 20)
    Me.lb_DocSeg.TabIndex = 894
    Me.lb_DocSeg.Text = "DocSeg"
    Me.lb_DocSeg.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    '
    'lb_IdDoc
    '
    Me.lb_IdDoc.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lb_IdDoc.Location = New System.Drawing.Point(851, 44)
    Me.lb_IdDoc.Name = "lb_IdDoc"
    Me.lb_IdDoc.Size = New System.Drawing.Size(132, 20)
    Me.lb_IdDoc.TabIndex = 893
    Me.lb_IdDoc.Text = "IdDoc"
    Me.lb_IdDoc.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    '
    'Lb_Forn
    '
    Me.Lb_Forn.Location = New System.Drawing.Point(221, 75)
    Me.Lb_Forn.Name = "Lb_Forn"
    Me.Lb_Forn.Size = New System.Drawing.Size(238, 20)
    Me.Lb_Forn.TabIndex = 892
    Me.Lb_Forn.Text = "Fornecedor"
    Me.Lb_Forn.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'lb_Anulado
    '
    Me.lb_Anulado.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lb_Anulado.Location = New System.Drawing.Point(550, 62)
    Me.lb_Anulado.Name = "lb_Anulado"
    Me.lb_Anulado.Size = New System.Drawing.Size(250, 29)
    Me.lb_Anulado.TabIndex = 891
    Me.lb_Anulado.Text = "Anulado"
    Me.lb_Anulado.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    '
    'Label3
    '
    Me.Label3.Location = New System.Drawing.Point(308, 115)
    Me.Label3.Name = "Label3"
    Me.Label3.Size = New System.Drawing.Size(62, 20)
    Me.Label3.TabIndex = 890
    Me.Label3.Text = "Referência"
    Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'Tb_Ref
    '
    Me.Tb_Ref.Location = New System.Drawing.Point(376, 115)
    Me.Tb_Ref.MaxLength = 25
    Me.Tb_Ref.Name = "Tb_Ref"
    Me.Tb_Ref.Size = New System.Drawing.Size(142, 20)
    Me.Tb_Ref.TabIndex = 889
    '
    'Lb_Estado
    '
    Me.Lb_Estado.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Lb_Estado.Location = New System.Drawing.Point(683, 16)
    Me.Lb_Estado.Name = "Lb_Estado"
    Me.Lb_Estado.Size = New System.Drawing.Size(300, 29)
    Me.Lb_Estado.TabIndex = 888
    Me.Lb_Estado.Text = "Estado"
    Me.Lb_Estado.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    '
    'Bt_Forn
    '
    Me.Bt_Forn.CausesValidation = False
    Me.Bt_Forn.Location = New System.Drawing.Point(187, 74)
    Me.Bt_Forn.Name = "Bt_Forn"
    Me.Bt_Forn.Size = New System.Drawing.Size(21, 22)
    Me.Bt_Forn.TabIndex = 887
    Me.Bt_Forn.TabStop = False
    Me.Bt_Forn.Text = "..."
    Me.Bt_Forn.TextAlign = System.Drawing.ContentAlignment.TopLeft
    Me.Bt_Forn.UseVisualStyleBackColor = True
    '
    'lb_Fornec
    '
    Me.lb_Fornec.Location = New System.Drawing.Point(15, 75)
    Me.lb_Fornec.Name = "lb_Fornec"
    Me.lb_Fornec.Size = New System.Drawing.Size(62, 20)
    Me.lb_Fornec.TabIndex = 886
    Me.lb_Fornec.Text = "Fornecedor"
    Me.lb_Fornec.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'Tb_Forn
    '
    Me.Tb_Forn.Location = New System.Drawing.Point(82, 75)
    Me.Tb_Forn.MaxLength = 15
    Me.Tb_Forn.Name = "Tb_Forn"
    Me.Tb_Forn.Size = New System.Drawing.Size(103, 20)
    Me.Tb_Forn.TabIndex = 885
    '
    'Label1
    '
    Me.Label1.Location = New System.Drawing.Point(15, 5)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(51, 20)
    Me.Label1.TabIndex = 884
    Me.Label1.Text = "Data"
    Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'Bt_Pedidos
    '
    Me.Bt_Pedidos.CausesValidation = False
    Me.Bt_Pedidos.Location = New System.Drawing.Point(165, 39)
    Me.Bt_Pedidos.Name = "Bt_Pedidos"
    Me.Bt_Pedidos.Size = New System.Drawing.Size(21, 22)
    Me.Bt_Pedidos.TabIndex = 883
    Me.Bt_Pedidos.TabStop = False
    Me.Bt_Pedidos.Text = "..."
    Me.Bt_Pedidos.TextAlign = System.Drawing.ContentAlignment.TopLeft
    Me.Bt_Pedidos.UseVisualStyleBackColor = True
    '
    'Tb_Numero
    '
    Me.Tb_Numero.Location = New System.Drawing.Point(82, 40)
    Me.Tb_Numero.MaxLength = 10
    Me.Tb_Numero.Name = "Tb_Numero"
    Me.Tb_Numero.Size = New System.Drawing.Size(80, 20)
    Me.Tb_Numero.TabIndex = 882
    '
    'Label15
    '
    Me.Label15.Location = New System.Drawing.Point(15, 40)
    Me.Label15.Name = "Label15"
    Me.Label15.Size = New System.Drawing.Size(62, 20)
    Me.Label15.TabIndex = 881
    Me.Label15.Text = "Número"
    Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'Grid
    '
    Me.Grid.ActivateCurrentCellBehavior = Syncfusion.Windows.Forms.Grid.GridCellActivateAction.DblClickOnCell
    Me.Grid.AlphaBlendSelectionColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(120, Byte), Integer), CType(CType(215, Byte), Integer))
    Me.Grid.BackColor = System.Drawing.SystemColors.Control
    Me.Grid.Location = New System.Drawing.Point(5, 159)
    Me.Grid.Name = "Grid"
    Me.Grid.ShowCurrentCellBorderBehavior = Syncfusion.Windows.Forms.Grid.GridShowCurrentCellBorder.GrayWhenLostFocus
    Me.Grid.Size = New System.Drawing.Size(1194, 417)
    Me.Grid.TabIndex = 890
    Me.Grid.Text = "GridGroupingControl1"
    Me.Grid.TopLevelGroupOptions.ShowAddNewRecordAfterDetails = True
    Me.Grid.TopLevelGroupOptions.ShowAddNewRecordBeforeDetails = False
    Me.Grid.UseRightToLeftCompatibleTextBox = True
    Me.Grid.VersionInfo = "16.4460.0.42"
    '
    'bt_cancelar
    '
    Me.bt_cancelar.Location = New System.Drawing.Point(92, 591)
    Me.bt_cancelar.Name = "bt_cancelar"
    Me.bt_cancelar.Size = New System.Drawing.Size(75, 23)
    Me.bt_cancelar.TabIndex = 905
    Me.bt_cancelar.Text = "Ca&ncelar"
    Me.bt_cancelar.UseVisualStyleBackColor = True
    '
    'bt_Anular
    '
    Me.bt_Anular.Location = New System.Drawing.Point(173, 591)
    Me.bt_Anular.Name = "bt_Anular"
    Me.bt_Anular.Size = New System.Drawing.Size(75, 23)
    Me.bt_Anular.TabIndex = 910
    Me.bt_Anular.Text = "&Anular"
    Me.bt_Anular.UseVisualStyleBackColor = True
    '
    'bt_sair
    '
    Me.bt_sair.CausesValidation = False
    Me.bt_sair.Location = New System.Drawing.Point(1123, 591)
    Me.bt_sair.Name = "bt_sair"
    Me.bt_sair.Size = New System.Drawing.Size(75, 23)
    Me.bt_sair.TabIndex = 915
    Me.bt_sair.Text = "&Sair"
    Me.bt_sair.UseVisualStyleBackColor = True
    '
    'Bt_Conf
    '
    Me.Bt_Conf.Location = New System.Drawing.Point(7, 591)
    Me.Bt_Conf.Name = "Bt_Conf"
    Me.Bt_Conf.Size = New System.Drawing.Size(75, 23)
    Me.Bt_Conf.TabIndex = 900
    Me.Bt_Conf.Text = "&Confirmar"
    Me.Bt_Conf.UseVisualStyleBackColor = True
    '
    'GroupBox2
    '
    Me.GroupBox2.Controls.Add(Me.bt_NaoAprov)
    Me.GroupBox2.Controls.Add(Me.bt_Aprov)
    Me.GroupBox2.Location = New System.Drawing.Point(1005, 5)
    Me.GroupBox2.Name = "GroupBox2"
    Me.GroupBox2.Size = New System.Drawing.Size(193, 135)
    Me.GroupBox2.TabIndex = 916
    Me.GroupBox2.TabStop = False
    Me.GroupBox2.Text = "Decisão"
    '
    'bt_NaoAprov
    '
    Me.bt_NaoAprov.Location = New System.Drawing.Point(27, 88)
    Me.bt_NaoAprov.Name = "bt_NaoAprov"
    Me.bt_NaoAprov.Size = New System.Drawing.Size(119, 23)
    Me.bt_NaoAprov.TabIndex = 912
    Me.bt_NaoAprov.Text = "&Não Aprovado"
    Me.bt_NaoAprov.UseVisualStyleBackColor = True
    '
    'bt_Aprov
    '
    Me.bt_Aprov.Location = New System.Drawing.Point(27, 33)
    Me.bt_Aprov.Name = "bt_Aprov"
    Me.bt_Aprov.Size = New System.Drawing.Size(119, 23)
    Me.bt_Aprov.TabIndex = 911
    Me.bt_Aprov.Text = "&Pedir Aprovação"
    Me.bt_Aprov.UseVisualStyleBackColor = True
    '
    'bt_Copiar
    '
    Me.bt_Copiar.Location = New System.Drawing.Point(335, 591)
    Me.bt_Copiar.Name = "bt_Copiar"
    Me.bt_Copiar.Size = New System.Drawing.Size(75, 23)
    Me.bt_Copiar.TabIndex = 917
    Me.bt_Copiar.Text = "Co&piar"
    Me.bt_Copiar.UseVisualStyleBackColor = True
    '
    'GroupBox3
    '
    Me.GroupBox3.Controls.Add(Me.Bt_Validar)
    Me.GroupBox3.Controls.Add(Me.Bt_SairNotas)
    Me.GroupBox3.Controls.Add(Me.Tb_Notas)
    Me.GroupBox3.Location = New System.Drawing.Point(842, 161)
    Me.GroupBox3.Name = "GroupBox3"
    Me.GroupBox3.Size = New System.Drawing.Size(347, 242)
    Me.GroupBox3.TabIndex = 918
    Me.GroupBox3.TabStop = False
    Me.GroupBox3.Text = "Notas para Não Aprovação"
    Me.GroupBox3.Visible = False
    '
    'Bt_Validar
    '
    Me.Bt_Validar.CausesValidation = False
    Me.Bt_Validar.Location = New System.Drawing.Point(14, 211)
    Me.Bt_Validar.Name = "Bt_Validar"
    Me.Bt_Validar.Size = New System.Drawing.Size(75, 23)
    Me.Bt_Validar.TabIndex = 917
    Me.Bt_Validar.Text = "&Validar"
    Me.Bt_Validar.UseVisualStyleBackColor = True
    '
    'Bt_SairNotas
    '
    Me.Bt_SairNotas.CausesValidation = False
    Me.Bt_SairNotas.Location = New System.Drawing.Point(254, 211)
    Me.Bt_SairNotas.Name = "Bt_SairNotas"
    Me.Bt_SairNotas.Size = New System.Drawing.Size(75, 23)
    Me.Bt_SairNotas.TabIndex = 916
    Me.Bt_SairNotas.Text = "&Sair"
    Me.Bt_SairNotas.UseVisualStyleBackColor = True
    '
    'Tb_Notas
    '
    Me.Tb_Notas.Location = New System.Drawing.Point(14, 29)
    Me.Tb_Notas.MaxLength = 0
    Me.Tb_Notas.Multiline = True
    Me.Tb_Notas.Name = "Tb_Notas"
    Me.Tb_Notas.Size = New System.Drawing.Size(315, 172)
    Me.Tb_Notas.TabIndex = 890
    '
    'Bt_Fechar
    '
    Me.Bt_Fechar.Location = New System.Drawing.Point(416, 591)
    Me.Bt_Fechar.Name = "Bt_Fechar"
    Me.Bt_Fechar.Size = New System.Drawing.Size(75, 23)
    Me.Bt_Fechar.TabIndex = 919
    Me.Bt_Fechar.Text = "&Fechar"
    Me.Bt_Fechar.UseVisualStyleBackColor = True
    '
    'BtExcel
    '
    Me.BtExcel.Location = New System.Drawing.Point(254, 591)
    Me.BtExcel.Name = "BtExcel"
    Me.BtExcel.Size = New System.Drawing.Size(75, 23)
    Me.BtExcel.TabIndex = 920
    Me.BtExcel.Text = "&Excel"
    Me.BtExcel.UseVisualStyleBackColor = True
    '
    'Lb_Aprovado
    '
    Me.Lb_Aprovado.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Lb_Aprovado.Location = New System.Drawing.Point(689, 591)
    Me.Lb_Aprovado.Name = "Lb_Aprovado"
    Me.Lb_Aprovado.Size = New System.Drawing.Size(360, 20)
    Me.Lb_Aprovado.TabIndex = 921
    Me.Lb_Aprovado.Text = "Aprovado"
    Me.Lb_Aprovado.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'FrmMovimentos
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(1211, 621)
    Me.Controls.Add(Me.Lb_Aprovado)
    Me.Controls.Add(Me.BtExcel)
    Me.Controls.Add(Me.Bt_Fechar)
    Me.Controls.Add(Me.GroupBox3)
    Me.Controls.Add(Me.bt_Copiar)
    Me.Controls.Add(Me.GroupBox2)
    Me.Controls.Add(Me.bt_cancelar)
    Me.Controls.Add(Me.bt_Anular)
    Me.Controls.Add(Me.bt_sair)
    Me.Controls.Add(Me.Bt_Conf)
    Me.Controls.Add(Me.Grid)
    Me.Controls.Add(Me.GroupBox1)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "FrmMovimentos"
    Me.Text = "Movimentos"
    Me.GroupBox1.ResumeLayout(False)
    Me.GroupBox1.PerformLayout()
    CType(Me.Grid, System.ComponentModel.ISupportInitialize).EndInit()
    Me.GroupBox2.ResumeLayout(False)
    Me.GroupBox3.ResumeLayout(False)
    Me.GroupBox3.PerformLayout()
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents Dtp_Data As System.Windows.Forms.DateTimePicker
  Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
  Friend WithEvents Label1 As System.Windows.Forms.Label
  Friend WithEvents Bt_Pedidos As System.Windows.Forms.Button
  Friend WithEvents Tb_Numero As System.Windows.Forms.TextBox
  Friend WithEvents Label15 As System.Windows.Forms.Label
  Friend WithEvents Grid As Syncfusion.Windows.Forms.Grid.Grouping.GridGroupingControl
  Friend WithEvents Tb_Forn As System.Windows.Forms.TextBox
  Friend WithEvents Bt_Forn As System.Windows.Forms.Button
  Friend WithEvents lb_Fornec As System.Windows.Forms.Label
  Friend WithEvents bt_cancelar As System.Windows.Forms.Button
  Friend WithEvents bt_Anular As System.Windows.Forms.Button
  Friend WithEvents bt_sair As System.Windows.Forms.Button
  Friend WithEvents Bt_Conf As System.Windows.Forms.Button
  Friend WithEvents Lb_Estado As System.Windows.Forms.Label
  Friend WithEvents Label3 As System.Windows.Forms.Label
  Friend WithEvents Tb_Ref As System.Windows.Forms.TextBox
  Friend WithEvents lb_Anulado As System.Windows.Forms.Label
  Friend WithEvents Lb_Forn As System.Windows.Forms.Label
  Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
  Friend WithEvents bt_Aprov As System.Windows.Forms.Button
  Friend WithEvents bt_NaoAprov As System.Windows.Forms.Button
  Friend WithEvents lb_IdDoc As System.Windows.Forms.Label
  Friend WithEvents bt_Copiar As System.Windows.Forms.Button
  Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
  Friend WithEvents Bt_Validar As System.Windows.Forms.Button
  Friend WithEvents Bt_SairNotas As System.Windows.Forms.Button
  Friend WithEvents Tb_Notas As System.Windows.Forms.TextBox
  Friend WithEvents lb_DocSeg As System.Windows.Forms.Label
  Friend WithEvents Bt_Importar As System.Windows.Forms.Button
  Friend WithEvents Lb_Moeda As System.Windows.Forms.Label
  Friend WithEvents Tb_Moeda As System.Windows.Forms.TextBox
  Friend WithEvents Bt_Fechar As System.Windows.Forms.Button
  Friend WithEvents Bt_Orc As System.Windows.Forms.Button
  Friend WithEvents BtExcel As System.Windows.Forms.Button
  Friend WithEvents lb_Orcamento As Label
  Friend WithEvents Lb_Aprovado As Label
End Class
