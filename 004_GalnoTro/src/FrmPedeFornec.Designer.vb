<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmPedeFornec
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
        Me.Grid = New Syncfusion.Windows.Forms.Grid.Grouping.GridGroupingControl()
        Me.Bt_Validar = New System.Windows.Forms.Button()
        Me.Bt_sair = New System.Windows.Forms.Button()
        CType(Me.Grid,System.ComponentModel.ISupportInitialize).BeginInit
        Me.SuspendLayout
        '
        'Grid
        '
        Me.Grid.AlphaBlendSelectionColor = System.Drawing.Color.FromArgb(CType(CType(64,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(120,Byte),Integer), CType(CType(215,Byte),Integer))
        Me.Grid.BackColor = System.Drawing.SystemColors.Control
        Me.Grid.Location = New System.Drawing.Point(12, 32)
        Me.Grid.Name = "Grid"
        Me.Grid.ShowCurrentCellBorderBehavior = Syncfusion.Windows.Forms.Grid.GridShowCurrentCellBorder.GrayWhenLostFocus
        Me.Grid.Size = New System.Drawing.Size(626, 273)
        Me.Grid.TabIndex = 800
        Me.Grid.Text = "GridGroupingControl1"
        Me.Grid.TopLevelGroupOptions.ShowAddNewRecordAfterDetails = true
        Me.Grid.TopLevelGroupOptions.ShowAddNewRecordBeforeDetails = false
        Me.Grid.UseRightToLeftCompatibleTextBox = true
        Me.Grid.VersionInfo = "16.4460.0.42"
        '
        'Bt_Validar
        '
        Me.Bt_Validar.Location = New System.Drawing.Point(12, 311)
        Me.Bt_Validar.Name = "Bt_Validar"
        Me.Bt_Validar.Size = New System.Drawing.Size(75, 23)
        Me.Bt_Validar.TabIndex = 818
        Me.Bt_Validar.Text = "&Confirmar"
        Me.Bt_Validar.UseVisualStyleBackColor = true
        '
        'Bt_sair
        '
        Me.Bt_sair.Location = New System.Drawing.Point(563, 311)
        Me.Bt_sair.Name = "Bt_sair"
        Me.Bt_sair.Size = New System.Drawing.Size(75, 23)
        Me.Bt_sair.TabIndex = 821
        Me.Bt_sair.Text = "&Sair"
        Me.Bt_sair.UseVisualStyleBackColor = true
        '
        'FrmPedeFornec
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(647, 345)
        Me.Controls.Add(Me.Bt_sair)
        Me.Controls.Add(Me.Bt_Validar)
        Me.Controls.Add(Me.Grid)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = false
        Me.MinimizeBox = false
        Me.Name = "FrmPedeFornec"
        Me.Text = "Seleção de Fornecedores"
        CType(Me.Grid,System.ComponentModel.ISupportInitialize).EndInit
        Me.ResumeLayout(false)

End Sub
    Friend WithEvents Grid As Syncfusion.Windows.Forms.Grid.Grouping.GridGroupingControl
    Friend WithEvents Bt_Validar As System.Windows.Forms.Button
    Friend WithEvents Bt_sair As System.Windows.Forms.Button
End Class
