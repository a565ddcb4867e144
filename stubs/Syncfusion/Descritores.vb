' Stand-in for Syncfusion's grid grouping descriptors (table, columns, visible columns, record
' filters, conditional formats, summaries, relations) and cell styles, written from the suite's
' callers. The descriptors hold the settings; the GridGroupingControl applies them to its
' DataGridView.

Imports System.Collections.ObjectModel
Imports Syncfusion.Windows.Forms.Grid

Namespace Syncfusion.Windows.Forms.Grid

    ''' <summary>Estilo de uma célula (ou de todas as células de uma coluna ou formato).</summary>
    Public Class GridStyleInfo
        ''' <summary>Chamado quando muda algo que a coluna da grelha tem de refletir.</summary>
        Friend AoMudar As Action

        Private Sub Mudou()
            If AoMudar IsNot Nothing Then AoMudar()
        End Sub

        Public Property CellValue As Object
        Public Property ShowButtons As GridShowButtons
        Public Property DropDownStyle As GridDropDownStyle
        Public Property Interior As Global.Syncfusion.Drawing.BrushInfo
        Public Property TextColor As Color = Color.Empty

        Public Property [ReadOnly] As Boolean

        Private mHorizontal As GridHorizontalAlignment
        Public Property HorizontalAlignment As GridHorizontalAlignment
            Get
                Return mHorizontal
            End Get
            Set(value As GridHorizontalAlignment)
                mHorizontal = value
                Mudou()
            End Set
        End Property

        Private mVertical As GridVerticalAlignment = GridVerticalAlignment.Middle
        Public Property VerticalAlignment As GridVerticalAlignment
            Get
                Return mVertical
            End Get
            Set(value As GridVerticalAlignment)
                mVertical = value
                Mudou()
            End Set
        End Property

        Private mFormat As String = ""
        ''' <summary>Formato .NET dos valores (ex.: "dd-MM-yyyy", "### ### ##0.00").</summary>
        Public Property Format As String
            Get
                Return mFormat
            End Get
            Set(value As String)
                mFormat = value
                Mudou()
            End Set
        End Property

        Private mCellType As String = GridCellTypeName.TextBox
        Public Property CellType As String
            Get
                Return mCellType
            End Get
            Set(value As String)
                mCellType = value
                Mudou()
            End Set
        End Property

        Private mDataSource As Object
        ''' <summary>Lista de escolha de uma célula GridListControl (DataTable).</summary>
        Public Property DataSource As Object
            Get
                Return mDataSource
            End Get
            Set(value As Object)
                mDataSource = value
                Mudou()
            End Set
        End Property

        Private mValueMember As String = ""
        Public Property ValueMember As String
            Get
                Return mValueMember
            End Get
            Set(value As String)
                mValueMember = value
                Mudou()
            End Set
        End Property

        ''' <summary>Alinhamento do DataGridView para os dois alinhamentos.</summary>
        Friend Function Alinhamento() As DataGridViewContentAlignment
            Dim aValores() As DataGridViewContentAlignment = {
                DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.TopCenter, DataGridViewContentAlignment.TopRight,
                DataGridViewContentAlignment.MiddleLeft, DataGridViewContentAlignment.MiddleCenter, DataGridViewContentAlignment.MiddleRight,
                DataGridViewContentAlignment.BottomLeft, DataGridViewContentAlignment.BottomCenter, DataGridViewContentAlignment.BottomRight}
            Return aValores(CInt(mVertical) * 3 + CInt(mHorizontal))
        End Function
    End Class

End Namespace

Namespace Syncfusion.Windows.Forms.Grid.Grouping

    ''' <summary>Estilo de uma célula concreta da grelha, com a coluna a que pertence.</summary>
    Public Class GridTableCellStyleInfo
        Inherits GridStyleInfo

        Public Property TableCellIdentity As New GridTableCellStyleInfoIdentity
    End Class

    Public Class GridTableCellStyleInfoIdentity
        ''' <summary>A coluna da célula; Nothing fora das células de registo.</summary>
        Public Property Column As GridColumnDescriptor
    End Class

    ''' <summary>Os estilos de um descritor: qualquer célula, as de registo e as de totais.</summary>
    Public Class GridAppearance
        Public ReadOnly Property AnyCell As New GridStyleInfo
        Public ReadOnly Property AnyRecordFieldCell As New GridStyleInfo
        Public ReadOnly Property AnySummaryCell As New GridStyleInfo
    End Class

    ''' <summary>Coleção que avisa o dono quando muda.</summary>
    Public Class DescriptorCollection(Of T)
        Inherits Collection(Of T)

        Friend AoMudar As Action

        Public Sub AddRange(ByVal itens() As T)
            For Each o As T In itens
                Add(o)
            Next
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As T)
            MyBase.InsertItem(index, item)
            If AoMudar IsNot Nothing Then AoMudar()
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            MyBase.RemoveItem(index)
            If AoMudar IsNot Nothing Then AoMudar()
        End Sub

        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            If AoMudar IsNot Nothing Then AoMudar()
        End Sub
    End Class

    Public Class GridTableDescriptor
        Friend Dono As GridGroupingControl

        Public Sub New(ByVal grelha As GridGroupingControl)
            Dono = grelha
            Columns = New GridColumnDescriptorCollection(Me)
            VisibleColumns = New GridVisibleColumnDescriptorCollection(Me)
            RecordFilters = New Global.Syncfusion.Grouping.RecordFilterDescriptorCollection
            ConditionalFormats.AoMudar = Sub() Dono.Rede.Invalidate()
            mSummaryRows.AoMudar = Sub() Dono.AtualizarTotais()
            Relations.AoMudar = Sub() Dono.AtualizarDetalhe()
        End Sub

        ''' <summary>O nome da tabela de dados.</summary>
        Public Property Name As String = ""
        Public ReadOnly Property Columns As GridColumnDescriptorCollection
        Public ReadOnly Property VisibleColumns As GridVisibleColumnDescriptorCollection
        Public ReadOnly Property RecordFilters As Global.Syncfusion.Grouping.RecordFilterDescriptorCollection
        Public ReadOnly Property ConditionalFormats As New DescriptorCollection(Of GridConditionalFormatDescriptor)
        Public ReadOnly Property Relations As New DescriptorCollection(Of GridRelationDescriptor)

        Private ReadOnly mSummaryRows As New DescriptorCollection(Of GridSummaryRowDescriptor)
        ''' <summary>Atribuir Nothing limpa as linhas de totais.</summary>
        Public Property SummaryRows As DescriptorCollection(Of GridSummaryRowDescriptor)
            Get
                Return mSummaryRows
            End Get
            Set(value As DescriptorCollection(Of GridSummaryRowDescriptor))
                mSummaryRows.Clear()
                If value IsNot Nothing AndAlso value IsNot mSummaryRows Then mSummaryRows.AddRange(value.ToArray())
            End Set
        End Property

        Private mAllowEdit As Boolean = True
        Private mAllowNew As Boolean = True
        Private mAllowRemove As Boolean = True
        Public Property AllowEdit As Boolean
            Get
                Return mAllowEdit
            End Get
            Set(value As Boolean)
                mAllowEdit = value
                Dono.AplicarAspeto()
            End Set
        End Property
        Public Property AllowNew As Boolean
            Get
                Return mAllowNew
            End Get
            Set(value As Boolean)
                mAllowNew = value
                Dono.AplicarAspeto()
            End Set
        End Property
        Public Property AllowRemove As Boolean
            Get
                Return mAllowRemove
            End Get
            Set(value As Boolean)
                mAllowRemove = value
                Dono.AplicarAspeto()
            End Set
        End Property

        ''' <summary>Índice (ColIndex) da última coluna visível.</summary>
        Public Function GetLastColumnIndex() As Integer
            Return VisibleColumns.Count
        End Function

        ''' <summary>Refaz as colunas para uma nova tabela; os filtros ficam.</summary>
        Friend Sub Reiniciar(ByVal dt As DataTable)
            Name = If(dt Is Nothing, "", dt.TableName)
            Columns.Lista.Clear()
            ConditionalFormats.Clear()
            mSummaryRows.Clear()
            Relations.Clear()
            If dt IsNot Nothing Then
                For Each dc As DataColumn In dt.Columns
                    Columns.Lista.Add(New GridColumnDescriptor(Me, dc.ColumnName, dc.DataType))
                Next
            End If
        End Sub
    End Class

    Public Class GridColumnDescriptor
        Friend ReadOnly Tabela As GridTableDescriptor
        Friend ReadOnly TipoDados As Type
        Private mVisivel As Boolean = True

        Friend Sub New(ByVal td As GridTableDescriptor, ByVal sNome As String, ByVal tipo As Type)
            Tabela = td
            Name = sNome
            mHeaderText = sNome
            TipoDados = tipo
            Appearance.AnyRecordFieldCell.AoMudar = Sub() Mudou()
        End Sub

        Private Sub Mudou()
            Tabela.Dono.AplicarColuna(Me)
        End Sub

        Public ReadOnly Property Name As String
        Public ReadOnly Property Appearance As New GridAppearance
        Public ReadOnly Property FilterRowOptions As New GridFilterRowOptions

        Private mAllowFilter As Boolean = True
        ''' <summary>A célula desta coluna na linha de filtro aceita texto.</summary>
        Public Property AllowFilter As Boolean
            Get
                Return mAllowFilter
            End Get
            Set(value As Boolean)
                mAllowFilter = value
                Mudou()
            End Set
        End Property

        Private mHeaderText As String
        Public Property HeaderText As String
            Get
                Return mHeaderText
            End Get
            Set(value As String)
                mHeaderText = value
                Mudou()
            End Set
        End Property

        Private mWidth As Integer = 100
        Public Property Width As Integer
            Get
                Return mWidth
            End Get
            Set(value As Integer)
                mWidth = value
                Mudou()
            End Set
        End Property

        Private mReadOnly As Boolean
        Public Property [ReadOnly] As Boolean
            Get
                Return mReadOnly
            End Get
            Set(value As Boolean)
                mReadOnly = value
                Mudou()
            End Set
        End Property

        Friend Property Visivel As Boolean
            Get
                Return mVisivel
            End Get
            Set(value As Boolean)
                mVisivel = value
                Mudou()
            End Set
        End Property
    End Class

    Public Class GridFilterRowOptions
        Public Property AllowCustomFilter As Boolean = True
    End Class

    Public Class GridColumnDescriptorCollection
        Implements IEnumerable

        Friend ReadOnly Lista As New List(Of GridColumnDescriptor)
        Private ReadOnly mTabela As GridTableDescriptor

        Friend Sub New(ByVal td As GridTableDescriptor)
            mTabela = td
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return Lista.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As GridColumnDescriptor
            Get
                Return Lista(index)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal name As String) As GridColumnDescriptor
            Get
                Dim d As GridColumnDescriptor = Procura(name)
                If d Is Nothing Then Throw New ArgumentException("A coluna '" & name & "' não existe em '" & mTabela.Name & "'.", NameOf(name))
                Return d
            End Get
        End Property

        Friend Function Procura(ByVal sNome As String) As GridColumnDescriptor
            Return Lista.Find(Function(d) String.Equals(d.Name, sNome, StringComparison.OrdinalIgnoreCase))
        End Function

        Public Function GetEnumerator() As GridColumnDescriptorCollectionEnumerator
            Return New GridColumnDescriptorCollectionEnumerator(Lista)
        End Function

        Private Function GetEnumeratorGeral() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public Class GridColumnDescriptorCollectionEnumerator
        Implements IEnumerator

        Private ReadOnly mLista As List(Of GridColumnDescriptor)
        Private mPos As Integer = -1

        Friend Sub New(ByVal lista As List(Of GridColumnDescriptor))
            mLista = lista
        End Sub

        Public ReadOnly Property Current As GridColumnDescriptor
            Get
                Return mLista(mPos)
            End Get
        End Property

        Private ReadOnly Property CurrentGeral As Object Implements IEnumerator.Current
            Get
                Return Current
            End Get
        End Property

        Public Function MoveNext() As Boolean Implements IEnumerator.MoveNext
            mPos += 1
            Return mPos < mLista.Count
        End Function

        Public Sub Reset() Implements IEnumerator.Reset
            mPos = -1
        End Sub
    End Class

    Public Class GridVisibleColumnDescriptor
        Friend Sub New(ByVal sNome As String)
            Name = sNome
        End Sub
        Public ReadOnly Property Name As String
    End Class

    ''' <summary>As colunas que a grelha mostra, pela ordem em que as mostra.</summary>
    Public Class GridVisibleColumnDescriptorCollection
        Private ReadOnly mTabela As GridTableDescriptor

        Friend Sub New(ByVal td As GridTableDescriptor)
            mTabela = td
        End Sub

        Private Function Visiveis() As List(Of GridColumnDescriptor)
            Return mTabela.Columns.Lista.FindAll(Function(d) d.Visivel)
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return Visiveis().Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As GridVisibleColumnDescriptor
            Get
                Return New GridVisibleColumnDescriptor(Visiveis()(index).Name)
            End Get
        End Property

        Public Function Remove(ByVal name As String) As Boolean
            Dim d As GridColumnDescriptor = mTabela.Columns.Procura(name)
            If d Is Nothing OrElse Not d.Visivel Then Return False
            d.Visivel = False
            Return True
        End Function
    End Class

    ''' <summary>Formato aplicado aos registos que cumprem Expression (ex.: "[Cor] = 1").</summary>
    Public Class GridConditionalFormatDescriptor
        Public Property Name As String = ""
        Public Property Expression As String = ""
        Public ReadOnly Property Appearance As New GridAppearance
    End Class

    Public Class GridSummaryColumnDescriptor
        Public Property Name As String = ""
        ''' <summary>A coluna somada; o total aparece por baixo dela.</summary>
        Public Property DataMember As String = ""
        ''' <summary>Texto do total, com "{Sum}" ou "{Sum:formato}" no lugar da soma.</summary>
        Public Property Format As String = "{Sum}"
        ''' <summary>
        ''' SummaryType is never read in this stub: Texto always adds up the non-null values of
        ''' DataMember and replaces only {Sum} or {Sum:format}. Syncfusion computes the kind of
        ''' summary that SummaryType names, such as a count or an average, and its Format can show
        ''' that type's other values, such as {Count}.
        ''' </summary>
        Public Property SummaryType As Global.Syncfusion.Grouping.SummaryType
        Public ReadOnly Property Appearance As New GridAppearance

        ''' <summary>O texto do total para estes registos.</summary>
        Friend Function Texto(ByVal registos As IEnumerable(Of DataRowView)) As String
            Dim dSoma As Double = 0
            For Each drv As DataRowView In registos
                Dim o As Object = drv(DataMember)
                If Not IsDBNull(o) Then dSoma += Convert.ToDouble(o)
            Next
            Return Text.RegularExpressions.Regex.Replace(Format, "\{Sum(?::([^}]*))?\}",
                Function(m) dSoma.ToString(m.Groups(1).Value))
        End Function
    End Class

    Public Class GridSummaryRowDescriptor
        Public Sub New()
        End Sub

        Public Sub New(ByVal name As String, ByVal title As String, ByVal summaryColumn As GridSummaryColumnDescriptor)
            Me.Name = name
            Me.Title = title
            SummaryColumns.Add(summaryColumn)
        End Sub

        Public Property Name As String = ""
        Public Property Title As String = ""
        Public ReadOnly Property SummaryColumns As New DescriptorCollection(Of GridSummaryColumnDescriptor)
        Public ReadOnly Property Appearance As New GridAppearance
    End Class

    ''' <summary>Relação mestre/detalhe: os registos de ChildTableName com as mesmas chaves.</summary>
    Public Class GridRelationDescriptor
        Public Property ChildTableName As String = ""
        Public Property RelationKind As Global.Syncfusion.Grouping.RelationKind
        Public ReadOnly Property RelationKeys As New GridRelationKeyDescriptorCollection
    End Class

    Public Class GridRelationKeyDescriptorCollection
        Inherits Collection(Of KeyValuePair(Of String, String))

        ''' <summary>Coluna do mestre e coluna do detalhe com o mesmo valor.</summary>
        Public Overloads Sub Add(ByVal parentColumn As String, ByVal childColumn As String)
            Add(New KeyValuePair(Of String, String)(parentColumn, childColumn))
        End Sub
    End Class

End Namespace

Namespace Syncfusion.Grouping

    ''' <summary>Filtro de registos sobre uma coluna (escrito na linha de filtro).</summary>
    Public Class RecordFilterDescriptor
        Public Sub New(ByVal sColuna As String, ByVal sTexto As String)
            Name = sColuna
            Text = sTexto
        End Sub

        Public ReadOnly Property Name As String
        Public ReadOnly Property Text As String

        ''' <summary>Expressão de DataView: o valor, como texto, contém Text (sem distinguir maiúsculas).</summary>
        Friend Function Expressao() As String
            ' Each filter in this stub only keeps rows whose value, as text, contains Text,
            ' without regard to case. Syncfusion's record filters instead hold conditions with a
            ' compare operator, such as equals, like or less than.
            Dim sb As New Text.StringBuilder
            For Each c As Char In Text
                Select Case c
                    Case "*"c, "%"c, "["c, "]"c
                        sb.Append("[").Append(c).Append("]")
                    Case "'"c
                        sb.Append("''")
                    Case Else
                        sb.Append(c)
                End Select
            Next
            Return "Convert([" & Name.Replace("]", "\]") & "], 'System.String') LIKE '*" & sb.ToString() & "*'"
        End Function
    End Class

    Public Class RecordFilterDescriptorCollection
        Inherits Collection(Of RecordFilterDescriptor)

        Public Event Changed As EventHandler(Of Global.Syncfusion.Collections.ListPropertyChangedEventArgs)

        ''' <summary>Põe (ou tira, com texto vazio) o filtro de uma coluna.</summary>
        Friend Sub Definir(ByVal sColuna As String, ByVal sTexto As String)
            Dim atual As RecordFilterDescriptor = Procura(sColuna)
            If atual IsNot Nothing AndAlso atual.Text = sTexto Then Return
            If atual IsNot Nothing Then Items.Remove(atual)
            If sTexto <> "" Then Items.Add(New RecordFilterDescriptor(sColuna, sTexto))
            Avisar()
        End Sub

        Friend Function Procura(ByVal sColuna As String) As RecordFilterDescriptor
            For Each f As RecordFilterDescriptor In Items
                If String.Equals(f.Name, sColuna, StringComparison.OrdinalIgnoreCase) Then Return f
            Next
            Return Nothing
        End Function

        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            Avisar()
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As RecordFilterDescriptor)
            MyBase.InsertItem(index, item)
            Avisar()
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            MyBase.RemoveItem(index)
            Avisar()
        End Sub

        Private Sub Avisar()
            RaiseEvent Changed(Me, New Global.Syncfusion.Collections.ListPropertyChangedEventArgs)
        End Sub
    End Class

End Namespace
