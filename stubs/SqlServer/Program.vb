' Stand-in for Microsoft SQL Server, the database server every part of the suite talks to through
' System.Data.SqlClient. A small TDS server on 127.0.0.1 that keeps each database (Initial Catalog) in
' one SQLite file, <data folder>/<Database>.sqlite, and runs the T-SQL the suite sends on it.
'
' Start:
'   mono SqlServer.exe <port> <data folder> [password] [--sample] [--parent <pid>]
'     Listens on 127.0.0.1:<port>. SQL authentication: user sa; the password is the third argument,
'     else the environment variable MSSQL_SA_PASSWORD, else "sa". A wrong user or password is refused
'     with error 18456, a database that does not exist with error 4060.
'     --sample first creates, for each Sample/<Database>.sql beside this program whose database does not
'     exist yet, that database: the ERP's tables from Sample/Tabelas.sql, then the script's rows.
'     --parent <pid>: ends when that process has ended.
'   mono SqlServer.exe --init <data folder> <script.sql> [database]
'     Runs a T-SQL script (batches split by GO lines) through this server's own translator. Without
'     CREATE DATABASE / USE in the script, it goes into <database> (default: the script's file name),
'     which is created when missing. Then exits (code 1 on an error).
'
' New databases: CREATE DATABASE <name> on any connection (e.g. to master).
' Set SQLSTANDIN_LOG=1 to see every batch, RPC and SQLite statement on stderr.

Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text.RegularExpressions
Imports System.Threading

Module Program

    Function Main(args As String()) As Integer
        Try
            If args.Length >= 3 AndAlso args(0) = "--init" Then
                CorreScript(args(1), args(2), If(args.Length > 3, args(3), Nothing))
                Return 0
            End If
            If args.Length < 2 Then
                Console.Error.WriteLine("SqlServer.exe <port> <data folder> [password] [--sample]  |  SqlServer.exe --init <data folder> <script.sql> [database]")
                Return 2
            End If
            Dim iPorta = CInt(args(0))
            Dim sPasta = Path.GetFullPath(args(1))
            Directory.CreateDirectory(sPasta)
            Dim iPai = Array.IndexOf(args, "--parent")
            Dim outros = args.Skip(2).Where(Function(a, n) Not a.StartsWith("--") AndAlso n + 2 <> iPai + 1).ToList()
            If iPai > 0 AndAlso iPai + 1 < args.Length Then VigiaPai(CInt(args(iPai + 1)))
            Dim sPassword = If(outros.Count > 0, outros(0), If(Environment.GetEnvironmentVariable("MSSQL_SA_PASSWORD"), "sa"))
            If args.Contains("--sample") Then
                Dim sAmostras = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Sample")
                If Directory.Exists(sAmostras) Then
                    Dim sTabelas = Path.Combine(sAmostras, "Tabelas.sql")
                    For Each f In Directory.GetFiles(sAmostras, "*.sql").Where(Function(x) x <> sTabelas).OrderBy(Function(x) x)
                        Dim sBase = Path.GetFileNameWithoutExtension(f)
                        If New Motor(sPasta).Ficheiro(sBase) Is Nothing Then
                            CorreScript(sPasta, sTabelas, sBase)
                            CorreScript(sPasta, f, Nothing)
                        End If
                    Next
                End If
            End If
            Dim escuta As New TcpListener(IPAddress.Loopback, iPorta)
            escuta.Start()
            Console.WriteLine("SqlServer stand-in listening on 127.0.0.1:" & iPorta & ", data in " & sPasta)
            Do
                Dim cliente = escuta.AcceptTcpClient()
                Dim sessao As New SessaoTds(cliente, sPasta, "sa", sPassword)
                Dim t As New Thread(AddressOf sessao.Corre) With {.IsBackground = True}
                t.Start()
            Loop
        Catch ex As ErroSql
            Console.Error.WriteLine("SqlServer: error " & ex.Numero & ": " & ex.Message)
            Return 1
        Catch ex As Exception
            Console.Error.WriteLine("SqlServer: " & ex.ToString())
            Return 1
        End Try
    End Function

    ''' <summary>With --parent: the server ends when that process (e.g. a test run) has ended.</summary>
    Sub VigiaPai(iPid As Integer)
        Dim t As New Thread(Sub()
                                Do
                                    Thread.Sleep(1000)
                                    Try
                                        If Process.GetProcessById(iPid).HasExited Then Exit Do
                                    Catch ex As ArgumentException
                                        Exit Do
                                    End Try
                                Loop
                                Environment.Exit(0)
                            End Sub) With {.IsBackground = True}
        t.Start()
    End Sub

    ''' <summary>Runs a script, batch by batch (GO lines), into its database.</summary>
    Sub CorreScript(sPasta As String, sFicheiro As String, sBase As String)
        Dim texto = File.ReadAllText(sFicheiro)
        Dim m As New Motor(Path.GetFullPath(sPasta))
        If sBase Is Nothing AndAlso Regex.IsMatch(texto, "^\s*(CREATE\s+DATABASE|USE)\s", RegexOptions.IgnoreCase Or RegexOptions.Multiline) Then
            m.Abre("master")
        Else
            If sBase Is Nothing Then sBase = Path.GetFileNameWithoutExtension(sFicheiro)
            If Not m.Existe(sBase) Then m.CriaBase(sBase)
            m.Abre(sBase)
        End If
        Dim n = 0
        For Each lote In Regex.Split(texto, "^\s*GO\s*;?\s*$", RegexOptions.IgnoreCase Or RegexOptions.Multiline)
            n += 1
            If lote.Trim() = "" Then Continue For
            Try
                m.Executa(lote, New Dictionary(Of String, Object), New Dictionary(Of String, String), New List(Of Object))
            Catch ex As ErroSql
                Throw New ErroSql(ex.Numero, Path.GetFileName(sFicheiro) & ", batch " & n & ": " & ex.Message)
            End Try
        Next
        m.Fecha()
    End Sub

End Module
