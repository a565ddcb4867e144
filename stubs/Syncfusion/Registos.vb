' Stand-in for Syncfusion's grouping engine records and table, and the grid's table control,
' current cell, table model and event arguments, written from the suite's callers. Records are
' the DataRowViews the GridGroupingControl's DataGridView shows.

Imports Syncfusion.Windows.Forms.Grid
Imports Syncfusion.Windows.Forms.Grid.Grouping

Namespace Syncfusion.Grouping

    ''' <summary>Um registo da grelha (uma linha da DataTable).</summary>
    Public Class Record
        Friend ReadOnly Linha As DataRowView
        Private ReadOnly mDono As GridGroupingControl

        Friend Sub New(ByVal drv As DataRowView, ByVal dono As GridGroupingControl)
            Linha = drv
            mDono = dono
        End Sub

        ''' <summary>O valor do campo (DBNull quando vazio).</summary>
        Public Function GetValue(ByVal name As String) As Object
            Return Linha(name)
        End Function

        Public Sub SetValue(ByVal name As String, ByVal value As Object)
            Linha(name) = If(value, DBNull.Value)
            If mDono IsNot Nothing Then mDono.RegistoMudou(Linha)
        End Sub
    End Class

    Public Class RecordEventArgs
        Inherits CancelEventArgs

        Public Sub New(ByVal registo As Record)
            Record = registo
        End Sub

        Public ReadOnly Property Record As Record
    End Class

    ''' <summary>Registos da grelha, lidos no momento do pedido.</summary>
    Public Class RecordsCollection
        Implements IEnumerable(Of Record)

        Private ReadOnly mLinhas As List(Of DataRowView)
        Private ReadOnly mDono As GridGroupingControl

        Friend Sub New(ByVal linhas As List(Of DataRowView), ByVal dono As GridGroupingControl)
            mLinhas = linhas
            mDono = dono
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return mLinhas.Count
            End Get
        End Property

        ''' <summary>
        ''' Each read wraps the row in a new Record. Two reads of the same index therefore give
        ''' different objects, and a comparison with Is between them is False. Syncfusion's engine
        ''' keeps one Record object per row.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal index As Integer) As Record
            Get
                Return New Record(mLinhas(index), mDono)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator(Of Record) Implements IEnumerable(Of Record).GetEnumerator
            ' Enumeration also creates a fresh Record for each row on every pass, so records from
            ' two passes, or from Item, are never the same instance. Syncfusion hands back the
            ' engine's own Record objects.
            Return mLinhas.Select(Function(d) New Record(d, mDono)).GetEnumerator()
        End Function

        Private Function GetEnumeratorGeral() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public Class Table
        Friend ReadOnly Dono As GridGroupingControl
        Private mVersaoCache As Integer = -1
        Private mTodos As List(Of DataRowView)
        Private mFiltrados As List(Of DataRowView)

        Friend Sub New(ByVal grelha As GridGroupingControl)
            Dono = grelha
        End Sub

        Private Sub Ler()
            If mVersaoCache = Dono.Versao Then Exit Sub
            mTodos = Dono.TodosRegistos()
            mFiltrados = Dono.RegistosFiltrados()
            mVersaoCache = Dono.Versao
        End Sub

        ''' <summary>Todos os registos, passem ou não os filtros.</summary>
        Public ReadOnly Property Records As RecordsCollection
            Get
                Ler()
                Return New RecordsCollection(mTodos, Dono)
            End Get
        End Property

        ''' <summary>Os registos que passam os filtros, pela ordem mostrada.</summary>
        Public ReadOnly Property FilteredRecords As RecordsCollection
            Get
                Ler()
                Return New RecordsCollection(mFiltrados, Dono)
            End Get
        End Property

        ''' <summary>O registo da célula atual (também a linha nova em edição); Nothing sem célula atual.</summary>
        Public ReadOnly Property CurrentRecord As Record
            Get
                Return Dono.RegistoAtual()
            End Get
        End Property
    End Class

End Namespace

Namespace Syncfusion.Windows.Forms.Grid

    ''' <summary>Células da grelha por (linha, coluna): linha 0 é o cabeçalho, coluna 1 a primeira coluna visível.</summary>
    Public Class GridModel
        Friend ReadOnly Dono As GridGroupingControl

        Friend Sub New(ByVal grelha As GridGroupingControl)
            Dono = grelha
        End Sub

        Public ReadOnly Property Options As New GridModelOptions

        ''' <summary>
        ''' Indices follow the stub's numbering, with row 0 as the header and column 1 as the first
        ''' visible column. Syncfusion's table model also counts caption, filter bar and indent
        ''' cells in these indices.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal rowIndex As Integer, ByVal colIndex As Integer) As GridStyleInfo
            Get
                Return Dono.TableControl.GetTableViewStyleInfo(rowIndex, colIndex)
            End Get
        End Property
    End Class

    ''' <summary>A célula atual: RowIndex 1 é o primeiro registo, ColIndex 1 a primeira coluna visível.</summary>
    Public Class GridCurrentCell
        Private ReadOnly mDono As GridGroupingControl

        Friend Sub New(ByVal grelha As GridGroupingControl)
            mDono = grelha
            Renderer = New GridCellRendererBase(grelha)
        End Sub

        Public ReadOnly Property Renderer As GridCellRendererBase

        ''' <summary>
        ''' Row 1 is always the first record here, and 0 means there is no current cell. In
        ''' Syncfusion's table control the row numbering also counts the caption, column header and
        ''' filter bar rows, so the first record sits at a higher index there.
        ''' </summary>
        Public ReadOnly Property RowIndex As Integer
            Get
                If mDono.Rede.CurrentCell Is Nothing Then Return 0
                Return mDono.Rede.CurrentCell.RowIndex + 1
            End Get
        End Property

        Public ReadOnly Property ColIndex As Integer
            Get
                If mDono.Rede.CurrentCell Is Nothing Then Return 0
                Return mDono.ColunasVisiveis().IndexOf(mDono.Rede.Columns(mDono.Rede.CurrentCell.ColumnIndex)) + 1
            End Get
        End Property

        ''' <summary>Passa para a célula (a linha fica entre o primeiro e o último registo).
        ''' Devolve False se a validação da célula atual o impedir.</summary>
        Public Function MoveTo(ByVal rowIndex As Integer, ByVal colIndex As Integer) As Boolean
            mDono.ContarAcao()
            Dim cols As List(Of DataGridViewColumn) = mDono.ColunasVisiveis()
            If cols.Count = 0 OrElse mDono.Rede.Rows.Count = 0 Then Return False
            Dim iLinha As Integer = Math.Min(Math.Max(rowIndex - 1, 0), mDono.Rede.Rows.Count - 1)
            Dim iColuna As Integer = cols(Math.Min(Math.Max(colIndex - 1, 0), cols.Count - 1)).Index
            Try
                mDono.Rede.CurrentCell = mDono.Rede.Rows(iLinha).Cells(iColuna)
            Catch ex As InvalidOperationException
                Return False
            End Try
            Return mDono.Rede.CurrentCell IsNot Nothing AndAlso mDono.Rede.CurrentCell.RowIndex = iLinha AndAlso mDono.Rede.CurrentCell.ColumnIndex = iColuna
        End Function

        Public Function BeginEdit() As Boolean
            mDono.ContarAcao()
            If mDono.Rede.CurrentCell Is Nothing Then Return False
            Return mDono.Rede.BeginEdit(True)
        End Function
    End Class

    Public Class GridCellRendererBase
        Private ReadOnly mDono As GridGroupingControl

        Friend Sub New(ByVal grelha As GridGroupingControl)
            mDono = grelha
        End Sub

        ''' <summary>O texto da célula atual (o do editor, em edição). Escrever põe a célula em edição.</summary>
        Public Property ControlText As String
            Get
                Dim r As DataGridView = mDono.Rede
                If r.EditingControl IsNot Nothing Then Return r.EditingControl.Text
                If r.CurrentCell Is Nothing Then Return ""
                Return CStr(If(r.CurrentCell.FormattedValue, ""))
            End Get
            Set(value As String)
                Dim r As DataGridView = mDono.Rede
                If r.CurrentCell Is Nothing Then Exit Property
                mDono.ContarAcao()
                If r.EditingControl Is Nothing Then r.BeginEdit(False)
                If r.EditingControl IsNot Nothing Then
                    r.EditingControl.Text = value
                    r.NotifyCurrentCellDirty(True)
                    mDono.TextoAlterado()
                Else
                    r.CurrentCell.Value = value
                End If
            End Set
        End Property
    End Class

End Namespace

Namespace Syncfusion.Windows.Forms.Grid.Grouping

    Public Class GridTableModel
        Inherits GridModel

        Friend Sub New(ByVal grelha As GridGroupingControl)
            MyBase.New(grelha)
        End Sub
    End Class

    Public Class GridTable
        Inherits Global.Syncfusion.Grouping.Table

        Friend Sub New(ByVal grelha As GridGroupingControl)
            MyBase.New(grelha)
        End Sub

        Public ReadOnly Property TableModel As GridTableModel
            Get
                Return Dono.TableModel
            End Get
        End Property

        Private mAltura As Integer = 22
        Public Property DefaultRecordRowHeight As Integer
            Get
                Return mAltura
            End Get
            Set(value As Integer)
                mAltura = value
                Dono.AplicarAspeto()
            End Set
        End Property

        Private mAlturaCabecalho As Integer = 22
        Public Property DefaultColumnHeaderRowHeight As Integer
            Get
                Return mAlturaCabecalho
            End Get
            Set(value As Integer)
                mAlturaCabecalho = value
                Dono.AplicarAspeto()
            End Set
        End Property
    End Class

    Public Class GridTableControl
        Private ReadOnly mDono As GridGroupingControl

        Friend Sub New(ByVal grelha As GridGroupingControl)
            mDono = grelha
            CurrentCell = New GridCurrentCell(grelha)
        End Sub

        Public ReadOnly Property CurrentCell As GridCurrentCell

        Public ReadOnly Property Table As GridTable
            Get
                Return mDono.Table
            End Get
        End Property

        Public ReadOnly Property TableDescriptor As GridTableDescriptor
            Get
                Return mDono.TableDescriptor
            End Get
        End Property

        ''' <summary>Estilo e valor da célula (linha, coluna); a coluna é Nothing fora das células de registo.</summary>
        Public Function GetTableViewStyleInfo(ByVal rowIndex As Integer, ByVal colIndex As Integer) As GridTableCellStyleInfo
            Dim st As New GridTableCellStyleInfo
            Dim cols As List(Of DataGridViewColumn) = mDono.ColunasVisiveis()
            If colIndex < 1 OrElse colIndex > cols.Count Then Return st
            Dim col As DataGridViewColumn = cols(colIndex - 1)
            If rowIndex = 0 Then
                st.CellValue = col.HeaderText
                Return st
            End If
            If rowIndex < 1 OrElse rowIndex > mDono.Rede.Rows.Count Then Return st
            Dim d As GridColumnDescriptor = mDono.TableDescriptor.Columns.Procura(col.Name)
            st.TableCellIdentity.Column = d
            st.CellValue = mDono.Rede.Rows(rowIndex - 1).Cells(col.Index).Value
            If d IsNot Nothing Then
                st.ReadOnly = d.ReadOnly
                st.Format = d.Appearance.AnyRecordFieldCell.Format
            End If
            Return st
        End Function

        Public Function GetViewStyleInfo(ByVal rowIndex As Integer, ByVal colIndex As Integer) As GridStyleInfo
            Return GetTableViewStyleInfo(rowIndex, colIndex)
        End Function
    End Class

    ''' <summary>As tabelas que a grelha conhece pelo nome (a principal e as de detalhe).</summary>
    Public Class GridEngine
        Friend Sub New(ByVal grelha As GridGroupingControl)
            SourceListSet = New SourceListSetCollection(grelha)
        End Sub

        Public ReadOnly Property SourceListSet As SourceListSetCollection
    End Class

    Public Class SourceListSetCollection
        Private ReadOnly mDono As GridGroupingControl
        Private ReadOnly mListas As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        Friend Sub New(ByVal grelha As GridGroupingControl)
            mDono = grelha
        End Sub

        Public Sub Add(ByVal name As String, ByVal list As Object)
            mListas(name) = list
            mDono.AtualizarDetalhe()
        End Sub

        Friend Function Contem(ByVal sNome As String) As Boolean
            Return mListas.ContainsKey(sNome)
        End Function

        Friend ReadOnly Property Item(ByVal sNome As String) As Object
            Get
                Return mListas(sNome)
            End Get
        End Property

        Friend Sub Clear()
            mListas.Clear()
        End Sub
    End Class

    Public Class GridTableControlEventArgs
        Inherits EventArgs

        Public Sub New(ByVal tableControl As GridTableControl)
            Me.TableControl = tableControl
        End Sub

        Public ReadOnly Property TableControl As GridTableControl
    End Class

    Public Class GridTableControlKeyEventArgs
        Inherits GridTableControlEventArgs

        Public Sub New(ByVal tableControl As GridTableControl, ByVal inner As KeyEventArgs)
            MyBase.New(tableControl)
            Me.Inner = inner
        End Sub

        Public ReadOnly Property Inner As KeyEventArgs
    End Class

    Public Class GridTableControlCancelEventArgs
        Inherits GridTableControlEventArgs

        Public Sub New(ByVal tableControl As GridTableControl, ByVal inner As CancelEventArgs)
            MyBase.New(tableControl)
            Me.Inner = inner
        End Sub

        ''' <summary>Inner.Cancel = True mantém a célula atual em edição.</summary>
        Public ReadOnly Property Inner As CancelEventArgs
    End Class

    Public Class GridTableControlControlEventArgs
        Inherits GridTableControlEventArgs

        Public Sub New(ByVal tableControl As GridTableControl, ByVal inner As ControlEventArgs)
            MyBase.New(tableControl)
            Me.Inner = inner
        End Sub

        Public ReadOnly Property Inner As ControlEventArgs
    End Class

End Namespace
