' Keeps an application log in two SQL Server tables: a live log and a history table with the same
' columns, using plain ADO.NET commands that each open their own connection. The constructor
' checks both tables through the connection's schema collection and creates any that is missing.
' It then archives live entries older than 30 days into history and purges history older than 90
' days, so each new Logger trims the store before use. Every WriteEntry overload funnels into one
' parameterised insert, and the read methods build a WHERE clause from optional origin and
' identifier filters. The move methods copy rows into history before deleting them from the live
' table, and most failures come back as Nothing, an empty table or False rather than an exception.
Option Explicit On

Imports System.Data
Imports System.Data.SqlClient

Public Class Logger

    ''' <summary>
    ''' Connection string used to open a fresh SqlConnection for every query; no connection is held
    ''' open between calls.
    ''' </summary>
    Private mConnstr As String
    ''' <summary>
    ''' Written into the NOT NULL Origem column of every entry this instance inserts; Nothing is
    ''' stored as an empty string.
    ''' </summary>
    Private mOrigem As String
    ''' <summary>
    ''' Written into the Utilizador column of each inserted entry, with Nothing turned into an empty
    ''' string.
    ''' </summary>
    Private mUtilizador As String

    ''' <summary>
    ''' Name of the live table. TableExists uses it, and TableCreate and TableClean compare against
    ''' it to choose their SQL, but the query texts spell the table name out literally, so a rename
    ''' must change both.
    ''' </summary>
    Private Const mLogName As String = "isi_SysLog"
    ''' <summary>
    ''' Name of the history table. Any name other than mLogName passed to TableCreate or TableClean
    ''' gets the history-table SQL.
    ''' </summary>
    Private Const mHisName As String = "isi_SysLogHist"

    'Tiopo de operacaoes
    Public Enum LogEntryType As Integer
        ''' <summary>
        ''' These values go as-is into the smallint Tipo column. ExistEntryErrors looks for Tipo = 1
        ''' and ReadEntrys labels 1, 2 and 4, so the numbers must not change.
        ''' </summary>
        EntryError = 1 'Erro
        EntryInformation = 4 'Informacao
        EntryWarning = 2 'Warning
        ''' <summary>
        ''' Information and Analise are aliases with value 4, so entries written with them are
        ''' stored and read back exactly as EntryInformation.
        ''' </summary>
        Information = EntryInformation
        Analise = EntryInformation
    End Enum

    ''' <summary>
    ''' Each construction makes several round trips: two schema checks, possible table creation and
    ''' two cleanup passes. The cleanup results are not checked, so a failed archive leaves old rows
    ''' in the live table until the next construction.
    ''' </summary>
    Public Sub New(connectionstring As String, origem As String, utilizador As String)

        'Store Initial Values from Constructor
        mConnstr = connectionstring
        mOrigem = origem
        mUtilizador = utilizador

        ' object Log Exists?
        If TableExists(mLogName) Then
            'previous exists
        Else
            'create new LOG
            TableCreate(mLogName)
        End If

        ' object Log Exists?
        If TableExists(mHisName) Then
            'previous exists
        Else
            'create new LOG
            TableCreate(mHisName)
        End If

        'Clean requests
        CleanEntrysOlderThan(30)
        ' Runs after the 30-day archive, so it also sees the rows that were just moved. For
        ' example, an entry 100 days old is archived and then deleted from history in the same
        ' construction.
        CleanEntrysHistOlderThan(90)

    End Sub

    ''' <summary>
    ''' Logs an information entry with identifier 1.
    ''' </summary>
    Public Sub WriteEntry(ByVal message As String)
        WriteEntry(message, evbeVia.Logger.LogEntryType.EntryInformation, 1)
    End Sub

    ''' <summary>
    ''' The escreve flag lets a caller keep the logging call in place and switch it off; False
    ''' writes nothing.
    ''' </summary>
    Public Sub WriteEntry(ByVal message As String, escreve As Boolean)
        If escreve Then WriteEntry(message, evbeVia.Logger.LogEntryType.EntryInformation, 1)
    End Sub

    ''' <summary>
    ''' Uses identifier 1 when the caller gives only a type.
    ''' </summary>
    Public Sub WriteEntry(ByVal message As String, tipo As evbeVia.Logger.LogEntryType)
        WriteEntry(message, tipo, 1)
    End Sub

    Public Sub WriteEntry(ByVal message As String, tipo As evbeVia.Logger.LogEntryType, escreve As Boolean)
        If escreve Then WriteEntry(message, tipo, 1)
    End Sub

    ''' <summary>
    ''' Every WriteEntry overload ends here. Tipo and identificador are numeric, so they are
    ''' concatenated into the SQL text as digits, while the timestamp, message, origin and user are
    ''' bound as parameters. The insert runs on its own short-lived connection, and any exception
    ''' from it is caught and discarded, so a logging failure does not reach the caller.
    ''' </summary>
    Public Sub WriteEntry(ByVal message As String, tipo As evbeVia.Logger.LogEntryType, identificador As Long)

        'PASSO 3
        'GRAVAR SQL
        ' monta uma string de insert
        Dim sSql As String
        sSql = String.Empty
        sSql += "INSERT INTO [isi_SysLog] " & vbCrLf
        sSql += "     ( " & vbCrLf
        sSql += "          [DataCriacao] " & vbCrLf
        sSql += "         ,[Tipo] " & vbCrLf
        sSql += "         ,[Mensagem] " & vbCrLf
        sSql += "         ,[Identificador] " & vbCrLf
        sSql += "         ,[Origem] " & vbCrLf
        sSql += "         ,[Utilizador] " & vbCrLf
        sSql += "     ) " & vbCrLf
        sSql += "VALUES " & vbCrLf
        sSql += "     ( " & vbCrLf
        sSql += "          @DataCriacao " & vbCrLf
        ' CStr on the enum gives its numeric value; for example, EntryWarning becomes "2", which
        ' fits the smallint column.
        sSql += "         ," & CStr(tipo) & "  " & vbCrLf
        sSql += "         ,@Mensagem  " & vbCrLf
        sSql += "         ," & CStr(identificador) & "  " & vbCrLf
        sSql += "         ,@Origem  " & vbCrLf
        sSql += "         ,@Utilizador  " & vbCrLf
        sSql += "     )  " & vbCrLf

        Try
            'passo 4
            Using connection As New SqlConnection(mConnstr)
                Using command As New SqlCommand(sSql)
                    command.Connection = connection
                    ' The creation time comes from the client clock, while the cleanup methods
                    ' compare it against the server's SYSDATETIME().
                    command.Parameters.AddWithValue("@DataCriacao", DateTime.Now)
                    ' Single quotes are stripped before storing, so "can't" is stored as "cant".
                    ' The If fallback supplies an empty string for the NOT NULL column if Replace
                    ' yields Nothing.
                    command.Parameters.AddWithValue("@Mensagem", If(Replace(message, Chr(39), ""), ""))
                    command.Parameters.AddWithValue("@Origem", If(mOrigem, ""))
                    command.Parameters.AddWithValue("@Utilizador", If(mUtilizador, ""))
                    connection.Open()
                    command.ExecuteNonQuery()
                    connection.Close()
                End Using
            End Using

        Catch ex As Exception

            'nada
        End Try

    End Sub

    ''' <summary>
    ''' Full form with an on/off flag; nothing is written when escreve is False.
    ''' </summary>
    Public Sub WriteEntry(ByVal message As String, tipo As evbeVia.Logger.LogEntryType, identificador As Long, escreve As Boolean)
        If escreve Then WriteEntry(message, tipo, identificador)
    End Sub

    ''' <summary>
    ''' No entry with that Id gives an entry with Id -1, and a failed query gives Nothing.
    ''' </summary>
    Public Function ReadEntryById(Id As Long) As LogEntry
        ' The placeholder is assigned only after Fill returns, which is why an exception leaves
        ' the result as Nothing.
        Dim result As LogEntry = Nothing
        Dim dt As New DataTable

        Try
            Using da As New SqlDataAdapter("SELECT [Id], [DataCriacao], [Tipo], [Mensagem], [Identificador], [Origem], [Utilizador] FROM isi_SysLog WHERE [Id]=@Id", mConnstr)
                ' Id is bound as a parameter, so the query text never changes.
                da.SelectCommand.Parameters.AddWithValue("@Id", Id)
                da.Fill(dt)
            End Using
            result = New LogEntry With {.Id = -1}
            If dt.Rows.Count > 0 Then
                Preenche(result, dt.Rows(0))
            End If
        Catch ex As Exception

        End Try

        Return result
    End Function

    ''' <summary>
    ''' Copies seven columns into the LogEntry by column name. Every query that feeds it must
    ''' therefore select Id, DataCriacao, Tipo, Mensagem, Identificador, Origem and Utilizador.
    ''' </summary>
    Private Shared Sub Preenche(result As LogEntry, dr As DataRow)
        result.Id = dr.Item("Id")
        result.DataCriacao = dr.Item("DataCriacao")
        result.Tipo = dr.Item("Tipo")
        result.Message = dr.Item("Mensagem")
        result.Identificador = dr.Item("Identificador")
        result.Origem = dr.Item("Origem")
        result.Utilizador = dr.Item("Utilizador")
    End Sub

    ''' <summary>
    ''' Returns the newest matching entry, the one with the highest Id. An empty Origem turns off
    ''' the origin filter and identificador -1 turns off the identifier filter, so ("", -1) returns
    ''' the newest entry overall. No match gives Id -1, and a failed query returns a blank LogEntry
    ''' whose Id was never set.
    ''' </summary>
    Public Function ReadEntryLast(Origem As String, identificador As Long) As LogEntry

        Dim result As New LogEntry
        Dim sss As String = String.Empty

        Dim sSql As String = String.Empty
        Dim sOrigem As String = String.Empty
        Dim sIdentificador As String = String.Empty
        Dim sWhere As String = String.Empty
        Dim dt As DataTable = Nothing

        ' string Origem
        If Origem <> "" Then
            sOrigem = "[Origem]=@Origem "
        End If

        ' string identificador
        If identificador <> -1 Then
            ' The identifier is a Long, so it enters the text as digits; for example, 7 gives
            ' "[Identificador]=7 ".
            sIdentificador = "[Identificador]=" & identificador & " "
        End If

        ' Covers the four combinations of the two optional filters. None gives no WHERE at all,
        ' and one filter gives that condition alone. Both are joined with AND; for example, Origem
        ' "A" with identificador 7 gives "WHERE [Origem]=@Origem AND [Identificador]=7".
        If sOrigem = "" And sIdentificador = "" Then
            sWhere = String.Empty

        ElseIf sOrigem <> "" And sIdentificador <> "" Then
            sWhere = "WHERE   " & sOrigem & " AND " & sIdentificador
        ElseIf sOrigem <> "" And sIdentificador = "" Then
            sWhere = "WHERE   " & sOrigem
        ElseIf sOrigem = "" And sIdentificador <> "" Then
            sWhere = "WHERE   " & sIdentificador
        End If

        '''''''
        'get last identificador

        sSql += "SELECT TOP 1  [Id], [DataCriacao], [Tipo], [Mensagem], [Identificador], [Origem], [Utilizador]  " & vbCrLf
        sSql += "FROM     isi_SysLog  " & vbCrLf
        sSql += sWhere & vbCrLf
        ' With TOP 1, descending Id picks the most recently inserted matching row, because Id is
        ' an identity column.
        sSql += "ORDER BY [Id] DESC  " & vbCrLf

        Try
            dt = New DataTable
            'passo 4
            Using connection As New SqlConnection(mConnstr)
                connection.Open()
                Using da As New SqlDataAdapter(sSql, connection)
                    ' The @Origem parameter is added only when the origin condition is in the
                    ' text, keeping the SQL and its parameters in step.
                    If sOrigem <> "" Then da.SelectCommand.Parameters.AddWithValue("@Origem", Origem)
                    da.Fill(dt)
                End Using
                connection.Close()

                ' An empty result means no match, marked with Id -1 for callers to test.
                If dt.Rows.Count = 0 Then
                    result.Id = -1
                Else
                    Preenche(result, dt.Rows(0))
                End If
            End Using
        Catch ex As Exception

        End Try

        Return result
    End Function

    ''' <summary>
    ''' Tells whether any error entry (Tipo 1) has an Id greater than from, optionally limited to
    ''' one origin. Passing an Id from ReadEntryLast therefore checks for errors logged after that
    ''' entry. Unlike the other readers, this one passes failures back to the caller.
    ''' </summary>
    Public Function ExistEntryErrors(from As Long, Origem As String) As Boolean

        Dim result As Boolean = False
        Dim sss As String = String.Empty

        Dim sSql As String = String.Empty
        Dim sOrigem As String = String.Empty
        Dim sId As String = String.Empty
        Dim sWhere As String = String.Empty
        Dim dt As DataTable = Nothing

        ' string Origem
        If Origem <> "" Then
            sOrigem = "[Origem]=@Origem "
        End If


        ' apanho todos desde 
        sId = "[Id] >" & from & " "


        ' With from = 100 and Origem "A", the clause becomes "WHERE [Origem]=@Origem AND [Id] >100
        ' AND Tipo = 1".
        If sOrigem = "" And sId = "" Then
            sWhere = "WHERE Tipo = 1 "

        ElseIf sOrigem <> "" And sId <> "" Then
            sWhere = "WHERE   " & sOrigem & " AND " & sId & " AND Tipo = 1 "
        ElseIf sOrigem <> "" And sId = "" Then
            sWhere = "WHERE   " & sOrigem & " AND Tipo = 1 "
        ElseIf sOrigem = "" And sId <> "" Then
            sWhere = "WHERE   " & sId & " AND Tipo = 1 "
        End If

        ' COUNT returns one row even when nothing matches, so the answer depends on the count
        ' value, not on the row count.
        sSql += "SELECT" & vbTab & "COUNT([Id])  " & vbCrLf
        sSql += "FROM     isi_SysLog  " & vbCrLf
        sSql += sWhere & vbCrLf

        Try
            dt = New DataTable
            'passo 4
            Using connection As New SqlConnection(mConnstr)
                connection.Open()
                Using da As New SqlDataAdapter(sSql, connection)
                    If sOrigem <> "" Then da.SelectCommand.Parameters.AddWithValue("@Origem", Origem)
                    da.Fill(dt)
                End Using
                connection.Close()
            End Using

            ' A count of zero returns False and any positive count returns True; for example, 3
            ' errors give True.
            If dt.Rows.Count = 0 OrElse CInt(dt.Rows(0).Item(0)) = 0 Then
                result = False

            Else
                result = True
            End If
        Catch ex As Exception
            ' Rethrown, so a database failure reaches the caller instead of being read as "no
            ' errors".
            Throw ex
        End Try

        Return result
    End Function

    ''''''''''''''''''''''''''''''''''''''''
    ''''''''''''''''''''''''''''''''''''''''
    Private Function CleanEntrysOlderThan(Numdias As Integer) As Boolean

        ' Assumo verdade
        CleanEntrysOlderThan = True

        ' Archives live entries older than Numdias days into history and deletes them from the
        ' live table, in one batch. The function's value starts True and becomes False only if the
        ' batch throws.
        Dim sSql As String
        sSql = String.Empty

        Try

            ' XACT_ABORT makes a run-time error abort the batch. A failed INSERT, such as a
            ' duplicate Id in history, therefore stops before the DELETE can remove rows that were
            ' not copied.
            sSql += "SET XACT_ABORT ON;" & vbCrLf
            sSql += "INSERT INTO" & vbTab & "[isi_SysLogHist] " & vbCrLf
            ' SELECT * relies on both tables having the same columns in the same order, as
            ' TableCreate defines them. The history Id is not an identity, so the live Ids are
            ' kept.
            sSql += "     SELECT      *  " & vbCrLf
            sSql += "     FROM        [isi_SysLog]  " & vbCrLf
            ' Both statements use the same age test; with Numdias 30, entries from the last 30
            ' days of server time stay and older ones move.
            sSql += "     WHERE       (datacriacao < DATEADD(day, -" & Numdias & ", SYSDATETIME())) " & vbCrLf
            sSql += "     ORDER BY    isi_SysLog.Id  " & vbCrLf
            sSql += ";" & vbCrLf
            sSql += "DELETE FROM [isi_SysLog] WHERE (datacriacao < DATEADD(day, -" & Numdias & ", SYSDATETIME())) " & vbCrLf
            Using connection As New SqlConnection(mConnstr)
                Using command As New SqlCommand(sSql)
                    command.Connection = connection
                    connection.Open()
                    command.ExecuteNonQuery()
                    connection.Close()
                End Using
            End Using

        Catch ex As Exception
            CleanEntrysOlderThan = False
        End Try

        Return CleanEntrysOlderThan
    End Function

    ''''''''''''''''''''''''''''''''''''''''
    ''''''''''''''''''''''''''''''''''''''''
    Private Function CleanEntrysHistOlderThan(Numdias As Integer) As Boolean

        ' Assumo verdade
        CleanEntrysHistOlderThan = True

        ' Permanently deletes history rows older than Numdias days. Returns False only if the
        ' delete throws.
        Dim sSql As String
        sSql = String.Empty

        Try
            sSql += "DELETE FROM [isi_SysLogHist] WHERE (datacriacao < DATEADD(day, -" & Numdias & ", SYSDATETIME())) " & vbCrLf
            Using connection As New SqlConnection(mConnstr)
                Using command As New SqlCommand(sSql)
                    command.Connection = connection
                    connection.Open()
                    command.ExecuteNonQuery()
                    connection.Close()
                End Using
            End Using

        Catch ex As Exception
            CleanEntrysHistOlderThan = False
        End Try

        Return CleanEntrysHistOlderThan
    End Function

    ''''''''''''''''''''''''''''''''''''''''
    ''''''''''''''''''''''''''''''''''''''''
    Public Function MoveTopEntrysToHist(NumElements As Integer) As Boolean

        ' Assumo verdade
        MoveTopEntrysToHist = True

        ' Copies the NumElements entries with the lowest Ids to history, then deletes those
        ' entries from the log.
        Dim sSql As String
        sSql = String.Empty

        Try

            ' As in the age-based archive, an error in the copy aborts the batch before the delete
            ' runs.
            sSql += "SET XACT_ABORT ON;" & vbCrLf
            sSql += "INSERT INTO" & vbTab & "[isi_SysLogHist] " & vbCrLf
            ' Both TOP clauses order by ascending Id, so they pick the same lowest Ids. For
            ' example, NumElements 500 with Ids 1 to 900 moves Ids 1 to 500 and leaves 501 to 900.
            sSql += "     SELECT      TOP ( " & CStr(NumElements) & ") *  " & vbCrLf
            sSql += "     FROM        [isi_SysLog]  " & vbCrLf
            sSql += "     ORDER BY    isi_SysLog.Id  " & vbCrLf
            sSql += ";" & vbCrLf
            sSql += " DELETE  FROM [isi_SysLog] WHERE [Id] IN " & vbCrLf
            sSql += "     (SELECT TOP ( " & CStr(NumElements) & ") [Id] FROM [isi_SysLog] ORDER BY [Id])  " & vbCrLf

            Using connection As New SqlConnection(mConnstr)
                Using command As New SqlCommand(sSql)
                    command.Connection = connection
                    connection.Open()
                    command.ExecuteNonQuery()
                    connection.Close()
                End Using
            End Using

        Catch ex As Exception
            MoveTopEntrysToHist = False
        End Try

        Return MoveTopEntrysToHist
    End Function

    ''' <summary>
    ''' Returns entries with Id greater than from, newest creation time first. They are filtered
    ''' optionally by origin (empty turns it off) and by identifier (-1 turns it off), plus a
    ''' TipoDescr label column. A failed query returns an empty DataTable, because the table is
    ''' created before the connection opens.
    ''' </summary>
    Public Function ReadEntrys(from As Long, Origem As String, identificador As Long) As DataTable

        Dim result As DataTable = Nothing
        Dim sss As String = String.Empty

        Dim sSql As String = String.Empty
        Dim sOrigem As String = String.Empty
        Dim sIdentificador As String = String.Empty
        Dim sId As String = String.Empty
        Dim sWhere As String = String.Empty

        ' string id
        ' apanho todos desde 
        sId = "[Id] >" & from & " "

        ' string Origem
        If Origem <> "" Then
            sOrigem = "[Origem]=@Origem "
        End If

        ' string identificador
        If identificador <> -1 Then
            sIdentificador = "[Identificador]=" & identificador & " "
        End If

        If sOrigem = "" And sIdentificador = "" Then
            ' The Id condition is always included, so every combination produces a WHERE. From 0
            ' with no other filter gives "WHERE [Id] >0 ", which returns every row because
            ' identity Ids start at 1.
            sWhere = "WHERE   " & sId

        ElseIf sOrigem <> "" And sIdentificador <> "" Then
            sWhere = "WHERE   " & sOrigem & " AND " & sIdentificador & " AND " & sId
        ElseIf sOrigem <> "" And sIdentificador = "" Then
            sWhere = "WHERE   " & sOrigem & " AND " & sId
        ElseIf sOrigem = "" And sIdentificador <> "" Then
            sWhere = "WHERE   " & sIdentificador & " AND " & sId
        End If


        ' The CASE maps 1, 2 and 4 to labels matching LogEntryType; any other Tipo leaves
        ' TipoDescr NULL.
        sSql += "SELECT" & vbTab & "[Id], [DataCriacao], [Tipo], " &
            "CASE WHEN Tipo=1 THEN 'Erro' WHEN Tipo=4 THEN 'Informação' WHEN Tipo=2 THEN 'Aviso' END TipoDescr, " &
            "[Mensagem], [identificador], [Origem], [Utilizador]  " & vbCrLf
        sSql += "FROM     isi_SysLog  " & vbCrLf
        sSql += sWhere & vbCrLf
        ' Sorted by creation time rather than Id, so the newest entries come first.
        sSql += "ORDER BY [DataCriacao] DESC  " & vbCrLf


        Try
            result = New DataTable
            'passo 4
            Using connection As New SqlConnection(mConnstr)
                connection.Open()
                Using da As New SqlDataAdapter(sSql, connection)
                    If sOrigem <> "" Then da.SelectCommand.Parameters.AddWithValue("@Origem", Origem)
                    da.Fill(result)
                End Using
                connection.Close()
            End Using
        Catch ex As Exception

        End Try

        Return result
    End Function

    ''' <summary>
    ''' Same as ReadEntrys, except the lower bound is a date, and only the calendar day of from is
    ''' used. A from value at 14:30 still includes everything from midnight of that day.
    ''' </summary>
    Public Function ReadEntrysByDate(from As Date, Origem As String, identificador As Long) As DataTable

        Dim result As DataTable = Nothing
        Dim sss As String = String.Empty

        Dim sSql As String = String.Empty
        Dim sOrigem As String = String.Empty
        Dim sIdentificador As String = String.Empty
        Dim sId As String = String.Empty
        Dim sWhere As String = String.Empty

        ' string id
        ' apanho todos desde 
        sId = "[DataCriacao] >= " & " CONVERT(DATETIME, '" & from.ToString("yyyy-MM-dd") & " 00:00:00', 102) "

        ' string Origem
        If Origem <> "" Then
            sOrigem = "[Origem]=@Origem "
        End If

        ' string identificador
        If identificador <> -1 Then
            sIdentificador = "[Identificador]=" & identificador & " "
        End If

        If sOrigem = "" And sIdentificador = "" Then
            sWhere = "WHERE   " & sId

        ElseIf sOrigem <> "" And sIdentificador <> "" Then
            sWhere = "WHERE   " & sOrigem & " AND " & sIdentificador & " AND " & sId
        ElseIf sOrigem <> "" And sIdentificador = "" Then
            sWhere = "WHERE   " & sOrigem & " AND " & sId
        ElseIf sOrigem = "" And sIdentificador <> "" Then
            sWhere = "WHERE   " & sIdentificador & " AND " & sId
        End If


        sSql += "SELECT" & vbTab & "[Id], [DataCriacao], [Tipo], " &
            "CASE WHEN Tipo=1 THEN 'Erro' WHEN Tipo=4 THEN 'Informação' WHEN Tipo=2 THEN 'Aviso' END TipoDescr, " &
            "[Mensagem], [identificador], [Origem], [Utilizador]  " & vbCrLf
        sSql += "FROM     isi_SysLog  " & vbCrLf
        sSql += sWhere & vbCrLf
        sSql += "ORDER BY [DataCriacao] DESC  " & vbCrLf


        Try
            result = New DataTable
            'passo 4
            Using connection As New SqlConnection(mConnstr)
                connection.Open()
                Using da As New SqlDataAdapter(sSql, connection)
                    If sOrigem <> "" Then da.SelectCommand.Parameters.AddWithValue("@Origem", Origem)
                    da.Fill(result)
                End Using
                connection.Close()
            End Using
        Catch ex As Exception

        End Try

        Return result
    End Function

    ''' <summary>
    ''' Copies the whole live table to history, then removes from the live table only the rows whose
    ''' Id now appears in history. If the copy fails, nothing is deleted. If either step reports
    ''' False, the Result carries the error type and a message; otherwise it is returned as
    ''' constructed.
    ''' </summary>
    Public Function MoveAllEntrysToHist() As Result
        Dim r As New Result()

        'Copiar Tudo
        If CopyAllToHist() Then
            ' tudo copiado 
            ' limpo All 
            If TableClean(mLogName) Then
                'ok
            Else
                'houve erro 
                r.Tipo = Result.EnumResultType.error
                r.Mensagem = "Não foi possivel limpar histórico de Logs."
            End If
        Else
            ' erro 
            r.Tipo = Result.EnumResultType.error
            r.Mensagem = "Não foi possivel Copiar logs para historico."
        End If
        Return r
    End Function

#Region "CRUD"

    ''' <summary>
    ''' Queries the connection's "Tables" schema collection, whose four restrictions are catalog,
    ''' schema, table name and type. Only the name is filled, so a table of that name under any
    ''' schema counts. Any failure, including an unreachable server, reports False, and the
    ''' constructor then tries to create the table.
    ''' </summary>
    Private Function TableExists(tablename As String) As Boolean

        Dim result As Boolean = False
        Dim schema As DataTable = Nothing
        Dim parms As String() = New String(3) {}

        Try
            'passo 4
            Using connection As New SqlConnection(mConnstr)
                connection.Open()
                ' Index 2 is the table-name restriction; the other slots stay Nothing and do not
                ' restrict.
                parms(2) = tablename
                schema = connection.GetSchema("Tables", parms)
                If schema.Rows.Count = 0 Then
                    result = False
                Else
                    result = True
                End If
                connection.Close()
                schema.Dispose()
            End Using
        Catch ex As Exception

        End Try
        Return result
    End Function

    ''' <summary>
    ''' Creates the live table, or the history table for any other name, with the same seven
    ''' columns. Exceptions, such as the table already existing, are caught and ignored.
    ''' </summary>
    Private Function TableCreate(tablename As String) As Boolean

        Dim result As Boolean
        Dim sSql As String = String.Empty

        Try
            'Monta SQL para criar tabela
            If tablename = mLogName Then
                ' tabela de Log
                sSql += "CREATE TABLE [dbo].[isi_SysLog] " & vbCrLf
                sSql += "    ( " & vbCrLf
                ' IDENTITY(1,1) numbers live entries from 1 upward, which the Id-ordered reads and
                ' moves depend on.
                sSql += "       [Id] [int] IDENTITY(1,1), " & vbCrLf
                sSql += "       [DataCriacao] [datetime] NOT NULL, " & vbCrLf
                sSql += "       [Tipo] [smallint] NOT NULL, " & vbCrLf
                sSql += "       [Mensagem] [nvarchar](4000) NOT NULL, " & vbCrLf
                sSql += "       [Identificador] [int] NOT NULL, " & vbCrLf
                sSql += "       [Origem] [nvarchar](250) NOT NULL, " & vbCrLf
                sSql += "       [Utilizador] [nvarchar](250) NULL, " & vbCrLf
                sSql += "       CONSTRAINT [PK_isi_SysLog] PRIMARY KEY CLUSTERED  " & vbCrLf
                sSql += "           ( " & vbCrLf
                sSql += "               [Id] Asc " & vbCrLf
                sSql += "           ) " & vbCrLf
                sSql += "       WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY] " & vbCrLf
                sSql += "    ) " & vbCrLf
                sSql += "    ON [PRIMARY] " & vbCrLf
            Else
                ' tabela de histórico
                sSql += "CREATE TABLE [dbo].[isi_SysLogHist] " & vbCrLf
                sSql += "    ( " & vbCrLf
                ' A plain int rather than an IDENTITY, so INSERT ... SELECT * can copy live Id
                ' values. The primary key then rejects a second copy of the same Id.
                sSql += "       [Id] [int] NOT NULL, " & vbCrLf
                sSql += "       [DataCriacao] [datetime] NOT NULL, " & vbCrLf
                sSql += "       [Tipo] [smallint] NOT NULL, " & vbCrLf
                sSql += "       [Mensagem] [nvarchar](4000) NOT NULL, " & vbCrLf
                sSql += "       [Identificador] [int] NOT NULL, " & vbCrLf
                sSql += "       [Origem] [nvarchar](250) NOT NULL, " & vbCrLf
                sSql += "       [Utilizador] [nvarchar](250) NULL, " & vbCrLf
                sSql += "       CONSTRAINT [PK_isi_SysLogHist] PRIMARY KEY CLUSTERED  " & vbCrLf
                sSql += "           ( " & vbCrLf
                sSql += "               [Id] Asc " & vbCrLf
                sSql += "           ) " & vbCrLf
                sSql += "       WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY] " & vbCrLf
                sSql += "    ) " & vbCrLf
                sSql += "    ON [PRIMARY] " & vbCrLf
            End If

            'Cria a tabela 

            Using connection As New SqlConnection(mConnstr)
                Using command As New SqlCommand(sSql)
                    command.Connection = connection
                    connection.Open()
                    command.ExecuteNonQuery()
                    connection.Close()
                End Using
            End Using
        Catch ex As Exception

        End Try

        Return result
    End Function

    ''' <summary>
    ''' Drops the named table in the dbo schema if it exists, returning True when the command runs
    ''' without error. The name is concatenated into the SQL text, so it must be a bare table name.
    ''' </summary>
    Private Function TableDelete(tablename As String) As Boolean

        Dim result As Boolean = False
        Dim sSql As String = String.Empty

        Try
            ' delete full table
            sSql = "IF OBJECT_ID('dbo." & tablename & "', 'U') IS NOT NULL "
            sSql += "BEGIN "
            sSql += "DROP TABLE dbo." & tablename & " "
            sSql += "END"
            Using connection As New SqlConnection(mConnstr)
                Using command As New SqlCommand(sSql)
                    command.Connection = connection
                    connection.Open()
                    command.ExecuteNonQuery()
                    connection.Close()
                End Using
            End Using
            result = True
        Catch ex As Exception

        End Try

        Return result
    End Function

    ''''''''''''''''''''''''''''''''''''''''
    ''''''''''''''''''''''''''''''''''''''''
    Private Function CopyAllToHist() As Boolean

        ' Assumo verdade
        CopyAllToHist = True

        ' Copies every live row into history without deleting anything. If any copied Id is
        ' already in history, the primary key fails the whole insert and the method returns False.
        Dim sSql As String
        sSql = String.Empty

        Try

            sSql += "INSERT INTO" & vbTab & "[isi_SysLogHist] " & vbCrLf
            sSql += "     SELECT      *  " & vbCrLf
            sSql += "     FROM        [isi_SysLog]  " & vbCrLf
            sSql += "     ORDER BY    isi_SysLog.Id  " & vbCrLf

            Using connection As New SqlConnection(mConnstr)
                Using command As New SqlCommand(sSql)
                    command.Connection = connection
                    connection.Open()
                    command.ExecuteNonQuery()
                    connection.Close()
                End Using
            End Using

        Catch ex As Exception
            CopyAllToHist = False
        End Try

        Return CopyAllToHist
    End Function

    ''''''''''''''''''''''''''''''''''''''''
    ''''''''''''''''''''''''''''''''''''''''
    Private Function TableClean(tablename As String) As Boolean

        ' Assumo verdade
        TableClean = True

        ' For the live table, deletes only the rows whose Id exists in history, so entries written
        ' after the copy stay in the live table. For any other name it empties history entirely.
        ' Returns False only if the delete throws.
        Dim sSql As String
        sSql = String.Empty

        Try

            If tablename = mLogName Then
                sSql = "DELETE FROM [isi_SysLog] WHERE [Id] IN (SELECT [Id] FROM [isi_SysLogHist]) " & vbCrLf
            Else
                sSql = "DELETE FROM [isi_SysLogHist] " & vbCrLf
            End If

            Using connection As New SqlConnection(mConnstr)
                Using command As New SqlCommand(sSql)
                    command.Connection = connection
                    connection.Open()
                    command.ExecuteNonQuery()
                    connection.Close()
                End Using
            End Using

        Catch ex As Exception
            TableClean = False
        End Try

        Return TableClean
    End Function

#End Region

End Class
