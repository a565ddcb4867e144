' Gives shared SQL Server helpers that all read the connection settings held in four shared
' properties. Each database method builds a connection string at call time, opens its own
' connection, runs one statement and closes it, so no connection outlives a call. The read methods
' join fixed SELECT text with caller-supplied WHERE and ORDER BY fragments and return a filled
' DataTable. The isi_DOCSCRIADOS methods keep a table linking an origin document to a second
' document. DocsCriadosCriarTabelaSeNaoExistir is the step that must come before inserts, because
' the other methods expect the table to exist. Errors from any database call are rethrown to the
' caller.
Imports System.Data
Imports System.Data.SqlClient
Imports brileVex.BaseDados

#Region " Namespace isiSage100CSdkWrapper "
''' <summary>
''' Every member used by the rest of the code is Shared; the empty constructor only allows
''' instances, which hold no state of their own.
''' </summary>
Public Class HelpDb

    ''' <summary>
    ''' DbBuildConnectionString fills {0} to {3} with DbServer, DbDataBase, DbUserId and DbPassword,
    ''' in that order. For example, server SRV and database EMP give a string starting data
    ''' source=SRV;initial catalog=EMP;. Authentication always uses the user id and password, never
    ''' integrated security.
    ''' </summary>
    Private Const Connstr As String = "data source={0};initial catalog={1};persist security info=True;user id={2};password={3};"

    ' ----------------------------------------------------------------------------------------------------------------------------
    ' --+ Definição da connectionString
    ' ----------------------------------------------------------------------------------------------------------------------------
    Public Shared Property DbServer As String = String.Empty
    ''' <summary>
    ''' These values are process-wide, so every later HelpDb call uses whatever was last assigned.
    ''' They must be assigned before the first database method runs, because each method reads them
    ''' only when it is called.
    ''' </summary>
    Public Shared Property DbDataBase As String = String.Empty
    Public Shared Property DbUserId As String = String.Empty
    Public Shared Property DbPassword As String = String.Empty

    ' ----------------------------------------------------------------------------------------------------
    ' @ Construtor
    ' ----------------------------------------------------------------------------------------------------
    Sub New()

    End Sub

#Region " Static Methods "

    ' ----------------------------------------------------------------------------------------------------
    ' @ Constroi uma connection string a partir de parametros.
    ' ----------------------------------------------------------------------------------------------------
    Public Shared Function DbBuildConnectionString() As String


        ' ----------------------------------------------------------------------------------------------------
        ' @ Constroi uma connection string a partir de parametros.
        ' ----------------------------------------------------------------------------------------------------
        Return String.Format(Connstr, DbServer, DbDataBase, DbUserId, DbPassword)

    End Function

    ' ----------------------------------------------------------------------------------------------------
    ' @ Testa a nulidade de um valor definir um valor por defeiuto que será retornado
    ' @ no caso da variavel ser nula.
    ' ----------------------------------------------------------------------------------------------------
    Public Shared Function NotNull(Of T)(Value As T, DefaultValue As T) As T
        ' Nothing and DBNull.Value both map to DefaultValue, so NotNull(row("X"), "") turns a
        ' database null into an empty string. A non-nullable value type never matches either test,
        ' so NotNull(0, 5) returns 0, not 5.
        If Value Is Nothing OrElse IsDBNull(Value) Then
            Return DefaultValue
        Else
            Return Value
        End If
    End Function

    ' ----------------------------------------------------------------------------------------------------
    ' @ Obter valor da propriedade da classe DADA:
    ' @ +Parametro objeto TYPE da clase que será serializada.
    ' @ +Retorno String serializado:
    ' @  -Nome da propriedade,
    ' @  -Conteudo da propriedade - Valor 
    ' ----------------------------------------------------------------------------------------------------
    Public Shared Function DataClassToString(classname As Type, o As Object) As String

        ' Walks the public properties of classname and reads each one from o, producing one line
        ' per property such as "Codigo = A1 " followed by a newline. A Nothing value prints as
        ' nothing after the equals sign. o must be an instance of classname or a derived type,
        ' otherwise GetValue throws; a property that needs an index also makes GetValue throw.
        Dim txtout As String = String.Empty

        ' ----------------------------------------------------------------------
        ' @ obter os campos da classe dada.
        ' ----------------------------------------------------------------------
        Dim propInfos() As System.Reflection.PropertyInfo = classname.GetProperties()

        ' ----------------------------------------------------------------------
        ' @ Percorrer campos, serializando em string.
        ' @ Obtendo o nome do campo e conteudo, do objeto em causa.
        ' ----------------------------------------------------------------------
        For Each propInfo As System.Reflection.PropertyInfo In propInfos

            txtout += String.Format("{0} = {1} ", propInfo.Name, propInfo.GetValue(o)) + vbNewLine

        Next propInfo

        ' Empty when classname has no public properties; properties appear in reflection order,
        ' which is not guaranteed to match declaration order.
        Return txtout

    End Function

    ' ----------------------------------------------------------------------------------------------------
    ' @ Testar a existencia da tabela na base de dados
    ' ----------------------------------------------------------------------------------------------------
    Public Shared Function TableExists(tablename As String) As Boolean

        ' Any failure, including an unreachable server or a bad connection string, reaches
        ' the caller, so False only means the table was not found.
        Dim OutExists As Boolean = False

        Dim SchemaTable As DataTable = Nothing
        ' Declared with upper bound 3, so it has four slots, matching the four restrictions of the
        ' "Tables" schema collection: catalog, owner, table name and table type.
        Dim Restrições(3) As String


        Try
            Using SqlServerConnection As New SqlConnection(DbBuildConnectionString)

                SqlServerConnection.Open()

                ' Only the table name slot is set; the others stay Nothing and do not filter, so a
                ' table of that name in any schema of the connected database counts as present.
                Restrições(2) = tablename

                ' Returns one row per matching entry. Because the table type slot is left unset, a
                ' view with the same name also yields a row and makes the result True.
                SchemaTable = SqlServerConnection.GetSchema("Tables", Restrições)

                ' Any row count of one or more gives True, so a name present in two schemas still
                ' simply counts as existing.
                If SchemaTable.Rows.Count = 0 Then
                    ' ----------------------------------------------------------------------------------------------------
                    ' -- Não Existe
                    ' ----------------------------------------------------------------------------------------------------
                    OutExists = False
                Else
                    ' ----------------------------------------------------------------------------------------------------
                    ' -- Existe
                    ' ----------------------------------------------------------------------------------------------------
                    OutExists = True
                End If

                SqlServerConnection.Close()
                SchemaTable.Dispose()

            End Using

        Catch ex As Exception
            Throw
        End Try

        Return OutExists

    End Function

    ' ----------------------------------------------------------------------------------------------------
    ' @ Observar o cabeçalho do documento.
    ' ----------------------------------------------------------------------------------------------------
    Public Shared Function DocGcCabGenericGet(where As String, order As String) As DataTable

        ' ----------------------------------------------------------------------
        ' @ Declaração de variáveis
        ' ----------------------------------------------------------------------
        Dim tableOut As New DataTable

        ' The query text is assembled line by line, and where and order are inserted verbatim
        ' after the keywords, so callers pass only the condition and the column list. For example,
        ' where "CAMPO = 1" and order "CAMPO DESC" give SELECT * FROM [DOCGCCAB] WITH (NOLOCK)
        ' WHERE CAMPO = 1 ORDER BY CAMPO DESC.
        Dim sql As String = String.Empty
        sql += "SELECT	* " + vbNewLine
        ' WITH (NOLOCK) reads without waiting on shared locks, so the rows returned can include
        ' changes other sessions have not yet committed.
        sql += "FROM      [DOCGCCAB]   WITH (NOLOCK)   " + vbNewLine
        ' An empty argument drops the clause entirely. VB string equality treats Nothing as equal
        ' to an empty string, so passing Nothing behaves the same way.
        sql = sql & IIf(where = "", "", "WHERE " + where) & vbNewLine
        sql = sql & IIf(order = "", "", "ORDER BY " + order) & vbNewLine

        Try

            Using SqlServerConnection As New SqlConnection(DbBuildConnectionString)

                SqlServerConnection.Open()

                Using TableAdapter As New SqlDataAdapter(sql, SqlServerConnection)

                    ' Fill adds columns named after the result set; when no rows match, the
                    ' returned table still has those columns and a Rows count of zero.
                    TableAdapter.Fill(tableOut)

                End Using

                SqlServerConnection.Close()

            End Using

        Catch ex As Exception
            ' Errors reach the caller. As in TableExists, nothing is swallowed here.
            Throw (ex)
        End Try

        Return tableOut

    End Function

    ' ----------------------------------------------------------------------------------------------------
    ' @ Observar o corpo do documento.
    ' ----------------------------------------------------------------------------------------------------
    Public Shared Function DocGcLinGenericGet(where As String, order As String) As DataTable

        ' ----------------------------------------------------------------------
        ' @ Declaração de variáveis
        ' ----------------------------------------------------------------------
        Dim tableOut As New DataTable

        ' Built exactly as in DocGcCabGenericGet, with the same NOLOCK read and the same handling
        ' of empty where and order, but over DOCGCLIN.
        Dim sql As String = String.Empty
        sql += "SELECT	* " + vbNewLine
        sql += "FROM      [DOCGCLIN]   WITH (NOLOCK)   " + vbNewLine
        sql = sql & IIf(where = "", "", "WHERE " + where) & vbNewLine
        sql = sql & IIf(order = "", "", "ORDER BY " + order) & vbNewLine

        Try

            Using SqlServerConnection As New SqlConnection(DbBuildConnectionString)

                SqlServerConnection.Open()

                Using TableAdapter As New SqlDataAdapter(sql, SqlServerConnection)

                    TableAdapter.Fill(tableOut)

                End Using

                SqlServerConnection.Close()

            End Using

        Catch ex As Exception
            Throw (ex)
        End Try

        Return tableOut

    End Function


#Region " ARTIGOS "

    ' ----------------------------------------------------------------------------------------------------
    ' @ GenericGet com condições de pesquisa pre-especificadas.
    ' ----------------------------------------------------------------------------------------------------
    Public Shared Function ArtigosGenericGet(sWhere As String, sOrder As String) As DataTable

        Dim tblOut As New DataTable

        ' ----------------------------------------------------------------------
        ' @ Declaração de variáveis
        ' ----------------------------------------------------------------------
        Dim sql As String = String.Empty
        sql += "SELECT    * " + vbNewLine
        ' Unlike the two DOCGC queries, this one has no NOLOCK hint, so it waits on locks held by
        ' writers to ARTIGOS.
        sql += "FROM   [ARTIGOS]  " + vbNewLine
        sql = sql & IIf(sWhere = "", "", "WHERE " + sWhere) & vbNewLine
        sql = sql & IIf(sOrder = "", "", "ORDER BY " + sOrder) & vbNewLine

        Try

            Using SqlServerConnection As New SqlConnection(DbBuildConnectionString)

                SqlServerConnection.Open()

                Using TableAdapter As New SqlDataAdapter(sql, SqlServerConnection)

                    TableAdapter.Fill(tblOut)

                End Using

                SqlServerConnection.Close()

            End Using

        Catch ex As Exception
            Throw (ex)
        End Try

        Return tblOut

    End Function

#End Region 'ARTIGOS

#Region " ARTIGOS COM LIVRES "

    ' ----------------------------------------------------------------------------------------------------
    ' @ GenericGet com condições de pesquisa pre-especificadas.
    ' @ Presença de livres
    ' ----------------------------------------------------------------------------------------------------
    Public Shared Function ArtigosComLivresGenericGet(sWhere As String, sOrder As String) As DataTable

        Dim tblOut As New DataTable

        ' ----------------------------------------------------------------------
        ' @ Declaração de variáveis
        ' ----------------------------------------------------------------------
        Dim sql As String = String.Empty
        ' Both tables are selected in full. Where they share a column name such as CODIGO, Fill
        ' keeps the first and renames later ones by appending a number, for example CODIGO1, so
        ' callers must read the CLART copy under that name.
        sql += "SELECT   A.*, C.* " + vbNewLine
        sql += "FROM   [ARTIGOS]  AS A " + vbNewLine
        ' The LEFT OUTER JOIN keeps every ARTIGOS row; an article with no CLART row comes back
        ' with DBNull in all C columns.
        sql += "       LEFT OUTER JOIN [CLART]  AS C " + vbNewLine
        sql += "       ON C.CODIGO = A.CODIGO" + vbNewLine
        ' Condition text that names a column present in both tables must qualify it with A. or C.,
        ' or SQL Server rejects it as ambiguous.
        sql = sql & IIf(sWhere = "", "", "WHERE " + sWhere) & vbNewLine
        sql = sql & IIf(sOrder = "", "", "ORDER BY " + sOrder) & vbNewLine

        Try

            Using SqlServerConnection As New SqlConnection(DbBuildConnectionString)

                SqlServerConnection.Open()

                Using TableAdapter As New SqlDataAdapter(sql, SqlServerConnection)

                    TableAdapter.Fill(tblOut)

                End Using

                SqlServerConnection.Close()

            End Using

        Catch ex As Exception
            Throw (ex)
        End Try

        Return tblOut

    End Function

#End Region 'ARTIGOS COM LIVRES

#Region " ARTIGOS ARMAZENS "

    ' ----------------------------------------------------------------------------------------------------
    ' @ GenericGet com condições de pesquisa pre-especificadas.
    ' ----------------------------------------------------------------------------------------------------
    Public Shared Function ArtigosArmazensGenericGet(sWhere As String, sOrder As String) As DataTable

        Dim tblOut As New DataTable

        ' ----------------------------------------------------------------------
        ' @ Declaração de variáveis
        ' ----------------------------------------------------------------------
        Dim sql As String = String.Empty
        sql += "SELECT  * " + vbNewLine
        ' Single-table read of ARTARM, built the same way as ArtigosGenericGet and also without a
        ' NOLOCK hint.
        sql += "FROM   [ARTARM]  " + vbNewLine
        sql = sql & IIf(sWhere = "", "", "WHERE " + sWhere) & vbNewLine
        sql = sql & IIf(sOrder = "", "", "ORDER BY " + sOrder) & vbNewLine

        Try

            Using SqlServerConnection As New SqlConnection(DbBuildConnectionString)

                SqlServerConnection.Open()

                Using TableAdapter As New SqlDataAdapter(sql, SqlServerConnection)

                    TableAdapter.Fill(tblOut)

                End Using

                SqlServerConnection.Close()

            End Using

        Catch ex As Exception
            Throw (ex)
        End Try

        Return tblOut

    End Function

#End Region 'ARTIGOS ARMAZENS

#Region " COMPONENTES DE KIT "

    ' ----------------------------------------------------------------------------------------------------
    ' @ GenericGet com condições de pesquisa pre-especificadas.
    ' ----------------------------------------------------------------------------------------------------
    Public Shared Function ComponentesGenericGet(sWhere As String, sOrder As String) As DataTable

        Dim tblOut As New DataTable

        ' ----------------------------------------------------------------------
        ' @ Declaração de variáveis
        ' ----------------------------------------------------------------------
        Dim sql As String = String.Empty
        ' Returns every OPERAFAC column plus two ARTIGOS columns, VLREXIST and STDISP, taken from
        ' the article whose CODIGO equals the row's FACTOR.
        sql += "SELECT   OPERAFAC.*, A.VLREXIST, A.STDISP " + vbNewLine
        sql += "FROM   [OPERAFAC]  " + vbNewLine
        ' As a left outer join, it keeps OPERAFAC rows whose FACTOR matches no article, with
        ' DBNull in VLREXIST and STDISP. A where or order fragment naming a column found in both
        ' tables has to prefix it with OPERAFAC. or A.
        sql += "       LEFT OUTER JOIN [ARTIGOS]  AS A " + vbNewLine
        sql += "       ON A.CODIGO = FACTOR " + vbNewLine
        sql = sql & IIf(sWhere = "", "", "WHERE " + sWhere) & vbNewLine
        sql = sql & IIf(sOrder = "", "", "ORDER BY " + sOrder) & vbNewLine

        Try

            Using SqlServerConnection As New SqlConnection(DbBuildConnectionString)

                SqlServerConnection.Open()

                Using TableAdapter As New SqlDataAdapter(sql, SqlServerConnection)

                    TableAdapter.Fill(tblOut)

                End Using

                SqlServerConnection.Close()

            End Using

        Catch ex As Exception
            Throw (ex)
        End Try

        Return tblOut

    End Function

#End Region 'COMPONENTES DE KIT

#End Region 'Static Methods

#Region " TABELAS ISI "

    ' ----------------------------------------------------------------------------------------------------
    ' Verifica se existe a tabela o caso do pedido, não existir cria.
    ' ----------------------------------------------------------------------------------------------------
    Public Shared Sub DocsCriadosCriarTabelaSeNaoExistir()

        ' If the check fails, the error reaches the caller and no creation is attempted.
        If Not TableExists("isi_DOCSCRIADOS") Then
            DocsCriadosCreate()
        End If

    End Sub

#Region " DOCSCRIADOS "

    ''' <summary>
    ''' Issues CREATE TABLE with no existence check, so calling it when isi_DOCSCRIADOS already
    ''' exists makes SQL Server raise an error that is rethrown. DocsCriadosCriarTabelaSeNaoExistir
    ''' is the guarded entry point.
    ''' </summary>
    Public Shared Sub DocsCriadosCreate()

        Dim sql As String = String.Empty

        Try

            ' Each row pairs the origin document in the OR columns with the document in the DT
            ' columns. Each side is given by four columns: DOC and SERIE text plus NUM and ANO
            ' integers.
            sql += "CREATE TABLE [isi_DOCSCRIADOS](                      " + vbNewLine
            ' Id starts at 1, rises by 1 per insert and is the clustered primary key;
            ' DocsCriadosInsert returns it and DocsCriadosDeleteById takes it back.
            sql += "    [Id][int] IDENTITY(1, 1) NOT NULL,               " + vbNewLine
            ' DOC columns are limited to 3 characters and SERIE columns to 10. A longer value sent
            ' by DocsCriadosInsert makes the insert fail with a truncation error rather than being
            ' cut short.
            sql += "    [ORDOC]  [nvarchar] (3)  NOT NULL,               " + vbNewLine
            sql += "    [ORSERIE][nvarchar] (10) NOT NULL,               " + vbNewLine
            sql += "    [ORNUM]  [int] NOT NULL,                         " + vbNewLine
            sql += "    [ORANO]  [int] NOT NULL,                         " + vbNewLine
            sql += "    [DTDOC]  [nvarchar] (3)  NOT NULL,               " + vbNewLine
            sql += "    [DTSERIE][nvarchar] (10) NOT NULL,               " + vbNewLine
            sql += "    [DTNUM]  [int] NOT NULL,                         " + vbNewLine
            sql += "    [DTANO]  [int] NOT NULL,                         " + vbNewLine
            ' Only Id is unique, so nothing stops the same origin document being recorded more
            ' than once. That is why the by-origin read and delete can touch several rows.
            sql += "CONSTRAINT[PK_isi_DOCSCRIADOS] PRIMARY KEY CLUSTERED       " + vbNewLine
            sql += "(                                                             " + vbNewLine
            sql += "    [Id] ASC                                                  " + vbNewLine
            sql += ")WITH(PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON[PRIMARY] " + vbNewLine
            sql += ") ON[PRIMARY] " + vbNewLine

            Using SqlServerConnection As New SqlConnection(DbBuildConnectionString)

                Using sqlServerComand As New SqlCommand(sql)

                    sqlServerComand.Connection = SqlServerConnection

                    SqlServerConnection.Open()

                    sqlServerComand.ExecuteNonQuery()

                    SqlServerConnection.Close()

                End Using

            End Using

        Catch ex As Exception
            Throw (ex)
        End Try

    End Sub

    ''' <summary>
    ''' Inserts one link row and returns its new Id. The four text values go in as parameters, while
    ''' the four Long numbers are written into the SQL text with ToString. The columns are int, so a
    ''' number outside the Int32 range makes SQL Server reject the statement.
    ''' </summary>
    Public Shared Function DocsCriadosInsert(pORDOC As String, pORSERIE As String, pORNUM As Long, pORANO As Long, pDTDOC As String, pDTSERIE As String, pDTNUM As Long, pDTANO As Long) As Integer

        Dim intOut As Integer = 0

        ' ----------------------------------------------------------------------
        ' @ Declaração de variáveis
        ' ----------------------------------------------------------------------
        Dim tblOut As New DataTable

        Dim sql As String = String.Empty
        sql += "INSERT INTO  [isi_DOCSCRIADOS] "
        sql += "             ([ORDOC], [ORSERIE], [ORNUM], [ORANO], [DTDOC], [DTSERIE], [DTNUM], [DTANO]) "
        sql += "       VALUES(  "
        sql += "               @ORDOC "
        sql += "              ,@ORSERIE "
        sql += "              , " + pORNUM.ToString + " "
        sql += "              , " + pORANO.ToString + "  "
        sql += "              ,@DTDOC "
        sql += "              ,@DTSERIE "
        sql += "              , " + pDTNUM.ToString + " "
        sql += "              , " + pDTANO.ToString + "  "
        sql += "             ) "
        ' The trailing SELECT SCOPE_IDENTITY() runs in the same batch and returns the identity
        ' produced by this INSERT in this scope, so an identity generated by a trigger or another
        ' session does not replace it.
        sql += "; SELECT SCOPE_IDENTITY()"


        Try

            Using SqlServerConnection As New SqlConnection(DbBuildConnectionString)

                Using sqlServerComand As New SqlCommand(sql)

                    sqlServerComand.Connection = SqlServerConnection
                    ' If(x, String.Empty) turns a Nothing argument into an empty string, since all
                    ' four text columns are NOT NULL; AddWithValue then sends them as nvarchar.
                    sqlServerComand.Parameters.AddWithValue("@ORDOC", If(pORDOC, String.Empty))
                    sqlServerComand.Parameters.AddWithValue("@ORSERIE", If(pORSERIE, String.Empty))
                    sqlServerComand.Parameters.AddWithValue("@DTDOC", If(pDTDOC, String.Empty))
                    sqlServerComand.Parameters.AddWithValue("@DTSERIE", If(pDTSERIE, String.Empty))

                    SqlServerConnection.Open()

                    ' ---------------------------------------------------------------------------
                    ' @ A instrução isi faz a actualização do campo identity de registo.
                    ' @ Logo o campo Id carecerá de estar actualizado, expondo o valor
                    ' @ atribuido a tabela criada.
                    ' ---------------------------------------------------------------------------
                    intOut = CInt(sqlServerComand.ExecuteScalar())

                    SqlServerConnection.Close()

                End Using

            End Using

        Catch ex As Exception
            Throw (ex)
        End Try

        Return intOut

    End Function

    ''' <summary>
    ''' Removes the row with that Id. An Id that matches nothing is not an error, because the
    ''' affected-row count from ExecuteNonQuery is discarded.
    ''' </summary>
    Public Shared Sub DocsCriadosDeleteById(Id As Long)

        Dim sql As String = String.Empty

        Try

            sql = "DELETE FROM [isi_DOCSCRIADOS] WHERE ([Id]=" + Id.ToString + " )"

            Using SqlServerConnection As New SqlConnection(DbBuildConnectionString)

                Using sqlServerComand As New SqlCommand(sql)

                    sqlServerComand.Connection = SqlServerConnection

                    SqlServerConnection.Open()

                    sqlServerComand.ExecuteNonQuery()

                    SqlServerConnection.Close()

                End Using

            End Using

        Catch ex As Exception
            Throw (ex)
        End Try

    End Sub

    ' ----------------------------------------------------------------------------------------------------
    ' Get por documento original
    ' ----------------------------------------------------------------------------------------------------
    Public Shared Function DocsCriadosGetByDocOrig(pORDOC As String, pORSERIE As String, pORNUM As Long, pORANO As Long) As DataTable

        ' ----------------------------------------------------------------------
        ' @ Declaração de variáveis
        ' ----------------------------------------------------------------------
        Dim tblOut As New DataTable

        Dim sql As String = String.Empty
        sql += "SELECT    * " + vbNewLine
        ' Matches all four origin columns. With no uniqueness on them, the result can hold several
        ' rows; when none match, it is an empty table with the table's columns.
        sql += "FROM      [isi_DOCSCRIADOS] WHERE ([ORDOC]=@ORDOC AND [ORSERIE]=@ORSERIE AND [ORNUM]=" + pORNUM.ToString + " AND [ORANO]=" + pORANO.ToString + " )" + vbNewLine

        Try

            Using SqlServerConnection As New SqlConnection(DbBuildConnectionString)

                SqlServerConnection.Open()

                Using TableAdapter As New SqlDataAdapter(sql, SqlServerConnection)

                    ' Parameters are added to the adapter's SelectCommand, the command Fill runs,
                    ' before Fill; Nothing becomes an empty string as in DocsCriadosInsert.
                    TableAdapter.SelectCommand.Parameters.AddWithValue("@ORDOC", If(pORDOC, String.Empty))
                    TableAdapter.SelectCommand.Parameters.AddWithValue("@ORSERIE", If(pORSERIE, String.Empty))

                    TableAdapter.Fill(tblOut)

                End Using

                SqlServerConnection.Close()

            End Using

        Catch ex As Exception
            Throw (ex)
        End Try

        Return tblOut

    End Function

    ' ----------------------------------------------------------------------------------------------------
    ' Delete por documento original
    ' ----------------------------------------------------------------------------------------------------
    Public Shared Sub DocsCriadosDeleteByDocOrig(pORDOC As String, pORSERIE As String, pORNUM As Long, pORANO As Long)

        Dim sql As String = String.Empty

        Try

            ' Deletes every row recorded for that origin document, not just one, and does nothing
            ' when none match.
            sql = "DELETE FROM [isi_DOCSCRIADOS] WHERE ([ORDOC]=@ORDOC AND [ORSERIE]=@ORSERIE AND [ORNUM]=" + pORNUM.ToString + " AND [ORANO]=" + pORANO.ToString + " )"

            Using SqlServerConnection As New SqlConnection(DbBuildConnectionString)

                Using sqlServerComand As New SqlCommand(sql)

                    sqlServerComand.Connection = SqlServerConnection
                    sqlServerComand.Parameters.AddWithValue("@ORDOC", If(pORDOC, String.Empty))
                    sqlServerComand.Parameters.AddWithValue("@ORSERIE", If(pORSERIE, String.Empty))

                    SqlServerConnection.Open()

                    sqlServerComand.ExecuteNonQuery()

                    SqlServerConnection.Close()

                End Using

            End Using

        Catch ex As Exception
            Throw (ex)
        End Try

    End Sub

#End Region 'DOCSCRIADOS

#End Region 'TABELAS ISI

End Class
#End Region 'Membros isiSage100CSdkConnector
