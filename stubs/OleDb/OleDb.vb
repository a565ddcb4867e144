' Stand-in for the OLE DB providers that evbeVia opens (Provider=sqloledb and the Jet/ACE Excel
' providers), written from evbeVia's calls in MsSql, HelpDb and XclDataReader. Mono's System.Data.OleDb
' is not implemented and the providers are Windows components. These Friend classes are compiled into
' evbeVia (see evbeVia.vbproj), where Visual Basic binds them before the framework's same-named types.
' sqloledb hands on to System.Data.SqlClient; the Excel providers hand on to NPOI and answer only the
' sheet list (GetOleDbSchemaTable with OleDbSchemaGuid.Tables) and "Select * From [Folha$]".
Imports System.Data.Common
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports NPOI.SS.UserModel

Namespace Global.System.Data.OleDb

    Friend NotInheritable Class OleDbSchemaGuid
        ''' <summary>
        ''' A new Guid on each run, unlike System.Data.OleDb, where OleDbSchemaGuid.Tables is a
        ''' fixed GUID; GetOleDbSchemaTable accepts only this field, so a Guid stored or built
        ''' elsewhere is rejected.
        ''' </summary>
        Public Shared ReadOnly Tables As Guid = Guid.NewGuid()
    End Class

    Friend Class OleDbConnection
        Implements IDisposable

        Private ReadOnly mConnectionString As String
        Private mSql As SqlConnection
        Private mLivro As IWorkbook
        Private mTitulos As Boolean = True

        Public Sub New(connectionString As String)
            mConnectionString = connectionString
        End Sub

        Friend ReadOnly Property Sql As SqlConnection
            Get
                Return mSql
            End Get
        End Property

        Public Sub Open()
            Dim oPartes As New DbConnectionStringBuilder With {.ConnectionString = mConnectionString}
            Dim sProvider As String = If(oPartes.ContainsKey("Provider"), CStr(oPartes("Provider")), "")
            oPartes.Remove("Provider")

            If sProvider.StartsWith("sqloledb", StringComparison.OrdinalIgnoreCase) Then
                ' Data Source, Initial Catalog, User Id and Password are SqlClient keys as well.
                Dim oSql As New SqlConnectionStringBuilder
                For Each sChave As String In oPartes.Keys
                    oSql(sChave) = oPartes(sChave)
                Next
                mSql = New SqlConnection(oSql.ConnectionString)
                mSql.Open()

            ElseIf sProvider.StartsWith("Microsoft.Jet.OLEDB", StringComparison.OrdinalIgnoreCase) OrElse
                   sProvider.StartsWith("Microsoft.ACE.OLEDB", StringComparison.OrdinalIgnoreCase) Then
                Dim sPropriedades As String = If(oPartes.ContainsKey("Extended Properties"), CStr(oPartes("Extended Properties")), "")
                mTitulos = Not Regex.IsMatch(sPropriedades, "HDR\s*=\s*No", RegexOptions.IgnoreCase)
                Using oFicheiro As New IO.FileStream(CStr(oPartes("Data Source")), IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
                    mLivro = WorkbookFactory.Create(oFicheiro)
                End Using

            Else
                Throw New InvalidOperationException("Fornecedor OLE DB não suportado: '" & sProvider & "'")
            End If
        End Sub

        Public Sub Close()
            If mSql IsNot Nothing Then mSql.Close()
            If mLivro IsNot Nothing Then mLivro.Close()
            mLivro = Nothing
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub

        ''' <summary>
        ''' The worksheets of the open workbook, in the workbook's order, one row each with TABLE_NAME
        ''' "Folha$" ('Folha$' when the name holds a space).
        ''' </summary>
        Public Function GetOleDbSchemaTable(schema As Guid, restrictions As Object()) As DataTable
            ' Only a TABLE_NAME column comes back, and restrictions is ignored. The provider's
            ' Tables rowset also has TABLE_CATALOG, TABLE_SCHEMA, TABLE_TYPE and other columns,
            ' and it filters by the restrictions. On an sqloledb connection this throws instead of
            ' listing the database's tables.
            If schema <> OleDbSchemaGuid.Tables OrElse mLivro Is Nothing Then
                Throw New NotSupportedException("Só a lista de folhas de um livro Excel aberto é suportada")
            End If
            Dim dt As New DataTable("Tables")
            dt.Columns.Add("TABLE_NAME", GetType(String))
            For i As Integer = 0 To mLivro.NumberOfSheets - 1
                Dim sNome As String = mLivro.GetSheetName(i) & "$"
                dt.Rows.Add(If(sNome.Contains(" "), "'" & sNome & "'", sNome))
            Next
            Return dt
        End Function

        ''' <summary>
        ''' A whole worksheet ("Folha$") as a table: rows from the first to the last used one, the first
        ''' of them as column names when HDR=Yes (an empty title becomes F1, F2...). A column whose
        ''' values are all of one kind keeps it (Double, DateTime, Boolean); any other is text.
        ''' </summary>
        Friend Function LerFolha(sTabela As String) As DataTable
            If mLivro Is Nothing Then Throw New InvalidOperationException("A ligação não está aberta")
            sTabela = sTabela.Trim("'"c)
            If Not sTabela.EndsWith("$") Then Throw New NotSupportedException("Só folhas inteiras ([Folha$]) são suportadas")
            Dim sFolha As String = sTabela.Substring(0, sTabela.Length - 1)

            Dim oFolha As ISheet = Nothing
            For i As Integer = 0 To mLivro.NumberOfSheets - 1
                If String.Equals(mLivro.GetSheetName(i), sFolha, StringComparison.OrdinalIgnoreCase) Then oFolha = mLivro.GetSheetAt(i)
            Next
            If oFolha Is Nothing Then Throw New Exception("A folha '" & sFolha & "' não existe no ficheiro")

            Dim lLinhas As New List(Of Object())
            Dim iColunas As Integer = 0
            For r As Integer = oFolha.FirstRowNum To oFolha.LastRowNum
                Dim oLinha As IRow = oFolha.GetRow(r)
                Dim iFim As Integer = If(oLinha Is Nothing, 0, Math.Max(0, CInt(oLinha.LastCellNum)))
                Dim aValores(iFim - 1) As Object
                For c As Integer = 0 To iFim - 1
                    aValores(c) = ValorCelula(oLinha.GetCell(c))
                Next
                iColunas = Math.Max(iColunas, iFim)
                lLinhas.Add(aValores)
            Next

            Dim dt As New DataTable(sTabela)
            Dim iPrimeira As Integer = If(mTitulos AndAlso lLinhas.Count > 0, 1, 0)
            For c As Integer = 0 To iColunas - 1
                Dim iColuna As Integer = c
                Dim sTitulo As String = ""
                If iPrimeira = 1 AndAlso c < lLinhas(0).Length AndAlso Not IsDBNull(lLinhas(0)(c)) Then sTitulo = lLinhas(0)(c).ToString()
                If sTitulo = "" OrElse dt.Columns.Contains(sTitulo) Then sTitulo = "F" & (c + 1)

                Dim lTipos = lLinhas.Skip(iPrimeira).Where(Function(a) iColuna < a.Length AndAlso Not IsDBNull(a(iColuna))).Select(Function(a) a(iColuna).GetType()).Distinct().ToList()
                ' The type comes from every data row of the column. Jet and ACE guess it from a
                ' sample of the first rows and give null for values of another kind; here a mixed
                ' column becomes text holding every value.
                dt.Columns.Add(sTitulo, If(lTipos.Count = 1, lTipos(0), GetType(String)))
            Next

            For Each aValores As Object() In lLinhas.Skip(iPrimeira)
                Dim oLinha As DataRow = dt.NewRow()
                For c As Integer = 0 To aValores.Length - 1
                    If IsDBNull(aValores(c)) Then Continue For
                    oLinha(c) = If(dt.Columns(c).DataType Is GetType(String), aValores(c).ToString(), aValores(c))
                Next
                dt.Rows.Add(oLinha)
            Next
            Return dt
        End Function

        Private Shared Function ValorCelula(oCelula As ICell) As Object
            If oCelula Is Nothing Then Return DBNull.Value
            Dim iTipo As CellType = If(oCelula.CellType = CellType.Formula, oCelula.CachedFormulaResultType, oCelula.CellType)
            Select Case iTipo
                Case CellType.Numeric
                    If DateUtil.IsCellDateFormatted(oCelula) Then Return oCelula.DateCellValue.Value
                    Return oCelula.NumericCellValue
                Case CellType.String
                    If oCelula.StringCellValue = "" Then Return DBNull.Value
                    Return oCelula.StringCellValue
                Case CellType.Boolean
                    Return oCelula.BooleanCellValue
                Case Else
                    Return DBNull.Value
            End Select
        End Function

    End Class

    Friend Class OleDbCommand

        Private ReadOnly mTexto As String
        Private ReadOnly mLigacao As OleDbConnection

        Public Property CommandType As CommandType = CommandType.Text

        Public Sub New(cmdText As String, connection As OleDbConnection)
            mTexto = cmdText
            mLigacao = connection
        End Sub

        Public Function ExecuteReader() As OleDbDataReader
            Return ExecuteReader(CommandBehavior.Default)
        End Function

        Public Function ExecuteReader(behavior As CommandBehavior) As OleDbDataReader
            If mLigacao.Sql IsNot Nothing Then
                Dim oComando As New SqlCommand(mTexto, mLigacao.Sql) With {.CommandType = CommandType}
                Return New OleDbDataReader(oComando.ExecuteReader(behavior))
            End If

            ' Any other command text on a workbook throws here. The Jet and ACE providers accept
            ' general SQL against sheets, ranges and named ranges, with column lists and WHERE
            ' clauses.
            Dim oSelect As Match = Regex.Match(mTexto, "^\s*Select\s+\*\s+From\s+\[(.+)\]\s*$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            If Not oSelect.Success Then Throw New NotSupportedException("Só ""Select * From [Folha$]"" é suportado num livro Excel")
            Return New OleDbDataReader(mLigacao.LerFolha(oSelect.Groups(1).Value.Replace("]]", "]")).CreateDataReader())
        End Function

    End Class

    Friend Class OleDbDataReader

        Private ReadOnly mLeitor As DbDataReader

        Friend Sub New(leitor As DbDataReader)
            mLeitor = leitor
        End Sub

        Default Public ReadOnly Property Item(name As String) As Object
            Get
                Return mLeitor(name)
            End Get
        End Property

        Public ReadOnly Property HasRows As Boolean
            Get
                Return mLeitor.HasRows
            End Get
        End Property

        Public ReadOnly Property FieldCount As Integer
            Get
                Return mLeitor.FieldCount
            End Get
        End Property

        Public ReadOnly Property RecordsAffected As Integer
            Get
                Return mLeitor.RecordsAffected
            End Get
        End Property

        Public Function Read() As Boolean
            Return mLeitor.Read()
        End Function

        Public Function GetValue(i As Integer) As Object
            Return mLeitor.GetValue(i)
        End Function

        Public Function GetSchemaTable() As DataTable
            Return mLeitor.GetSchemaTable()
        End Function

        Public Function NextResult() As Boolean
            Return mLeitor.NextResult()
        End Function

    End Class

End Namespace
