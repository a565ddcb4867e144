' Works with a SQL Server instance over OLE DB through the sqloledb provider. Each call builds its
' connection string from the Server, UserName and Password properties, so callers set those first.
' VisibleServers and DataBases return lists of names, each ending with a prompt entry, and pass
' any failure on to the caller. IsValidConnection and IsSageNextValidDataBase instead turn
' failures into an error Result or False.
Imports System.Data.Sql
Imports System.Data.OleDb

Public Class MsSql

    Public Property UserName As String
    Public Property Password As String
    Public Property Server As String

    Public Function VisibleServers() As List(Of String)

        Dim Servers As New List(Of String)

        Try

            Dim SqlDSE As SqlDataSourceEnumerator = SqlDataSourceEnumerator.Instance
            Dim DT As DataTable = SqlDSE.GetDataSources()


            '-- populate list with visible servers
            For Each DR As DataRow In DT.Rows

                ' Column 0 holds the server name and column 1 the instance name, so a named
                ' instance gives "HOST\SQLEXPRESS" and a default instance gives just "HOST".
                Servers.Add(DR(0).ToString & IIf(DR(1).ToString = "", "", "\" & DR(1)))

            Next


            ' This is added after every server that was found, so the list holds this prompt even
            ' when none are visible.
            Servers.Add("Procurar servidores ...")

        Catch ex As Exception

            ' An enumeration failure reaches the caller, and no partial list is returned.
            Throw ex

        End Try

        Return Servers

    End Function

    Public Function DataBases() As List(Of String)

        Dim Bases As New List(Of String)

        Try

            Dim sConnection As String = ""

            '-- OLEDB
            sConnection &= "Provider=sqloledb;"
            sConnection &= "Data Source=" & Server & ";"
            ' An empty catalog connects to the login's default database, which is all that is
            ' needed to list catalogs.
            sConnection &= "Initial catalog=;"
            sConnection &= "User Id=" & UserName & ";"
            sConnection &= "Password=" & Password & ";"

            Using objOLEDBConn As New System.Data.OleDb.OleDbConnection(sConnection)

            objOLEDBConn.Open()


            Dim sql_Listardatabase As String = "sp_Databases"
            Dim sqlCommand_listar = New OleDbCommand(sql_Listardatabase, objOLEDBConn)
            sqlCommand_listar.CommandType = Data.CommandType.StoredProcedure

            Dim reader As OleDbDataReader = sqlCommand_listar.ExecuteReader()

            While reader.Read
                ' sp_Databases returns one row per catalog, and only its Database_Name column is
                ' kept.
                Bases.Add(reader("Database_Name"))
            End While


            ' As in VisibleServers, this prompt entry always follows the real names.
            Bases.Add("Procurar bases de dados ...")


            objOLEDBConn.Close()
            End Using

        Catch ex As Exception

            Throw ex

        Finally

        End Try

        Return Bases

    End Function

    Public Function IsValidConnection() As Result

        ' The result starts as success with an empty message, and only an exception while opening
        ' changes it.
        Dim Result As New Result(Result.EnumResultType.success, "")

        Try

            Dim sConnection As String = ""

            '-- OLEDB
            sConnection &= "Provider=sqloledb;"
            sConnection &= "Data Source=" & Server & ";"
            sConnection &= "Initial catalog=;"
            sConnection &= "User Id=" & UserName & ";"
            sConnection &= "Password=" & Password & ";"

            Dim objOLEDBConn As New System.Data.OleDb.OleDbConnection(sConnection)

            ' Opening and closing the connection is the entire test, and no query runs.
            objOLEDBConn.Open()
            objOLEDBConn.Close()


        Catch ex As Exception

            Result.Tipo = Result.EnumResultType.error
            Result.Mensagem = ex.Message
            ' The inner exception often carries the underlying cause, so its message is added on a
            ' new line.
            If Not IsNothing(ex.InnerException) Then
                Result.Mensagem &= vbCrLf & ex.InnerException.Message
            End If

        End Try


        Return Result

    End Function


    ''' <summary>
    ''' Any exception makes this return False, including a catalog that has no EMPRESA table,
    ''' because the catch swallows it.
    ''' </summary>
    Public Function IsSageNextValidDataBase(dbname As String, Empresa As String) As Boolean

        Dim IsSage As Boolean = False

        Try

            Dim sConnection As String = ""

            '-- OLEDB
            sConnection &= "Provider=sqloledb;"
            sConnection &= "Data Source=" & Server & ";"
            sConnection &= "Initial catalog=" & dbname & ";"
            sConnection &= "User Id=" & UserName & ";"
            sConnection &= "Password=" & Password & ";"

            Using objOLEDBConn As New System.Data.OleDb.OleDbConnection(sConnection)


            objOLEDBConn.Open()

            Dim sql As String = "SELECT * FROM EMPRESA "
            Dim sqlCommand = New OleDbCommand(sql, objOLEDBConn)
            sqlCommand.CommandType = Data.CommandType.Text

            Dim reader As OleDbDataReader = sqlCommand.ExecuteReader()

            ' An empty Empresa accepts any catalog whose EMPRESA table has at least one row.
            If Empresa = "" Then
                If reader.HasRows Then
                    IsSage = True
                Else
                End If

            Else

                While reader.Read

                    ' The scan stops at the first row whose SIGLA equals Empresa, so Empresa "ABC"
                    ' matches a row with SIGLA "ABC".
                    If Empresa = reader("SIGLA") Then
                        IsSage = True
                        Exit While
                    End If


                End While

            End If

            objOLEDBConn.Close()
            End Using

        Catch ex As Exception

        Finally

        End Try

        Return IsSage

    End Function

End Class
