' Stand-in for Syncfusion's GridGroupingControl, written from the suite's callers: a UserControl
' built on WinForms' DataGridView. It shows a DataTable (DataSource) with the table descriptor's
' column settings, a filter row, summary rows, conditional formats and a detail grid for a
' master/detail relation, and raises the current-cell and record events the forms handle.

Imports Syncfusion.Grouping
Imports Syncfusion.Windows.Forms.Grid

Namespace Syncfusion.Windows.Forms.Grid.Grouping

    ''' <summary>
    ''' Records are shown here as one flat list in a DataGridView. This stub has no way to group
    ''' them by column, which is what Syncfusion's GridGroupingControl adds over a plain grid
    ''' through its grouped columns and group drop area.
    ''' </summary>
    Public Class GridGroupingControl
        Inherits UserControl
        Implements ISupportInitialize

        Friend WithEvents Rede As RedeInterna
        Friend WithEvents FaixaFiltro As DataGridView
        Friend WithEvents FaixaTotais As DataGridView
        Private WithEvents mFiltros As RecordFilterDescriptorCollection
        Private WithEvents mVista As DataView
        Private mDetalhe As GridGroupingControl
        Private mDivisor As Splitter
        Private mFonte As Object
        Private mVersao As Integer
        Private ReadOnly mCacheFormatos As New Dictionary(Of GridConditionalFormatDescriptor, HashSet(Of DataRow))
        Private ReadOnly mControlosLigados As New HashSet(Of Control)
        Private mTextoInicial As String
        Private mTextoMudado As Boolean
        Private mValidando As Boolean
        Private mAcoesNoEvento As Integer
        Private mBrowseOnly As Boolean
        ' A linha de registo novo (DataView.AddNew), fora da tabela até ser editada e deixada.
        Private mPendente As DataRowView
        Private mPendenteEditada As Boolean
        Private mReligando As Boolean

        ''' <summary>Numa grelha de detalhe: a condição que liga os registos ao registo do mestre.</summary>
        Friend FiltroBase As String = ""

        Public Event TableControlCurrentCellKeyDown As EventHandler(Of GridTableControlKeyEventArgs)
        Public Event TableControlCurrentCellKeyUp As EventHandler(Of GridTableControlKeyEventArgs)
        Public Event TableControlCurrentCellValidating As EventHandler(Of GridTableControlCancelEventArgs)
        Public Event TableControlCurrentCellControlDoubleClick As EventHandler(Of GridTableControlControlEventArgs)
        Public Event RecordDeleting As EventHandler(Of RecordEventArgs)

        Public Sub New()
            Rede = New RedeInterna With {.Dono = Me, .Dock = DockStyle.Fill, .AutoGenerateColumns = False,
                .RowHeadersWidth = 24, .BackgroundColor = SystemColors.Window, .EditMode = DataGridViewEditMode.EditOnKeystrokeOrF2,
                .AllowUserToAddRows = False, .AllowUserToDeleteRows = False}
            FaixaFiltro = NovaFaixa(DockStyle.Top)
            FaixaTotais = NovaFaixa(DockStyle.Bottom)
            FaixaTotais.ReadOnly = True
            Controls.Add(Rede)
            Controls.Add(FaixaFiltro)
            Controls.Add(FaixaTotais)
            TableOptions = New GridTableOptions With {.Dono = Me}
            TopLevelGroupOptions = New GridGroupOptions With {.Dono = Me}
            TableModel = New GridTableModel(Me)
            TableModel.Options.Dono = Me
            Table = New GridTable(Me)
            TableControl = New GridTableControl(Me)
            TableDescriptor = New GridTableDescriptor(Me)
            mFiltros = TableDescriptor.RecordFilters
            AplicarAspeto()
        End Sub

        Private Function NovaFaixa(ByVal doca As DockStyle) As DataGridView
            Dim f As New DataGridView With {.Dock = doca, .ColumnHeadersVisible = False, .AllowUserToAddRows = False,
                .AllowUserToDeleteRows = False, .AllowUserToResizeRows = False, .ScrollBars = ScrollBars.None,
                .RowHeadersWidth = 24, .Visible = False, .BackgroundColor = SystemColors.Control, .AutoGenerateColumns = False}
            f.DefaultCellStyle.SelectionBackColor = SystemColors.Window
            f.DefaultCellStyle.SelectionForeColor = SystemColors.WindowText
            Return f
        End Function

#Region "Propriedades"

        Public Property ShowCurrentCellBorderBehavior As GridShowCurrentCellBorder
        Public Property UseRightToLeftCompatibleTextBox As Boolean
        Public Property VersionInfo As String = ""
        Public Property ActivateCurrentCellBehavior As GridCellActivateAction
        ''' <summary>
        ''' This property and the other look-and-behaviour properties beside it are only stored in
        ''' this stub and never read, so setting them changes nothing. In Syncfusion,
        ''' GridVisualStyles and GridOfficeScrollBars change how the grid is drawn.
        ''' </summary>
        Public Property GridVisualStyles As Global.Syncfusion.Windows.Forms.GridVisualStyles
        Public Property GridOfficeScrollBars As Global.Syncfusion.Windows.Forms.OfficeScrollBars
        Public Property EnableAutoSize As Boolean
        Public Property AllowedOptimizations As EngineOptimizations
        Public ReadOnly Property NestedTableGroupOptions As New GridGroupOptions
        Public ReadOnly Property TopLevelGroupOptions As GridGroupOptions
        Public ReadOnly Property TableOptions As GridTableOptions
        Public ReadOnly Property TableModel As GridTableModel
        Public ReadOnly Property Table As GridTable
        Public ReadOnly Property TableDescriptor As GridTableDescriptor
        Public ReadOnly Property TableControl As GridTableControl
        Public ReadOnly Property Engine As New GridEngine(Me)

        Public Property AlphaBlendSelectionColor As Color
            Get
                Return TableModel.Options.AlphaBlendSelectionColor
            End Get
            Set(value As Color)
                TableModel.Options.AlphaBlendSelectionColor = value
            End Set
        End Property

        ''' <summary>Só leitura: sem edição, registos novos nem apagar.</summary>
        Public Property BrowseOnly As Boolean
            Get
                Return mBrowseOnly
            End Get
            Set(value As Boolean)
                mBrowseOnly = value
                AplicarAspeto()
            End Set
        End Property

        ''' <summary>A DataTable (ou DataView) mostrada. Refaz as colunas; os filtros de registos ficam.</summary>
        Public Property DataSource As Object
            Get
                Return mFonte
            End Get
            Set(value As Object)
                mFonte = value
                LigarFonte()
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

#End Region

#Region "Dados e colunas"

        Private Sub LigarFonte()
            Rede.DataSource = Nothing
            Rede.Columns.Clear()
            If mPendente IsNot Nothing Then mPendente.CancelEdit()
            mPendente = Nothing
            RemoverDetalhe()
            Engine.SourceListSet.Clear()
            If TypeOf mFonte Is DataView Then
                mVista = DirectCast(mFonte, DataView)
            ElseIf TypeOf mFonte Is DataTable Then
                mVista = New DataView(DirectCast(mFonte, DataTable))
            Else
                mVista = Nothing
            End If
            TableDescriptor.Reiniciar(If(mVista Is Nothing, Nothing, mVista.Table))
            mCacheFormatos.Clear()
            mVersao += 1
            If mVista IsNot Nothing Then
                For Each d As GridColumnDescriptor In TableDescriptor.Columns.Lista
                    Rede.Columns.Add(NovaColuna(d))
                Next
                mVista.RowFilter = TextoFiltro()
                Religar()
            End If
            RefazerFaixas()
            AplicarAspeto()
        End Sub

        ''' <summary>Coluna do DataGridView para o descritor: caixa de verificação, lista ou texto.</summary>
        Private Function NovaColuna(ByVal d As GridColumnDescriptor) As DataGridViewColumn
            Dim st As GridStyleInfo = d.Appearance.AnyRecordFieldCell
            Dim col As DataGridViewColumn
            If d.TipoDados Is GetType(Boolean) Then
                col = New DataGridViewCheckBoxColumn With {.CellTemplate = New CaixaDaGrelha}
            ElseIf st.CellType = GridCellTypeName.GridListControl AndAlso TypeOf st.DataSource Is DataTable Then
                Dim dtLista As DataTable = DirectCast(st.DataSource, DataTable)
                Dim sMembro As String = If(st.ValueMember <> "", st.ValueMember, dtLista.Columns(0).ColumnName)
                col = New DataGridViewComboBoxColumn With {.CellTemplate = New ListaDaGrelha, .DataSource = dtLista, .ValueMember = sMembro, .DisplayMember = sMembro,
                    .DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing}
            Else
                col = New DataGridViewTextBoxColumn With {.CellTemplate = New TextoDaGrelha}
            End If
            col.Name = d.Name
            col.DataPropertyName = d.Name
            AcertarColuna(col, d)
            Return col
        End Function

        Private Sub AcertarColuna(ByVal col As DataGridViewColumn, ByVal d As GridColumnDescriptor)
            Dim st As GridStyleInfo = d.Appearance.AnyRecordFieldCell
            col.HeaderText = d.HeaderText
            col.Width = Math.Max(d.Width, 5)
            col.Visible = d.Visivel
            col.ReadOnly = d.ReadOnly
            col.DefaultCellStyle.Alignment = st.Alinhamento()
            col.DefaultCellStyle.Format = st.Format
            col.SortMode = If(TableOptions.AllowSortColumns, DataGridViewColumnSortMode.Programmatic, DataGridViewColumnSortMode.NotSortable)
        End Sub

        ''' <summary>Reflete na grelha o que mudou num descritor de coluna.</summary>
        Friend Sub AplicarColuna(ByVal d As GridColumnDescriptor)
            If Not Rede.Columns.Contains(d.Name) Then Exit Sub
            Dim col As DataGridViewColumn = Rede.Columns(d.Name)
            Dim nova As DataGridViewColumn = NovaColuna(d)
            If nova.GetType() IsNot col.GetType() OrElse TypeOf nova Is DataGridViewComboBoxColumn Then
                Dim i As Integer = col.Index
                Rede.Columns.RemoveAt(i)
                Rede.Columns.Insert(i, nova)
            Else
                AcertarColuna(col, d)
            End If
            RefazerFaixas()
        End Sub

        ''' <summary>Leitura/edição, registo novo, apagar, seleção, alturas e faixas de filtro e totais.</summary>
        Friend Sub AplicarAspeto()
            If TableDescriptor Is Nothing Then Exit Sub
            Dim bSoLeitura As Boolean = mBrowseOnly OrElse Not TableDescriptor.AllowEdit
            Rede.ReadOnly = bSoLeitura
            If Not bSoLeitura Then
                For Each d As GridColumnDescriptor In TableDescriptor.Columns.Lista
                    If Rede.Columns.Contains(d.Name) Then Rede.Columns(d.Name).ReadOnly = d.ReadOnly
                Next
            End If
            If mVista IsNot Nothing AndAlso (mPendente IsNot Nothing) <> QuerLinhaNova() Then Religar()
            Rede.SelectionMode = If((TableOptions.AllowSelection And GridSelectionFlags.Row) <> 0,
                DataGridViewSelectionMode.FullRowSelect, DataGridViewSelectionMode.CellSelect)
            Dim cor As Color = TableModel.Options.AlphaBlendSelectionColor
            Dim a As Double = cor.A / 255.0
            ' The selection colour is blended over white once here, which gives one opaque colour.
            ' For example, alpha 64 over black gives 255 - 0.25 * 255 ≈ 191 per channel.
            ' Syncfusion instead alpha-blends the selection colour over each cell's own
            ' background.
            Rede.DefaultCellStyle.SelectionBackColor = Color.FromArgb(CInt(255 - a * (255 - cor.R)), CInt(255 - a * (255 - cor.G)), CInt(255 - a * (255 - cor.B)))
            Rede.DefaultCellStyle.SelectionForeColor = SystemColors.WindowText
            Rede.RowTemplate.Height = Table.DefaultRecordRowHeight
            For Each r As DataGridViewRow In Rede.Rows
                r.Height = Table.DefaultRecordRowHeight
            Next
            Rede.ColumnHeadersHeight = Math.Max(Table.DefaultColumnHeaderRowHeight, 4)
            For Each col As DataGridViewColumn In Rede.Columns
                col.SortMode = If(TableOptions.AllowSortColumns, DataGridViewColumnSortMode.Programmatic, DataGridViewColumnSortMode.NotSortable)
            Next
            ' The filter row in this stub always takes typed text for each column. With
            ' ShowFilterBar alone, without GridDynamicFilter, Syncfusion's filter bar offers a
            ' drop-down for each column listing that column's values.
            FaixaFiltro.Visible = TopLevelGroupOptions.ShowFilterBar AndAlso mVista IsNot Nothing
            FaixaTotais.Visible = TableDescriptor.SummaryRows.Count > 0 AndAlso mVista IsNot Nothing
        End Sub

        ''' <summary>As colunas visíveis pela ordem em que aparecem (ColIndex 1 é a primeira).</summary>
        Friend Function ColunasVisiveis() As List(Of DataGridViewColumn)
            Dim l As New List(Of DataGridViewColumn)
            For Each c As DataGridViewColumn In Rede.Columns
                If c.Visible Then l.Add(c)
            Next
            l.Sort(Function(x, y) x.DisplayIndex.CompareTo(y.DisplayIndex))
            Return l
        End Function

#End Region

#Region "Registos"

        Friend ReadOnly Property Versao As Integer
            Get
                Return mVersao
            End Get
        End Property

        Private Sub mVista_ListChanged(sender As Object, e As ComponentModel.ListChangedEventArgs) Handles mVista.ListChanged
            mVersao += 1
            mCacheFormatos.Clear()
            AtualizarTotais()
            ' A tabela mudou toda por fora (ex.: Clear): o DataGridView do Mono tem de se ligar de novo.
            If e.ListChangedType = ComponentModel.ListChangedType.Reset AndAlso Not mReligando Then
                If IsHandleCreated Then BeginInvoke(New Action(AddressOf Religar)) Else Religar()
            End If
        End Sub

        ''' <summary>Os registos filtrados, pela ordem mostrada (sem a linha de registo novo por gravar).</summary>
        Friend Function RegistosFiltrados() As List(Of DataRowView)
            Dim l As New List(Of DataRowView)
            If mVista Is Nothing Then Return l
            For Each drv As DataRowView In mVista
                If Not drv.IsNew Then l.Add(drv)
            Next
            Return l
        End Function

        ''' <summary>Todos os registos da tabela, pela ordem mostrada, sem olhar aos filtros.</summary>
        Friend Function TodosRegistos() As List(Of DataRowView)
            Dim l As New List(Of DataRowView)
            If mVista Is Nothing Then Return l
            Dim v As New DataView(mVista.Table, FiltroBase, mVista.Sort, DataViewRowState.CurrentRows)
            For Each drv As DataRowView In v
                l.Add(drv)
            Next
            Return l
        End Function

        Friend Function RegistoDaLinha(ByVal iLinha As Integer) As DataRowView
            If iLinha < 0 OrElse iLinha >= Rede.Rows.Count Then Return Nothing
            Return TryCast(Rede.Rows(iLinha).DataBoundItem, DataRowView)
        End Function

        Friend Function RegistoAtual() As Record
            If Rede.CurrentCell Is Nothing Then Return Nothing
            Dim drv As DataRowView = RegistoDaLinha(Rede.CurrentCell.RowIndex)
            If drv Is Nothing Then Return Nothing
            Return New Record(drv, Me)
        End Function

        Private Sub mFiltros_Changed(sender As Object, e As Global.Syncfusion.Collections.ListPropertyChangedEventArgs) Handles mFiltros.Changed
            AplicarFiltros()
            LerFiltrosParaFaixa()
        End Sub

        Private Function TextoFiltro() As String
            Dim partes As New List(Of String)
            If FiltroBase <> "" Then partes.Add("(" & FiltroBase & ")")
            For Each f As RecordFilterDescriptor In mFiltros
                If mVista.Table.Columns.Contains(f.Name) Then partes.Add(f.Expressao())
            Next
            Return String.Join(" AND ", partes)
        End Function

        Friend Sub AplicarFiltros()
            If mVista Is Nothing Then Exit Sub
            Dim sFiltro As String = TextoFiltro()
            If mVista.RowFilter <> sFiltro Then MudarVista(Sub() mVista.RowFilter = sFiltro)
        End Sub

        ''' <summary>Muda o filtro ou a ordem da vista: grava a linha nova editada, tira a por editar e volta a ligar.</summary>
        Private Sub MudarVista(ByVal mudanca As Action)
            mReligando = True
            Try
                GravarPendente()
                If mPendente IsNot Nothing Then mPendente.CancelEdit()
                mPendente = Nothing
                mudanca()
            Finally
                mReligando = False
            End Try
            Religar()
        End Sub

        Private Function QuerLinhaNova() As Boolean
            Return TableDescriptor.AllowNew AndAlso TableDescriptor.AllowEdit AndAlso Not mBrowseOnly AndAlso
                (TopLevelGroupOptions.ShowAddNewRecordBeforeDetails OrElse TopLevelGroupOptions.ShowAddNewRecordAfterDetails)
        End Function

        ''' <summary>Liga (de novo) o DataGridView à vista, com a linha de registo novo no fim quando AllowNew.
        ''' O DataGridView do Mono não refaz as linhas quando a vista muda de filtro ou ordem, nem sabe
        ''' acrescentar registos a uma fonte de dados; por isso a grelha liga-se de novo e a linha nova é
        ''' um DataView.AddNew que ela própria grava.</summary>
        Private Sub Religar()
            If mVista Is Nothing Then Exit Sub
            ' Uma DataTable limpa (Clear) por fora leva a linha nova com ela.
            If mPendente IsNot Nothing AndAlso Not (mVista.Count > 0 AndAlso mVista(mVista.Count - 1) Is mPendente) Then mPendente = Nothing
            mReligando = True
            If QuerLinhaNova() AndAlso mPendente Is Nothing Then
                mPendente = mVista.AddNew()
                mPendenteEditada = False
            ElseIf Not QuerLinhaNova() AndAlso mPendente IsNot Nothing Then
                mPendente.CancelEdit()
                mPendente = Nothing
            End If
            Dim pos As Point = Rede.CurrentCellAddress
            Rede.DataSource = Nothing
            Rede.DataSource = mVista
            For Each r As DataGridViewRow In Rede.Rows
                r.Height = Table.DefaultRecordRowHeight
                If r.DataBoundItem IsNot Nothing AndAlso r.DataBoundItem Is mPendente Then r.HeaderCell.Value = "*"
            Next
            If pos.X >= 0 AndAlso pos.Y >= 0 AndAlso Rede.Rows.Count > 0 AndAlso pos.X < Rede.Columns.Count AndAlso Rede.Columns(pos.X).Visible Then
                Try
                    Rede.CurrentCell = Rede.Rows(Math.Min(pos.Y, Rede.Rows.Count - 1)).Cells(pos.X)
                Catch ex As InvalidOperationException
                End Try
            End If
            mReligando = False
        End Sub

        ''' <summary>A linha nova editada passa a registo da tabela.</summary>
        Private Sub GravarPendente()
            If mPendente Is Nothing OrElse Not mPendenteEditada Then Exit Sub
            Dim drv As DataRowView = mPendente
            mPendente = Nothing
            mPendenteEditada = False
            drv.EndEdit()
        End Sub

        Private Sub GravarEReligar()
            If mPendente Is Nothing OrElse Not mPendenteEditada Then Exit Sub
            GravarPendente()
            Religar()
        End Sub

        ''' <summary>Um valor mudou no registo: se é a linha nova, fica para gravar.</summary>
        Friend Sub RegistoMudou(ByVal drv As DataRowView)
            If drv IsNot Nothing AndAlso drv Is mPendente Then mPendenteEditada = True
            Rede.Invalidate()
        End Sub

        Private Sub Rede_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles Rede.CellValueChanged
            If e.RowIndex >= 0 Then RegistoMudou(RegistoDaLinha(e.RowIndex))
        End Sub

        Private Sub Rede_ColumnHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles Rede.ColumnHeaderMouseClick
            If Not TableOptions.AllowSortColumns OrElse mVista Is Nothing OrElse e.ColumnIndex < 0 Then Exit Sub
            Dim col As DataGridViewColumn = Rede.Columns(e.ColumnIndex)
            Dim bDesc As Boolean = col.HeaderCell.SortGlyphDirection = SortOrder.Ascending
            MudarVista(Sub() mVista.Sort = "[" & col.DataPropertyName.Replace("]", "\]") & "]" & If(bDesc, " DESC", ""))
            col.HeaderCell.SortGlyphDirection = If(bDesc, SortOrder.Descending, SortOrder.Ascending)
        End Sub

        Private Sub Rede_Leave(sender As Object, e As EventArgs) Handles Rede.Leave
            ' Sair da grelha grava o registo em edição (e a linha nova editada), para que Records o inclua.
            If mVista Is Nothing Then Exit Sub
            Try
                If Rede.IsCurrentCellInEditMode Then Rede.EndEdit()
                Dim drv As DataRowView = If(Rede.CurrentCell Is Nothing, Nothing, RegistoDaLinha(Rede.CurrentCell.RowIndex))
                If drv IsNot Nothing AndAlso drv Is mPendente Then
                    GravarEReligar()
                ElseIf drv IsNot Nothing Then
                    drv.EndEdit()
                End If
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation)
            End Try
        End Sub

#End Region

#Region "Formatos condicionais e totais"

        Private Sub Rede_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles Rede.CellFormatting
            If e.RowIndex < 0 OrElse TableDescriptor.ConditionalFormats.Count = 0 Then Exit Sub
            Dim drv As DataRowView = RegistoDaLinha(e.RowIndex)
            If drv Is Nothing Then Exit Sub
            For Each f As GridConditionalFormatDescriptor In TableDescriptor.ConditionalFormats
                If Cumpre(f, drv.Row) Then
                    ' Only the Interior back colour and the TextColor of a matching format are
                    ' applied here. Syncfusion applies the format's whole style, so its font,
                    ' alignment and other settings take effect too.
                    For Each st As GridStyleInfo In {f.Appearance.AnyCell, f.Appearance.AnyRecordFieldCell}
                        If st.Interior IsNot Nothing Then e.CellStyle.BackColor = st.Interior.BackColor
                        If Not st.TextColor.IsEmpty Then e.CellStyle.ForeColor = st.TextColor
                    Next
                End If
            Next
        End Sub

        ''' <summary>O registo cumpre a expressão do formato (avaliada pela DataTable).</summary>
        Private Function Cumpre(ByVal f As GridConditionalFormatDescriptor, ByVal dr As DataRow) As Boolean
            Dim linhas As HashSet(Of DataRow) = Nothing
            If Not mCacheFormatos.TryGetValue(f, linhas) Then
                linhas = New HashSet(Of DataRow)
                Try
                    linhas.UnionWith(mVista.Table.Select(f.Expression))
                Catch ex As Exception
                    ' Uma expressão que a DataTable não avalia não marca nenhum registo.
                End Try
                mCacheFormatos(f) = linhas
            End If
            Return linhas.Contains(dr)
        End Function

        ''' <summary>Recalcula as linhas de totais sobre os registos filtrados.</summary>
        Friend Sub AtualizarTotais()
            If TableDescriptor Is Nothing Then Exit Sub
            FaixaTotais.Rows.Clear()
            ' Summary rows sit in a separate strip docked under the records and are computed over
            ' all filtered records. In Syncfusion they are rows of the table itself and also
            ' appear for each group.
            FaixaTotais.Visible = TableDescriptor.SummaryRows.Count > 0 AndAlso mVista IsNot Nothing
            If Not FaixaTotais.Visible OrElse FaixaTotais.Columns.Count = 0 Then Exit Sub
            Dim registos As List(Of DataRowView) = RegistosFiltrados()
            For Each sr As GridSummaryRowDescriptor In TableDescriptor.SummaryRows
                Dim linha As DataGridViewRow = FaixaTotais.Rows(FaixaTotais.Rows.Add())
                linha.Height = Rede.RowTemplate.Height
                If sr.Appearance.AnySummaryCell.Interior IsNot Nothing Then linha.DefaultCellStyle.BackColor = sr.Appearance.AnySummaryCell.Interior.BackColor
                For Each sc As GridSummaryColumnDescriptor In sr.SummaryColumns
                    If Rede.Columns.Contains(sc.DataMember) Then
                        Dim cel As DataGridViewCell = linha.Cells(Rede.Columns(sc.DataMember).Index)
                        cel.Value = sc.Texto(registos)
                        cel.Style.Alignment = sc.Appearance.AnySummaryCell.Alinhamento()
                    End If
                Next
                For Each col As DataGridViewColumn In ColunasVisiveis()
                    If linha.Cells(col.Index).Value Is Nothing Then
                        linha.Cells(col.Index).Value = sr.Title
                        Exit For
                    End If
                Next
            Next
        End Sub

#End Region

#Region "Faixas de filtro e totais"

        ''' <summary>As faixas têm uma coluna por coluna da grelha, com a mesma largura e visibilidade.</summary>
        Private Sub RefazerFaixas()
            For Each f As DataGridView In {FaixaFiltro, FaixaTotais}
                If f.Columns.Count <> Rede.Columns.Count Then
                    f.Rows.Clear()
                    f.Columns.Clear()
                    For Each c As DataGridViewColumn In Rede.Columns
                        f.Columns.Add(New DataGridViewTextBoxColumn With {.Name = c.Name, .SortMode = DataGridViewColumnSortMode.NotSortable})
                    Next
                End If
                For Each c As DataGridViewColumn In Rede.Columns
                    f.Columns(c.Index).Width = c.Width
                    f.Columns(c.Index).Visible = c.Visible
                    f.Columns(c.Index).DisplayIndex = c.DisplayIndex
                Next
                f.RowHeadersVisible = Rede.RowHeadersVisible
                f.RowHeadersWidth = Rede.RowHeadersWidth
                f.Height = Rede.RowTemplate.Height + 3
            Next
            If FaixaFiltro.Rows.Count = 0 AndAlso FaixaFiltro.Columns.Count > 0 Then FaixaFiltro.Rows.Add()
            LerFiltrosParaFaixa()
            AtualizarTotais()
        End Sub

        ''' <summary>Mostra na linha de filtro o texto de cada filtro; colunas sem AllowFilter não aceitam texto.</summary>
        Private Sub LerFiltrosParaFaixa()
            If FaixaFiltro.Rows.Count = 0 Then Exit Sub
            Dim sTodos As String = Global.Syncfusion.Windows.Forms.LocalizationProvider.Texto("All", "", Me)
            For Each c As DataGridViewColumn In FaixaFiltro.Columns
                Dim f As RecordFilterDescriptor = mFiltros.Procura(c.Name)
                Dim cel As DataGridViewCell = FaixaFiltro.Rows(0).Cells(c.Index)
                If Not (FaixaFiltro.IsCurrentCellInEditMode AndAlso FaixaFiltro.CurrentCell Is cel) Then
                    cel.Value = If(f Is Nothing, Nothing, f.Text)
                End If
                Dim d As GridColumnDescriptor = TableDescriptor.Columns.Procura(c.Name)
                cel.ReadOnly = d Is Nothing OrElse Not d.AllowFilter
                cel.Style.NullValue = sTodos
                cel.Style.ForeColor = If(f Is Nothing, SystemColors.GrayText, SystemColors.WindowText)
            Next
        End Sub

        Private Sub FaixaFiltro_EditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs) Handles FaixaFiltro.EditingControlShowing
            If mControlosLigados.Add(e.Control) Then AddHandler e.Control.TextChanged, AddressOf TextoFiltroMudou
        End Sub

        Private Sub TextoFiltroMudou(sender As Object, e As EventArgs)
            If FaixaFiltro.CurrentCell Is Nothing Then Exit Sub
            mFiltros.Definir(FaixaFiltro.Columns(FaixaFiltro.CurrentCell.ColumnIndex).Name, DirectCast(sender, Control).Text)
        End Sub

        Private Sub FaixaFiltro_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles FaixaFiltro.CellValueChanged
            If e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Exit Sub
            mFiltros.Definir(FaixaFiltro.Columns(e.ColumnIndex).Name, CStr(If(FaixaFiltro.Rows(e.RowIndex).Cells(e.ColumnIndex).Value, "")))
        End Sub

        Private Sub Rede_ColumnWidthChanged(sender As Object, e As DataGridViewColumnEventArgs) Handles Rede.ColumnWidthChanged
            For Each f As DataGridView In {FaixaFiltro, FaixaTotais}
                If e.Column.Index < f.Columns.Count Then f.Columns(e.Column.Index).Width = e.Column.Width
            Next
        End Sub

        Private Sub Rede_Scroll(sender As Object, e As ScrollEventArgs) Handles Rede.Scroll
            If e.ScrollOrientation <> ScrollOrientation.HorizontalScroll Then Exit Sub
            For Each f As DataGridView In {FaixaFiltro, FaixaTotais}
                If f.Columns.Count > 0 Then f.HorizontalScrollingOffset = Rede.HorizontalScrollingOffset
            Next
        End Sub

#End Region

#Region "Mestre/detalhe"

        ''' <summary>Devolve o descritor da tabela principal ou da tabela de detalhe com esse nome.</summary>
        Public Function GetTableDescriptor(ByVal name As String) As GridTableDescriptor
            If String.Equals(name, TableDescriptor.Name, StringComparison.OrdinalIgnoreCase) Then Return TableDescriptor
            AtualizarDetalhe()
            If mDetalhe IsNot Nothing AndAlso String.Equals(mDetalhe.TableDescriptor.Name, name, StringComparison.OrdinalIgnoreCase) Then
                Return mDetalhe.TableDescriptor
            End If
            Throw New ArgumentException("Não há relação com a tabela '" & name & "'.", NameOf(name))
        End Function

        Private Function RelacaoDetalhe() As GridRelationDescriptor
            For Each r As GridRelationDescriptor In TableDescriptor.Relations
                If Engine.SourceListSet.Contem(r.ChildTableName) Then Return r
            Next
            Return Nothing
        End Function

        ''' <summary>Cria a grelha de detalhe (quando há relação e a sua tabela) e mostra os registos do registo atual.</summary>
        Friend Sub AtualizarDetalhe()
            Dim r As GridRelationDescriptor = RelacaoDetalhe()
            If r Is Nothing Then
                RemoverDetalhe()
                Exit Sub
            End If
            If mDetalhe Is Nothing Then
                ' A relation shows its child records in one extra grid docked at the bottom, for
                ' the current record only. Syncfusion instead nests each record's child table
                ' under that record, where it is expanded and collapsed in place.
                mDivisor = New Splitter With {.Dock = DockStyle.Bottom}
                mDetalhe = New GridGroupingControl With {.Dock = DockStyle.Bottom, .Height = Math.Max(Height * 2 \ 5, 80)}
                mDetalhe.FiltroBase = "1 = 0"
                mDetalhe.DataSource = Engine.SourceListSet.Item(r.ChildTableName)
                mDetalhe.TableDescriptor.Name = r.ChildTableName
                Controls.Add(mDivisor)
                Controls.Add(mDetalhe)
            End If
            Dim registo As Record = RegistoAtual()
            Dim partes As New List(Of String)
            For Each k As KeyValuePair(Of String, String) In r.RelationKeys
                If registo Is Nothing Then Exit For
                partes.Add(Condicao(k.Value, registo.GetValue(k.Key)))
            Next
            mDetalhe.FiltroBase = If(partes.Count = 0, "1 = 0", String.Join(" AND ", partes))
            mDetalhe.AplicarFiltros()
            mDetalhe.AtualizarTotais()
        End Sub

        Private Shared Function Condicao(ByVal sColuna As String, ByVal valor As Object) As String
            Dim sCol As String = "[" & sColuna.Replace("]", "\]") & "]"
            If valor Is Nothing OrElse IsDBNull(valor) Then Return sCol & " IS NULL"
            If TypeOf valor Is String Then Return sCol & " = '" & CStr(valor).Replace("'", "''") & "'"
            If TypeOf valor Is Date Then Return sCol & " = #" & CDate(valor).ToString("MM/dd/yyyy HH:mm:ss", Globalization.CultureInfo.InvariantCulture) & "#"
            If TypeOf valor Is Boolean Then Return sCol & " = " & If(CBool(valor), "true", "false")
            Return sCol & " = " & Convert.ToString(valor, Globalization.CultureInfo.InvariantCulture)
        End Function

        Private Sub RemoverDetalhe()
            If mDetalhe Is Nothing Then Exit Sub
            Controls.Remove(mDetalhe)
            Controls.Remove(mDivisor)
            mDetalhe.Dispose()
            mDivisor.Dispose()
            mDetalhe = Nothing
            mDivisor = Nothing
        End Sub

#End Region

#Region "Célula atual e eventos"

        Friend Sub ContarAcao()
            mAcoesNoEvento += 1
        End Sub

        ''' <summary>Uma tecla na célula atual (com ou sem edição): a forma decide primeiro.
        ''' Se o evento mexer na célula atual (MoveTo, BeginEdit, texto) ou marcar Handled, a grelha não a trata.</summary>
        Friend Function TeclaPremida(ByVal keyData As Keys) As Boolean
            If Rede.CurrentCell Is Nothing Then Return False
            mAcoesNoEvento = 0
            Dim e As New GridTableControlKeyEventArgs(TableControl, New KeyEventArgs(keyData))
            RaiseEvent TableControlCurrentCellKeyDown(Me, e)
            Return e.Inner.Handled OrElse e.Inner.SuppressKeyPress OrElse mAcoesNoEvento > 0
        End Function

        Private Sub TeclaLevantada(sender As Object, e As KeyEventArgs)
            If Rede.CurrentCell Is Nothing Then Exit Sub
            RaiseEvent TableControlCurrentCellKeyUp(Me, New GridTableControlKeyEventArgs(TableControl, e))
        End Sub

        Private Sub Rede_KeyUp(sender As Object, e As KeyEventArgs) Handles Rede.KeyUp
            TeclaLevantada(sender, e)
        End Sub

        Private Sub Rede_EditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs) Handles Rede.EditingControlShowing
            If mControlosLigados.Add(e.Control) Then
                AddHandler e.Control.KeyUp, AddressOf TeclaLevantada
                AddHandler e.Control.DoubleClick, AddressOf ControloDuploClique
            End If
            ' Um número é editado sem o formato de apresentação (ex.: "1234,5" em vez de "1 234,50").
            Dim v As Object = Rede.CurrentCell.Value
            If TypeOf e.Control Is TextBox AndAlso v IsNot Nothing AndAlso Not IsDBNull(v) AndAlso
                (TypeOf v Is Decimal OrElse TypeOf v Is Double OrElse TypeOf v Is Single) Then
                e.Control.Text = Convert.ToString(v, Globalization.CultureInfo.CurrentCulture)
            End If
            mTextoInicial = e.Control.Text
            mTextoMudado = False
        End Sub

        Friend Sub TextoAlterado()
            mTextoMudado = True
        End Sub

        ''' <summary>O DataGridView vai converter e guardar o valor editado da célula atual: antes, a forma
        ''' valida-o (TableControlCurrentCellValidating) com o texto ainda no editor ou, numa caixa de
        ''' verificação, com o novo valor já no registo. Fica o texto que o evento deixar no editor (a caixa:
        ''' o valor que deixar no registo). Cancelar deixa o texto em edição; a caixa volta ao valor que tinha.</summary>
        Friend Function ValidarEdicao(ByVal cel As DataGridViewCell, ByVal valor As Object) As Object
            ' Uma caixa de mensagem do evento deixa correr a grelha (ex.: Religar), que fecha a mesma edição.
            If mValidando Then Return valor
            Dim caixa As DataGridViewCheckBoxCell = TryCast(cel, DataGridViewCheckBoxCell)
            Dim drv As DataRowView = RegistoDaLinha(cel.RowIndex)
            Dim sCampo As String = cel.OwningColumn.DataPropertyName
            Dim antes As Object = Nothing
            If caixa IsNot Nothing Then
                If drv Is Nothing OrElse Not caixa.EditingCellValueChanged Then Return valor
                antes = drv(sCampo)
                drv(sCampo) = valor
            ElseIf Not (Rede.IsCurrentCellDirty OrElse mTextoMudado OrElse (Rede.EditingControl IsNot Nothing AndAlso Rede.EditingControl.Text <> mTextoInicial)) Then
                Return valor
            End If
            Dim a As New GridTableControlCancelEventArgs(TableControl, New CancelEventArgs())
            mValidando = True
            Try
                RaiseEvent TableControlCurrentCellValidating(Me, a)
            Finally
                mValidando = False
            End Try
            If caixa IsNot Nothing Then
                If a.Inner.Cancel Then drv(sCampo) = antes
                caixa.EditingCellFormattedValue = Equals(drv(sCampo), True)
                Return caixa.EditingCellFormattedValue
            End If
            If a.Inner.Cancel Then Throw New OperationCanceledException()
            mTextoMudado = False
            If Rede.EditingControl Is Nothing Then Return valor
            mTextoInicial = Rede.EditingControl.Text
            Return mTextoInicial
        End Function

        Private Sub Rede_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles Rede.CellContentClick
            ' Um clique (ou Espaço) numa caixa de verificação muda logo o registo.
            If TypeOf Rede.CurrentCell Is DataGridViewCheckBoxCell AndAlso Rede.IsCurrentCellInEditMode Then Rede.EndEdit()
        End Sub

        Private Sub Rede_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles Rede.CellDoubleClick
            If e.RowIndex >= 0 AndAlso e.ColumnIndex >= 0 Then ControloDuploClique(Rede, EventArgs.Empty)
        End Sub

        Private Sub ControloDuploClique(sender As Object, e As EventArgs)
            RaiseEvent TableControlCurrentCellControlDoubleClick(Me, New GridTableControlControlEventArgs(TableControl, New ControlEventArgs(DirectCast(sender, Control))))
        End Sub

        ''' <summary>Tecla Delete fora de edição: apaga o registo atual, se RecordDeleting não cancelar.
        ''' (O DataGridView do Mono apaga sem avisar UserDeletingRow, por isso a grelha apaga ela própria.)</summary>
        Friend Function ApagarRegistoAtual() As Boolean
            If Not TableDescriptor.AllowRemove OrElse mBrowseOnly OrElse Rede.CurrentCell Is Nothing Then Return False
            Dim drv As DataRowView = RegistoDaLinha(Rede.CurrentCell.RowIndex)
            If drv Is Nothing OrElse drv Is mPendente Then Return True
            Dim a As New RecordEventArgs(New Record(drv, Me))
            RaiseEvent RecordDeleting(Me, a)
            If Not a.Cancel Then MudarVista(Sub() drv.Delete())
            Return True
        End Function

        Private Sub Rede_CurrentCellChanged(sender As Object, e As EventArgs) Handles Rede.CurrentCellChanged
            ' Deixar a linha nova editada grava-a (depois de o DataGridView acabar de mudar de célula).
            If mPendenteEditada AndAlso Rede.CurrentCell IsNot Nothing AndAlso RegistoDaLinha(Rede.CurrentCell.RowIndex) IsNot mPendente Then
                If IsHandleCreated Then BeginInvoke(New Action(AddressOf GravarEReligar)) Else GravarEReligar()
            End If
            If mDetalhe IsNot Nothing Then AtualizarDetalhe()
        End Sub

        Private Sub Rede_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles Rede.DataError
            ' Uma validação cancelada ou um valor que não cabe na coluna (ou fora da lista) não fecha a edição nem mostra a caixa do DataGridView.
            e.ThrowException = False
        End Sub

#End Region

    End Class

    ''' <summary>As células da grelha: o valor editado passa pela validação da forma (ValidarEdicao) antes de
    ''' o DataGridView o converter.</summary>
    Friend Class TextoDaGrelha
        Inherits DataGridViewTextBoxCell

        Public Overrides Function ParseFormattedValue(formattedValue As Object, cellStyle As DataGridViewCellStyle, formattedValueTypeConverter As TypeConverter, valueTypeConverter As TypeConverter) As Object
            Return MyBase.ParseFormattedValue(RedeInterna.Validar(Me, formattedValue), cellStyle, formattedValueTypeConverter, valueTypeConverter)
        End Function
    End Class

    Friend Class CaixaDaGrelha
        Inherits DataGridViewCheckBoxCell

        Public Overrides Function ParseFormattedValue(formattedValue As Object, cellStyle As DataGridViewCellStyle, formattedValueTypeConverter As TypeConverter, valueTypeConverter As TypeConverter) As Object
            Return MyBase.ParseFormattedValue(RedeInterna.Validar(Me, formattedValue), cellStyle, formattedValueTypeConverter, valueTypeConverter)
        End Function
    End Class

    Friend Class ListaDaGrelha
        Inherits DataGridViewComboBoxCell

        Public Overrides Sub InitializeEditingControl(rowIndex As Integer, initialFormattedValue As Object, dataGridViewCellStyle As DataGridViewCellStyle)
            MyBase.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle)
            ' O editor do Mono abre no primeiro item da lista: abre no valor da célula.
            Dim cb As ComboBox = CType(DataGridView.EditingControl, ComboBox)
            cb.SelectedIndex = cb.FindStringExact(CStr(initialFormattedValue & ""))
        End Sub

        Public Overrides Function ParseFormattedValue(formattedValue As Object, cellStyle As DataGridViewCellStyle, formattedValueTypeConverter As TypeConverter, valueTypeConverter As TypeConverter) As Object
            Return MyBase.ParseFormattedValue(RedeInterna.Validar(Me, formattedValue), cellStyle, formattedValueTypeConverter, valueTypeConverter)
        End Function
    End Class

    ''' <summary>O DataGridView da grelha: cada tecla premida na célula atual (no editor ou na própria
    ''' grelha) passa primeiro pelo evento TableControlCurrentCellKeyDown.</summary>
    Friend Class RedeInterna
        Inherits DataGridView

        Private Const WM_KEYDOWN As Integer = &H100
        Private Const WM_KEYUP As Integer = &H101
        Private Const WM_SYSKEYDOWN As Integer = &H104
        Friend Dono As GridGroupingControl
        ''' <summary>A tecla já passada ao evento (e a resposta), até ser largada: a mesma tecla pode
        ''' chegar por mais de um caminho.</summary>
        Private mTecla As Keys = Keys.None
        Private mTratada As Boolean

        Friend Shared Function Validar(ByVal cel As DataGridViewCell, ByVal valor As Object) As Object
            Dim r As RedeInterna = TryCast(cel.DataGridView, RedeInterna)
            Return If(r Is Nothing OrElse Not cel.IsInEditMode, valor, r.Dono.ValidarEdicao(cel, valor))
        End Function

        Private Function Tecla(ByVal keyData As Keys) As Boolean
            If keyData <> mTecla Then
                mTecla = keyData
                mTratada = Dono IsNot Nothing AndAlso Dono.TeclaPremida(keyData)
            End If
            Return mTratada
        End Function

        ''' <summary>Teclas do editor da célula.</summary>
        Protected Overrides Function ProcessKeyPreview(ByRef m As Message) As Boolean
            If m.Msg = WM_KEYDOWN OrElse m.Msg = WM_SYSKEYDOWN Then
                If Tecla(CType(m.WParam.ToInt32(), Keys) Or ModifierKeys) Then Return True
            ElseIf m.Msg = WM_KEYUP Then
                mTecla = Keys.None
            End If
            Return MyBase.ProcessKeyPreview(m)
        End Function

        Protected Overrides Function ProcessDialogKey(keyData As Keys) As Boolean
            If Tecla(keyData) Then Return True
            Return MyBase.ProcessDialogKey(keyData)
        End Function

        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            If Tecla(e.KeyData) OrElse (e.KeyData = Keys.Delete AndAlso Not IsCurrentCellInEditMode AndAlso Dono.ApagarRegistoAtual()) Then
                e.Handled = True
                Exit Sub
            End If
            MyBase.OnKeyDown(e)
        End Sub

        Protected Overrides Sub OnKeyUp(e As KeyEventArgs)
            mTecla = Keys.None
            MyBase.OnKeyUp(e)
        End Sub
    End Class

End Namespace
