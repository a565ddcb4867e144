' Stand-in for the ERP's COM API, written from 010_brileVex's calls: the company database that the
' session opens. Server and SQL login come from the environment (ERPAPI_SERVER, ERPAPI_USER,
' ERPAPI_PASSWORD); the database is the company (Empresa) given to the session. Rows are written
' only into the columns the table has, so the sample database decides which fields are kept.
Imports System.Data.SqlClient

Friend Module BaseDados

    ''' <summary>
    ''' Connection string of the open session; empty while no session is open.
    ''' </summary>
    Friend Ligacao As String = String.Empty
    Friend SessoesAbertas As Integer = 0

    Friend Function LigacaoEmpresa(ByVal sEmpresa As String) As String
        Dim sb As New SqlConnectionStringBuilder
        sb.DataSource = If(Environment.GetEnvironmentVariable("ERPAPI_SERVER"), "127.0.0.1")
        sb.InitialCatalog = sEmpresa
        sb.UserID = If(Environment.GetEnvironmentVariable("ERPAPI_USER"), "sa")
        sb.Password = If(Environment.GetEnvironmentVariable("ERPAPI_PASSWORD"), "")
        Return sb.ConnectionString
    End Function

    Friend Function Ler(ByVal cn As SqlConnection, ByVal tr As SqlTransaction, ByVal sSql As String, ByVal ParamArray valores() As Object) As DataTable
        Dim dt As New DataTable
        Using cmd As SqlCommand = Comando(cn, tr, sSql, valores)
            Using rd As SqlDataReader = cmd.ExecuteReader()
                dt.Load(rd)
            End Using
        End Using
        Return dt
    End Function

    Friend Function Executar(ByVal cn As SqlConnection, ByVal tr As SqlTransaction, ByVal sSql As String, ByVal ParamArray valores() As Object) As Integer
        Using cmd As SqlCommand = Comando(cn, tr, sSql, valores)
            Return cmd.ExecuteNonQuery()
        End Using
    End Function

    ''' <summary>
    ''' Values go in as @p0, @p1... in the order given.
    ''' </summary>
    Private Function Comando(ByVal cn As SqlConnection, ByVal tr As SqlTransaction, ByVal sSql As String, ByVal valores() As Object) As SqlCommand
        Dim cmd As New SqlCommand(sSql, cn, tr)
        For i As Integer = 0 To valores.Length - 1
            cmd.Parameters.AddWithValue("@p" & i, If(valores(i), DBNull.Value))
        Next
        Return cmd
    End Function

    ''' <summary>
    ''' Column names of a table (upper case), or an empty list when the table is not there.
    ''' </summary>
    Friend Function Colunas(ByVal cn As SqlConnection, ByVal tr As SqlTransaction, ByVal sTabela As String) As List(Of String)
        Dim lista As New List(Of String)
        Try
            Using cmd As New SqlCommand("SELECT * FROM " & sTabela & " WHERE 1=0", cn, tr)
                Using rd As SqlDataReader = cmd.ExecuteReader()
                    For i As Integer = 0 To rd.FieldCount - 1
                        lista.Add(rd.GetName(i).ToUpper())
                    Next
                End Using
            End Using
        Catch ex As SqlException
        End Try
        Return lista
    End Function

    ''' <summary>
    ''' Inserts one row with the given fields that the table has; the others are left out.
    ''' </summary>
    Friend Sub InserirLinha(ByVal cn As SqlConnection, ByVal tr As SqlTransaction, ByVal sTabela As String, ByVal campos As Dictionary(Of String, Object))
        Dim existentes As List(Of String) = Colunas(cn, tr, sTabela)
        Dim nomes As New List(Of String)
        Dim valores As New List(Of Object)
        For Each kv In campos
            If existentes.Contains(kv.Key.ToUpper()) Then
                nomes.Add("[" & kv.Key & "]")
                valores.Add(kv.Value)
            End If
        Next
        If nomes.Count = 0 Then Exit Sub
        Dim pars As New List(Of String)
        For i As Integer = 0 To nomes.Count - 1
            pars.Add("@p" & i)
        Next
        Executar(cn, tr, "INSERT INTO " & sTabela & " (" & String.Join(",", nomes) & ") VALUES (" & String.Join(",", pars) & ")", valores.ToArray())
    End Sub

    ''' <summary>
    ''' A field of a row read back, or the default when the column is missing or null.
    ''' </summary>
    Friend Function Campo(ByVal rw As DataRow, ByVal sColuna As String, ByVal padrao As Object) As Object
        If Not rw.Table.Columns.Contains(sColuna) Then Return padrao
        If IsDBNull(rw(sColuna)) Then Return padrao
        Return rw(sColuna)
    End Function

    ''' <summary>
    ''' Dates travel as text, "dd-MM-yyyy" as brileVex writes them.
    ''' </summary>
    Friend Function DataDe(ByVal sData As String) As Date
        Dim d As Date
        If Date.TryParseExact(sData, {"dd-MM-yyyy", "yyyy-MM-dd", "dd/MM/yyyy", "yyyy-MM-dd HH:mm:ss"}, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, d) Then Return d
        Return CDate(sData)
    End Function

End Module
