<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmMain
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
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.SairToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SegurosToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VendasToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ComprasToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MensagensToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ParâmetrosToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DiagnósticosToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VendasToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripDiagCompras = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.RecibosToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.sb_versao = New System.Windows.Forms.ToolStripStatusLabel()
        Me.sb_Servidor = New System.Windows.Forms.ToolStripStatusLabel()
        Me.sb_bd = New System.Windows.Forms.ToolStripStatusLabel()
        Me.sb_Licenciamento = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SairToolStripMenuItem, Me.SegurosToolStripMenuItem, Me.MensagensToolStripMenuItem, Me.ParâmetrosToolStripMenuItem, Me.DiagnósticosToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(800, 24)
        Me.MenuStrip1.TabIndex = 1
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'SairToolStripMenuItem
        '
        Me.SairToolStripMenuItem.Name = "SairToolStripMenuItem"
        Me.SairToolStripMenuItem.Size = New System.Drawing.Size(38, 20)
        Me.SairToolStripMenuItem.Text = "&Sair"
        '
        'SegurosToolStripMenuItem
        '
        Me.SegurosToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.VendasToolStripMenuItem1, Me.ToolStripSeparator3, Me.ComprasToolStripMenuItem, Me.ToolStripSeparator4, Me.ToolStripMenuItem1})
        Me.SegurosToolStripMenuItem.Name = "SegurosToolStripMenuItem"
        Me.SegurosToolStripMenuItem.Size = New System.Drawing.Size(60, 20)
        Me.SegurosToolStripMenuItem.Text = "&Integrar"
        '
        'VendasToolStripMenuItem1
        '
        Me.VendasToolStripMenuItem1.Name = "VendasToolStripMenuItem1"
        Me.VendasToolStripMenuItem1.Size = New System.Drawing.Size(180, 22)
        Me.VendasToolStripMenuItem1.Text = "Vendas"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(177, 6)
        '
        'ComprasToolStripMenuItem
        '
        Me.ComprasToolStripMenuItem.Name = "ComprasToolStripMenuItem"
        Me.ComprasToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.ComprasToolStripMenuItem.Text = "Compras"
        '
        'MensagensToolStripMenuItem
        '
        Me.MensagensToolStripMenuItem.Name = "MensagensToolStripMenuItem"
        Me.MensagensToolStripMenuItem.Size = New System.Drawing.Size(94, 20)
        Me.MensagensToolStripMenuItem.Text = "&Recebimentos"
        '
        'ParâmetrosToolStripMenuItem
        '
        Me.ParâmetrosToolStripMenuItem.Name = "ParâmetrosToolStripMenuItem"
        Me.ParâmetrosToolStripMenuItem.Size = New System.Drawing.Size(79, 20)
        Me.ParâmetrosToolStripMenuItem.Text = "&Parâmetros"
        '
        'DiagnósticosToolStripMenuItem
        '
        Me.DiagnósticosToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.VendasToolStripMenuItem, Me.ToolStripSeparator1, Me.ToolStripDiagCompras, Me.ToolStripSeparator2, Me.RecibosToolStripMenuItem})
        Me.DiagnósticosToolStripMenuItem.Name = "DiagnósticosToolStripMenuItem"
        Me.DiagnósticosToolStripMenuItem.Size = New System.Drawing.Size(39, 20)
        Me.DiagnósticosToolStripMenuItem.Text = "&Log"
        '
        'VendasToolStripMenuItem
        '
        Me.VendasToolStripMenuItem.Name = "VendasToolStripMenuItem"
        Me.VendasToolStripMenuItem.Size = New System.Drawing.Size(122, 22)
        Me.VendasToolStripMenuItem.Text = "Vendas"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(119, 6)
        '
        'ToolStripDiagCompras
        '
        Me.ToolStripDiagCompras.Name = "ToolStripDiagCompras"
        Me.ToolStripDiagCompras.Size = New System.Drawing.Size(122, 22)
        Me.ToolStripDiagCompras.Text = "Compras"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(119, 6)
        '
        'RecibosToolStripMenuItem
        '
        Me.RecibosToolStripMenuItem.Name = "RecibosToolStripMenuItem"
        Me.RecibosToolStripMenuItem.Size = New System.Drawing.Size(122, 22)
        Me.RecibosToolStripMenuItem.Text = "Recibos"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.sb_versao, Me.sb_Servidor, Me.sb_bd, Me.sb_Licenciamento})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 428)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(800, 22)
        Me.StatusStrip1.TabIndex = 2
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'sb_versao
        '
        Me.sb_versao.ForeColor = System.Drawing.Color.Blue
        Me.sb_versao.Name = "sb_versao"
        Me.sb_versao.Size = New System.Drawing.Size(41, 17)
        Me.sb_versao.Text = "Versao"
        '
        'sb_Servidor
        '
        Me.sb_Servidor.ForeColor = System.Drawing.Color.Blue
        Me.sb_Servidor.Name = "sb_Servidor"
        Me.sb_Servidor.Size = New System.Drawing.Size(50, 17)
        Me.sb_Servidor.Text = "Servidor"
        '
        'sb_bd
        '
        Me.sb_bd.ActiveLinkColor = System.Drawing.Color.RosyBrown
        Me.sb_bd.ForeColor = System.Drawing.Color.Blue
        Me.sb_bd.Name = "sb_bd"
        Me.sb_bd.Size = New System.Drawing.Size(82, 17)
        Me.sb_bd.Text = "Base de dados"
        '
        'sb_Licenciamento
        '
        Me.sb_Licenciamento.ForeColor = System.Drawing.Color.Blue
        Me.sb_Licenciamento.Name = "sb_Licenciamento"
        Me.sb_Licenciamento.Size = New System.Drawing.Size(85, 17)
        Me.sb_Licenciamento.Text = "Licenciamento"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(177, 6)
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(180, 22)
        Me.ToolStripMenuItem1.Text = "Inventário"
        '
        'FrmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(800, 450)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Name = "FrmMain"
        Me.Text = "Integração de Vendas/Compras/Recebimentos"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents SairToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SegurosToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MensagensToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents sb_versao As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents sb_Servidor As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents sb_bd As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ParâmetrosToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DiagnósticosToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VendasToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents RecibosToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents sb_Licenciamento As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripDiagCompras As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents VendasToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ComprasToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem

End Class
