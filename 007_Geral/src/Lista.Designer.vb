<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Lista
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Grelha = New Syncfusion.Windows.Forms.Grid.Grouping.GridGroupingControl()
        Me.pn_Botoes = New System.Windows.Forms.Panel()
        Me.bt_Escolher = New System.Windows.Forms.Button()
        Me.bt_Cancelar = New System.Windows.Forms.Button()
        CType(Me.Grelha, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pn_Botoes.SuspendLayout()
        Me.SuspendLayout()
        '
        'Grelha
        '
        Me.Grelha.BrowseOnly = True
        Me.Grelha.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Grelha.Name = "Grelha"
        Me.Grelha.TabIndex = 0
        '
        'pn_Botoes
        '
        Me.pn_Botoes.Controls.Add(Me.bt_Escolher)
        Me.pn_Botoes.Controls.Add(Me.bt_Cancelar)
        Me.pn_Botoes.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pn_Botoes.Height = 40
        Me.pn_Botoes.Name = "pn_Botoes"
        '
        'bt_Escolher
        '
        Me.bt_Escolher.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_Escolher.Location = New System.Drawing.Point(335, 8)
        Me.bt_Escolher.Name = "bt_Escolher"
        Me.bt_Escolher.Size = New System.Drawing.Size(75, 25)
        Me.bt_Escolher.TabIndex = 1
        Me.bt_Escolher.Text = "Escolher"
        '
        'bt_Cancelar
        '
        Me.bt_Cancelar.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bt_Cancelar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.bt_Cancelar.Location = New System.Drawing.Point(416, 8)
        Me.bt_Cancelar.Name = "bt_Cancelar"
        Me.bt_Cancelar.Size = New System.Drawing.Size(75, 25)
        Me.bt_Cancelar.TabIndex = 2
        Me.bt_Cancelar.Text = "Cancelar"
        '
        'Lista
        '
        Me.CancelButton = Me.bt_Cancelar
        Me.ClientSize = New System.Drawing.Size(503, 400)
        Me.Controls.Add(Me.Grelha)
        Me.Controls.Add(Me.pn_Botoes)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Lista"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Lista"
        CType(Me.Grelha, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pn_Botoes.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Public WithEvents Grelha As Syncfusion.Windows.Forms.Grid.Grouping.GridGroupingControl
    Friend WithEvents pn_Botoes As System.Windows.Forms.Panel
    Friend WithEvents bt_Escolher As System.Windows.Forms.Button
    Friend WithEvents bt_Cancelar As System.Windows.Forms.Button
End Class
