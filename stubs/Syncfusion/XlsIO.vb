' Stand-in for Syncfusion XlsIO, written from the suite's callers: open, create and save .xls and
' .xlsx workbooks, read a sheet into a DataTable and write one into it, insert rows, and set
' values, merges, alignment, number formats and fonts on ranges. The work is handed on to NPOI.

Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel
Imports NPOI.SS.Util
Imports NPOI.XSSF.UserModel

Namespace Syncfusion.XlsIO

    Public Enum ExcelVersion
        Excel97to2003 = 0
        Excel2016 = 5
    End Enum

    Public Enum ExcelOpenType
        Automatic = 0
    End Enum

    <Flags>
    Public Enum ExcelExportDataTableOptions
        None = 0
        ColumnNames = 1
        DetectColumnTypes = 2
    End Enum

    Public Enum ExcelHAlign
        HAlignGeneral = 0
        HAlignLeft = 1
        HAlignCenter = 2
        HAlignRight = 3
    End Enum

    Public Class ExcelEngine
        Implements IDisposable

        Public ReadOnly Property Excel As IApplication = New Aplicacao
        ''' <summary>
        ''' Stored but never read. Disposing never throws for an unsaved workbook, whatever this is
        ''' set to. In Syncfusion XlsIO, setting it makes the engine throw on dispose when a
        ''' workbook was not saved.
        ''' </summary>
        Public Property ThrowNotSavedOnDestroy As Boolean

        ''' <summary>
        ''' Empty in this stub, so disposing the engine leaves every Livro and its NPOI workbook
        ''' open until Close is called. Syncfusion's ExcelEngine closes its application and
        ''' workbooks on Dispose.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Interface IApplication
        ''' <summary>O formato dos livros criados (Workbooks.Create).</summary>
        Property DefaultVersion As ExcelVersion
        ReadOnly Property Workbooks As IWorkbooks
    End Interface

    Public Interface IWorkbooks
        Function Create(ByVal sheetCount As Integer) As IWorkbook
        Function Open(ByVal fileName As String) As IWorkbook
        Function Open(ByVal fileName As String, ByVal openType As ExcelOpenType) As IWorkbook
    End Interface

    Public Interface IWorkbook
        ReadOnly Property Worksheets As IWorksheets
        Sub SaveAs(ByVal fileName As String)
        Sub Close()
    End Interface

    Public Interface IWorksheets
        Default ReadOnly Property Item(ByVal index As Integer) As IWorksheet
    End Interface

    Public Interface IWorksheet
        Property Name As String
        ''' <summary>Endereço como "A1" ou "A2:V2".</summary>
        ReadOnly Property Range(ByVal address As String) As IRange
        ReadOnly Property UsedRange As IRange
        Function ImportDataTable(ByVal dataTable As DataTable, ByVal isFieldNameShown As Boolean, ByVal firstRow As Integer, ByVal firstColumn As Integer) As Integer
        Function ExportDataTable(ByVal range As IRange, ByVal options As ExcelExportDataTableOptions) As DataTable
        ''' <summary>Insere uma linha vazia antes da linha (1 é a primeira).</summary>
        Sub InsertRow(ByVal rowIndex As Integer)
    End Interface

    Public Interface IRange
        Property Value As String
        Property NumberFormat As String
        Property HorizontalAlignment As ExcelHAlign
        ReadOnly Property EntireRow As IRange
        ReadOnly Property CellStyle As IStyle
        Sub Merge()
    End Interface

    Public Interface IStyle
        ReadOnly Property Font As IFont
    End Interface

    Public Interface IFont
        Property Size As Double
        Property Bold As Boolean
    End Interface

    Friend Class Aplicacao
        Implements IApplication, IWorkbooks

        Public Property DefaultVersion As ExcelVersion = ExcelVersion.Excel2016 Implements IApplication.DefaultVersion

        Public ReadOnly Property Workbooks As IWorkbooks Implements IApplication.Workbooks
            Get
                Return Me
            End Get
        End Property

        Public Function Create(sheetCount As Integer) As IWorkbook Implements IWorkbooks.Create
            Dim wb As NPOI.SS.UserModel.IWorkbook
            If DefaultVersion = ExcelVersion.Excel97to2003 Then wb = New HSSFWorkbook() Else wb = New XSSFWorkbook()
            For i As Integer = 1 To Math.Max(sheetCount, 1)
                wb.CreateSheet("Sheet" & i)
            Next
            Return New Livro(wb)
        End Function

        Public Function Open(fileName As String) As IWorkbook Implements IWorkbooks.Open
            ' Lido para memória: o ficheiro fica livre para SaveAs no mesmo nome.
            Using ms As New IO.MemoryStream(IO.File.ReadAllBytes(fileName))
                Return New Livro(WorkbookFactory.Create(ms))
            End Using
        End Function

        Public Function Open(fileName As String, openType As ExcelOpenType) As IWorkbook Implements IWorkbooks.Open
            Return Open(fileName)
        End Function
    End Class

    Friend Class Livro
        Implements IWorkbook, IWorksheets

        Friend ReadOnly Wb As NPOI.SS.UserModel.IWorkbook
        ''' <summary>Estilos e letras já criados, para não repetir um por célula.</summary>
        Friend ReadOnly Estilos As New Dictionary(Of String, ICellStyle)

        Friend Sub New(ByVal wb As NPOI.SS.UserModel.IWorkbook)
            Me.Wb = wb
        End Sub

        Public ReadOnly Property Worksheets As IWorksheets Implements IWorkbook.Worksheets
            Get
                Return Me
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As IWorksheet Implements IWorksheets.Item
            Get
                Return New Folha(Me, Wb.GetSheetAt(index))
            End Get
        End Property

        Public Sub SaveAs(fileName As String) Implements IWorkbook.SaveAs
            Using fs As New IO.FileStream(fileName, IO.FileMode.Create, IO.FileAccess.Write)
                Wb.Write(fs)
            End Using
        End Sub

        Public Sub Close() Implements IWorkbook.Close
            Wb.Close()
        End Sub

        ''' <summary>O estilo da célula com uma mudança (chave diz qual), partilhado entre células iguais.</summary>
        Friend Sub MudarEstilo(ByVal cel As ICell, ByVal sChave As String, ByVal mudanca As Action(Of ICellStyle))
            Dim sK As String = cel.CellStyle.Index & "|" & sChave
            Dim st As ICellStyle = Nothing
            If Not Estilos.TryGetValue(sK, st) Then
                st = Wb.CreateCellStyle()
                st.CloneStyleFrom(cel.CellStyle)
                mudanca(st)
                Estilos(sK) = st
            End If
            cel.CellStyle = st
        End Sub

        ''' <summary>Uma letra igual à do estilo com tamanho e negrito dados.</summary>
        Friend Function Letra(ByVal st As ICellStyle, ByVal dTamanho As Double, ByVal bNegrito As Boolean) As NPOI.SS.UserModel.IFont
            Dim f As NPOI.SS.UserModel.IFont = st.GetFont(Wb)
            Dim nova As NPOI.SS.UserModel.IFont = Wb.CreateFont()
            nova.FontName = f.FontName
            nova.FontHeightInPoints = dTamanho
            nova.IsBold = bNegrito
            nova.IsItalic = f.IsItalic
            nova.Color = f.Color
            Return nova
        End Function
    End Class

    Friend Class Folha
        Implements IWorksheet

        Friend ReadOnly Livro As Livro
        Friend ReadOnly Sh As ISheet

        Friend Sub New(ByVal lv As Livro, ByVal sh As ISheet)
            Livro = lv
            Me.Sh = sh
        End Sub

        Public Property Name As String Implements IWorksheet.Name
            Get
                Return Sh.SheetName
            End Get
            Set(value As String)
                Livro.Wb.SetSheetName(Livro.Wb.GetSheetIndex(Sh), value)
            End Set
        End Property

        Public ReadOnly Property Range(address As String) As IRange Implements IWorksheet.Range
            Get
                Dim partes() As String = address.Split(":"c)
                Dim a As New CellReference(partes(0))
                Dim b As New CellReference(partes(partes.Length - 1))
                Return New Intervalo(Me, a.Row, a.Col, b.Row, b.Col, False)
            End Get
        End Property

        Public ReadOnly Property UsedRange As IRange Implements IWorksheet.UsedRange
            Get
                Dim c1 As Integer = Integer.MaxValue, c2 As Integer = -1
                Dim r1 As Integer = -1, r2 As Integer = -1
                For r As Integer = Sh.FirstRowNum To Sh.LastRowNum
                    Dim linha As IRow = Sh.GetRow(r)
                    If linha Is Nothing OrElse linha.LastCellNum <= 0 Then Continue For
                    If r1 < 0 Then r1 = r
                    r2 = r
                    c1 = Math.Min(c1, CInt(linha.FirstCellNum))
                    c2 = Math.Max(c2, linha.LastCellNum - 1)
                Next
                If r1 < 0 Then Return New Intervalo(Me, 0, 0, -1, -1, False)
                Return New Intervalo(Me, r1, c1, r2, c2, False)
            End Get
        End Property

        Public Function ImportDataTable(dataTable As DataTable, isFieldNameShown As Boolean, firstRow As Integer, firstColumn As Integer) As Integer Implements IWorksheet.ImportDataTable
            Dim r As Integer = firstRow - 1
            If isFieldNameShown Then
                Dim cab As IRow = Linha(r)
                For c As Integer = 0 To dataTable.Columns.Count - 1
                    cab.CreateCell(firstColumn - 1 + c).SetCellValue(dataTable.Columns(c).ColumnName)
                Next
                r += 1
            End If
            For Each dr As DataRow In dataTable.Rows
                Dim linhaX As IRow = Linha(r)
                For c As Integer = 0 To dataTable.Columns.Count - 1
                    EscreverValor(linhaX.CreateCell(firstColumn - 1 + c), dr(c))
                Next
                r += 1
            Next
            Return dataTable.Rows.Count
        End Function

        Friend Function Linha(ByVal r As Integer) As IRow
            Return If(Sh.GetRow(r), Sh.CreateRow(r))
        End Function

        ''' <summary>Escreve o valor com o tipo da célula (número, data, verdadeiro/falso ou texto).</summary>
        Friend Sub EscreverValor(ByVal cel As ICell, ByVal v As Object)
            If v Is Nothing OrElse IsDBNull(v) Then
                cel.SetBlank()
            ElseIf TypeOf v Is Date Then
                cel.SetCellValue(CDate(v))
                Livro.MudarEstilo(cel, "data", Sub(st) st.DataFormat = Livro.Wb.CreateDataFormat().GetFormat("dd-mm-yyyy"))
            ElseIf TypeOf v Is Boolean Then
                cel.SetCellValue(CBool(v))
            ElseIf TypeOf v Is Byte OrElse TypeOf v Is Short OrElse TypeOf v Is Integer OrElse TypeOf v Is Long OrElse
                   TypeOf v Is Single OrElse TypeOf v Is Double OrElse TypeOf v Is Decimal Then
                cel.SetCellValue(Convert.ToDouble(v))
            Else
                cel.SetCellValue(v.ToString())
            End If
        End Sub

        ''' <summary>O valor da célula: Double, Date, Boolean, String, ou DBNull quando vazia.</summary>
        Friend Shared Function LerValor(ByVal cel As ICell) As Object
            If cel Is Nothing Then Return DBNull.Value
            Dim tipo As CellType = cel.CellType
            If tipo = CellType.Formula Then tipo = cel.CachedFormulaResultType
            Select Case tipo
                Case CellType.Numeric
                    If DateUtil.IsCellDateFormatted(cel) Then Return cel.DateCellValue
                    Return cel.NumericCellValue
                Case CellType.String
                    If cel.StringCellValue = "" Then Return DBNull.Value
                    Return cel.StringCellValue
                Case CellType.Boolean
                    Return cel.BooleanCellValue
                Case Else
                    Return DBNull.Value
            End Select
        End Function

        Public Function ExportDataTable(range As IRange, options As ExcelExportDataTableOptions) As DataTable Implements IWorksheet.ExportDataTable
            Dim rg As Intervalo = DirectCast(range, Intervalo)
            Dim dt As New DataTable
            If rg.R2 < rg.R1 Then Return dt
            Dim bNomes As Boolean = (options And ExcelExportDataTableOptions.ColumnNames) <> 0
            Dim iPrimeira As Integer = If(bNomes, rg.R1 + 1, rg.R1)
            Dim valores As New List(Of Object())
            For r As Integer = iPrimeira To rg.R2
                Dim linha As IRow = Sh.GetRow(r)
                Dim v(rg.C2 - rg.C1) As Object
                For c As Integer = rg.C1 To rg.C2
                    v(c - rg.C1) = LerValor(If(linha Is Nothing, Nothing, linha.GetCell(c)))
                Next
                valores.Add(v)
            Next
            For c As Integer = rg.C1 To rg.C2
                Dim sNome As String = ""
                If bNomes Then sNome = Convert.ToString(LerValor(If(Sh.GetRow(rg.R1), Sh.CreateRow(rg.R1)).GetCell(c)))
                If sNome = "" OrElse dt.Columns.Contains(sNome) Then sNome = "Column" & (c - rg.C1 + 1)
                Dim tipo As Type = GetType(Object)
                If (options And ExcelExportDataTableOptions.DetectColumnTypes) <> 0 Then tipo = TipoDaColuna(valores, c - rg.C1)
                dt.Columns.Add(sNome, tipo)
            Next
            For Each v As Object() In valores
                Dim dr As DataRow = dt.NewRow()
                For c As Integer = 0 To v.Length - 1
                    dr(c) = If(dt.Columns(c).DataType Is GetType(String) AndAlso Not IsDBNull(v(c)), v(c).ToString(), v(c))
                Next
                dt.Rows.Add(dr)
            Next
            Return dt
        End Function

        ''' <summary>O tipo dos valores da coluna; tipos misturados dão String.</summary>
        Private Shared Function TipoDaColuna(ByVal valores As List(Of Object()), ByVal c As Integer) As Type
            Dim tipo As Type = Nothing
            For Each v As Object() In valores
                If IsDBNull(v(c)) Then Continue For
                If tipo Is Nothing Then
                    tipo = v(c).GetType()
                ElseIf tipo IsNot v(c).GetType() Then
                    Return GetType(String)
                End If
            Next
            Return If(tipo, GetType(String))
        End Function

        Public Sub InsertRow(rowIndex As Integer) Implements IWorksheet.InsertRow
            Dim r As Integer = rowIndex - 1
            If Sh.PhysicalNumberOfRows > 0 AndAlso r <= Sh.LastRowNum Then Sh.ShiftRows(r, Sh.LastRowNum, 1)
        End Sub
    End Class

    ''' <summary>Retângulo de células (linhas e colunas a partir de 0); EntireRow toma as linhas inteiras.</summary>
    Friend Class Intervalo
        Implements IRange, IStyle, IFont

        Private ReadOnly mFolha As Folha
        Friend ReadOnly R1, C1, R2, C2 As Integer
        Private ReadOnly mLinhaInteira As Boolean
        ''' <summary>
        ''' The Size and Bold getters return these fields: the last value set through this
        ''' Intervalo, or 11 and False on a new one. They never look at the cells' actual font.
        ''' Syncfusion's range font reports the font of the cells.
        ''' </summary>
        Private mTamanho As Double = 11
        Private mNegrito As Boolean

        Friend Sub New(ByVal f As Folha, ByVal r1 As Integer, ByVal c1 As Integer, ByVal r2 As Integer, ByVal c2 As Integer, ByVal bLinhaInteira As Boolean)
            mFolha = f
            Me.R1 = Math.Min(r1, r2)
            Me.R2 = Math.Max(r1, r2)
            Me.C1 = Math.Min(c1, c2)
            Me.C2 = Math.Max(c1, c2)
            mLinhaInteira = bLinhaInteira
        End Sub

        ''' <summary>As células do intervalo (criadas se faltarem; numa linha inteira, as que existem).</summary>
        Private Function Celulas() As List(Of ICell)
            Dim l As New List(Of ICell)
            For r As Integer = R1 To R2
                Dim linha As IRow = mFolha.Linha(r)
                If mLinhaInteira Then
                    For Each cel As ICell In linha.Cells
                        l.Add(cel)
                    Next
                Else
                    For c As Integer = C1 To C2
                        l.Add(If(linha.GetCell(c), linha.CreateCell(c)))
                    Next
                End If
            Next
            Return l
        End Function

        Public Property Value As String Implements IRange.Value
            Get
                Dim linha As IRow = mFolha.Sh.GetRow(R1)
                If linha Is Nothing OrElse linha.GetCell(C1) Is Nothing Then Return ""
                Return New DataFormatter().FormatCellValue(linha.GetCell(C1))
            End Get
            Set(value As String)
                For Each cel As ICell In Celulas()
                    cel.SetCellValue(value)
                Next
            End Set
        End Property

        ''' <summary>
        ''' The getter returns only what was last set through this Intervalo object, "General" at
        ''' first. It does not read the first cell's real format, so a new Range over formatted
        ''' cells reports "General". Syncfusion reads the format from the cells.
        ''' </summary>
        Private mFormato As String = "General"
        Public Property NumberFormat As String Implements IRange.NumberFormat
            Get
                Return mFormato
            End Get
            Set(value As String)
                mFormato = value
                Dim iFormato As Short = mFolha.Livro.Wb.CreateDataFormat().GetFormat(value)
                For Each cel As ICell In Celulas()
                    mFolha.Livro.MudarEstilo(cel, "fmt" & iFormato, Sub(st) st.DataFormat = iFormato)
                Next
            End Set
        End Property

        ''' <summary>
        ''' As with NumberFormat, the getter returns only the last value set through this object,
        ''' HAlignGeneral at first, and not the cells' own alignment, unlike Syncfusion's range.
        ''' </summary>
        Private mAlinhamento As ExcelHAlign
        Public Property HorizontalAlignment As ExcelHAlign Implements IRange.HorizontalAlignment
            Get
                Return mAlinhamento
            End Get
            Set(value As ExcelHAlign)
                mAlinhamento = value
                Dim al As NPOI.SS.UserModel.HorizontalAlignment = {NPOI.SS.UserModel.HorizontalAlignment.General,
                    NPOI.SS.UserModel.HorizontalAlignment.Left, NPOI.SS.UserModel.HorizontalAlignment.Center,
                    NPOI.SS.UserModel.HorizontalAlignment.Right}(value)
                For Each cel As ICell In Celulas()
                    mFolha.Livro.MudarEstilo(cel, "al" & CInt(al), Sub(st) st.Alignment = al)
                Next
            End Set
        End Property

        Public ReadOnly Property EntireRow As IRange Implements IRange.EntireRow
            Get
                Return New Intervalo(mFolha, R1, 0, R2, 0, True)
            End Get
        End Property

        Public ReadOnly Property CellStyle As IStyle Implements IRange.CellStyle
            Get
                Return Me
            End Get
        End Property

        Public ReadOnly Property Font As IFont Implements IStyle.Font
            Get
                Return Me
            End Get
        End Property

        Public Property Size As Double Implements IFont.Size
            Get
                Return mTamanho
            End Get
            Set(value As Double)
                mTamanho = value
                MudarLetra(Function(f) value, Nothing)
            End Set
        End Property

        Public Property Bold As Boolean Implements IFont.Bold
            Get
                Return mNegrito
            End Get
            Set(value As Boolean)
                mNegrito = value
                MudarLetra(Nothing, value)
            End Set
        End Property

        ''' <summary>Muda o tamanho ou o negrito da letra de cada célula, mantendo o resto.</summary>
        Private Sub MudarLetra(ByVal tamanho As Func(Of Double, Double), ByVal negrito As Boolean?)
            Dim lv As Livro = mFolha.Livro
            For Each cel As ICell In Celulas()
                Dim atual As NPOI.SS.UserModel.IFont = cel.CellStyle.GetFont(lv.Wb)
                Dim dTam As Double = If(tamanho Is Nothing, atual.FontHeightInPoints, tamanho(atual.FontHeightInPoints))
                Dim bNeg As Boolean = If(negrito, atual.IsBold)
                lv.MudarEstilo(cel, "letra" & dTam & bNeg, Sub(st) st.SetFont(lv.Letra(st, dTam, bNeg)))
            Next
        End Sub

        Public Sub Merge() Implements IRange.Merge
            If R1 = R2 AndAlso C1 = C2 Then Exit Sub
            mFolha.Sh.AddMergedRegion(New CellRangeAddress(R1, R2, C1, C2))
        End Sub
    End Class

End Namespace
