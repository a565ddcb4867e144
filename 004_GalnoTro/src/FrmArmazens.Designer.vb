<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmArmazens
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
        Me.Lb_NomeArtigo = New System.Windows.Forms.Label()
        Me.Lb_Artigo = New System.Windows.Forms.Label()
        Me.Grid = New Syncfusion.Windows.Forms.Grid.Grouping.GridGroupingControl()
        Me.bt_sair = New System.Windows.Forms.Button()
        CType(Me.Grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Lb_NomeArtigo
        '
        Me.Lb_NomeArtigo.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lb_NomeArtigo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lb_NomeArtigo.Location = New System.Drawing.Point(12, 41)
        Me.Lb_NomeArtigo.Name = "Lb_NomeArtigo"
        Me.Lb_NomeArtigo.Size = New System.Drawing.Size(491, 20)
        Me.Lb_NomeArtigo.TabIndex = 797
        Me.Lb_NomeArtigo.Text = "NomeArtigo"
        Me.Lb_NomeArtigo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Lb_Artigo
        '
        Me.Lb_Artigo.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lb_Artigo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lb_Artigo.Location = New System.Drawing.Point(12, 11)
        Me.Lb_Artigo.Name = "Lb_Artigo"
        Me.Lb_Artigo.Size = New System.Drawing.Size(495, 20)
        Me.Lb_Artigo.TabIndex = 796
        Me.Lb_Artigo.Text = "Artigo"
        Me.Lb_Artigo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Grid
        '
        Me.Grid.AlphaBlendSelectionColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(120, Byte), Integer), CType(CType(215, Byte), Integer))
        Me.Grid.BackColor = System.Drawing.SystemColors.Control
        Me.Grid.Location = New System.Drawing.Point(12, 87)
        Me.Grid.Name = "Grid"
        Me.Grid.ShowCurrentCellBorderBehavior = Syncfusion.Windows.Forms.Grid.GridShowCurrentCellBorder.GrayWhenLostFocus
        Me.Grid.Size = New System.Drawing.Size(495, 223)
        Me.Grid.TabIndex = 798
        Me.Grid.Text = "GridGroupingControl1"
        Me.Grid.TopLevelGroupOptions.ShowAddNewRecordAfterDetails = False
        Me.Grid.TopLevelGroupOptions.ShowAddNewRecordBeforeDetails = False
        Me.Grid.UseRightToLeftCompatibleTextBox = True
        Me.Grid.VersionInfo = "16.4460.0.42"
        '
        'bt_sair
        '
        Me.bt_sair.CausesValidation = False
        Me.bt_sair.Location = New System.Drawing.Point(432, 316)
        Me.bt_sair.Name = "bt_sair"
        Me.bt_sair.Size = New System.Drawing.Size(75, 23)
        Me.bt_sair.TabIndex = 901
        Me.bt_sair.Text = "&Sair"
        Me.bt_sair.UseVisualStyleBackColor = True
        '
        'FrmArmazens
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(515, 344)
        Me.Controls.Add(Me.bt_sair)
        Me.Controls.Add(Me.Grid)
        Me.Controls.Add(Me.Lb_NomeArtigo)
        Me.Controls.Add(Me.Lb_Artigo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmArmazens"
        Me.Text = "Stock por Armazém"
        CType(Me.Grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Lb_NomeArtigo As System.Windows.Forms.Label
    Friend WithEvents Lb_Artigo As System.Windows.Forms.Label
    Friend WithEvents Grid As Syncfusion.Windows.Forms.Grid.Grouping.GridGroupingControl
    Friend WithEvents bt_sair As System.Windows.Forms.Button
End Class
