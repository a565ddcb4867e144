' Stand-in for SQL Server's query engine: one session's work on SQLite (Mono.Data.Sqlite), one file
' <Database>.sqlite per database in the data folder. It runs T-SQL batches (DECLARE, SET @v, SELECT @v =,
' IF ... ELSE, BEGIN ... END, transactions, EXEC sp_databases, CREATE/ALTER/DROP TABLE, CREATE DATABASE,
' USE) and hands each statement, translated by Tradutor, to SQLite.

Imports System.IO
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

''' <summary>An error as SQL Server reports it (number, class), raised to the client as an ERROR token.</summary>
Friend Class ErroSql
    Inherits Exception
    Public Numero As Integer
    Public Classe As Byte

    Public Sub New(numero As Integer, mensagem As String, Optional classe As Byte = 16)
        MyBase.New(mensagem)
        Me.Numero = numero
        Me.Classe = classe
    End Sub
End Class

Friend Class ColunaRes
    Public Nome As String
    Public Tipo As TipoTds
    Public TabelaBase As String
    Public ColunaBase As String
    Public Chave As Boolean
    Public Identidade As Boolean
    Public Nulavel As Boolean = True
End Class

''' <summary>One result set.</summary>
Friend Class Conjunto
    Public SoEsquema As Boolean         ' SET FMTONLY ON when it ran
    Public ComChave As Boolean          ' SET NO_BROWSETABLE ON (CommandBehavior.KeyInfo) when it ran
    Public Colunas As New List(Of ColunaRes)
    Public Linhas As New List(Of Object())
End Class

''' <summary>Rows affected by one statement (Comando: TDS DONE CurCmd).</summary>
Friend Class Contagem
    Public Linhas As Long
    Public Comando As UShort
End Class

''' <summary>Begin (8), commit (9) or rollback (10) of a transaction, for the client's ENVCHANGE.</summary>
Friend Class MudaTransacao
    Public Tipo As Byte
    Public Descritor As Long
End Class

Friend Class MudaBase
    Public Nova As String
    Public Antiga As String
End Class

Friend Class Motor

    Private ReadOnly mPasta As String
    Private mConn As SqliteConnection
    Private mAnexadas As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    Private mVars As New Dictionary(Of String, Object)
    Private mTiposVars As New Dictionary(Of String, String)
    Private mColunasTexto As Dictionary(Of String, Boolean)
    Private mTran As Integer
    Private mPontos As New List(Of String)
    Private Shared mDescritor As Long

    Public BaseAtual As String = "master"
    Public FmtOnly As Boolean
    Public NoBrowseTable As Boolean
    Public NoCount As Boolean

    Shared Sub New()
        For Each t In GetType(Motor).Assembly.GetTypes()
            If t.IsSubclassOf(GetType(SqliteFunction)) AndAlso Not t.IsAbstract Then SqliteFunction.RegisterFunction(t)
        Next
    End Sub

    Public Sub New(pasta As String)
        mPasta = pasta
    End Sub

#Region "Databases"

    Public Function Ficheiro(nome As String) As String
        If Directory.Exists(mPasta) Then
            For Each f In Directory.GetFiles(mPasta, "*.sqlite")
                If Path.GetFileNameWithoutExtension(f).Equals(nome, StringComparison.OrdinalIgnoreCase) Then Return f
            Next
        End If
        Return Nothing
    End Function

    Public Function ListaBases() As List(Of String)
        ' Only master is listed beside the .sqlite files, whereas SQL Server's sp_databases also
        ' shows tempdb, model and msdb.
        Dim l As New List(Of String) From {"master"}
        If Directory.Exists(mPasta) Then
            l.AddRange(Directory.GetFiles(mPasta, "*.sqlite").Select(Function(f) Path.GetFileNameWithoutExtension(f)).OrderBy(Function(x) x, StringComparer.OrdinalIgnoreCase))
        End If
        Return l
    End Function

    Public Function Existe(nome As String) As Boolean
        Return nome = "" OrElse nome.Equals("master", StringComparison.OrdinalIgnoreCase) OrElse Ficheiro(nome) IsNot Nothing
    End Function

    ''' <summary>Opens the session on a database ("" or master: an empty in-memory one).</summary>
    Public Sub Abre(nome As String)
        If mTran > 0 Then Throw New ErroSql(226, "USE statement not allowed within multi-statement transaction.")
        If Not Existe(nome) Then Throw New ErroSql(911, "Database '" & nome & "' does not exist. Make sure that the name is entered correctly.")
        Fecha()
        ' Here master is a fresh in-memory SQLite database for each session, so anything created
        ' in it is lost when the session closes or another USE runs, unlike SQL Server's
        ' persistent master.
        Dim f = If(nome = "" OrElse nome.Equals("master", StringComparison.OrdinalIgnoreCase), Nothing, Ficheiro(nome))
        ' Mono.Data.Sqlite sets the journal mode on every Open: WAL, so that sessions read while another writes
        mConn = New SqliteConnection("Data Source=" & If(f, ":memory:") & ";Version=3;Journal Mode=" & If(f Is Nothing, "Memory", "WAL") & ";Default Timeout=10;")
        mConn.Open()
        Exec("PRAGMA busy_timeout=10000")
        BaseAtual = If(f Is Nothing, "master", Path.GetFileNameWithoutExtension(f))
        mColunasTexto = Nothing
    End Sub

    Public Sub Fecha()
        If mConn IsNot Nothing Then mConn.Dispose()
        mConn = Nothing
        mAnexadas.Clear()
        mTran = 0
        mPontos.Clear()
    End Sub

    Public Sub CriaBase(nome As String)
        If Existe(nome) Then Throw New ErroSql(1801, "Database '" & nome & "' already exists. Choose a different database name.")
        Directory.CreateDirectory(mPasta)
        Using c As New SqliteConnection("Data Source=" & Path.Combine(mPasta, nome & ".sqlite") & ";Version=3;Journal Mode=WAL;")
            c.Open()
        End Using
    End Sub

    ''' <summary>Attaches another database for a three-part name; returns the name to use.</summary>
    Public Function Anexa(nome As String) As String
        Dim sAlias As String = Nothing
        If mAnexadas.TryGetValue(nome, sAlias) Then Return sAlias
        Dim f = Ficheiro(nome)
        If f Is Nothing Then Throw New ErroSql(208, "Invalid object name '" & nome & "'. Database '" & nome & "' does not exist.")
        sAlias = Path.GetFileNameWithoutExtension(f)
        Using cmd = mConn.CreateCommand()
            cmd.CommandText = "ATTACH DATABASE @f AS " & Tradutor.Aspas(sAlias)
            cmd.Parameters.Add(New SqliteParameter("@f", f))
            cmd.ExecuteNonQuery()
        End Using
        mAnexadas(nome) = sAlias
        Return sAlias
    End Function

    ''' <summary>Is a column of that name text in the tables of this database?</summary>
    Public Function ColunaEhTexto(nome As String) As Boolean
        If mColunasTexto Is Nothing Then
            mColunasTexto = New Dictionary(Of String, Boolean)(StringComparer.OrdinalIgnoreCase)
            Using cmd = mConn.CreateCommand()
                cmd.CommandText = "SELECT p.name, p.type FROM sqlite_master m, pragma_table_info(m.name) p WHERE m.type IN ('table','view')"
                Using r = cmd.ExecuteReader()
                    While r.Read()
                        Dim n = Convert.ToString(r.GetValue(0))
                        Dim b = Tradutor.EhTipoTexto(Convert.ToString(r.GetValue(1)))
                        Dim atual As Boolean
                        mColunasTexto(n) = If(mColunasTexto.TryGetValue(n, atual), atual AndAlso b, b)
                    End While
                End Using
            End Using
        End If
        Dim v As Boolean
        Return mColunasTexto.TryGetValue(nome, v) AndAlso v
    End Function

    Public Function VarEhTexto(nome As String) As Boolean
        Dim t As String = Nothing
        Return mTiposVars.TryGetValue(nome.ToLowerInvariant(), t) AndAlso Tradutor.EhTipoTexto(t)
    End Function

#End Region

#Region "Transactions"

    Public ReadOnly Property EmTransacao As Boolean
        Get
            Return mTran > 0
        End Get
    End Property

    Public Sub IniciaTransacao(saida As List(Of Object))
        If mTran = 0 Then
            ' BEGIN IMMEDIATE takes SQLite's write lock on the whole file at once. A second
            ' session's write or BEGIN TRANSACTION therefore waits, and then fails with error
            ' 1222, even on unrelated tables, whereas SQL Server locks only what each statement
            ' touches.
            Exec("BEGIN IMMEDIATE")
            mDescritor += 1
            saida.Add(New MudaTransacao With {.Tipo = 8, .Descritor = mDescritor})
        End If
        mTran += 1
    End Sub

    Public Sub Confirma(saida As List(Of Object))
        If mTran = 0 Then Throw New ErroSql(3902, "The COMMIT TRANSACTION request has no corresponding BEGIN TRANSACTION.")
        mTran -= 1
        If mTran = 0 Then
            Exec("COMMIT")
            mPontos.Clear()
            saida.Add(New MudaTransacao With {.Tipo = 9, .Descritor = mDescritor})
        End If
    End Sub

    Public Sub Reverte(nome As String, saida As List(Of Object))
        If mTran = 0 Then Throw New ErroSql(3903, "The ROLLBACK TRANSACTION request has no corresponding BEGIN TRANSACTION.")
        If Not String.IsNullOrEmpty(nome) AndAlso mPontos.Contains(nome, StringComparer.OrdinalIgnoreCase) Then
            Exec("ROLLBACK TO " & Tradutor.Aspas(nome))
            Return
        End If
        Try
            Exec("ROLLBACK")
        Catch ex As SqliteException
            ' SQLite already ended it
        End Try
        mTran = 0
        mPontos.Clear()
        saida.Add(New MudaTransacao With {.Tipo = 10, .Descritor = mDescritor})
    End Sub

    Public Sub Guarda(nome As String)
        If mTran = 0 Then Throw New ErroSql(628, "Cannot issue SAVE TRANSACTION when there is no active transaction.")
        Exec("SAVEPOINT " & Tradutor.Aspas(nome))
        mPontos.Add(nome)
    End Sub

    ''' <summary>Connection reset of a pooled connection: open transaction rolled back, options cleared.</summary>
    Public Sub Reinicia()
        If mTran > 0 Then Reverte(Nothing, New List(Of Object))
        FmtOnly = False
        NoBrowseTable = False
        NoCount = False
    End Sub

#End Region

#Region "Batches"

    ''' <summary>Runs a batch; results, counts and transaction changes go into saida.</summary>
    Public Sub Executa(sql As String, parametros As Dictionary(Of String, Object), tiposParametros As Dictionary(Of String, String), saida As List(Of Object))
        mVars = New Dictionary(Of String, Object)(parametros)
        mTiposVars = New Dictionary(Of String, String)(tiposParametros)
        Dim t = Tradutor.Tokeniza(sql)
        Dim i = 0
        While i < t.Count
            i = Instrucao(t, i, t.Count, True, saida)
        End While
    End Sub

    ''' <summary>
    ''' Only these words start a statement. WHILE, PRINT, RETURN, GOTO and TRY/CATCH, which T-SQL
    ''' accepts, are not recognised here, so they are handed to SQLite as part of a statement rather
    ''' than run as control flow.
    ''' </summary>
    Private Shared ReadOnly sInicios As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
        "SELECT", "INSERT", "UPDATE", "DELETE", "DECLARE", "SET", "IF", "BEGIN", "COMMIT", "ROLLBACK", "SAVE", "CREATE", "ALTER", "DROP",
        "EXEC", "EXECUTE", "TRUNCATE", "USE"}

    ''' <summary>Runs (or, with executar False, skips) the statement at i; returns the index after it.</summary>
    Private Function Instrucao(t As List(Of Tok), i As Integer, fim As Integer, executar As Boolean, saida As List(Of Object)) As Integer
        If t(i).Eh(";") Then Return i + 1
        If t(i).Eh("BEGIN") AndAlso Not (i + 1 < fim AndAlso (t(i + 1).Eh("TRAN") OrElse t(i + 1).Eh("TRANSACTION") OrElse t(i + 1).Eh("DISTRIBUTED"))) Then
            Dim j = i + 1
            While j < fim AndAlso Not t(j).Eh("END")
                j = Instrucao(t, j, fim, executar, saida)
            End While
            Return j + 1
        End If
        If t(i).Eh("IF") Then
            Dim c = i + 1
            Dim d = 0
            While c < fim
                If t(c).Eh("(") Then d += 1
                If t(c).Eh(")") Then d -= 1
                If d = 0 AndAlso c > i + 1 AndAlso t(c).Tipo = TipoTok.Palavra AndAlso sInicios.Contains(t(c).Valor) AndAlso Not t(c - 1).Eh(".") Then Exit While
                c += 1
            End While
            Dim bCond = False
            If executar Then
                Dim l As New List(Of Tok) From {New Tok(TipoTok.Palavra, "SELECT"), New Tok(TipoTok.Palavra, "CASE"), New Tok(TipoTok.Palavra, "WHEN")}
                l.AddRange(t.GetRange(i + 1, c - i - 1))
                l.AddRange(Tradutor.Tokeniza("THEN 1 ELSE 0 END"))
                bCond = Convert.ToInt64(Escalar(l)) = 1
            End If
            Dim j = Instrucao(t, c, fim, executar AndAlso bCond, saida)
            If j < fim AndAlso t(j).Eh("ELSE") Then j = Instrucao(t, j + 1, fim, executar AndAlso Not bCond, saida)
            Return j
        End If
        Dim e = FimSimples(t, i, fim)
        If executar Then Simples(t.GetRange(i, e - i), saida)
        Return e
    End Function

    ''' <summary>End of a simple statement: ';', END, ELSE or the start of the next statement.</summary>
    Private Function FimSimples(t As List(Of Tok), i As Integer, fim As Integer) As Integer
        Dim primeiro = t(i).Valor.ToUpperInvariant()
        If primeiro = "BEGIN" OrElse primeiro = "COMMIT" OrElse primeiro = "ROLLBACK" OrElse primeiro = "SAVE" Then
            Dim j = i + 1
            If j < fim AndAlso (t(j).Eh("TRAN") OrElse t(j).Eh("TRANSACTION") OrElse t(j).Eh("WORK")) Then j += 1
            If j < fim AndAlso (t(j).Tipo = TipoTok.Nome OrElse t(j).Tipo = TipoTok.Variavel OrElse (t(j).Tipo = TipoTok.Palavra AndAlso Not sInicios.Contains(t(j).Valor) AndAlso Not t(j).Eh("END") AndAlso Not t(j).Eh("ELSE"))) Then j += 1
            Return j
        End If
        Dim d = 0, dCase = 0
        Dim bSelectDoInsert = False, bSetDoUpdate = False
        Dim k = i + 1
        While k < fim
            Dim x = t(k)
            If x.Eh("(") Then
                d += 1
            ElseIf x.Eh(")") Then
                d -= 1
            ElseIf d = 0 Then
                If x.Eh(";") Then Return k
                If x.Eh("CASE") Then dCase += 1
                If x.Eh("END") Then
                    If dCase = 0 Then Return k
                    dCase -= 1
                End If
                If x.Eh("ELSE") AndAlso dCase = 0 Then Return k
                If x.Tipo = TipoTok.Palavra AndAlso sInicios.Contains(x.Valor) AndAlso Not t(k - 1).Eh(".") Then
                    Dim bFica = False
                    Select Case x.Valor.ToUpperInvariant()
                        Case "SELECT", "INSERT", "UPDATE", "DELETE"
                            ' WITH name AS (...) SELECT ...: the statement after the common table expressions
                            If primeiro = "WITH" AndAlso Not bSelectDoInsert AndAlso t(k - 1).Eh(")") Then
                                bSelectDoInsert = True
                                bFica = True
                            End If
                            If x.Eh("SELECT") AndAlso primeiro = "INSERT" AndAlso Not bSelectDoInsert Then
                                bSelectDoInsert = True
                                bFica = True
                            End If
                            If t(k - 1).Eh("UNION") OrElse t(k - 1).Eh("ALL") OrElse t(k - 1).Eh("EXCEPT") OrElse t(k - 1).Eh("INTERSECT") OrElse t(k - 1).Eh("AS") Then bFica = True
                        Case "SET"
                            If primeiro = "UPDATE" AndAlso Not bSetDoUpdate Then
                                bSetDoUpdate = True
                                bFica = True
                            End If
                        Case "DROP", "ALTER"
                            bFica = (primeiro = "ALTER")
                    End Select
                    If Not bFica Then Return k
                End If
            End If
            k += 1
        End While
        Return fim
    End Function

    Private Sub Simples(st As List(Of Tok), saida As List(Of Object))
        Dim tr As New Tradutor(Me)
        Select Case st(0).Valor.ToUpperInvariant()
            Case "SET"
                If st.Count > 2 AndAlso st(1).Tipo = TipoTok.Variavel Then
                    Dim l As New List(Of Tok) From {New Tok(TipoTok.Palavra, "SELECT")}
                    l.AddRange(st.Skip(3))
                    Atribui(st(1).Valor, Escalar(l))
                    Return
                End If
                Dim bOn = st(st.Count - 1).Eh("ON")
                For Each o In st.Skip(1)
                    If o.Eh("FMTONLY") Then FmtOnly = bOn
                    If o.Eh("NO_BROWSETABLE") Then NoBrowseTable = bOn
                    If o.Eh("NOCOUNT") Then NoCount = bOn
                Next
            Case "DECLARE"
                For Each p In Tradutor.Divide(st, 1, st.Count)
                    Dim sNome = st(p(0)).Valor.ToLowerInvariant()
                    Dim a = p(0) + 1
                    If a < p(1) AndAlso st(a).Eh("AS") Then a += 1
                    Dim iIgual = a
                    While iIgual < p(1) AndAlso Not st(iIgual).Eh("=")
                        iIgual += 1
                    End While
                    mTiposVars(sNome) = Tradutor.TextoTipo(st, a, iIgual)
                    mVars(sNome) = DBNull.Value
                    If iIgual < p(1) Then
                        Dim l As New List(Of Tok) From {New Tok(TipoTok.Palavra, "SELECT")}
                        l.AddRange(st.GetRange(iIgual + 1, p(1) - iIgual - 1))
                        Atribui(sNome, Escalar(l))
                    End If
                Next
            Case "BEGIN"
                IniciaTransacao(saida)
            Case "COMMIT"
                Confirma(saida)
            Case "ROLLBACK"
                Dim sNome = If(st.Count > 2, st(2).Valor, Nothing)
                Reverte(sNome, saida)
            Case "SAVE"
                Guarda(st(st.Count - 1).Valor)
            Case "USE"
                Dim antiga = BaseAtual
                Abre(st(1).Valor)
                saida.Add(New MudaBase With {.Nova = BaseAtual, .Antiga = antiga})
            Case "EXEC", "EXECUTE"
                Dim j = 1
                While j + 2 < st.Count AndAlso st(j + 1).Eh(".")
                    j += 2
                End While
                If Not Procedimento(st(j).Valor, saida) Then Throw New ErroSql(2812, "Could not find stored procedure '" & st(j).Valor & "'.")
            Case "CREATE"
                Dim pre = tr.PreProcessa(st)
                If pre(1).Eh("DATABASE") Then
                    CriaBase(pre(2).Valor)
                ElseIf pre(1).Eh("TABLE") Then
                    Corre(tr.CriaTabela(pre), tr, saida)
                    mColunasTexto = Nothing
                ElseIf pre.Any(Function(x) x.Eh("INDEX")) Then
                    Dim l = pre.Where(Function(x) Not x.Eh("CLUSTERED") AndAlso Not x.Eh("NONCLUSTERED")).ToList()
                    Dim iOn = l.FindLastIndex(Function(x) x.Eh(")"))
                    Corre(tr.Traduz(l.GetRange(0, iOn + 1)), tr, saida)
                ElseIf pre(1).Eh("VIEW") Then
                    Corre(tr.Traduz(pre), tr, saida)
                    mColunasTexto = Nothing
                Else
                    ' CREATE PROCEDURE, FUNCTION, TRIGGER and the other object kinds that SQL
                    ' Server supports are refused here with error 156.
                    Throw New ErroSql(156, "CREATE " & pre(1).Valor & " is not supported by this server.")
                End If
            Case "ALTER"
                Altera(tr.PreProcessa(st), tr, saida)
                mColunasTexto = Nothing
            Case "DROP"
                Dim pre = tr.PreProcessa(st)
                ' DROP DATABASE always fails here with 3702, whereas SQL Server drops a database
                ' that is not in use.
                If pre(1).Eh("DATABASE") Then Throw New ErroSql(3702, "Cannot drop database '" & pre(2).Valor & "'.")
                Corre(tr.Traduz(pre), tr, saida)
                mColunasTexto = Nothing
            Case "SELECT"
                Dim pre = tr.PreProcessa(st)
                Dim vars = SelectAtribuicao(pre)
                If vars Is Nothing Then
                    Corre(tr.Traduz(pre), tr, saida)
                Else
                    Dim aux As New List(Of Object)
                    Dim bFmt = FmtOnly
                    FmtOnly = False
                    Try
                        Corre(tr.Traduz(pre), tr, aux)
                    Finally
                        FmtOnly = bFmt
                    End Try
                    Dim c = CType(aux(0), Conjunto)
                    If c.Linhas.Count > 0 Then
                        For n = 0 To vars.Count - 1
                            Atribui(vars(n), c.Linhas(c.Linhas.Count - 1)(n))
                        Next
                    End If
                End If
            Case Else
                ' a batch that is just a procedure name runs it, as EXEC would
                If st.Count = 1 AndAlso st(0).EhNome() AndAlso Procedimento(st(0).Valor, saida) Then Return
                Corre(tr.Traduz(tr.PreProcessa(st)), tr, saida)
        End Select
    End Sub

    ''' <summary>SELECT @a = x, @b = y ...: removes the targets and returns them (Nothing if not this form).</summary>
    Private Function SelectAtribuicao(t As List(Of Tok)) As List(Of String)
        Dim i = 1
        If i < t.Count AndAlso (t(i).Eh("DISTINCT") OrElse t(i).Eh("ALL")) Then i += 1
        If i < t.Count AndAlso t(i).Eh("TOP") Then i = If(t(i + 1).Eh("("), Tradutor.FimParentese(t, i + 1, t.Count) + 1, i + 2)
        If Not (i + 1 < t.Count AndAlso t(i).Tipo = TipoTok.Variavel AndAlso t(i + 1).Eh("=")) Then Return Nothing
        Dim vars As New List(Of String)
        Dim d = 0
        Dim k = i
        Dim bInicio = True
        While k < t.Count
            If t(k).Eh("(") Then d += 1
            If t(k).Eh(")") Then d -= 1
            If d = 0 AndAlso t(k).Eh("FROM") Then Exit While
            If d = 0 AndAlso t(k).Eh(",") Then
                bInicio = True
            ElseIf bInicio AndAlso t(k).Tipo = TipoTok.Variavel AndAlso k + 1 < t.Count AndAlso t(k + 1).Eh("=") Then
                vars.Add(t(k).Valor.ToLowerInvariant())
                t.RemoveRange(k, 2)
                bInicio = False
                Continue While
            Else
                bInicio = False
            End If
            k += 1
        End While
        Return vars
    End Function

    Private Sub Atribui(nome As String, v As Object)
        Dim n = nome.ToLowerInvariant()
        Dim tipo As String = Nothing
        If v IsNot Nothing AndAlso Not IsDBNull(v) AndAlso mTiposVars.TryGetValue(n, tipo) AndAlso Not Tradutor.EhTipoData(tipo) Then
            v = Datas.Converte(tipo, v, Nothing)
        End If
        mVars(n) = If(v, DBNull.Value)
    End Sub

    Private Function Escalar(l As List(Of Tok)) As Object
        Dim tr As New Tradutor(Me)
        Dim aux As New List(Of Object)
        Dim bFmt = FmtOnly
        FmtOnly = False
        Try
            Corre(tr.Traduz(tr.PreProcessa(l)), tr, aux)
        Finally
            FmtOnly = bFmt
        End Try
        Dim c = CType(aux(0), Conjunto)
        ' When SET @v = (SELECT ...) has a subquery that yields several rows, SQLite takes the
        ' first row, where SQL Server raises error 512.
        Return If(c.Linhas.Count > 0, c.Linhas(0)(0), DBNull.Value)
    End Function

    ''' <summary>The system procedures the suite calls.</summary>
    Public Function Procedimento(nome As String, saida As List(Of Object)) As Boolean
        ' sp_databases is the only procedure known here. Every other name, including SQL Server's
        ' other system procedures, makes EXEC fail with error 2812.
        If Not nome.Equals("sp_databases", StringComparison.OrdinalIgnoreCase) Then Return False
        Dim c As New Conjunto
        c.Colunas.Add(New ColunaRes With {.Nome = "DATABASE_NAME", .Tipo = TipoTds.DoDeclarado("sysname")})
        c.Colunas.Add(New ColunaRes With {.Nome = "DATABASE_SIZE", .Tipo = TipoTds.DoDeclarado("int")})
        c.Colunas.Add(New ColunaRes With {.Nome = "REMARKS", .Tipo = TipoTds.DoDeclarado("varchar(254)")})
        For Each b In ListaBases()
            Dim f = Ficheiro(b)
            ' master has no file here and so reports size 0; SQL Server reports its real size in
            ' KB.
            c.Linhas.Add(New Object() {b, If(f Is Nothing, 0L, New FileInfo(f).Length \ 1024), DBNull.Value})
        Next
        saida.Add(c)
        Return True
    End Function

#End Region

#Region "Running on SQLite"

    Private Sub Exec(sql As String)
        Using cmd = mConn.CreateCommand()
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Private Shared ReadOnly sDataCanonica As New Regex("^\d{4}-\d{2}-\d{2} \d{2}:\d{2}:\d{2}(\.\d{1,7})?$")

    ''' <summary>Runs one translated statement and adds its result set or row count.</summary>
    Private Sub Corre(sql As String, tr As Tradutor, saida As List(Of Object))
        If Environment.GetEnvironmentVariable("SQLSTANDIN_LOG") = "1" Then Console.Error.WriteLine("  sqlite> " & sql)
        Dim sPrimeira = sql.TrimStart().Split(" "c)(0).ToUpperInvariant()
        If FmtOnly AndAlso sPrimeira <> "SELECT" Then Return
        Try
            Using cmd = mConn.CreateCommand()
                cmd.CommandText = sql
                For Each p In tr.Parametros
                    Dim v As Object = Nothing
                    If Not mVars.TryGetValue(p, v) Then Throw New ErroSql(137, "Must declare the scalar variable """ & p & """.", 15)
                    cmd.Parameters.Add(New SqliteParameter(p, ParaSqlite(v)))
                Next
                Using r = cmd.ExecuteReader(If(NoBrowseTable, CommandBehavior.KeyInfo, CommandBehavior.Default))
                    If r.VisibleFieldCount > 0 Then
                        Dim c As New Conjunto With {.SoEsquema = FmtOnly, .ComChave = NoBrowseTable}
                        Dim n = r.VisibleFieldCount
                        Dim esquema As DataTable = Nothing
                        Try
                            esquema = r.GetSchemaTable()
                        Catch ex As SqliteException
                            ' columns of pragma functions (INFORMATION_SCHEMA.COLUMNS) have no base table
                        End Try
                        If Not FmtOnly Then
                            While r.Read()
                                Dim linha(n - 1) As Object
                                For i = 0 To n - 1
                                    Try
                                        linha(i) = r.GetValue(i)
                                    Catch ex As Exception
                                        linha(i) = DBNull.Value
                                    End Try
                                Next
                                c.Linhas.Add(linha)
                            End While
                        End If
                        For i = 0 To n - 1
                            Dim col As New ColunaRes With {.Nome = r.GetName(i), .TabelaBase = "", .ColunaBase = ""}
                            If esquema IsNot Nothing Then
                                Dim e = esquema.Rows(i)
                                col.TabelaBase = Convert.ToString(e("BaseTableName"))
                                col.ColunaBase = Convert.ToString(e("BaseColumnName"))
                                col.Chave = Not IsDBNull(e("IsKey")) AndAlso CBool(e("IsKey"))
                                col.Identidade = Not IsDBNull(e("IsAutoIncrement")) AndAlso CBool(e("IsAutoIncrement"))
                                col.Nulavel = IsDBNull(e("AllowDBNull")) OrElse CBool(e("AllowDBNull"))
                            End If
                            ' an expression without alias has no name on SQL Server (SQLite names it by its text)
                            If col.ColunaBase = "" AndAlso (col.Nome.IndexOfAny("()'+*|".ToCharArray()) >= 0 OrElse col.Nome.All(Function(ch) Char.IsDigit(ch) OrElse ch = "."c OrElse ch = "-"c)) Then col.Nome = ""
                            col.Tipo = TipoTds.DoDeclarado(r.GetDataTypeName(i))
                            ' The types of expression columns are guessed from the fetched values,
                            ' with nvarchar(4000) when there are no rows or only NULLs. SQL Server
                            ' derives them from the expression itself, so here the same query can
                            ' report different types depending on its data.
                            If col.Tipo Is Nothing Then col.Tipo = Infere(c.Linhas, i)
                            c.Colunas.Add(col)
                        Next
                        saida.Add(c)
                    Else
                        Dim iCmd As UShort = 0
                        Select Case sPrimeira
                            Case "INSERT" : iCmd = &HC3
                            Case "DELETE" : iCmd = &HC4
                            Case "UPDATE" : iCmd = &HC5
                        End Select
                        Dim nLinhas = If(iCmd = 0, 0, Math.Max(0, r.RecordsAffected))
                        saida.Add(New Contagem With {.Linhas = nLinhas, .Comando = iCmd})
                    End If
                End Using
            End Using
        Catch ex As SqliteException
            Throw Traduz(ex)
        End Try
    End Sub

    ''' <summary>A column type for an expression, from its values.</summary>
    Private Shared Function Infere(linhas As List(Of Object()), i As Integer) As TipoTds
        Dim bInteiro = False, bReal = False, bTexto = False, bData = False, bBin = False
        Dim iMax = 1
        Dim bGrande = False
        For Each l In linhas
            Dim v = l(i)
            If v Is Nothing OrElse IsDBNull(v) Then Continue For
            If TypeOf v Is Long OrElse TypeOf v Is Integer Then
                bInteiro = True
                If CLng(v) > Integer.MaxValue OrElse CLng(v) < Integer.MinValue Then bGrande = True
            ElseIf TypeOf v Is Double OrElse TypeOf v Is Decimal OrElse TypeOf v Is Single Then
                bReal = True
            ElseIf TypeOf v Is DateTime Then
                bData = True
            ElseIf TypeOf v Is Byte() Then
                bBin = True
                iMax = Math.Max(iMax, CType(v, Byte()).Length)
            Else
                Dim s = Convert.ToString(v)
                If sDataCanonica.IsMatch(s) Then
                    bData = True
                Else
                    bTexto = True
                End If
                iMax = Math.Max(iMax, s.Length)
            End If
        Next
        If bBin Then Return TipoTds.DoDeclarado(If(iMax > 8000, "varbinary(max)", "varbinary(8000)"))
        If bTexto OrElse (bData AndAlso (bInteiro OrElse bReal)) Then Return TipoTds.DoDeclarado(If(iMax > 4000, "nvarchar(max)", "nvarchar(4000)"))
        If bData Then Return TipoTds.DoDeclarado("datetime")
        If bReal Then Return TipoTds.DoDeclarado("float")
        If bInteiro Then Return TipoTds.DoDeclarado(If(bGrande, "bigint", "int"))
        Return TipoTds.DoDeclarado("nvarchar(4000)")
    End Function

    Private Shared Function ParaSqlite(v As Object) As Object
        If v Is Nothing Then Return DBNull.Value
        If TypeOf v Is DateTime Then Return TextoData(CType(v, DateTime))
        ' decimal values go to SQLite as double, so digits beyond double precision are lost,
        ' unlike SQL Server's exact decimal.
        If TypeOf v Is Decimal Then Return CDbl(v)
        If TypeOf v Is Boolean Then Return If(CBool(v), 1L, 0L)
        If TypeOf v Is Guid Then Return v.ToString().ToUpperInvariant()
        Return v
    End Function

    ''' <summary>SQLite's message as the SQL Server error the client code expects.</summary>
    Private Shared Function Traduz(ex As SqliteException) As ErroSql
        Dim m = ex.Message
        Dim g As Match
        g = Regex.Match(m, "no such table: (?:\w+\.)?(\S+)")
        If g.Success Then Return New ErroSql(208, "Invalid object name '" & g.Groups(1).Value & "'.")
        g = Regex.Match(m, "no such column: (\S+)")
        If g.Success Then Return New ErroSql(207, "Invalid column name '" & g.Groups(1).Value.Split("."c).Last() & "'.")
        g = Regex.Match(m, "(?:UNIQUE|PRIMARY KEY) constraint failed: (\w+)\.")
        ' Both UNIQUE and PRIMARY KEY failures become this primary-key message without the
        ' constraint name. SQL Server names the constraint and says UNIQUE KEY for a unique one.
        If g.Success Then Return New ErroSql(2627, "Violation of PRIMARY KEY constraint. Cannot insert duplicate key in object 'dbo." & g.Groups(1).Value & "'.", 14)
        g = Regex.Match(m, "NOT NULL constraint failed: (\w+)\.(\w+)")
        If g.Success Then Return New ErroSql(515, "Cannot insert the value NULL into column '" & g.Groups(2).Value & "', table '" & g.Groups(1).Value & "'; column does not allow nulls. INSERT fails.")
        g = Regex.Match(m, "table ""?(\w+)""? already exists")
        If g.Success Then Return New ErroSql(2714, "There is already an object named '" & g.Groups(1).Value & "' in the database.")
        g = Regex.Match(m, "duplicate column name: (\w+)")
        If g.Success Then Return New ErroSql(2705, "Column names in each table must be unique. Column name '" & g.Groups(1).Value & "' is specified more than once.")
        g = Regex.Match(m, "near ""([^""]*)"": syntax error")
        If g.Success Then Return New ErroSql(102, "Incorrect syntax near '" & g.Groups(1).Value & "'.", 15)
        ' Here 1222 comes after SQLite's 10-second busy timeout. By default SQL Server waits for
        ' locks without limit and raises 1222 only when LOCK_TIMEOUT is set.
        If m.Contains("database is locked") OrElse m.Contains("busy") Then Return New ErroSql(1222, "Lock request time out period exceeded.")
        ' Any other SQLite message becomes error 50000, the number SQL Server uses for user-raised
        ' errors, rather than a native error number.
        Return New ErroSql(50000, m.Replace(Environment.NewLine, " "))
    End Function

#End Region

#Region "ALTER TABLE"

    Private Sub Altera(st As List(Of Tok), tr As Tradutor, saida As List(Of Object))
        Dim sTabela = st(2).Valor
        Dim cols As List(Of Tradutor.Coluna) = Nothing
        Dim chave As List(Of String) = Nothing
        Dim nomeChave As String = Nothing
        LeTabela(sTabela, cols, chave, nomeChave)
        Dim sAccao = st(3).Valor.ToUpperInvariant()
        If sAccao = "ADD" AndAlso (st(4).Eh("CONSTRAINT") OrElse st(4).Eh("PRIMARY")) Then
            Dim novaChave As New List(Of String)
            Dim novoNome As String = Nothing
            tr.LeColuna(st, 4, st.Count, novaChave, novoNome)
            If novaChave.Count = 0 Then Return
            If chave.Count > 0 Then Throw New ErroSql(1779, "Table '" & sTabela & "' already has a primary key defined on it.")
            For Each c In cols
                c.Nulo = Not c.NaoNulo AndAlso Not c.Identidade
            Next
            Tradutor.ChaveNaoNula(cols, novaChave, sTabela)
            Reconstroi(sTabela, cols, novaChave, novoNome)
        ElseIf sAccao = "ADD" Then
            Dim novas As New List(Of Tradutor.Coluna)
            For Each p In Tradutor.Divide(st, 4, st.Count)
                Dim c = tr.LeColuna(st, p(0), p(1), New List(Of String), Nothing)
                If cols.Any(Function(x) x.Nome.Equals(c.Nome, StringComparison.OrdinalIgnoreCase)) OrElse novas.Any(Function(x) x.Nome.Equals(c.Nome, StringComparison.OrdinalIgnoreCase)) Then
                    Throw New ErroSql(2705, "Column names in each table must be unique. Column name '" & c.Nome & "' in table '" & sTabela & "' is specified more than once.")
                End If
                novas.Add(c)
            Next
            For Each c In novas
                Dim sDef = Tradutor.GeraTabela("x", New List(Of Tradutor.Coluna) From {c}, New List(Of String), Nothing)
                sDef = sDef.Substring(sDef.IndexOf("("c) + 1)
                Corre("ALTER TABLE " & Tradutor.Aspas(sTabela) & " ADD COLUMN " & sDef.Substring(0, sDef.Length - 1), tr, New List(Of Object))
            Next
        ElseIf sAccao = "ALTER" Then
            Dim c = tr.LeColuna(st, 5, st.Count, New List(Of String), Nothing)
            Dim i = cols.FindIndex(Function(x) x.Nome.Equals(c.Nome, StringComparison.OrdinalIgnoreCase))
            If i < 0 Then Throw New ErroSql(4924, "ALTER TABLE ALTER COLUMN failed because column '" & c.Nome & "' does not exist in table '" & sTabela & "'.")
            c.Nome = cols(i).Nome
            If c.Defeito Is Nothing Then c.Defeito = cols(i).Defeito
            c.Identidade = cols(i).Identidade
            cols(i) = c
            Reconstroi(sTabela, cols, chave, nomeChave)
        ElseIf sAccao = "DROP" AndAlso st(4).Eh("CONSTRAINT") Then
            If nomeChave IsNot Nothing AndAlso nomeChave.Equals(st(5).Valor, StringComparison.OrdinalIgnoreCase) Then
                Reconstroi(sTabela, cols, New List(Of String), Nothing)
            Else
                Throw New ErroSql(3728, "'" & st(5).Valor & "' is not a constraint.")
            End If
        Else
            Corre(tr.Traduz(st), tr, saida)
        End If
    End Sub

    ''' <summary>Columns and primary key of a table, from SQLite's catalog.</summary>
    Private Sub LeTabela(sTabela As String, ByRef cols As List(Of Tradutor.Coluna), ByRef chave As List(Of String), ByRef nomeChave As String)
        cols = New List(Of Tradutor.Coluna)
        chave = New List(Of String)
        Dim sSql As String = Nothing
        Using cmd = mConn.CreateCommand()
            cmd.CommandText = "SELECT sql FROM sqlite_master WHERE type='table' AND name=@n COLLATE NOCASE"
            cmd.Parameters.Add(New SqliteParameter("@n", sTabela))
            sSql = TryCast(cmd.ExecuteScalar(), String)
        End Using
        If sSql Is Nothing Then Throw New ErroSql(4902, "Cannot find the object """ & sTabela & """ because it does not exist or you do not have permissions.")
        Dim pk As New SortedList(Of Integer, String)
        Using cmd = mConn.CreateCommand()
            cmd.CommandText = "SELECT name, type, ""notnull"", dflt_value, pk FROM pragma_table_info(@n)"
            cmd.Parameters.Add(New SqliteParameter("@n", sTabela))
            Using r = cmd.ExecuteReader()
                While r.Read()
                    Dim c As New Tradutor.Coluna With {.Nome = CStr(r.GetValue(0)), .Tipo = Convert.ToString(r.GetValue(1)), .NaoNulo = Convert.ToInt64(r.GetValue(2)) <> 0}
                    If Not IsDBNull(r.GetValue(3)) Then c.Defeito = "(" & Convert.ToString(r.GetValue(3)) & ")"
                    Dim iPk = Convert.ToInt32(r.GetValue(4))
                    If iPk > 0 Then pk.Add(iPk, c.Nome)
                    c.Identidade = iPk > 0 AndAlso c.Tipo.Equals("INTEGER", StringComparison.OrdinalIgnoreCase) AndAlso sSql.ToUpperInvariant().Contains("AUTOINCREMENT")
                    If c.Identidade Then c.Tipo = "int"
                    cols.Add(c)
                End While
            End Using
        End Using
        Dim g = Regex.Match(sSql, "CONSTRAINT\s+""((?:[^""]|"""")+)""\s+(?:PRIMARY KEY|UNIQUE)\s*\(([^)]*)\)", RegexOptions.IgnoreCase)
        If g.Success Then
            nomeChave = g.Groups(1).Value.Replace("""""", """")
            chave.AddRange(g.Groups(2).Value.Split(","c).Select(Function(x) x.Trim().Trim(""""c)))
        Else
            chave.AddRange(pk.Values)
        End If
    End Sub

    ''' <summary>SQLite cannot alter a column or a key: the table is made again and its rows copied.</summary>
    Private Sub Reconstroi(sTabela As String, cols As List(Of Tradutor.Coluna), chave As List(Of String), nomeChave As String)
        Dim sNovo = sTabela & "__novo"
        Dim indices As New List(Of String)
        Using cmd = mConn.CreateCommand()
            cmd.CommandText = "SELECT sql FROM sqlite_master WHERE type='index' AND tbl_name=@n COLLATE NOCASE AND sql IS NOT NULL"
            cmd.Parameters.Add(New SqliteParameter("@n", sTabela))
            Using r = cmd.ExecuteReader()
                While r.Read()
                    indices.Add(CStr(r.GetValue(0)))
                End While
            End Using
        End Using
        Dim sCols = String.Join(", ", cols.Select(Function(c) Tradutor.Aspas(c.Nome)))
        Exec("SAVEPOINT reconstroi")
        Try
            Exec(Tradutor.GeraTabela(Tradutor.Aspas(sNovo), cols, chave, If(nomeChave, "PK_" & sTabela)))
            Exec("INSERT INTO " & Tradutor.Aspas(sNovo) & " (" & sCols & ") SELECT " & sCols & " FROM " & Tradutor.Aspas(sTabela))
            Exec("DROP TABLE " & Tradutor.Aspas(sTabela))
            Exec("ALTER TABLE " & Tradutor.Aspas(sNovo) & " RENAME TO " & Tradutor.Aspas(sTabela))
            For Each s In indices
                Exec(s)
            Next
            Exec("RELEASE reconstroi")
        Catch ex As SqliteException
            Exec("ROLLBACK TO reconstroi")
            Exec("RELEASE reconstroi")
            Throw Traduz(ex)
        End Try
    End Sub

#End Region

End Class
