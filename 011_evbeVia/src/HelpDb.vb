Imports System.Data.SqlClient
Imports System.Reflection

''' <summary>
''' Classe de acesso á Base de dados velvovo para pesquisa de campos de lookup (tabelas Sage e velvovo)
''' </summary>
''' <remarks></remarks>
Public Class HelpDb
    ''' <summary>
    ''' The placeholders are, in order: server, catalog, user id and password. SqlDataBaseExists
    ''' fills the catalog slot with an empty string so that it can connect without choosing a
    ''' database.
    ''' </summary>
    Const Connstr As String = "data source={0};initial catalog={1};persist security info=True;user id={2};password={3};"
    ''' <summary>
    ''' These four shared values are read by every data method in this class through
    ''' DbSysBuildConnectionString, so they act as process-wide configuration for all later calls.
    ''' </summary>
    Public Shared Property DbServer() As String = String.Empty
    Public Shared Property DbDataBase() As String = String.Empty
    Public Shared Property DbUserId() As String = String.Empty
    Public Shared Property DbPassword() As String = String.Empty

    ''' <summary>
    ''' Fills the Connstr template from the four shared properties on every call, so any change to
    ''' them takes effect on the next query. The properties start empty, so they must be set before
    ''' the first data call; otherwise the string still formats but opening a connection fails. For
    ''' example, server "SRV01", database "DADOS", user "app" and password "pw" give "data
    ''' source=SRV01;initial catalog=DADOS;persist security info=True;user id=app;password=pw;".
    ''' </summary>
    Public Shared Function DbSysBuildConnectionString() As String
        Return String.Format(Connstr, DbServer, DbDataBase, DbUserId, DbPassword)
    End Function

    ''' <summary>
    ''' Returns DefaultValue when Value is Nothing or DBNull and Value otherwise. It is typically
    ''' used to read DataRow fields; for example, NotNull(Of Object)(DBNull.Value, "") returns ""
    ''' and NotNull(Of Object)(5, 0) returns 5.
    ''' </summary>
    Public Shared Function NotNull(Of t)(Value As t, DefaultValue As t) As t
        If Value Is Nothing OrElse IsDBNull(Value) Then
            Return DefaultValue
        Else
            Return Value
        End If
    End Function

    ''' <summary>
    ''' Uses reflection on c to list its public properties and reads each one from o, so o must be
    ''' an instance of c or a derived type. Each property produces "Name = value " followed by CrLf;
    ''' for example, Id=5 and Nome="A" give "Id = 5 \r\nNome = A \r\n". A type with no public
    ''' properties gives an empty string, and the order of the lines follows GetProperties, which
    ''' does not guarantee declaration order.
    ''' </summary>
    Public Shared Function DataClassToString(c As Type, o As Object) As String
        Dim str As String = String.Empty
        Dim piInstance As PropertyInfo() = c.GetProperties()
        For Each p As PropertyInfo In piInstance
            str &= String.Format("{0} = {1} ", p.Name, p.GetValue(o)) & ControlChars.CrLf
        Next
        Return str
    End Function

    ''' <summary>
    ''' Drops dbo.tablename only when a user table (type 'U') with that name exists, so a missing
    ''' table is not an error. Returns True once the batch has run and False when any exception
    ''' occurs, because the exception is caught and discarded here.
    ''' </summary>
    Private Shared Function TableDelete(tablename As String) As Boolean
        Dim bRet As Boolean = False
        Dim cmdText As String = String.Empty
        Try
            cmdText = "IF OBJECT_ID('dbo." & tablename & "', 'U') IS NOT NULL "
            cmdText &= "BEGIN "
            cmdText &= "DROP TABLE dbo." & tablename & " "
            cmdText &= "END"
            Using conn As New SqlConnection(DbSysBuildConnectionString)
                Using cmd As New SqlCommand(cmdText)
                    cmd.Connection = conn
                    conn.Open()
                    cmd.ExecuteNonQuery()
                    conn.Close()
                End Using
            End Using
            bRet = True
        Catch ex As Exception
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' Queries the connection schema instead of the table itself, so no permission on the table is
    ''' needed. Returns False both when no table matches and when the connection or query fails,
    ''' because exceptions are discarded; callers cannot tell an absent table from an unreachable
    ''' server.
    ''' </summary>
    Private Shared Function TableExists(tablename As String) As Boolean
        Dim bRet As Boolean = False
        Dim dt As DataTable = Nothing
        ' The restriction array for the "Tables" collection has four slots: catalog, schema, table
        ' name and table type. Only slot 2 (the name) is set, so a table with that name in any
        ' schema, or a view, counts as a match.
        Dim restrictions = New String(3) {}
        Try
            Using conn As New SqlConnection(DbSysBuildConnectionString)
                conn.Open()
                restrictions(2) = tablename
                dt = conn.GetSchema("Tables", restrictions)
                If dt.Rows.Count = 0 Then
                    bRet = False
                Else
                    bRet = True
                End If
                conn.Close()
                dt.Dispose()
            End Using
        Catch ex As Exception
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' Builds SELECT * FROM DOCGCCAB and adds WHERE and ORDER BY only when the matching argument is
    ''' non-empty; both arguments are inserted as raw SQL text without their keywords. For example,
    ''' where "SERIE='A'" and order "NNUMDOC DESC" produce "... WHERE SERIE='A' ... ORDER BY NNUMDOC
    ''' DESC". In VB, Nothing = "" is True, so Nothing behaves like an empty string. When no rows
    ''' match, an empty but column-shaped DataTable is returned, and errors are rethrown to the
    ''' caller.
    ''' </summary>
    Public Shared Function DocGcCabGenericGet(where As String, order As String) As DataTable
        Dim dt As New DataTable
        Dim sql As String = String.Empty
        sql &= "SELECT	 * " & vbCrLf
        sql &= "FROM      [DOCGCCAB]    " & vbCrLf
        sql &= IIf(where = "", "", "WHERE " & where) & vbCrLf
        sql &= IIf(order = "", "", "ORDER BY " & order) & vbCrLf
        Try
            Using conn As New SqlConnection(DbSysBuildConnectionString)
                conn.Open()
                Using da As New SqlDataAdapter(sql, conn)
                    da.Fill(dt)
                End Using
                conn.Close()
            End Using
        Catch ex As Exception
            Throw ex
        End Try
        Return dt
    End Function

    ''' <summary>
    ''' Works the same way as DocGcCabGenericGet, but against DOCCCCAB. The where and order
    ''' fragments are raw SQL and are skipped when empty.
    ''' </summary>
    Public Shared Function DocCcCabGenericGet(where As String, order As String) As DataTable
        Dim dt As New DataTable
        Dim sql As String = String.Empty
        sql &= "SELECT	 * " & vbCrLf
        sql &= "FROM      [DOCCCCAB]    " & vbCrLf
        sql &= IIf(where = "", "", "WHERE " & where) & vbCrLf
        sql &= IIf(order = "", "", "ORDER BY " & order) & vbCrLf
        Try
            Using conn As New SqlConnection(DbSysBuildConnectionString)
                conn.Open()
                Using da As New SqlDataAdapter(sql, conn)
                    da.Fill(dt)
                End Using
                conn.Close()
            End Using
        Catch ex As Exception
            Throw ex
        End Try
        Return dt
    End Function

    ''' <summary>
    ''' Reads rows from IMPRESSA with the same optional WHERE and ORDER BY fragments.
    ''' ImpressaGenericInsert and ImpressaGenericDel write to and delete from this table.
    ''' </summary>
    Public Shared Function ImpressaGenericGet(where As String, order As String) As DataTable
        Dim dt As New DataTable
        Dim sql As String = String.Empty
        sql &= "SELECT	 * " & vbCrLf
        sql &= "FROM      [IMPRESSA]    " & vbCrLf
        sql &= IIf(where = "", "", "WHERE " & where) & vbCrLf
        sql &= IIf(order = "", "", "ORDER BY " & order) & vbCrLf
        Try
            Using conn As New SqlConnection(DbSysBuildConnectionString)
                conn.Open()
                Using da As New SqlDataAdapter(sql, conn)
                    da.Fill(dt)
                End Using
                conn.Close()
            End Using
        Catch ex As Exception
            Throw ex
        End Try
        Return dt
    End Function


    ''' <summary>
    ''' Inserts one IMPRESSA row. The integer arguments are written into the statement as numeric
    ''' literals, while the four string arguments go in as parameters, and a Nothing string is
    ''' stored as an empty string rather than NULL. Server errors, such as a duplicate key, are
    ''' rethrown.
    ''' </summary>
    Public Shared Sub ImpressaGenericInsert(CHAVE As Integer, UTILIZ As String, TPDOC As String, ANO As Integer, SERIE As String, NUMDOC As Integer, NUMVIA As Integer, CERT As String)
        Dim sql As String = String.Empty
        sql &= "INSERT INTO [IMPRESSA] " & vbCrLf
        sql &= "           ([CHAVE] " & vbCrLf
        sql &= "           ,[UTILIZ] " & vbCrLf
        sql &= "           ,[TPDOC] " & vbCrLf
        sql &= "           ,[ANO] " & vbCrLf
        sql &= "           ,[SERIE] " & vbCrLf
        sql &= "           ,[NUMDOC] " & vbCrLf
        sql &= "           ,[NUMVIA] " & vbCrLf
        sql &= "           ,[CERT]) " & vbCrLf
        sql &= "     VALUES " & vbCrLf
        sql &= "           ( " & CHAVE & "  " & vbCrLf
        sql &= "           ,@UTILIZ   " & vbCrLf
        sql &= "           ,@TPDOC " & vbCrLf
        sql &= "           , " & ANO & " " & vbCrLf
        sql &= "           ,@SERIE " & vbCrLf
        sql &= "           , " & NUMDOC & " " & vbCrLf
        sql &= "           , " & NUMVIA & " " & vbCrLf
        sql &= "           ,@CERT ) " & vbCrLf

        Try
            Using conn As New SqlConnection(DbSysBuildConnectionString)
                Using cmd As New SqlCommand(sql)
                    cmd.Parameters.AddWithValue("@UTILIZ", If(UTILIZ, String.Empty))
                    cmd.Parameters.AddWithValue("@TPDOC", If(TPDOC, String.Empty))
                    cmd.Parameters.AddWithValue("@SERIE", If(SERIE, String.Empty))
                    cmd.Parameters.AddWithValue("@CERT", If(CERT, String.Empty))
                    cmd.Connection = conn
                    conn.Open()
                    cmd.ExecuteNonQuery()
                    conn.Close()
                End Using
            End Using
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the IMPRESSA rows that match the raw where fragment. An empty or Nothing where
    ''' produces a DELETE with no WHERE clause, which removes every row in the table.
    ''' </summary>
    Public Shared Sub ImpressaGenericDel(where As String)
        Dim sql As String = String.Empty
        sql &= "DELETE FROM [IMPRESSA]" & vbCrLf
        sql &= IIf(where = "", "", "WHERE " & where) & vbCrLf

        Try
            Using conn As New SqlConnection(DbSysBuildConnectionString)
                Using cmd As New SqlCommand(sql)
                    cmd.Connection = conn
                    conn.Open()
                    cmd.ExecuteNonQuery()
                    conn.Close()
                End Using
            End Using
        Catch ex As Exception
            Throw ex
        End Try
    End Sub


    ''' <summary>
    ''' Reads rows from the TPDOC table, using the same optional where and order fragments as the
    ''' other generic getters.
    ''' </summary>
    Public Shared Function TpDocGenericGet(where As String, order As String) As DataTable
        Dim dt As New DataTable
        Dim sql As String = String.Empty
        sql &= "SELECT	 * " & vbCrLf
        sql &= "FROM      [TPDOC]    " & vbCrLf
        sql &= IIf(where = "", "", "WHERE " & where) & vbCrLf
        sql &= IIf(order = "", "", "ORDER BY " & order) & vbCrLf
        Try
            Using conn As New SqlConnection(DbSysBuildConnectionString)
                conn.Open()
                Using da As New SqlDataAdapter(sql, conn)
                    da.Fill(dt)
                End Using
                conn.Close()
            End Using
        Catch ex As Exception
            Throw ex
        End Try
        Return dt
    End Function

    ''' <summary>
    ''' Reads rows from ARTIGOS. The leading space in the statement is harmless, and the optional
    ''' fragments are appended on their own lines.
    ''' </summary>
    Public Shared Function ArtigosGenericQuery(where As String, order As String) As DataTable
        Dim dt As New DataTable
        Dim sql As String = String.Empty
        sql &= " SELECT * FROM [ARTIGOS] " & vbCrLf
        sql &= IIf(where = "", "", "WHERE " & where) & vbCrLf
        sql &= IIf(order = "", "", "ORDER BY " & order) & vbCrLf
        Try
            Using conn As New SqlConnection(DbSysBuildConnectionString)
                conn.Open()
                Using da As New SqlDataAdapter(sql, conn)
                    da.Fill(dt)
                End Using
                conn.Close()
            End Using
        Catch ex As Exception
            Throw ex
        End Try
        Return dt
    End Function

    ''' <summary>
    ''' Reads rows from CLIENTES, building the statement the same way as ArtigosGenericQuery.
    ''' </summary>
    Public Shared Function ClientesGenericQuery(where As String, order As String) As DataTable
        Dim dt As New DataTable
        Dim sql As String = String.Empty
        sql &= " SELECT * FROM [CLIENTES] " & vbCrLf
        sql &= IIf(where = "", "", "WHERE " & where) & vbCrLf
        sql &= IIf(order = "", "", "ORDER BY " & order) & vbCrLf
        Try
            Using conn As New SqlConnection(DbSysBuildConnectionString)
                conn.Open()
                Using da As New SqlDataAdapter(sql, conn)
                    da.Fill(dt)
                End Using
                conn.Close()
            End Using
        Catch ex As Exception
            Throw ex
        End Try
        Return dt
    End Function

    ''' <summary>
    ''' Checks for the operations table by name through TableExists, so it also returns False when
    ''' the connection fails. Callers are expected to call ServiceOperationCreate when this returns
    ''' False, before they insert or read operations.
    ''' </summary>
    Public Shared Function ServiceOperationExists() As Boolean
        Return TableExists("velvovo_SYS_Operations")
    End Function

    ''' <summary>
    ''' Creates the operations table with an identity Id as its clustered primary key. ComandoRes
    ''' and DataOpercao allow NULL so that ServiceOperationsInsert can leave them empty and the
    ''' status update methods can fill them later. Running this when the table already exists raises
    ''' a server error, which is rethrown, so it should only follow a False result from
    ''' ServiceOperationExists.
    ''' </summary>
    Public Shared Sub ServiceOperationCreate()
        Dim sqlCmd As String = String.Empty
        Try
            sqlCmd &= "CREATE TABLE [velvovo_SYS_Operations](                           " & vbCrLf
            sqlCmd &= "    [Id][int] IDENTITY(1, 1) NOT NULL,                        " & vbCrLf
            sqlCmd &= "    [ComandoId][int] NOT NULL,                                " & vbCrLf
            sqlCmd &= "    [ComandoTxt][nvarchar](max) NOT NULL,                     " & vbCrLf
            sqlCmd &= "    [ComandoRes][nvarchar](max) NULL,                         " & vbCrLf
            sqlCmd &= "    [ComandoStatus][int] NOT NULL,                            " & vbCrLf
            sqlCmd &= "    [DataCriacao][datetime] NOT NULL,                         " & vbCrLf
            sqlCmd &= "    [DataOpercao][datetime] NULL,                             " & vbCrLf
            sqlCmd &= "    [CallerId][nvarchar](100) NOT NULL,                       " & vbCrLf
            sqlCmd &= "CONSTRAINT[PK_velvovo_SYS_Operations] PRIMARY KEY CLUSTERED       " & vbCrLf
            sqlCmd &= "(                                                             " & vbCrLf
            sqlCmd &= "    [Id] ASC                                                  " & vbCrLf
            sqlCmd &= ")WITH(PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON[PRIMARY] " & vbCrLf
            sqlCmd &= ") ON[PRIMARY] TEXTIMAGE_ON[PRIMARY]                           " & vbCrLf

            Using conn As New SqlConnection(DbSysBuildConnectionString)
                Using cmd As New SqlCommand(sqlCmd)
                    cmd.Connection = conn
                    conn.Open()
                    cmd.ExecuteNonQuery()
                    conn.Close()
                End Using
            End Using
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Adds an operation with ComandoStatus 0, the server's current time as DataCriacao, and NULL
    ''' result and operation date. It returns the new Id, which callers pass to
    ''' ServiceOperationUpdateStatus or ServiceOperationDeleteById.
    ''' </summary>
    Public Shared Function ServiceOperationsInsert(Comando As Integer, text As String, caller As String) As Integer
        Dim idnew As Integer = 0
        Dim dt As New DataTable
        Dim sqlCmd As String = String.Empty

        sqlCmd &= "INSERT INTO  [velvovo_SYS_Operations] "
        sqlCmd &= "             ([ComandoId],[ComandoTxt],[ComandoRes],[ComandoStatus],[DataCriacao],[DataOpercao],[CallerId]) "
        sqlCmd &= "       VALUES(  "
        sqlCmd &= "                " & Comando & " "
        sqlCmd &= "              ,@ComandoTxt "
        sqlCmd &= "              , NULL "
        sqlCmd &= "              , 0 "
        sqlCmd &= "              , GETDATE() "
        sqlCmd &= "              , NULL "
        sqlCmd &= "              ,@CallerId "
        sqlCmd &= "             ) "
        ' Appending SELECT SCOPE_IDENTITY() to the same batch makes ExecuteScalar return the Id
        ' generated by this insert, not one generated by another session. SCOPE_IDENTITY returns a
        ' numeric value, so CInt converts it; for example, 42.0 becomes 42.
        sqlCmd &= "; SELECT SCOPE_IDENTITY()"

        Try
            Using conn As New SqlConnection(DbSysBuildConnectionString)
                Using cmd As New SqlCommand(sqlCmd)
                    cmd.Parameters.AddWithValue("@ComandoTxt", If(text, String.Empty))
                    cmd.Parameters.AddWithValue("@CallerId", If(caller, String.Empty))
                    cmd.Connection = conn
                    conn.Open()
                    idnew = CInt(cmd.ExecuteScalar)
                    conn.Close()
                End Using
            End Using
        Catch ex As Exception
            Throw ex
        End Try

        Return idnew

    End Function

    ''' <summary>
    ''' Returns the operations for one command id that are at the given status, oldest DataCriacao
    ''' first, so rows are handed back in the order they were created. With status 0, this returns
    ''' the rows exactly as ServiceOperationsInsert left them.
    ''' </summary>
    Public Shared Function ServiceOperationGet(comando As Integer, status As Integer) As DataTable
        Dim dt As New DataTable
        Dim sql As String = String.Empty
        Try
            sql = "SELECT * FROM velvovo_SYS_Operations WHERE (ComandoId=" & comando & ") AND (ComandoStatus=" & status & ") ORDER BY DataCriacao ASC"
            Using conn As New SqlConnection(DbSysBuildConnectionString)
                conn.Open()
                Using da As New SqlDataAdapter(sql, conn)
                    da.Fill(dt)
                End Using
                conn.Close()
            End Using
        Catch ex As Exception
            Throw ex
        End Try
        Return dt
    End Function

    ''' <summary>
    ''' Generic reader for the operations table, using the same raw where and order fragments as the
    ''' other getters.
    ''' </summary>
    Public Shared Function ServiceOperationGenericGet(where As String, order As String) As DataTable
        Dim dt As New DataTable
        Dim sql As String = String.Empty
        sql &= "SELECT    * " & vbCrLf
        sql &= "FROM   [velvovo_SYS_Operations]  " & vbCrLf
        sql &= IIf(where = "", "", "WHERE " & where) & vbCrLf
        sql &= IIf(order = "", "", "ORDER BY " & order) & vbCrLf
        Try
            Using conn As New SqlConnection(DbSysBuildConnectionString)
                conn.Open()
                Using da As New SqlDataAdapter(sql, conn)
                    da.Fill(dt)
                End Using
                conn.Close()
            End Using
        Catch ex As Exception
            Throw ex
        End Try
        Return dt
    End Function

    ''' <summary>
    ''' Stores resp as the result, sets the status, and stamps DataOpercao with the server's time
    ''' for the row with this Id. An Id with no matching row changes nothing and raises no error. If
    ''' resp is Nothing, the Replace call throws a NullReferenceException, which is rethrown.
    ''' </summary>
    Public Shared Sub ServiceOperationUpdateStatus(Id As Integer, status As Integer, resp As String)
        Dim sqlCmd As String = String.Empty
        Try
            ' Single quotes are removed before the value is stored even though it is passed as a
            ' parameter, so "it's ok" is saved as "its ok".
            Dim respstr As String = resp.Replace("'", "")
            sqlCmd = "UPDATE [velvovo_SYS_Operations] SET [ComandoRes] = @ComandoRes, [ComandoStatus] = " & status & ", [DataOpercao] = GETDATE() WHERE ([Id]=" & Id & " )"
            Using conn As New SqlConnection(DbSysBuildConnectionString)
                Using cmd As New SqlCommand(sqlCmd)
                    cmd.Parameters.AddWithValue("@ComandoRes", respstr)
                    cmd.Connection = conn
                    conn.Open()
                    cmd.ExecuteNonQuery()
                    conn.Close()
                End Using
            End Using
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Performs the same update as ServiceOperationUpdateStatus but selects rows by CallerId, so
    ''' every row with that caller value is updated at once. Unlike the rest of the class, this is
    ''' an instance method, and it is private. Quotes are stripped from resp here as well.
    ''' </summary>
    Private Sub ServiceOperationUpdateStatusByGuid(ComandoGuid As String, status As Integer, resp As String)
        Dim dt As New DataTable
        Dim sqlCmd As String = String.Empty
        Dim respstr = resp.Replace("'", "")
        sqlCmd = "UPDATE [velvovo_SYS_Operations] SET [ComandoRes] = @ComandoRes, [ComandoStatus] = " & status.ToString() & ", [DataOpercao] = GETDATE() WHERE (CallerId=@CallerId )"
        Try
            Using conn As New SqlConnection(DbSysBuildConnectionString)
                Dim cmd As New SqlCommand(sqlCmd, conn)
                cmd.Parameters.AddWithValue("@ComandoRes", respstr)
                cmd.Parameters.AddWithValue("@CallerId", If(ComandoGuid, String.Empty))
                cmd.Connection.Open()
                cmd.ExecuteNonQuery()
            End Using
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Removes a single operation by Id. An Id that does not exist affects zero rows and does not
    ''' raise an error.
    ''' </summary>
    Public Shared Sub ServiceOperationDeleteById(Id As Integer)
        Dim sqlCmd As String = String.Empty
        Try
            sqlCmd = "DELETE FROM [velvovo_SYS_Operations] WHERE ([Id]=" & Id & " )"
            Using conn As New SqlConnection(DbSysBuildConnectionString)
                Using cmd As New SqlCommand(sqlCmd)
                    cmd.Connection = conn
                    conn.Open()
                    cmd.ExecuteNonQuery()
                    conn.Close()
                End Using
            End Using
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Reads document headers from the picking header table, using the same optional where and
    ''' order fragments.
    ''' </summary>
    Public Shared Function Pick5DocCabGenericGet(where As String, order As String) As DataTable
        Dim dt As New DataTable
        Dim sql As String = String.Empty
        sql &= "SELECT	 * " & vbCrLf
        sql &= "FROM      [velvovoPicking5_DocCab]    " & vbCrLf
        sql &= IIf(where = "", "", "WHERE " & where) & vbCrLf
        sql &= IIf(order = "", "", "ORDER BY " & order) & vbCrLf
        Try
            Using conn As New SqlConnection(DbSysBuildConnectionString)
                conn.Open()
                Using da As New SqlDataAdapter(sql, conn)
                    da.Fill(dt)
                End Using
                conn.Close()
            End Using
        Catch ex As Exception
            Throw ex
        End Try
        Return dt
    End Function

    ''' <summary>
    ''' Writes the integration outcome onto the picking header identified by PicId. Numero, Ano and
    ''' PrepId are written as numbers only when they are greater than zero; zero or a negative value
    ''' stores NULL. For example, Numero=0 and PrepId=7 give De_Numero = NULL and [Preparacao_Id] =
    ''' 7. A Nothing PicId is sent as an empty string, so it only matches rows whose Pic_Id is
    ''' empty.
    ''' </summary>
    Public Shared Sub Pick5DocCabEstadoIntegracaoUpdate(PicId As String, Estado As Integer, Numero As Integer, Ano As Integer, PrepId As Integer, ResCod As Integer, ResTxt As String)
        Dim dt As New DataTable
        Dim sql As String = String.Empty
        Try
            sql &= "UPDATE    velvovoPicking5_DocCab " & vbCrLf
            sql &= "   SET    Estado = " & Estado & " " & vbCrLf
            sql &= "         ,De_Numero = " & IIf(Numero > 0, Numero.ToString(), "NULL") & " " & vbCrLf
            sql &= "         ,De_Ano = " & IIf(Ano > 0, Ano.ToString(), "NULL") & " " & vbCrLf
            sql &= "         ,[Preparacao_Id] = " & IIf(PrepId > 0, PrepId.ToString(), "NULL") & " " & vbCrLf
            sql &= "         ,IntegrResultCod = " & ResCod & " " & vbCrLf
            sql &= "         ,IntegrResultTexto =@ResTxt " & vbCrLf
            sql &= "WHERE Pic_Id=@PicId " & vbCrLf
            Using conn As New SqlConnection(DbSysBuildConnectionString)
                Using cmd As New SqlCommand(sql)
                    cmd.Parameters.AddWithValue("@ResTxt", If(ResTxt, String.Empty))
                    cmd.Parameters.AddWithValue("@PicId", If(PicId, String.Empty))
                    cmd.Connection = conn
                    conn.Open()
                    cmd.ExecuteNonQuery()
                    conn.Close()
                End Using
            End Using
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Deletes only the header row for PicId and leaves its line and lot/serial rows in place;
    ''' Pick5DocDelete removes all three together.
    ''' </summary>
    Public Shared Sub Pick5DocCabDelete(PicId As String)
        Dim dt As New DataTable
        Dim sql As String = String.Empty
        Try
            sql &= "DELETE FROM [velvovoPicking5_DocCab] WHERE Pic_Id=@PicId " & vbCrLf
            Using conn As New SqlConnection(DbSysBuildConnectionString)
                Using cmd As New SqlCommand(sql)
                    cmd.Parameters.AddWithValue("@PicId", If(PicId, String.Empty))
                    cmd.Connection = conn
                    conn.Open()
                    cmd.ExecuteNonQuery()
                    conn.Close()
                End Using
            End Using
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Public Shared Sub Pick5DocDelete(PicId As String)
        Dim dt As New DataTable
        Dim sql As String = String.Empty
        Try
            Using conn As New SqlConnection(DbSysBuildConnectionString)
                conn.Open()
                Dim command = conn.CreateCommand()
                Dim transaction As SqlTransaction
                transaction = conn.BeginTransaction("Leitura")
                command.Connection = conn
                command.Transaction = transaction
                command.Parameters.AddWithValue("@PicId", If(PicId, String.Empty))
                Try
                    command.CommandText = "DELETE FROM [velvovoPicking5_DocCab] WHERE Pic_Id=@PicId " & vbCrLf
                    command.ExecuteNonQuery()
                    command.CommandText = "DELETE FROM [velvovoPicking5_DocLin] WHERE Pic_Id=@PicId " & vbCrLf
                    command.ExecuteNonQuery()
                    command.CommandText = "DELETE FROM [velvovoPicking5_DocLotesSerie] WHERE Pic_Id=@PicId " & vbCrLf
                    command.ExecuteNonQuery()
                    transaction.Commit()
                Catch ex As Exception
                    ' Rolling back here undoes any deletes that already ran, so a failure on the
                    ' lines table cannot leave the document without its header but with its lines.
                    transaction.Rollback()
                    Throw ex
                End Try
            End Using
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Reads sale conditions per client from its custom table, using the same optional where and
    ''' order fragments.
    ''' </summary>
    Public Shared Function CondVendaClienteGenericGet(where As String, order As String) As DataTable
        Dim dt As New DataTable
        Dim sql As String = String.Empty
        sql &= " SELECT * FROM [U_VELVOVO_CONDVNDCLI] " & vbCrLf
        sql &= IIf(where = "", "", "WHERE " & where) & vbCrLf
        sql &= IIf(order = "", "", "ORDER BY " & order) & vbCrLf
        Try
            Using conn As New SqlConnection(DbSysBuildConnectionString)
                conn.Open()
                Using da As New SqlDataAdapter(sql, conn)
                    da.Fill(dt)
                End Using
                conn.Close()
            End Using
        Catch ex As Exception
            Throw ex
        End Try
        Return dt
    End Function

    ''' <summary>
    ''' Returns at most one sale-condition row because of TOP(1). Which row that is depends on the
    ''' order fragment; with an empty order, the server may return any matching row.
    ''' </summary>
    Public Shared Function CondVendaGetPrimeiro(where As String, order As String) As DataTable
        Dim dt As New DataTable
        Dim sql As String = String.Empty
        sql &= " SELECT   TOP(1) * FROM     U_VELVOVO_CONDVND  " & vbCrLf
        sql &= IIf(where = "", "", "WHERE " & where) & vbCrLf
        sql &= IIf(order = "", "", "ORDER BY " & order) & vbCrLf
        Try
            Using conn As New SqlConnection(DbSysBuildConnectionString)
                conn.Open()
                Using da As New SqlDataAdapter(sql, conn)
                    da.Fill(dt)
                End Using
                conn.Close()
            End Using
        Catch ex As Exception
            Throw ex
        End Try
        Return dt
    End Function

    ''' <summary>
    ''' Checks the four arguments in order (server, database, user, password) and returns as soon as
    ''' one is empty, with a message naming that field; Nothing counts as empty because Nothing = ""
    ''' is True in VB. It then tests the login and, only if the login works, checks that the
    ''' database exists. Any exception becomes an error Result carrying the message, plus the inner
    ''' exception's message on a new line, so this method reports problems instead of throwing them.
    ''' </summary>
    Public Shared Function SqlConnectionValidate(SqlServer As String, SqlDataBase As String, SqlUserId As String, SqlPassword As String) As Result
        Dim res As New Result(Result.EnumResultType.success, "")
        Try
            If SqlServer = "" Then
                res.Tipo = Result.EnumResultType.error
                res.Mensagem = "Nome do servidor é obrigatório"
                Return res
            End If
            If SqlDataBase = "" Then
                res.Tipo = Result.EnumResultType.error
                res.Mensagem = "Nome da Base de Dados é obrigatório"
                Return res
            End If
            If SqlUserId = "" Then
                res.Tipo = Result.EnumResultType.error
                res.Mensagem = "Utilizador é obrigatório"
                Return res
            End If
            If SqlPassword = "" Then
                res.Tipo = Result.EnumResultType.error
                res.Mensagem = "Password é obrigatória"
                Return res
            End If

            ' The login is tested without a catalog first, so bad credentials and a missing
            ' database produce different messages.
            res = SqlIsValidConnection(SqlServer, SqlUserId, SqlPassword)
            If res.Tipo = Result.EnumResultType.success Then
                If SqlDataBaseExists(SqlServer, SqlUserId, SqlPassword, SqlDataBase) Then
                Else
                    res.Tipo = Result.EnumResultType.error
                    res.Mensagem = "Base de dados <" & SqlDataBase & "> não existe."
                End If
            End If
        Catch ex As Exception
            res.Tipo = Result.EnumResultType.error
            res.Mensagem = ex.Message
            If Not IsNothing(ex.InnerException) Then
                res.Mensagem &= ControlChars.CrLf & ex.InnerException.Message
            End If
        End Try
        Return res
    End Function

    ''' <summary>
    ''' Connects with an empty catalog, so the login's default database is used, and counts the rows
    ''' in sys.sysdatabases with the given name. Database names are unique, so the count is 0 or 1,
    ''' which fits in a Byte. A Nothing name is sent as an empty string and gives False. Errors are
    ''' rethrown; SqlConnectionValidate catches them.
    ''' </summary>
    Public Shared Function SqlDataBaseExists(server As String, username As String, password As String, Database As String) As Boolean
        Dim Result As Boolean = False
        Dim Count As Byte = 0
        Try
            Dim Conn As String = Connstr
            Dim ConnString As String = String.Format(Conn, server, "", username, password)
            Using Sql_Connection As New SqlConnection(ConnString)
                Dim Sql_Command As New SqlCommand("SELECT COUNT (*) FROM sys.sysdatabases where name=@name ", Sql_Connection)
                Sql_Command.Parameters.AddWithValue("@name", If(Database, String.Empty))
                Sql_Connection.Open()
                Count = CByte(Sql_Command.ExecuteScalar)
                Sql_Connection.Close()
            End Using
            If Count = 0 Then
                Result = False
            Else
                Result = True
            End If
        Catch ex As Exception
            Throw ex
        Finally
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Tests whether the server accepts these credentials by opening and closing an OLE DB
    ''' connection through the sqloledb provider, without naming a catalog. Any failure is returned
    ''' as an error Result with the exception message, plus the inner message if there is one,
    ''' instead of being thrown.
    ''' </summary>
    Public Shared Function SqlIsValidConnection(server As String, username As String, password As String) As Result
        Dim res As New Result(Result.EnumResultType.success, "")
        Try

            Dim ConnString As String = ""
            ConnString &= "Provider=sqloledb;"
            ConnString &= "Data Source=" & server & ";"
            ConnString &= "Initial catalog=;"
            ConnString &= "User Id=" & username & ";"
            ConnString &= "Password=" & password & ";"
            Dim conn As New OleDb.OleDbConnection(ConnString)
            conn.Open()
            conn.Close()

        Catch ex As Exception
            res.Tipo = Result.EnumResultType.error
            res.Mensagem = ex.Message
            If Not IsNothing(ex.InnerException) Then
                res.Mensagem &= ControlChars.CrLf & ex.InnerException.Message
            End If
        End Try
        Return res
    End Function

    Public Shared Function RennotoEncomendasConvertidasGet() As DataTable
        Dim dt As New DataTable
        Dim sql As String = String.Empty
        sql &= "DECLARE @FTDATA [datetime]       " & vbCrLf
        sql &= "DECLARE @FTHORA [nvarchar](8)    " & vbCrLf
        sql &= "DECLARE @GRDATA [datetime]       " & vbCrLf
        sql &= "DECLARE @GRHORA [nvarchar](8)    " & vbCrLf
        sql &= "DECLARE @GTCDATA [datetime]      " & vbCrLf
        sql &= "DECLARE @GTCHORA [nvarchar](8)   " & vbCrLf
        sql &= " ; " & vbCrLf
        ' TOP (1) with no ORDER BY takes any one row if the control table has several. If the
        ' table has none, @FTDATA stays NULL, DATEUPD>=NULL is never true, and the query returns
        ' no lines.
        sql &= "SELECT TOP (1) @FTDATA=[FTDATA],@FTHORA=[FTHORA],@GRDATA=[GRDATA],@GRHORA=[GRHORA],@GTCDATA=[GTCDATA],@GTCHORA=[GTCHORA] FROM [U_VELVOVO_CTRLCONV]  " & vbCrLf
        sql &= " ; " & vbCrLf
        sql &= "SELECT		LND.[TPDOCUM],LND.[NNUMDOC],LND.[NUMLINHA],LND.[ARTIGO],LND.[DESCR],LND.[QUANT],LND.[SERIE],LND.[ANO],LND.[ORANO],LND.[ORDOC],LND.[ORSERIE],LND.[ORNUM],LND.[ORLIN], " & vbCrLf
        sql &= "             LND.[OPERUPD],LND.[DATEUPD],LND.[HOURUPD],CBO.PROCESSO,CBO.DATA,CBO.HASHSIGN,CBO.NCONTRIB,CBO.QRCODETEXT,LND.TPLINHA, CBO.TERCEIRO,LND.[PRUNIT],LND.[VALOR],LND.[ORDENACA]  " & vbCrLf
        sql &= "FROM		    [DOCGCLIN] AS LND " & vbCrLf
        ' CBO is the origin document's header and supplies its process, date, hash, tax number and
        ' QR text. CAB is the line's own header.
        sql &= "				    LEFT OUTER JOIN DOCGCCAB AS CBO " & vbCrLf
        sql &= "                     ON LND.ORDOC=CBO.TPDOC AND LND.ORNUM=CBO.NNUMDOC AND LND.ORANO=CBO.ANO AND LND.ORSERIE=CBO.SERIE " & vbCrLf
        sql &= "				    LEFT OUTER JOIN DOCGCCAB AS CAB " & vbCrLf
        sql &= "                     ON LND.TPDOCUM=CAB.TPDOC AND LND.NNUMDOC=CAB.NNUMDOC AND LND.ANO=CAB.ANO AND LND.SERIE=CAB.SERIE " & vbCrLf
        sql &= "WHERE		((LND.TPDOCUM='FT' AND LND.DATEUPD>=@FTDATA )) AND   " & vbCrLf
        sql &= "             (LND.ORDOC <>'' AND LND.ORNUM<>0 AND LND.ORANO<>0 AND LND.ORSERIE<>'') AND " & vbCrLf
        ' Because CAB.NVIAS >= 0 is tested in WHERE, a line whose own header is missing has NULL
        ' NVIAS and is excluded, so the CAB join behaves like an inner join.
        sql &= "			    (LND.ARTIGO<>'' AND LND.QUANT<>0 AND LND.LINANU=0 AND LND.SERIE<>'0' AND CAB.NVIAS >= 0) " & vbCrLf
        ' This NOT EXISTS reads the rows that RennotoDocsEnviadosInsert writes, so once a document
        ' is recorded there its lines are no longer returned.
        sql &= "             AND NOT EXISTS ( SELECT 1 FROM U_VELVOVO_DOCSENV AS ENV WHERE ENV.TPDOC=LND.TPDOCUM AND ENV.SERIE = LND.SERIE AND ENV.ANO=LND.ANO AND ENV.NUMDOC=LND.NNUMDOC) " & vbCrLf
        sql &= "ORDER BY	    LND.DATEUPD,LND.HOURUPD " & vbCrLf
        Try
            Using conn As New SqlConnection(DbSysBuildConnectionString)
                conn.Open()
                Using da As New SqlDataAdapter(sql, conn)
                    da.Fill(dt)
                End Using
                conn.Close()
            End Using
        Catch ex As Exception
            Throw ex
        End Try
        Return dt
    End Function

    ''' <summary>
    ''' Moves the checkpoint date and hour for one document type. "FT", "GR" or "GTC", in any case,
    ''' chooses which column pair is set, and the UPDATE has no WHERE clause, so every control row
    ''' receives the values. Any other tpdoc leaves the command text empty, so ExecuteNonQuery
    ''' throws and the error is rethrown. A Nothing tpdoc fails at ToUpper.
    ''' </summary>
    Public Shared Sub RennotoEncomendasConvertidasUpdate(tpdoc As String, XXDATA As DateTime, XXHORA As String)
        Dim sql As String = String.Empty
        Try
            Select Case tpdoc.ToUpper()
                Case "FT"
                    sql &= "UPDATE [U_VELVOVO_CTRLCONV] SET [FTDATA]=@XXDATA,[FTHORA]=@XXHORA " & vbCrLf
                Case "GR"
                    sql &= "UPDATE [U_VELVOVO_CTRLCONV] SET [GRDATA]=@XXDATA,[GRHORA]=@XXHORA " & vbCrLf
                Case "GTC"
                    sql &= "UPDATE [U_VELVOVO_CTRLCONV] SET [GTCDATA]=@XXDATA,[GTCHORA]=@XXHORA " & vbCrLf
            End Select

            Using conn As New SqlConnection(DbSysBuildConnectionString)
                Using cmd As New SqlCommand(sql, conn)
                    Select Case tpdoc.ToUpper()
                        Case "FT"
                            cmd.Parameters.Add(New SqlParameter With {.ParameterName = "@XXDATA", .SqlDbType = SqlDbType.DateTime, .Value = XXDATA})
                            ' The hour is typed as NVarChar(8), so a value such as "12:30:45" fits
                            ' exactly and longer strings are cut to 8 characters when sent.
                            cmd.Parameters.Add(New SqlParameter With {.ParameterName = "@XXHORA", .SqlDbType = SqlDbType.NVarChar, .Size = 8, .Value = XXHORA})
                        Case "GR"
                            cmd.Parameters.Add(New SqlParameter With {.ParameterName = "@XXDATA", .SqlDbType = SqlDbType.DateTime, .Value = XXDATA})
                            cmd.Parameters.Add(New SqlParameter With {.ParameterName = "@XXHORA", .SqlDbType = SqlDbType.NVarChar, .Size = 8, .Value = XXHORA})
                        Case "GTC"
                            cmd.Parameters.Add(New SqlParameter With {.ParameterName = "@XXDATA", .SqlDbType = SqlDbType.DateTime, .Value = XXDATA})
                            cmd.Parameters.Add(New SqlParameter With {.ParameterName = "@XXHORA", .SqlDbType = SqlDbType.NVarChar, .Size = 8, .Value = XXHORA})
                    End Select
                    cmd.Connection = conn
                    conn.Open()
                    cmd.ExecuteNonQuery()
                    conn.Close()
                End Using
            End Using
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Records one document as sent. The NOT EXISTS filter in RennotoEncomendasConvertidasGet
    ''' checks this table, so after this insert later reads skip that document's lines. numdoc and
    ''' ano go in as literals, while tpdoc and serie are parameters, with Nothing stored as an empty
    ''' string.
    ''' </summary>
    Public Shared Sub RennotoDocsEnviadosInsert(tpdoc As String, numdoc As Integer, serie As String, ano As Integer)
        Dim sql As String = String.Empty
        Try
            sql = "INSERT INTO [dbo].[U_VELVOVO_DOCSENV] ([TPDOC],[NUMDOC],[SERIE],[ANO]) VALUES (@TPDOC," & numdoc & ",@SERIE," & ano & " )"
            Using conn As New SqlConnection(DbSysBuildConnectionString)
                Using cmd As New SqlCommand(sql)
                    cmd.Parameters.AddWithValue("@TPDOC", If(tpdoc, String.Empty))
                    cmd.Parameters.AddWithValue("@SERIE", If(serie, String.Empty))
                    cmd.Connection = conn
                    conn.Open()
                    cmd.ExecuteNonQuery()
                    conn.Close()
                End Using
            End Using
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

End Class
