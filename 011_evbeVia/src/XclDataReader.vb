''' <summary>
''' Loads tabular data from a CSV file or an Excel workbook into a DataTable. Set FileName first:
''' its setter checks the extension and that the file exists, and every read method works from that
''' stored path. ReadDataTables lists the names a caller can choose from, which are the sheet names
''' for a workbook or the file's own name for a CSV. ReadDataFile then takes one of those names and
''' picks a reader by extension. Excel is read through OLE DB, with Jet for .xls and ACE for .xlsx,
''' and ConvertToDataSet copies the results into tables. CSV parsing follows HasTitles and
''' LinhaInicial.
''' </summary>
Public Class XclDataReader
    Private Extensions() As String = {".csv", ".xls", ".xlsx"}

    Private mFileName As String = String.Empty
    Private mSheet As String = String.Empty
    ''' <summary>
    ''' Only ReadCSV reads this flag; the Excel connection strings always set HDR=Yes.
    ''' </summary>
    Private mHasTitles As Boolean = True
    ''' <summary>
    ''' One-based line number in the CSV of the header, or of the first data row when there are no
    ''' titles.
    ''' </summary>
    Private mStartLine As Integer = 1

    Public Property HasTitles As Boolean
        Get
            Return mHasTitles
        End Get
        Set(value As Boolean)
            mHasTitles = value
        End Set
    End Property

    Public Property LinhaInicial As Integer
        Get
            Return mStartLine
        End Get
        Set(value As Integer)
            mStartLine = value
        End Set
    End Property

    Public Property FileName As String
        Get
            Return mFileName
        End Get
        Set(value As String)
            ' An empty value skips both checks, so the path can be cleared.
            If value <> "" Then
                ' The extension is lowercased before the lookup, so ".XLSX" is accepted; the type
                ' check runs before the existence check.
                If Not Extensions.Contains(IO.Path.GetExtension(value.ToLower)) Then
                    Throw New Exception("Tipo de ficheiro inválido")
                End If
                If Not IO.File.Exists(value) Then
                    Throw New Exception("O ficheiro não existe")
                End If
            End If

            mFileName = value
        End Set
    End Property

    Public Function IsValidToRules() As Boolean
        Dim file As New IO.FileInfo(FileName)
        Return True

    End Function


    ''' <summary>
    ''' For CSV the sheet argument is ignored; for Excel it is a name without the trailing "$", as
    ''' returned by ReadDataTables.
    ''' </summary>
    Public Function ReadDataFile(ByVal sheet As String) As DataTable
        Dim dt As DataTable = Nothing

        Try
            Dim ext As String = IO.Path.GetExtension(mFileName.ToLower)
            If ext = ".csv" Then
                dt = ReadCSV(mFileName)
            Else
                dt = NewReadExcel(sheet)
            End If


        Catch ex As Exception
            Throw ex
        End Try

        Return dt
    End Function

    Public Function ReadDataTables() As List(Of String)
        Dim str As String = String.Empty
        Dim res As New List(Of String)

        Try
            Dim ext As String = IO.Path.GetExtension(mFileName.ToLower)
            If ext = ".csv" Then
                res.Add(IO.Path.GetFileNameWithoutExtension(mFileName))
            Else
                If ext = ".xls" Then
                    ' HDR=Yes makes the first sheet row supply column names; IMEX=1 makes Jet/ACE
                    ' read mixed-type columns as text.
                    str = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source='" & FileName & "'; Extended Properties='Excel 8.0; HDR=Yes; IMEX=1'"
                Else
                    If ext = ".xlsx" Then
                        str = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source='" & FileName & "'; Extended Properties='Excel 12.0 Xml; HDR=Yes; IMEX=1'"
                    End If
                End If
                Dim CN As New System.Data.OleDb.OleDbConnection(str)
                CN.Open()
                Dim tables As DataTable = Nothing
                tables = CN.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Tables, Nothing)
                For Each row As DataRow In tables.Rows
                    ' Sheet names with spaces come back quoted with a trailing "$", so "'My
                    ' Sheet$'" becomes "My Sheet"; names without "$" pass through unchanged.
                    Dim fld As String = row("TABLE_NAME").ToString
                    fld = fld.Replace("'", "")
                    If Right(fld, 1) = "$" Then
                        fld = Left(fld, fld.Length - 1)
                    End If
                    res.Add(fld)

                Next
                CN.Close()
            End If


        Catch ex As Exception
            Throw ex
        End Try

        Return res
    End Function

    ''' <summary>
    ''' The filename parameter holds a sheet name; the path always comes from mFileName.
    ''' </summary>
    Public Function NewReadExcel(ByVal filename As String) As DataTable
        Dim dt As DataTable = Nothing
        Try
            Dim str As String = String.Empty

            If IO.Path.GetExtension(mFileName.ToLower) = ".xls" Then
                str = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source='" & mFileName & "'; Extended Properties='Excel 8.0; HDR=Yes; IMEX=1'"
            Else
                If IO.Path.GetExtension(mFileName.ToLower) = ".xlsx" Then
                    str = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source='" & mFileName & "'; Extended Properties='Excel 12.0 Xml; HDR=Yes; IMEX=1'"
                End If
            End If

            Dim sSQLConn As OleDb.OleDbConnection = New OleDb.OleDbConnection(str)

            Dim objSheetName As String = String.Empty


            sSQLConn.Open()

            'If you don't have the table name. Then you can get the table name based on the first sheet of excel by using following way:

            If filename.Length = 0 Then
                Dim dtExcelSchema As DataTable = sSQLConn.GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Tables, Nothing)
                ' With no sheet name, the first schema row's raw TABLE_NAME, still carrying its
                ' "$" and any quotes, becomes the table name.
                objSheetName = dtExcelSchema.Rows(0)("TABLE_NAME").ToString
            Else
                objSheetName = filename + "$"
            End If
            Dim sSELECTQuery As String
            ' Doubling "]" keeps the name inside the bracketed identifier, e.g. "a]b$" becomes
            ' "[a]]b$]".
            sSELECTQuery = "Select * From [" & objSheetName.Replace("]", "]]") & "]"


            Dim sSELECTcmd As OleDb.OleDbCommand = New OleDb.OleDbCommand(sSELECTQuery, sSQLConn)

            'use the Command to Create a Datareader
            Dim datareader As OleDb.OleDbDataReader = sSELECTcmd.ExecuteReader(CommandBehavior.CloseConnection)

            'Create a DataSet and use the Datareader to fill it
            Dim DS As DataSet = ConvertToDataSet(datareader, objSheetName)

            ' This lookup works because ConvertToDataSet names each table it creates with
            ' objSheetName.
            dt = DS.Tables(objSheetName)

            'finish by closing the connection to the file
            sSQLConn.Close()

        Catch ex As Exception
            Throw ex
        End Try

        Return dt
    End Function
    Private Function ConvertToDataSet(ByVal datareader As OleDb.OleDbDataReader, ByVal tableName As String) As DataSet
        Dim retval As DataSet = New DataSet()

        ' One pass per result set of the reader. Each set becomes a table that has the same
        ' tableName.
        Do
            Dim dataTable As DataTable = datareader.GetSchemaTable()
            Dim dt As New DataTable(tableName)

            ' GetSchemaTable returns Nothing for a result without rows, so only the
            ' RecordsAffected count is stored.
            If (Not IsNothing(dataTable)) Then
                For i As Integer = 0 To dataTable.Rows.Count - 1
                    Dim row As DataRow = dataTable.Rows(i)
                    Dim columnName As String = CStr(row("ColumnName"))
                    ' Column types come from the schema's DataType, so the values from GetValue
                    ' fit their columns.
                    Dim column As New DataColumn(columnName, CType(row("DataType"), Type))
                    dt.Columns.Add(column)
                Next
                retval.Tables.Add(dt)

                While (datareader.Read())
                    Dim dataRow As DataRow = dt.NewRow()
                    For i As Integer = 0 To datareader.FieldCount - 1
                        ' Ordinals match because the columns were added in schema order.
                        dataRow(i) = datareader.GetValue(i)
                    Next
                    dt.Rows.Add(dataRow)
                End While
            Else
                Dim column As New DataColumn("RowsAffected")
                dt.Columns.Add(column)
                retval.Tables.Add(dt)
                Dim dataRow As DataRow = dt.NewRow()
                dataRow(0) = datareader.RecordsAffected
                dt.Rows.Add(dataRow)
            End If
        Loop While datareader.NextResult()

        Return retval
    End Function

    Public Function ReadCSV(ByVal path As String) As DataTable

        Try
            Dim csv_reader As New System.IO.StreamReader(path, System.Text.Encoding.UTF8)
            Dim inputCsv As String = csv_reader.ReadToEnd()
            csv_reader.Close()
            csv_reader.Dispose()

            ' Splitting on LF alone, and then stripping CR from each line, handles both LF and
            ' CRLF endings.
            Dim csvLines() As String = inputCsv.Split(vbLf)
            Dim dt As New DataTable
            Dim pos As Long = LinhaInicial - 1
            ' Example: LinhaInicial = 0 gives pos = -1, which is clamped to 0, the first line.
            pos = IIf(pos < 0, 0, pos)

            Dim dr As DataRow

            ' The line at pos sets the column count. When HasTitles is True its fields become the
            ' names and data rows start on the line after it; otherwise it is the first data row.
            Dim itemLine() As String = csvLines(pos).Replace(Convert.ToString(Chr(13)), "").Split(";")

            If HasTitles Then
                For Each item As String In itemLine
                    ' A blank header gets a default name when added, while a repeated header makes
                    ' Columns.Add throw.
                    dt.Columns.Add(New DataColumn(item))
                Next
            Else
                For Each item As String In itemLine
                    ' Unnamed columns get automatic names such as Column1 and Column2 when they
                    ' are added.
                    dt.Columns.Add(New DataColumn())
                Next
            End If


            Dim line As String = ""
            ' Example: LinhaInicial = 3 with titles gives pos = 2 and skips 3 lines, so data
            ' starts at the fourth line. Lines before pos are never read.
            For Each csvLine As String In csvLines.Skip(CInt(pos + If(HasTitles, 1, 0)))
                ' This drops the empty string after a trailing LF. A line holding only a CR still
                ' passes and becomes a row with one empty field.
                If csvLine.Length <> 0 Then
                    dr = dt.NewRow()
                    line = csvLine.Replace(Convert.ToString(Chr(13)), "")

                    ' Fields are split on ";" with no quote handling. Setting ItemArray with more
                    ' fields than columns throws, and fewer leaves the remaining cells null.
                    dr.ItemArray = line.Split(";")
                    dt.Rows.Add(dr)
                End If
            Next
            Return dt

        Catch ex As Exception
            Throw ex
        End Try

    End Function
End Class
