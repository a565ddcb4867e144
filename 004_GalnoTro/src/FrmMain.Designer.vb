<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmMain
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmMain))
        Me.Menu_Principal = New System.Windows.Forms.MenuStrip()
        Me.Mn_Pedidos = New System.Windows.Forms.ToolStripMenuItem()
        Me.Mn_PedInternos = New System.Windows.Forms.ToolStripMenuItem()
        Me.Mn_PedEncomendas = New System.Windows.Forms.ToolStripMenuItem()
        Me.Mn_Aprovacoes = New System.Windows.Forms.ToolStripMenuItem()
        Me.Mn_AprovPedInternos = New System.Windows.Forms.ToolStripMenuItem()
        Me.Mn_GerarOrcamentos = New System.Windows.Forms.ToolStripMenuItem()
        Me.Mn_AprovPedEncomendas = New System.Windows.Forms.ToolStripMenuItem()
        Me.Mn_GerarEncomendas = New System.Windows.Forms.ToolStripMenuItem()
        Me.Mn_Configuracao = New System.Windows.Forms.ToolStripMenuItem()
        Me.Mn_Parametros = New System.Windows.Forms.ToolStripMenuItem()
        Me.Mn_Utilizadores = New System.Windows.Forms.ToolStripMenuItem()
        Me.Mn_Sair = New System.Windows.Forms.ToolStripMenuItem()
        Me.Menu_Principal.SuspendLayout()
        Me.SuspendLayout()
        '
        'Menu_Principal
        '
        Me.Menu_Principal.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Mn_Pedidos, Me.Mn_Aprovacoes, Me.Mn_Configuracao, Me.Mn_Sair})
        Me.Menu_Principal.Location = New System.Drawing.Point(0, 0)
        Me.Menu_Principal.Name = "Menu_Principal"
        Me.Menu_Principal.Size = New System.Drawing.Size(800, 24)
        Me.Menu_Principal.TabIndex = 0
        '
        'Mn_Pedidos
        '
        Me.Mn_Pedidos.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Mn_PedInternos, Me.Mn_PedEncomendas})
        Me.Mn_Pedidos.Name = "Mn_Pedidos"
        Me.Mn_Pedidos.Text = "&Pedidos"
        '
        'Mn_PedInternos
        '
        Me.Mn_PedInternos.Name = "Mn_PedInternos"
        Me.Mn_PedInternos.Text = "Pedidos &Internos"
        '
        'Mn_PedEncomendas
        '
        Me.Mn_PedEncomendas.Name = "Mn_PedEncomendas"
        Me.Mn_PedEncomendas.Text = "Pedidos de &Encomendas"
        '
        'Mn_Aprovacoes
        '
        Me.Mn_Aprovacoes.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Mn_AprovPedInternos, Me.Mn_GerarOrcamentos, Me.Mn_AprovPedEncomendas, Me.Mn_GerarEncomendas})
        Me.Mn_Aprovacoes.Name = "Mn_Aprovacoes"
        Me.Mn_Aprovacoes.Text = "&Aprovações"
        '
        'Mn_AprovPedInternos
        '
        Me.Mn_AprovPedInternos.Name = "Mn_AprovPedInternos"
        Me.Mn_AprovPedInternos.Text = "Aprovação de Pedidos Internos"
        '
        'Mn_GerarOrcamentos
        '
        Me.Mn_GerarOrcamentos.Name = "Mn_GerarOrcamentos"
        Me.Mn_GerarOrcamentos.Text = "Geração de Orçamentos"
        '
        'Mn_AprovPedEncomendas
        '
        Me.Mn_AprovPedEncomendas.Name = "Mn_AprovPedEncomendas"
        Me.Mn_AprovPedEncomendas.Text = "Aprovação de Pedidos Encomendas"
        '
        'Mn_GerarEncomendas
        '
        Me.Mn_GerarEncomendas.Name = "Mn_GerarEncomendas"
        Me.Mn_GerarEncomendas.Text = "Geração de Encomendas"
        '
        'Mn_Configuracao
        '
        Me.Mn_Configuracao.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Mn_Parametros, Me.Mn_Utilizadores})
        Me.Mn_Configuracao.Name = "Mn_Configuracao"
        Me.Mn_Configuracao.Text = "&Configuração"
        '
        'Mn_Parametros
        '
        Me.Mn_Parametros.Name = "Mn_Parametros"
        Me.Mn_Parametros.Text = "&Parâmetros"
        '
        'Mn_Utilizadores
        '
        Me.Mn_Utilizadores.Name = "Mn_Utilizadores"
        Me.Mn_Utilizadores.Text = "&Utilizadores"
        '
        'Mn_Sair
        '
        Me.Mn_Sair.Name = "Mn_Sair"
        Me.Mn_Sair.Text = "&Sair"
        '
        'FrmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(800, 450)
        Me.Controls.Add(Me.Menu_Principal)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.Menu_Principal
        Me.Name = "FrmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Projetos STEP"
        Me.Menu_Principal.ResumeLayout(False)
        Me.Menu_Principal.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Menu_Principal As MenuStrip
    Friend WithEvents Mn_Pedidos As ToolStripMenuItem
    Friend WithEvents Mn_PedInternos As ToolStripMenuItem
    Friend WithEvents Mn_PedEncomendas As ToolStripMenuItem
    Friend WithEvents Mn_Aprovacoes As ToolStripMenuItem
    Friend WithEvents Mn_AprovPedInternos As ToolStripMenuItem
    Friend WithEvents Mn_GerarOrcamentos As ToolStripMenuItem
    Friend WithEvents Mn_AprovPedEncomendas As ToolStripMenuItem
    Friend WithEvents Mn_GerarEncomendas As ToolStripMenuItem
    Friend WithEvents Mn_Configuracao As ToolStripMenuItem
    Friend WithEvents Mn_Parametros As ToolStripMenuItem
    Friend WithEvents Mn_Utilizadores As ToolStripMenuItem
    Friend WithEvents Mn_Sair As ToolStripMenuItem
End Class
