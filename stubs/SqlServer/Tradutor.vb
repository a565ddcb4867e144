' Stand-in for SQL Server's T-SQL dialect: turns the T-SQL that the suite sends into SQLite text.
' Only the shapes the suite uses (see the notes of each part): TOP, ISNULL, GETDATE, SYSDATETIME,
' CONVERT/CAST, FORMAT, CONCAT, YEAR/MONTH/DAY, DATEADD/DATEDIFF/DATEPART, LEN, LEFT/RIGHT, CHARINDEX,
' string +, Alias = expr, N'' literals, table hints, [brackets], three-part names, dbo., OBJECT_ID,
' sys.objects, sys.sysdatabases, INFORMATION_SCHEMA.TABLES/COLUMNS, CREATE TABLE options.
' It is not a general T-SQL engine.

Imports System.Globalization
Imports System.Text
Imports Mono.Data.Sqlite

#Region "Tokens"

Friend Enum TipoTok
    Palavra     ' bare word: keyword or name
    Nome        ' [quoted] or "quoted" name
    Texto       ' 'string' or N'string'
    Numero
    Variavel    ' @x
    Simbolo
    Cru         ' SQLite text made here (virtual tables)
End Enum

Friend Class Tok
    Public Tipo As TipoTok
    Public Valor As String

    Public Sub New(t As TipoTok, v As String)
        Tipo = t
        Valor = v
    End Sub

    ''' <summary>Bare word or symbol equal to s, ignoring case.</summary>
    Public Function Eh(s As String) As Boolean
        Return (Tipo = TipoTok.Palavra OrElse Tipo = TipoTok.Simbolo) AndAlso String.Equals(Valor, s, StringComparison.OrdinalIgnoreCase)
    End Function

    Public Function EhNome() As Boolean
        Return Tipo = TipoTok.Palavra OrElse Tipo = TipoTok.Nome
    End Function

    Public Overrides Function ToString() As String
        Return Valor
    End Function
End Class

#End Region

Friend Class Tradutor

    Private mMotor As Motor
    Public Parametros As New HashSet(Of String)

    Private Shared ReadOnly sDicas As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
        "NOLOCK", "READUNCOMMITTED", "ROWLOCK", "UPDLOCK", "HOLDLOCK", "READPAST", "TABLOCK", "TABLOCKX", "PAGLOCK", "XLOCK", "NOWAIT", "READCOMMITTED", "SERIALIZABLE"}
    Private Shared ReadOnly sFuncoesTexto As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
        "LEFT", "RIGHT", "SUBSTRING", "LTRIM", "RTRIM", "UPPER", "LOWER", "REPLACE", "CONCAT", "FORMAT", "STR", "CHAR", "NCHAR", "REPLICATE", "SPACE", "TRIM", "DB_NAME"}

    Public Sub New(motor As Motor)
        mMotor = motor
    End Sub

#Region "Tokenizer"

    Public Shared Function Tokeniza(s As String) As List(Of Tok)
        Dim l As New List(Of Tok)
        Dim i As Integer = 0
        Dim n As Integer = s.Length
        While i < n
            Dim c As Char = s(i)
            If Char.IsWhiteSpace(c) Then
                i += 1
            ElseIf c = "-"c AndAlso i + 1 < n AndAlso s(i + 1) = "-"c Then
                While i < n AndAlso s(i) <> ControlChars.Lf
                    i += 1
                End While
            ElseIf c = "/"c AndAlso i + 1 < n AndAlso s(i + 1) = "*"c Then
                Dim f = s.IndexOf("*/", i + 2, StringComparison.Ordinal)
                ' An unclosed comment runs to the end of the text, as an unclosed quote or bracket
                ' does in Delimitado, where SQL Server reports a syntax error.
                i = If(f < 0, n, f + 2)
            ElseIf c = "'"c OrElse ((c = "N"c OrElse c = "n"c) AndAlso i + 1 < n AndAlso s(i + 1) = "'"c) Then
                If c <> "'"c Then i += 1
                l.Add(New Tok(TipoTok.Texto, Delimitado(s, i, "'"c)))
            ElseIf c = "["c OrElse c = """"c Then
                l.Add(New Tok(TipoTok.Nome, Delimitado(s, i, If(c = "["c, "]"c, """"c))))
            ElseIf Char.IsDigit(c) OrElse (c = "."c AndAlso i + 1 < n AndAlso Char.IsDigit(s(i + 1))) Then
                Dim ini = i
                If c = "0"c AndAlso i + 1 < n AndAlso (s(i + 1) = "x"c OrElse s(i + 1) = "X"c) Then
                    i += 2
                    While i < n AndAlso Uri.IsHexDigit(s(i))
                        i += 1
                    End While
                Else
                    While i < n AndAlso (Char.IsDigit(s(i)) OrElse s(i) = "."c)
                        i += 1
                    End While
                    If i < n AndAlso (s(i) = "e"c OrElse s(i) = "E"c) AndAlso i + 1 < n AndAlso (Char.IsDigit(s(i + 1)) OrElse s(i + 1) = "-"c OrElse s(i + 1) = "+"c) Then
                        i += 2
                        While i < n AndAlso Char.IsDigit(s(i))
                            i += 1
                        End While
                    End If
                End If
                l.Add(New Tok(TipoTok.Numero, s.Substring(ini, i - ini)))
            ElseIf c = "@"c Then
                Dim ini = i
                i += 1
                While i < n AndAlso (Char.IsLetterOrDigit(s(i)) OrElse s(i) = "_"c OrElse s(i) = "@"c OrElse s(i) = "#"c OrElse s(i) = "$"c)
                    i += 1
                End While
                l.Add(New Tok(TipoTok.Variavel, s.Substring(ini, i - ini)))
            ElseIf Char.IsLetter(c) OrElse c = "_"c OrElse c = "#"c Then
                Dim ini = i
                While i < n AndAlso (Char.IsLetterOrDigit(s(i)) OrElse s(i) = "_"c OrElse s(i) = "#"c OrElse s(i) = "$"c OrElse s(i) = "@"c)
                    i += 1
                End While
                l.Add(New Tok(TipoTok.Palavra, s.Substring(ini, i - ini)))
            Else
                Dim dois As String = If(i + 1 < n, s.Substring(i, 2), "")
                If dois = "<=" OrElse dois = ">=" OrElse dois = "<>" OrElse dois = "!=" OrElse dois = "||" OrElse dois = "!<" OrElse dois = "!>" Then
                    l.Add(New Tok(TipoTok.Simbolo, dois))
                    i += 2
                Else
                    l.Add(New Tok(TipoTok.Simbolo, c.ToString()))
                    i += 1
                End If
            End If
        End While
        Return l
    End Function

    ''' <summary>Index of the ')' that closes the '(' at i (or the end).</summary>
    ''' <summary>
    ''' The text after the opening delimiter at i up to the closing one (a doubled one stands for
    ''' itself); i ends past the closing delimiter.
    ''' </summary>
    Private Shared Function Delimitado(s As String, ByRef i As Integer, fecho As Char) As String
        Dim sb As New StringBuilder
        i += 1
        While i < s.Length
            If s(i) = fecho Then
                If i + 1 < s.Length AndAlso s(i + 1) = fecho Then
                    sb.Append(fecho)
                    i += 2
                Else
                    i += 1
                    Exit While
                End If
            Else
                sb.Append(s(i))
                i += 1
            End If
        End While
        Return sb.ToString()
    End Function

    Public Shared Function FimParentese(t As List(Of Tok), i As Integer, fim As Integer) As Integer
        Dim d As Integer = 0
        For k = i To fim - 1
            If t(k).Tipo = TipoTok.Simbolo Then
                If t(k).Valor = "(" Then d += 1
                If t(k).Valor = ")" Then
                    d -= 1
                    If d = 0 Then Return k
                End If
            End If
        Next
        ' With unbalanced parentheses this returns the last index, so the text is translated as if
        ' closed, where SQL Server reports a syntax error.
        Return fim - 1
    End Function

    ''' <summary>Splits [a, b) at commas of depth 0.</summary>
    Public Shared Function Divide(t As List(Of Tok), a As Integer, b As Integer, Optional separador As String = ",") As List(Of Integer())
        Dim r As New List(Of Integer())
        Dim ini = a
        Dim k = a
        While k < b
            If t(k).Eh("(") Then
                k = FimParentese(t, k, b) + 1
                Continue While
            End If
            If t(k).Eh(separador) Then
                r.Add(New Integer() {ini, k})
                ini = k + 1
            End If
            k += 1
        End While
        If ini < b OrElse r.Count > 0 Then r.Add(New Integer() {ini, b})
        Return r
    End Function

    Public Shared Function Aspas(nome As String) As String
        Return """" & nome.Replace("""", """""") & """"
    End Function

    Public Shared Function Literal(s As String) As String
        Return "'" & s.Replace("'", "''") & "'"
    End Function

    ''' <summary>'yyyyMMdd[ HH:mm:ss]', the date literal that SQL Server reads alike under every language, as
    ''' 'yyyy-MM-dd[ HH:mm:ss]': a date column of SQLite would keep the bare digits as a number.</summary>
    Private Shared Function DataSeparada(s As String) As String
        Dim d As DateTime
        If Not DateTime.TryParseExact(s, {"yyyyMMdd", "yyyyMMdd HH:mm:ss"}, CultureInfo.InvariantCulture, DateTimeStyles.None, d) Then Return s
        Return d.ToString(If(s.Length = 8, "yyyy-MM-dd", "yyyy-MM-dd HH:mm:ss"), CultureInfo.InvariantCulture)
    End Function

#End Region

#Region "Names, hints and catalog views"

    ''' <summary>
    ''' Drops dbo., table hints and database parts of three-part names (attaching the other
    ''' database), and puts the catalog views in place.
    ''' </summary>
    Public Function PreProcessa(t As List(Of Tok)) As List(Of Tok)
        Dim r As New List(Of Tok)
        Dim i As Integer = 0
        While i < t.Count
            Dim k = t(i)
            ' WITH (NOLOCK) and (NOLOCK) after a table
            If (k.Eh("WITH") AndAlso i + 2 < t.Count AndAlso t(i + 1).Eh("(") AndAlso sDicas.Contains(t(i + 2).Valor)) OrElse
               (k.Eh("(") AndAlso i + 1 < t.Count AndAlso t(i + 1).Tipo = TipoTok.Palavra AndAlso sDicas.Contains(t(i + 1).Valor) AndAlso r.Count > 0 AndAlso r(r.Count - 1).EhNome()) Then
                Dim p = If(k.Eh("WITH"), i + 1, i)
                ' Hints are dropped with nothing in their place, so NOLOCK, UPDLOCK and the rest
                ' change no locking or isolation here.
                i = FimParentese(t, p, t.Count) + 1
                Continue While
            End If
            If k.EhNome() AndAlso i + 1 < t.Count AndAlso t(i + 1).Eh(".") Then
                ' a.b.c or a..c
                If i + 3 < t.Count AndAlso ((t(i + 2).EhNome() AndAlso t(i + 3).Eh(".")) OrElse t(i + 2).Eh(".")) Then
                    Dim bDoisPontos = t(i + 2).Eh(".")
                    Dim iObj = If(bDoisPontos, i + 3, i + 4)
                    If iObj < t.Count AndAlso t(iObj).EhNome() AndAlso (bDoisPontos OrElse t(i + 2).Valor.Equals("dbo", StringComparison.OrdinalIgnoreCase) OrElse t(i + 2).Valor.Equals("sys", StringComparison.OrdinalIgnoreCase)) Then
                        Dim sObj = t(iObj).Valor
                        Dim v = Vista(If(bDoisPontos, "dbo", t(i + 2).Valor), sObj, k.Valor)
                        If v IsNot Nothing Then
                            r.Add(v)
                        ElseIf k.Valor.Equals(mMotor.BaseAtual, StringComparison.OrdinalIgnoreCase) Then
                            r.Add(t(iObj))
                        Else
                            r.Add(New Tok(TipoTok.Nome, mMotor.Anexa(k.Valor)))
                            r.Add(New Tok(TipoTok.Simbolo, "."))
                            r.Add(t(iObj))
                        End If
                        i = iObj + 1
                        Continue While
                    End If
                End If
                If i + 2 < t.Count AndAlso t(i + 2).EhNome() Then
                    Dim v = Vista(k.Valor, t(i + 2).Valor, Nothing)
                    If v IsNot Nothing Then
                        r.Add(v)
                        i += 3
                        Continue While
                    End If
                    If k.Valor.Equals("dbo", StringComparison.OrdinalIgnoreCase) Then
                        i += 2
                        Continue While
                    End If
                End If
            End If
            r.Add(k)
            i += 1
        End While
        Return r
    End Function

    ''' <summary>The catalog views the suite reads, as SQLite sub-queries (Nothing for other names).</summary>
    Private Function Vista(esquema As String, nome As String, baseDados As String) As Tok
        Dim e = esquema.ToUpperInvariant()
        Dim n = nome.ToUpperInvariant()
        Dim sCat = Literal(If(baseDados, mMotor.BaseAtual))
        Dim sMestre = "sqlite_master"
        If baseDados IsNot Nothing AndAlso Not baseDados.Equals(mMotor.BaseAtual, StringComparison.OrdinalIgnoreCase) AndAlso Not baseDados.Equals("master", StringComparison.OrdinalIgnoreCase) AndAlso (e = "INFORMATION_SCHEMA" OrElse n = "OBJECTS" OrElse n = "TABLES") Then
            sMestre = Aspas(mMotor.Anexa(baseDados)) & ".sqlite_master"
        End If
        If (e = "SYS" OrElse e = "DBO") AndAlso (n = "SYSDATABASES" OrElse n = "DATABASES") Then
            Dim sb As New StringBuilder("(SELECT name COLLATE TSQL AS name, dbid AS dbid, dbid AS database_id FROM (")
            Dim id = 1
            For Each b In mMotor.ListaBases()
                If id > 1 Then sb.Append(" UNION ALL ")
                sb.Append("SELECT " & Literal(b) & " AS name, " & id & " AS dbid")
                id += 1
            Next
            sb.Append("))")
            Return New Tok(TipoTok.Cru, sb.ToString())
        End If
        If e = "SYS" AndAlso (n = "OBJECTS" OrElse n = "TABLES") Then
            ' Unlike SQL Server, this sys.objects lists only tables and views, with no
            ' constraints, procedures or system objects. This sys.tables lists views too.
            ' object_id is the SQLite rowid and schema_id is always 1.
            Return New Tok(TipoTok.Cru, "(SELECT name COLLATE TSQL AS name, rowid AS object_id, CASE type WHEN 'view' THEN 'V' ELSE 'U' END AS type, CASE type WHEN 'view' THEN 'VIEW' ELSE 'USER_TABLE' END AS type_desc, 1 AS schema_id FROM " & sMestre & " WHERE type IN ('table','view') AND name NOT LIKE 'sqlite%')")
        End If
        If e = "INFORMATION_SCHEMA" AndAlso n = "TABLES" Then
            Return New Tok(TipoTok.Cru, "(SELECT " & sCat & " COLLATE TSQL AS TABLE_CATALOG, 'dbo' COLLATE TSQL AS TABLE_SCHEMA, name COLLATE TSQL AS TABLE_NAME, (CASE type WHEN 'view' THEN 'VIEW' ELSE 'BASE TABLE' END) COLLATE TSQL AS TABLE_TYPE FROM " & sMestre & " WHERE type IN ('table','view') AND name NOT LIKE 'sqlite%')")
        End If
        If e = "INFORMATION_SCHEMA" AndAlso n = "COLUMNS" Then
            ' TABLE_SCHEMA is always dbo and DATETIME_PRECISION and the character set columns are
            ' always NULL. CHARACTER_OCTET_LENGTH is twice the length for every text type, where
            ' SQL Server gives the length itself for char and varchar.
            Return New Tok(TipoTok.Cru, "(SELECT " & sCat & " COLLATE TSQL AS TABLE_CATALOG, 'dbo' COLLATE TSQL AS TABLE_SCHEMA, m.name COLLATE TSQL AS TABLE_NAME, p.name COLLATE TSQL AS COLUMN_NAME, p.cid + 1 AS ORDINAL_POSITION, p.dflt_value AS COLUMN_DEFAULT, CASE WHEN p.""notnull"" THEN 'NO' ELSE 'YES' END AS IS_NULLABLE, TSQL_TIPO(p.type) COLLATE TSQL AS DATA_TYPE, TSQL_TAMANHO(p.type) AS CHARACTER_MAXIMUM_LENGTH, TSQL_TAMANHO(p.type) * 2 AS CHARACTER_OCTET_LENGTH, TSQL_PRECISAO(p.type) AS NUMERIC_PRECISION, CASE WHEN TSQL_PRECISAO(p.type) IS NULL THEN NULL ELSE 10 END AS NUMERIC_PRECISION_RADIX, TSQL_ESCALA(p.type) AS NUMERIC_SCALE, NULL AS DATETIME_PRECISION, NULL AS CHARACTER_SET_CATALOG, NULL AS CHARACTER_SET_SCHEMA, NULL AS CHARACTER_SET_NAME, NULL AS COLLATION_CATALOG FROM " & sMestre & " m, pragma_table_info(m.name) p WHERE m.type IN ('table','view') AND m.name NOT LIKE 'sqlite%')")
        End If
        Return Nothing
    End Function

#End Region

#Region "Statements and expressions"

    ''' <summary>Translates the statement t (already pre-processed) into SQLite text.</summary>
    Public Function Traduz(t As List(Of Tok)) As String
        If t.Count = 0 Then Return ""
        ' DELETE TOP (n) FROM x ...
        If t(0).Eh("DELETE") AndAlso t.Count > 2 AndAlso t(1).Eh("TOP") Then
            Dim iFim As Integer
            Dim sLimite As String
            If t(2).Eh("(") Then
                iFim = FimParentese(t, 2, t.Count)
                sLimite = Nivel(t, 3, iFim)
            Else
                iFim = 2
                sLimite = t(2).Valor
            End If
            Dim p = iFim + 1
            If p < t.Count AndAlso t(p).Eh("FROM") Then p += 1
            Dim sTabela = Nivel(t, p, p + 1)
            Return "DELETE FROM " & sTabela & " WHERE rowid IN (SELECT rowid FROM " & sTabela & " " & Nivel(t, p + 1, t.Count) & " LIMIT " & sLimite & ")"
        End If
        ' INSERT x (...) and DELETE x WHERE: T-SQL lets INTO / FROM out
        If t(0).Eh("INSERT") AndAlso t.Count > 1 AndAlso Not t(1).Eh("INTO") Then
            t.Insert(1, New Tok(TipoTok.Palavra, "INTO"))
        End If
        If t(0).Eh("DELETE") AndAlso t.Count > 1 AndAlso Not t(1).Eh("FROM") Then
            t.Insert(1, New Tok(TipoTok.Palavra, "FROM"))
        End If
        If t(0).Eh("TRUNCATE") AndAlso t.Count > 2 Then
            ' TRUNCATE becomes a plain DELETE, so an AUTOINCREMENT counter is not reset, where SQL
            ' Server's TRUNCATE resets the IDENTITY seed.
            Return "DELETE FROM " & Nivel(t, 2, t.Count)
        End If
        Return Nivel(t, 0, t.Count)
    End Function

    ''' <summary>Is the element starting at i text (for '+' as concatenation)?</summary>
    Private Function EhTexto(t As List(Of Tok), i As Integer, fim As Integer) As Boolean
        If i < 0 OrElse i >= fim Then Return False
        Dim k = t(i)
        Select Case k.Tipo
            Case TipoTok.Texto
                Return True
            Case TipoTok.Variavel
                Return mMotor.VarEhTexto(k.Valor)
            Case TipoTok.Palavra, TipoTok.Nome
                If i + 1 < fim AndAlso t(i + 1).Eh("(") AndAlso k.Tipo = TipoTok.Palavra Then
                    If sFuncoesTexto.Contains(k.Valor) Then Return True
                    If k.Eh("CONVERT") AndAlso i + 2 < fim Then Return EhTipoTexto(t(i + 2).Valor)
                    If k.Eh("CAST") Then
                        Dim f = FimParentese(t, i + 1, fim)
                        For j = i + 2 To f - 1
                            If t(j).Eh("AS") AndAlso j + 1 < f Then Return EhTipoTexto(t(j + 1).Valor)
                        Next
                    End If
                    If k.Eh("ISNULL") OrElse k.Eh("COALESCE") Then Return EhTexto(t, i + 2, fim)
                    Return False
                End If
                ' a.b: the column is the last part
                Dim j2 = i
                While j2 + 2 < fim AndAlso t(j2 + 1).Eh(".") AndAlso t(j2 + 2).EhNome()
                    j2 += 2
                End While
                Return mMotor.ColunaEhTexto(t(j2).Valor)
            Case TipoTok.Simbolo
                If k.Valor = "(" Then Return EhTexto(t, i + 1, fim)
        End Select
        Return False
    End Function

    Public Shared Function EhTipoTexto(s As String) As Boolean
        Dim l = s.ToLowerInvariant()
        Return l.Contains("char") OrElse l.Contains("text") OrElse l = "sysname" OrElse l = "xml" OrElse l = "uniqueidentifier"
    End Function

    Public Shared Function EhTipoData(s As String) As Boolean
        Dim l = s.ToLowerInvariant()
        Return l.StartsWith("date") OrElse l = "smalldatetime"
    End Function

    ''' <summary>Start of the operand that ends at index i (skips back over a call or a.b).</summary>
    Private Shared Function InicioOperando(t As List(Of Tok), i As Integer, ini As Integer) As Integer
        If i < ini Then Return i
        If t(i).Eh(")") Then
            Dim d = 0
            For j = i To ini Step -1
                If t(j).Eh(")") Then d += 1
                If t(j).Eh("(") Then
                    d -= 1
                    If d = 0 Then
                        If j - 1 >= ini AndAlso t(j - 1).Tipo = TipoTok.Palavra Then Return j - 1
                        Return j
                    End If
                End If
            Next
            Return ini
        End If
        Dim k = i
        While k - 2 >= ini AndAlso t(k - 1).Eh(".") AndAlso t(k - 2).EhNome()
            k -= 2
        End While
        Return k
    End Function

    ''' <summary>Indexes of the '+' at this level that join text.</summary>
    Private Function MaisDeTexto(t As List(Of Tok), a As Integer, b As Integer) As HashSet(Of Integer)
        Dim r As New HashSet(Of Integer)
        Dim cadeia As New List(Of Integer)
        Dim bTexto = False
        Dim k = a
        While k <= b
            If k = b OrElse t(k).Eh(",") OrElse t(k).Eh("=") OrElse t(k).Eh("<") OrElse t(k).Eh(">") OrElse t(k).Eh("<>") OrElse t(k).Eh("!=") OrElse t(k).Eh("<=") OrElse t(k).Eh(">=") OrElse
               (t(k).Tipo = TipoTok.Palavra AndAlso Not ((t(k).Eh("LEFT") OrElse t(k).Eh("RIGHT")) AndAlso k + 1 < b AndAlso t(k + 1).Eh("(")) AndAlso Not (k + 1 < b AndAlso t(k + 1).Eh(".")) AndAlso Not (k > a AndAlso t(k - 1).Eh(".")) AndAlso EhPalavraChave(t(k).Valor)) Then
                If bTexto Then r.UnionWith(cadeia)
                cadeia.Clear()
                bTexto = False
                k += 1
                Continue While
            End If
            If t(k).Eh("(") Then
                k = FimParentese(t, k, b) + 1
                Continue While
            End If
            If t(k).Eh("+") Then
                cadeia.Add(k)
                If EhTexto(t, k + 1, b) OrElse EhTexto(t, InicioOperando(t, k - 1, a), b) Then bTexto = True
            End If
            k += 1
        End While
        Return r
    End Function

    Private Shared ReadOnly sChaves As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
        "SELECT", "FROM", "WHERE", "AND", "OR", "NOT", "ON", "AS", "WHEN", "THEN", "ELSE", "END", "CASE", "SET", "VALUES", "GROUP", "ORDER", "BY", "HAVING",
        "UNION", "ALL", "JOIN", "INNER", "LEFT", "RIGHT", "OUTER", "IN", "IS", "LIKE", "BETWEEN", "EXISTS", "INTO", "DISTINCT", "TOP", "ASC", "DESC", "NULL", "WITH"}

    Private Shared Function EhPalavraChave(s As String) As Boolean
        Return sChaves.Contains(s)
    End Function

    ''' <summary>Translates the tokens [a, b) of one level (recursing into parentheses).</summary>
    Public Function Nivel(t As List(Of Tok), a As Integer, b As Integer) As String
        Dim sb As New StringBuilder
        Dim mais = MaisDeTexto(t, a, b)
        Dim bLista = False          ' inside a select list
        Dim bInicioItem = False
        Dim sAlias As String = Nothing
        Dim sLimite As String = Nothing
        Dim i = a
        While i < b
            Dim k = t(i)
            ' end of a select list item
            If bLista AndAlso (k.Eh(",") OrElse (k.Tipo = TipoTok.Palavra AndAlso (k.Eh("FROM") OrElse k.Eh("INTO") OrElse k.Eh("WHERE") OrElse k.Eh("GROUP") OrElse k.Eh("ORDER") OrElse k.Eh("UNION") OrElse k.Eh("HAVING") OrElse k.Eh("EXCEPT") OrElse k.Eh("INTERSECT")))) Then
                If sAlias IsNot Nothing Then sb.Append(" AS " & sAlias)
                sAlias = Nothing
                If k.Eh(",") Then
                    bInicioItem = True
                    sb.Append(" ,")
                    i += 1
                    Continue While
                Else
                    bLista = False
                End If
            End If
            If bLista AndAlso bInicioItem Then
                bInicioItem = False
                If (k.EhNome() OrElse k.Tipo = TipoTok.Texto) AndAlso i + 2 < b AndAlso t(i + 1).Eh("=") AndAlso Not k.Eh("CASE") Then
                    sAlias = Aspas(k.Valor)
                    i += 2
                    Continue While
                End If
            End If
            Select Case k.Tipo
                Case TipoTok.Palavra
                    If k.Eh("SELECT") Then
                        sb.Append(" SELECT")
                        bLista = True
                        bInicioItem = True
                        i += 1
                        If i < b AndAlso (t(i).Eh("DISTINCT") OrElse t(i).Eh("ALL")) Then
                            sb.Append(" " & t(i).Valor.ToUpperInvariant())
                            i += 1
                        End If
                        If i < b AndAlso t(i).Eh("TOP") Then
                            If i + 1 < b AndAlso t(i + 1).Eh("(") Then
                                Dim f = FimParentese(t, i + 1, b)
                                sLimite = Nivel(t, i + 2, f)
                                i = f + 1
                            Else
                                sLimite = Nivel(t, i + 1, i + 2)
                                i += 2
                            End If
                            ' PERCENT and WITH TIES are skipped. TOP (n) PERCENT gives n rows and
                            ' tied rows past the limit are left out, unlike SQL Server.
                            If i < b AndAlso t(i).Eh("PERCENT") Then i += 1
                            If i + 1 < b AndAlso t(i).Eh("WITH") AndAlso t(i + 1).Eh("TIES") Then i += 2
                        End If
                        Continue While
                    End If
                    If i + 1 < b AndAlso t(i + 1).Eh("(") Then
                        Dim f = FimParentese(t, i + 1, b)
                        sb.Append(" " & Funcao(k.Valor, t, i + 2, f))
                        i = f + 1
                        Continue While
                    End If
                    ' COLLATE and its collation name are dropped, so the column's own collation
                    ' applies rather than the one asked for.
                    If k.Eh("COLLATE") AndAlso i + 1 < b Then
                        i += 2
                        Continue While
                    End If
                    If k.Eh("CURRENT_TIMESTAMP") Then
                        sb.Append(" " & Agora())
                    Else
                        sb.Append(" " & k.Valor)
                    End If
                Case TipoTok.Nome
                    If i + 1 < b AndAlso t(i + 1).Eh("(") AndAlso Not (i > a AndAlso (t(i - 1).Eh("INTO") OrElse t(i - 1).Eh("TABLE") OrElse t(i - 1).Eh("JOIN") OrElse t(i - 1).Eh("FROM") OrElse t(i - 1).Eh("UPDATE"))) Then
                        Dim f = FimParentese(t, i + 1, b)
                        sb.Append(" " & Funcao(k.Valor, t, i + 2, f))
                        i = f + 1
                        Continue While
                    End If
                    sb.Append(" " & Aspas(k.Valor))
                Case TipoTok.Texto
                    ' Any literal that reads as yyyyMMdd is rewritten with dashes, even when it is
                    ' not used as a date. SELECT '20201231' gives 2020-12-31 here but 20201231 in
                    ' SQL Server.
                    sb.Append(" " & Literal(DataSeparada(k.Valor)))
                Case TipoTok.Numero
                    sb.Append(" " & k.Valor)
                Case TipoTok.Cru
                    sb.Append(" " & k.Valor)
                Case TipoTok.Variavel
                    sb.Append(" " & Variavel(k.Valor))
                Case TipoTok.Simbolo
                    If k.Valor = "(" Then
                        Dim f = FimParentese(t, i, b)
                        sb.Append(" (" & Nivel(t, i + 1, f) & ")")
                        i = f + 1
                        Continue While
                    ElseIf k.Valor = "+" AndAlso mais.Contains(i) Then
                        sb.Append(" ||")
                    ElseIf k.Valor = "!<" Then
                        sb.Append(" >=")
                    ElseIf k.Valor = "!>" Then
                        sb.Append(" <=")
                    Else
                        sb.Append(" " & k.Valor)
                    End If
            End Select
            i += 1
        End While
        If sAlias IsNot Nothing Then sb.Append(" AS " & sAlias)
        If sLimite IsNot Nothing Then sb.Append(" LIMIT " & sLimite)
        Return sb.ToString()
    End Function

    Private Function Variavel(v As String) As String
        Dim n = v.ToLowerInvariant()
        Parametros.Add(n)
        Return n
    End Function

    Public Shared Function Agora() As String
        Return "strftime('%Y-%m-%d %H:%M:%f','now','localtime')"
    End Function

    ''' <summary>A function call name(args in [a, b)).</summary>
    Private Function Funcao(nome As String, t As List(Of Tok), a As Integer, b As Integer) As String
        Dim args = If(b > a, Divide(t, a, b), New List(Of Integer()))
        Dim arg = Function(n As Integer) Nivel(t, args(n)(0), args(n)(1))
        Dim todos = Function() Nivel(t, a, b)
        Select Case nome.ToUpperInvariant()
            Case "ISNULL"
                Return "IFNULL(" & todos() & ")"
            Case "COALESCE"
                ' A number among the arguments makes the result a number ('' gives 0), as SQL Server's
                ' type precedence does; ISNULL keeps its first argument's type.
                If args.Any(Function(x) x(1) = x(0) + 1 AndAlso t(x(0)).Tipo = TipoTok.Numero) Then Return "(COALESCE(" & todos() & ") + 0)"
            ' Times carry three decimals of seconds, so SYSDATETIME has millisecond precision here
            ' rather than SQL Server's 100 nanoseconds.
            Case "GETDATE", "SYSDATETIME"
                Return Agora()
            Case "GETUTCDATE", "SYSUTCDATETIME"
                Return "strftime('%Y-%m-%d %H:%M:%f','now')"
            Case "SCOPE_IDENTITY"
                ' last_insert_rowid gives the connection's last insert into any rowid table.
                ' SCOPE_IDENTITY is limited to identity values of the current scope and gives NULL
                ' when there is none.
                Return "last_insert_rowid()"
            Case "LEFT", "RIGHT"
                Return "TSQL_" & nome.ToUpperInvariant() & "(" & todos() & ")"
            Case "YEAR", "MONTH", "DAY"
                Return "DATEPART(" & Literal(nome.ToLowerInvariant()) & "," & todos() & ")"
            Case "DATEADD", "DATEDIFF", "DATEPART", "DATENAME"
                Dim s = Literal(t(args(0)(0)).Valor)
                For n = 1 To args.Count - 1
                    s &= "," & arg(n)
                Next
                Return nome.ToUpperInvariant() & "(" & s & ")"
            Case "CONVERT"
                Dim sTipo = TextoTipo(t, args(0)(0), args(0)(1))
                Return "TSQL_CONVERT(" & Literal(sTipo) & "," & arg(1) & If(args.Count > 2, "," & arg(2), ",NULL") & ")"
            Case "CAST", "TRY_CAST"
                For j = a To b - 1
                    If t(j).Eh("AS") Then
                        Return "TSQL_CONVERT(" & Literal(TextoTipo(t, j + 1, b)) & "," & Nivel(t, a, j) & ",NULL)"
                    End If
                Next
            Case "OBJECT_ID"
                If args.Count > 0 AndAlso t(args(0)(0)).Tipo = TipoTok.Texto Then
                    Dim partes = Tokeniza(t(args(0)(0)).Valor).Where(Function(x) x.EhNome()).ToList()
                    Dim sNome = If(partes.Count > 0, partes(partes.Count - 1).Valor, "")
                    ' Only the last part of the name is looked up, and only in the current
                    ' database. A type argument is ignored, unlike SQL Server's OBJECT_ID.
                    Return "(SELECT rowid FROM sqlite_master WHERE type IN ('table','view') AND name = " & Literal(sNome) & " COLLATE NOCASE)"
                End If
            Case "DB_NAME"
                ' Any argument is ignored. DB_NAME(id) gives the current database here, where SQL
                ' Server gives the name of the database with that id.
                Return Literal(mMotor.BaseAtual)
            Case "COUNT_BIG"
                Return "COUNT(" & todos() & ")"
            Case "SUBSTRING"
                Return "substr(" & todos() & ")"
        End Select
        Dim sNomeFunc = If(t(a - 2).Tipo = TipoTok.Nome, Aspas(nome), nome)
        Return sNomeFunc & "(" & todos() & ")"
    End Function

    ''' <summary>A type written as T-SQL, e.g. nvarchar(10), [int], decimal(18, 2), nvarchar(max).</summary>
    Public Shared Function TextoTipo(t As List(Of Tok), a As Integer, b As Integer) As String
        Dim sb As New StringBuilder
        For j = a To b - 1
            Dim v = t(j).Valor
            If t(j).Tipo = TipoTok.Palavra AndAlso v.Equals("max", StringComparison.OrdinalIgnoreCase) Then v = "-1"
            If sb.Length > 0 AndAlso t(j).EhNome() AndAlso (t(j - 1).EhNome()) Then sb.Append(" ")
            sb.Append(v)
        Next
        Return sb.ToString().ToLowerInvariant()
    End Function

#End Region

#Region "CREATE TABLE"

    Friend Class Coluna
        Public Nome As String
        Public Tipo As String
        Public NaoNulo As Boolean
        Public Nulo As Boolean          ' NULL written out
        Public Defeito As String
        Public Identidade As Boolean
    End Class

    ''' <summary>Parses one column definition [a, b). Returns Nothing for a table constraint.</summary>
    Public Function LeColuna(t As List(Of Tok), a As Integer, b As Integer, chave As List(Of String), ByRef nomeChave As String) As Coluna
        ' Table-level CHECK, UNIQUE and FOREIGN KEY constraints are read past and never created,
        ' and so are column-level ones in the loop below. Only PRIMARY KEY columns are kept, so
        ' SQL Server's checks on the others do not happen here.
        If t(a).Eh("CONSTRAINT") OrElse t(a).Eh("PRIMARY") OrElse t(a).Eh("UNIQUE") OrElse t(a).Eh("FOREIGN") OrElse t(a).Eh("CHECK") Then
            Dim j = a
            If t(j).Eh("CONSTRAINT") Then
                nomeChave = t(j + 1).Valor
                j += 2
            End If
            If t(j).Eh("PRIMARY") Then
                While j < b AndAlso Not t(j).Eh("(")
                    j += 1
                End While
                Dim f = FimParentese(t, j, b)
                For Each p In Divide(t, j + 1, f)
                    chave.Add(t(p(0)).Valor)
                Next
            End If
            Return Nothing
        End If
        Dim c As New Coluna With {.Nome = t(a).Valor}
        Dim i = a + 1
        Dim ini = i
        While i < b AndAlso (t(i).EhNome() AndAlso Not EhRestricao(t(i).Valor))
            i += 1
        End While
        If i < b AndAlso t(i).Eh("(") Then i = FimParentese(t, i, b) + 1
        c.Tipo = TextoTipo(t, ini, i)
        While i < b
            If t(i).Eh("IDENTITY") Then
                c.Identidade = True
                ' The seed and increment inside IDENTITY(...) are skipped. GeraTabela makes the
                ' column INTEGER PRIMARY KEY AUTOINCREMENT, which counts from 1 by 1 whatever they
                ' say.
                If i + 1 < b AndAlso t(i + 1).Eh("(") Then i = FimParentese(t, i + 1, b)
            ElseIf t(i).Eh("NOT") AndAlso i + 1 < b AndAlso t(i + 1).Eh("NULL") Then
                c.NaoNulo = True
                i += 1
            ElseIf t(i).Eh("NULL") Then
                c.Nulo = True
            ElseIf t(i).Eh("DEFAULT") Then
                Dim f = i + 2
                If t(i + 1).Eh("(") Then f = FimParentese(t, i + 1, b) + 1
                If t(i + 1).Eh("-") Then f = i + 3
                If t(i + 1).Tipo = TipoTok.Palavra AndAlso i + 2 < b AndAlso t(i + 2).Eh("(") Then f = FimParentese(t, i + 2, b) + 1
                c.Defeito = "(" & Nivel(t, i + 1, f) & ")"
                i = f - 1
            ElseIf t(i).Eh("PRIMARY") Then
                chave.Add(c.Nome)
            End If
            i += 1
        End While
        Return c
    End Function

    Private Shared Function EhRestricao(s As String) As Boolean
        Select Case s.ToUpperInvariant()
            Case "IDENTITY", "NOT", "NULL", "DEFAULT", "CONSTRAINT", "PRIMARY", "UNIQUE", "COLLATE", "CHECK", "REFERENCES", "ROWGUIDCOL", "SPARSE", "FOREIGN"
                Return True
        End Select
        Return False
    End Function

    ''' <summary>CREATE TABLE name ( ... ) [options]: columns keep their T-SQL type names.</summary>
    Public Function CriaTabela(t As List(Of Tok)) As String
        Dim iNome = 2
        Dim iAbre = iNome + 1
        While iAbre < t.Count AndAlso Not t(iAbre).Eh("(")
            iAbre += 1
        End While
        Dim sNome = String.Join("", t.Skip(iNome).Take(iAbre - iNome).Select(Function(x) If(x.EhNome(), Aspas(x.Valor), x.Valor)))
        Dim iFecha = FimParentese(t, iAbre, t.Count)
        Dim cols As New List(Of Coluna)
        Dim chave As New List(Of String)
        Dim nomeChave As String = Nothing
        For Each p In Divide(t, iAbre + 1, iFecha)
            ' a table constraint written without its comma, after a column
            Dim fim = p(1)
            For j = p(0) + 2 To p(1) - 3
                If t(j).Eh("CONSTRAINT") AndAlso (t(j + 2).Eh("PRIMARY") OrElse t(j + 2).Eh("UNIQUE")) AndAlso
                   Enumerable.Range(j + 3, p(1) - j - 3).Any(Function(x) t(x).Eh("(")) Then
                    fim = j
                    Exit For
                End If
            Next
            Dim c = LeColuna(t, p(0), fim, chave, nomeChave)
            If c IsNot Nothing Then cols.Add(c)
            If fim < p(1) Then LeColuna(t, fim, p(1), chave, nomeChave)
        Next
        ChaveNaoNula(cols, chave, sNome)
        Return GeraTabela(sNome, cols, chave, nomeChave)
    End Function

    ''' <summary>Key columns are NOT NULL; one declared NULL is refused, as SQL Server does.</summary>
    Public Shared Sub ChaveNaoNula(cols As List(Of Coluna), chave As List(Of String), sTabela As String)
        For Each k In chave
            Dim c = cols.FirstOrDefault(Function(x) x.Nome.Equals(k, StringComparison.OrdinalIgnoreCase))
            If c Is Nothing Then Continue For
            If c.Nulo Then Throw New ErroSql(8111, "Cannot define PRIMARY KEY constraint on nullable column in table '" & sTabela.Trim(""""c) & "'.")
            c.NaoNulo = True
        Next
    End Sub

    ''' <summary>SQLite CREATE TABLE for the given columns and key.</summary>
    Public Shared Function GeraTabela(sNome As String, cols As List(Of Coluna), chave As List(Of String), nomeChave As String) As String
        Dim sb As New StringBuilder("CREATE TABLE " & sNome & " (")
        Dim ident = cols.FirstOrDefault(Function(c) c.Identidade)
        Dim n = 0
        For Each c In cols
            If n > 0 Then sb.Append(", ")
            n += 1
            sb.Append(Aspas(c.Nome) & " ")
            If c.Identidade Then
                sb.Append("INTEGER PRIMARY KEY AUTOINCREMENT")
                Continue For
            End If
            sb.Append(c.Tipo)
            If c.NaoNulo Then sb.Append(" NOT NULL")
            If c.Defeito IsNot Nothing Then sb.Append(" DEFAULT " & c.Defeito)
            If EhTipoTexto(c.Tipo) Then sb.Append(" COLLATE TSQL")
            If EhTipoData(c.Tipo) Then sb.Append(" COLLATE TSQLDATA")
        Next
        If chave.Count > 0 AndAlso Not (ident IsNot Nothing AndAlso chave.Count = 1 AndAlso chave(0).Equals(ident.Nome, StringComparison.OrdinalIgnoreCase)) Then
            sb.Append(", CONSTRAINT " & Aspas(If(nomeChave, "PK_" & sNome.Trim(""""c))) & If(ident Is Nothing, " PRIMARY KEY (", " UNIQUE (") & String.Join(", ", chave.Select(Function(x) Aspas(x))) & ")")
        End If
        sb.Append(")")
        Return sb.ToString()
    End Function

#End Region

End Class

#Region "SQLite functions for T-SQL built-ins"

Friend Module Datas
    Private ReadOnly sFormatos As String() = {
        "yyyy-MM-dd HH:mm:ss.FFFFFFF", "yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd HH:mm", "yyyy-MM-dd", "yyyy-MM-ddTHH:mm:ss.FFFFFFF", "yyyy-MM-ddTHH:mm:ss",
        "yyyyMMdd", "yyyyMMdd HH:mm:ss", "yyyy.MM.dd", "yyyy.MM.dd HH:mm:ss", "yyyy/MM/dd", "yyyy/MM/dd HH:mm:ss", "dd-MM-yyyy", "dd/MM/yyyy", "dd.MM.yyyy", "dd-MM-yyyy HH:mm:ss", "dd/MM/yyyy HH:mm:ss"}

    Public Function LeData(v As Object, ByRef d As DateTime) As Boolean
        If v Is Nothing OrElse IsDBNull(v) Then Return False
        If TypeOf v Is DateTime Then
            d = CType(v, DateTime)
            Return True
        End If
        Dim s = Convert.ToString(v, CultureInfo.InvariantCulture).Trim()
        Return DateTime.TryParseExact(s, sFormatos, CultureInfo.InvariantCulture, DateTimeStyles.AllowWhiteSpaces, d)
    End Function

    Public Function TextoData(d As DateTime) As String
        Return d.ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture)
    End Function

    Public Function Nulo(v As Object) As Boolean
        Return v Is Nothing OrElse IsDBNull(v)
    End Function

    Public Function Soma(parte As String, n As Integer, d As DateTime) As DateTime
        Select Case parte.ToLowerInvariant()
            Case "year", "yy", "yyyy" : Return d.AddYears(n)
            Case "quarter", "qq", "q" : Return d.AddMonths(3 * n)
            Case "month", "mm", "m" : Return d.AddMonths(n)
            Case "week", "wk", "ww" : Return d.AddDays(7 * n)
            Case "hour", "hh" : Return d.AddHours(n)
            Case "minute", "mi", "n" : Return d.AddMinutes(n)
            Case "second", "ss", "s" : Return d.AddSeconds(n)
            Case "millisecond", "ms" : Return d.AddMilliseconds(n)
            ' Parts not listed, such as microsecond or nanosecond, add days here, where SQL Server
            ' adds those units or rejects an unknown part.
            Case Else : Return d.AddDays(n)
        End Select
    End Function

    Public Function Parte(sParte As String, d As DateTime) As Integer
        Select Case sParte.ToLowerInvariant()
            Case "year", "yy", "yyyy" : Return d.Year
            Case "quarter", "qq", "q" : Return (d.Month - 1) \ 3 + 1
            Case "month", "mm", "m" : Return d.Month
            Case "dayofyear", "dy", "y" : Return d.DayOfYear
            Case "weekday", "dw" : Return CInt(d.DayOfWeek) + 1
            Case "hour", "hh" : Return d.Hour
            Case "minute", "mi", "n" : Return d.Minute
            Case "second", "ss", "s" : Return d.Second
            Case "millisecond", "ms" : Return d.Millisecond
            ' Parts not listed, such as week, give the day of the month here, where SQL Server's
            ' DATEPART(week, ...) gives the week of the year. Weekday counts Sunday as 1 whatever
            ' SET DATEFIRST says.
            Case Else : Return d.Day
        End Select
    End Function

    Public Function Diferenca(parte As String, a As DateTime, b As DateTime) As Long
        Select Case parte.ToLowerInvariant()
            Case "year", "yy", "yyyy" : Return b.Year - a.Year
            Case "quarter", "qq", "q" : Return (b.Year - a.Year) * 4 + ((b.Month - 1) \ 3 - (a.Month - 1) \ 3)
            Case "month", "mm", "m" : Return (b.Year - a.Year) * 12 + b.Month - a.Month
            Case "week", "wk", "ww" : Return CLng(Math.Floor((b.Date.AddDays(-CInt(b.DayOfWeek)) - a.Date.AddDays(-CInt(a.DayOfWeek))).TotalDays / 7))
            Case "hour", "hh" : Return CLng(Math.Floor((Trunca(b, TimeSpan.TicksPerHour) - Trunca(a, TimeSpan.TicksPerHour)).TotalHours))
            Case "minute", "mi", "n" : Return CLng(Math.Floor((Trunca(b, TimeSpan.TicksPerMinute) - Trunca(a, TimeSpan.TicksPerMinute)).TotalMinutes))
            Case "second", "ss", "s" : Return CLng(Math.Floor((Trunca(b, TimeSpan.TicksPerSecond) - Trunca(a, TimeSpan.TicksPerSecond)).TotalSeconds))
            Case "millisecond", "ms" : Return CLng((b - a).TotalMilliseconds)
            Case Else : Return CLng((b.Date - a.Date).TotalDays)
        End Select
    End Function

    Private Function Trunca(d As DateTime, ticks As Long) As DateTime
        Return New DateTime(d.Ticks - d.Ticks Mod ticks)
    End Function

    ''' <summary>CONVERT(type, value[, style]).</summary>
    Public Function Converte(sTipo As String, v As Object, estilo As Object) As Object
        If Nulo(v) Then Return DBNull.Value
        Dim tipo = sTipo.ToLowerInvariant()
        Dim iAbre = tipo.IndexOf("("c)
        Dim baseT = If(iAbre >= 0, tipo.Substring(0, iAbre), tipo).Trim()
        Dim iEstilo = If(Nulo(estilo), -1, Convert.ToInt32(estilo))
        Dim d As DateTime
        If Tradutor.EhTipoData(baseT) Then
            Dim s = Convert.ToString(v, CultureInfo.InvariantCulture).Trim()
            Dim ok As Boolean
            Select Case iEstilo
                Case 103, 3 : ok = DateTime.TryParseExact(s, {"dd/MM/yyyy", "dd/MM/yyyy HH:mm:ss", "dd/MM/yy"}, CultureInfo.InvariantCulture, DateTimeStyles.None, d)
                Case 104, 4 : ok = DateTime.TryParseExact(s, {"dd.MM.yyyy", "dd.MM.yy"}, CultureInfo.InvariantCulture, DateTimeStyles.None, d)
                Case 105, 5 : ok = DateTime.TryParseExact(s, {"dd-MM-yyyy", "dd-MM-yy"}, CultureInfo.InvariantCulture, DateTimeStyles.None, d)
                Case 101, 1 : ok = DateTime.TryParseExact(s, {"MM/dd/yyyy", "MM/dd/yy"}, CultureInfo.InvariantCulture, DateTimeStyles.None, d)
            End Select
            If Not ok Then ok = LeData(s, d)
            If Not ok Then Throw New InvalidCastException("Conversion failed when converting date and/or time from character string.")
            If baseT = "date" Then d = d.Date
            Return TextoData(d)
        End If
        If Tradutor.EhTipoTexto(baseT) Then
            Dim s As String
            If iEstilo >= 0 AndAlso LeData(v, d) Then
                Select Case iEstilo
                    Case 103 : s = d.ToString("dd/MM/yyyy", CultureInfo.InvariantCulture)
                    Case 3 : s = d.ToString("dd/MM/yy", CultureInfo.InvariantCulture)
                    Case 104 : s = d.ToString("dd.MM.yyyy", CultureInfo.InvariantCulture)
                    Case 105 : s = d.ToString("dd-MM-yyyy", CultureInfo.InvariantCulture)
                    Case 101 : s = d.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture)
                    Case 102 : s = d.ToString("yyyy.MM.dd", CultureInfo.InvariantCulture)
                    Case 108, 8 : s = d.ToString("HH:mm:ss", CultureInfo.InvariantCulture)
                    Case 112 : s = d.ToString("yyyyMMdd", CultureInfo.InvariantCulture)
                    Case 23 : s = d.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
                    Case 120, 20 : s = d.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
                    Case Else : s = TextoData(d)
                End Select
            ElseIf TypeOf v Is Double Then
                ' A float becomes plain digits with up to 12 decimals, not SQL Server's default of
                ' six significant digits. For 1234567e0 this gives 1234567 here and 1.23457e+006
                ' there.
                s = CDbl(v).ToString("0.############", CultureInfo.InvariantCulture)
            ElseIf TypeOf v Is Byte() Then
                s = System.Text.Encoding.Default.GetString(CType(v, Byte()))
            Else
                s = Convert.ToString(v, CultureInfo.InvariantCulture)
            End If
            If iAbre >= 0 Then
                Dim n As Integer
                ' With no length in the type nothing is cut, where CONVERT(varchar, x) in SQL
                ' Server cuts to 30 characters.
                If Integer.TryParse(tipo.Substring(iAbre + 1).TrimEnd(")"c), n) AndAlso n > 0 AndAlso s.Length > n Then s = s.Substring(0, n)
            End If
            Return s
        End If
        Dim dv As Double
        If TypeOf v Is String Then
            Dim s = CStr(v).Trim()
            If s = "" Then s = "0"
            If Not Double.TryParse(s, NumberStyles.Float, CultureInfo.InvariantCulture, dv) Then
                Throw New InvalidCastException("Conversion failed when converting the varchar value '" & CStr(v) & "' to data type " & baseT & ".")
            End If
        Else
            dv = Convert.ToDouble(v, CultureInfo.InvariantCulture)
        End If
        Select Case baseT
            Case "int", "integer", "bigint", "smallint", "tinyint"
                ' A string such as '1.5' truncates to 1, and a value past the range of int,
                ' smallint or tinyint comes back unchanged. SQL Server raises a conversion or
                ' overflow error in both cases.
                Return CLng(Math.Truncate(dv))
            Case "bit"
                Return If(dv <> 0, 1L, 0L)
            Case "decimal", "numeric", "money", "smallmoney"
                Dim iEscala = If(baseT.Contains("money"), 4, 0)
                Dim iv = tipo.IndexOf(","c)
                If iv > 0 Then Integer.TryParse(tipo.Substring(iv + 1).TrimEnd(")"c).Trim(), iEscala)
                Return Math.Round(dv, iEscala, MidpointRounding.AwayFromZero)
            Case Else
                Return dv
        End Select
    End Function
End Module

' A failing T-SQL built-in gives NULL here (an exception must not cross SQLite's native callback).
Friend MustInherit Class FuncaoSegura
    Inherits SqliteFunction
    Protected MustOverride Function Calcula(a() As Object) As Object
    ''' <summary>
    ''' Every failure, a bad CONVERT or CAST included, yields NULL here, where SQL Server stops the
    ''' statement with an error; only TRY_CAST and TRY_CONVERT give NULL there.
    ''' </summary>
    Public Overrides Function Invoke(a() As Object) As Object
        Try
            Return Calcula(a)
        Catch ex As Exception
            Return DBNull.Value
        End Try
    End Function
End Class

<SqliteFunction(Name:="TSQL_CONVERT", Arguments:=3, FuncType:=FunctionType.Scalar)>
Friend Class FConverte
    Inherits FuncaoSegura
    Protected Overrides Function Calcula(a() As Object) As Object
        Return Converte(CStr(a(0)), a(1), a(2))
    End Function
End Class

<SqliteFunction(Name:="LEN", Arguments:=1, FuncType:=FunctionType.Scalar)>
Friend Class FLen
    Inherits FuncaoSegura
    Protected Overrides Function Calcula(a() As Object) As Object
        If Nulo(a(0)) Then Return DBNull.Value
        Return CLng(Convert.ToString(a(0), CultureInfo.InvariantCulture).TrimEnd(" "c).Length)
    End Function
End Class

<SqliteFunction(Name:="TSQL_LEFT", Arguments:=2, FuncType:=FunctionType.Scalar)>
Friend Class FLeft
    Inherits FuncaoSegura
    Protected Overrides Function Calcula(a() As Object) As Object
        If Nulo(a(0)) OrElse Nulo(a(1)) Then Return DBNull.Value
        Dim s = Convert.ToString(a(0), CultureInfo.InvariantCulture)
        ' A negative length counts as 0 and gives an empty string, here and in FRight, where SQL
        ' Server rejects it with an invalid length error.
        Dim n = Math.Max(0, Convert.ToInt32(a(1)))
        Return If(n >= s.Length, s, s.Substring(0, n))
    End Function
End Class

<SqliteFunction(Name:="TSQL_RIGHT", Arguments:=2, FuncType:=FunctionType.Scalar)>
Friend Class FRight
    Inherits FuncaoSegura
    Protected Overrides Function Calcula(a() As Object) As Object
        If Nulo(a(0)) OrElse Nulo(a(1)) Then Return DBNull.Value
        Dim s = Convert.ToString(a(0), CultureInfo.InvariantCulture)
        Dim n = Math.Max(0, Convert.ToInt32(a(1)))
        Return If(n >= s.Length, s, s.Substring(s.Length - n))
    End Function
End Class

<SqliteFunction(Name:="CHARINDEX", Arguments:=-1, FuncType:=FunctionType.Scalar)>
Friend Class FCharIndex
    Inherits FuncaoSegura
    Protected Overrides Function Calcula(a() As Object) As Object
        If Nulo(a(0)) OrElse Nulo(a(1)) Then Return DBNull.Value
        Dim ini = If(a.Length > 2 AndAlso Not Nulo(a(2)), Math.Max(1, Convert.ToInt32(a(2))), 1)
        Dim s = Convert.ToString(a(1), CultureInfo.InvariantCulture)
        If ini > s.Length Then Return 0L
        ' An empty search string gives position ini here, 1 by default, where SQL Server's
        ' CHARINDEX returns 0.
        Return CLng(s.IndexOf(Convert.ToString(a(0), CultureInfo.InvariantCulture), ini - 1, StringComparison.OrdinalIgnoreCase) + 1)
    End Function
End Class

<SqliteFunction(Name:="CONCAT", Arguments:=-1, FuncType:=FunctionType.Scalar)>
Friend Class FConcat
    Inherits FuncaoSegura
    Protected Overrides Function Calcula(a() As Object) As Object
        Dim sb As New StringBuilder
        For Each v In a
            If Not Nulo(v) Then sb.Append(If(TypeOf v Is Double, CDbl(v).ToString("0.############", CultureInfo.InvariantCulture), Convert.ToString(v, CultureInfo.InvariantCulture)))
        Next
        Return sb.ToString()
    End Function
End Class

<SqliteFunction(Name:="REPLICATE", Arguments:=2, FuncType:=FunctionType.Scalar)>
Friend Class FReplicate
    Inherits FuncaoSegura
    Protected Overrides Function Calcula(a() As Object) As Object
        If Nulo(a(0)) OrElse Nulo(a(1)) Then Return DBNull.Value
        ' A negative count gives an empty string here, where SQL Server's REPLICATE returns NULL.
        Return String.Concat(Enumerable.Repeat(Convert.ToString(a(0), CultureInfo.InvariantCulture), Math.Max(0, Convert.ToInt32(a(1)))))
    End Function
End Class

<SqliteFunction(Name:="SPACE", Arguments:=1, FuncType:=FunctionType.Scalar)>
Friend Class FSpace
    Inherits FuncaoSegura
    Protected Overrides Function Calcula(a() As Object) As Object
        If Nulo(a(0)) Then Return DBNull.Value
        ' A negative count gives an empty string here, where SQL Server's SPACE returns NULL.
        Return New String(" "c, Math.Max(0, Convert.ToInt32(a(0))))
    End Function
End Class

<SqliteFunction(Name:="NEWID", Arguments:=0, FuncType:=FunctionType.Scalar)>
Friend Class FNewId
    Inherits FuncaoSegura
    Protected Overrides Function Calcula(a() As Object) As Object
        Return Guid.NewGuid().ToString().ToUpperInvariant()
    End Function
End Class

<SqliteFunction(Name:="DATEADD", Arguments:=3, FuncType:=FunctionType.Scalar)>
Friend Class FDateAdd
    Inherits FuncaoSegura
    Protected Overrides Function Calcula(a() As Object) As Object
        Dim d As DateTime
        If Nulo(a(1)) OrElse Not LeData(a(2), d) Then Return DBNull.Value
        ' Convert.ToInt32 rounds a fractional number, so 2.7 adds 3. SQL Server's DATEADD
        ' truncates it, so 2.7 adds 2.
        Return TextoData(Soma(CStr(a(0)), Convert.ToInt32(a(1)), d))
    End Function
End Class

<SqliteFunction(Name:="DATEDIFF", Arguments:=3, FuncType:=FunctionType.Scalar)>
Friend Class FDateDiff
    Inherits FuncaoSegura
    Protected Overrides Function Calcula(a() As Object) As Object
        Dim d1, d2 As DateTime
        If Not LeData(a(1), d1) OrElse Not LeData(a(2), d2) Then Return DBNull.Value
        Return Diferenca(CStr(a(0)), d1, d2)
    End Function
End Class

<SqliteFunction(Name:="DATEPART", Arguments:=2, FuncType:=FunctionType.Scalar)>
Friend Class FDatePart
    Inherits FuncaoSegura
    Protected Overrides Function Calcula(a() As Object) As Object
        Dim d As DateTime
        If Not LeData(a(1), d) Then Return DBNull.Value
        Return CLng(Parte(CStr(a(0)), d))
    End Function
End Class

<SqliteFunction(Name:="FORMAT", Arguments:=-1, FuncType:=FunctionType.Scalar)>
Friend Class FFormat
    Inherits FuncaoSegura
    Protected Overrides Function Calcula(a() As Object) As Object
        If Nulo(a(0)) OrElse Nulo(a(1)) Then Return DBNull.Value
        ' Without a culture argument en-US is used, where SQL Server's FORMAT follows the session
        ' language.
        Dim cultura = If(a.Length > 2 AndAlso Not Nulo(a(2)), New CultureInfo(CStr(a(2))), New CultureInfo("en-US"))
        Dim d As DateTime
        If TypeOf a(0) Is String AndAlso LeData(a(0), d) Then Return d.ToString(CStr(a(1)), cultura)
        Return Convert.ToDouble(a(0), CultureInfo.InvariantCulture).ToString(CStr(a(1)), cultura)
    End Function
End Class

<SqliteFunction(Name:="ISNUMERIC", Arguments:=1, FuncType:=FunctionType.Scalar)>
Friend Class FIsNumeric
    Inherits FuncaoSegura
    Protected Overrides Function Calcula(a() As Object) As Object
        If Nulo(a(0)) Then Return 0L
        Dim dv As Double
        Return If(Double.TryParse(Convert.ToString(a(0), CultureInfo.InvariantCulture), NumberStyles.Any, CultureInfo.InvariantCulture, dv), 1L, 0L)
    End Function
End Class

' INFORMATION_SCHEMA.COLUMNS helpers: parts of a declared type such as nvarchar(10) or decimal(18,2)
<SqliteFunction(Name:="TSQL_TIPO", Arguments:=1, FuncType:=FunctionType.Scalar)>
Friend Class FTipo
    Inherits FuncaoSegura
    Protected Overrides Function Calcula(a() As Object) As Object
        Dim s = Convert.ToString(a(0)).ToLowerInvariant()
        Dim i = s.IndexOf("("c)
        s = If(i >= 0, s.Substring(0, i), s).Trim()
        Return If(s = "integer", "int", s)
    End Function
End Class

<SqliteFunction(Name:="TSQL_TAMANHO", Arguments:=1, FuncType:=FunctionType.Scalar)>
Friend Class FTamanho
    Inherits FuncaoSegura
    Protected Overrides Function Calcula(a() As Object) As Object
        Dim s = Convert.ToString(a(0)).ToLowerInvariant()
        If Not Tradutor.EhTipoTexto(s) Then Return DBNull.Value
        Dim i = s.IndexOf("("c)
        Dim n As Long
        If i >= 0 AndAlso Long.TryParse(s.Substring(i + 1).TrimEnd(")"c).Trim(), n) Then Return n
        Return If(s.Contains("text"), 2147483647L, 1L)
    End Function
End Class

<SqliteFunction(Name:="TSQL_PRECISAO", Arguments:=1, FuncType:=FunctionType.Scalar)>
Friend Class FPrecisao
    Inherits FuncaoSegura
    Protected Overrides Function Calcula(a() As Object) As Object
        Dim t = TipoTds.DoDeclarado(Convert.ToString(a(0)))
        If t Is Nothing OrElse t.Codigo = TipoTds.NVARCHAR OrElse t.Codigo = TipoTds.DATETIMN OrElse t.Codigo = TipoTds.VARBINARY OrElse t.Codigo = TipoTds.BITN Then Return DBNull.Value
        Return CLng(t.Precisao)
    End Function
End Class

<SqliteFunction(Name:="TSQL_ESCALA", Arguments:=1, FuncType:=FunctionType.Scalar)>
Friend Class FEscala
    Inherits FuncaoSegura
    Protected Overrides Function Calcula(a() As Object) As Object
        Dim t = TipoTds.DoDeclarado(Convert.ToString(a(0)))
        If t Is Nothing OrElse t.Codigo = TipoTds.NVARCHAR OrElse t.Codigo = TipoTds.DATETIMN OrElse t.Codigo = TipoTds.VARBINARY OrElse t.Codigo = TipoTds.BITN Then Return DBNull.Value
        Return CLng(t.Escala)
    End Function
End Class

''' <summary>Text compares as on a case-insensitive server: case and trailing spaces ignored.</summary>
<SqliteFunction(Name:="TSQL", FuncType:=FunctionType.Collation)>
Friend Class CTexto
    Inherits SqliteFunction
    Public Overrides Function Compare(a As String, b As String) As Integer
        Return String.Compare(a.TrimEnd(" "c), b.TrimEnd(" "c), CultureInfo.InvariantCulture, CompareOptions.IgnoreCase)
    End Function
End Class

''' <summary>Dates stored as text compare as dates, whatever their written form.</summary>
<SqliteFunction(Name:="TSQLDATA", FuncType:=FunctionType.Collation)>
Friend Class CData
    Inherits SqliteFunction
    Public Overrides Function Compare(a As String, b As String) As Integer
        Dim d1, d2 As DateTime
        If LeData(a, d1) AndAlso LeData(b, d2) Then Return d1.CompareTo(d2)
        Return String.CompareOrdinal(a, b)
    End Function
End Class

#End Region
