' Starts the SQL Server stand-in (stubs/SqlServer, SqlServer.exe beside the test assembly) under mono on a
' free 127.0.0.1 port with a fresh data folder, for tests that need a database. Include it as a linked
' Compile item and ProjectReference stubs/SqlServer/SqlServer.vbproj.

Imports System.Data.SqlClient
Imports System.IO
Imports System.Net
Imports System.Net.Sockets

Public Class SqlStandIn
    Implements IDisposable

    Public Const Utilizador As String = "sa"
    Public Const Password As String = "Teste.123"

    Private mProcesso As Process

    Public ReadOnly Property Porta As Integer
    Public ReadOnly Property PastaDados As String

    ''' <summary>Server name for a connection string or Geral's frmSql: 127.0.0.1,port.</summary>
    Public ReadOnly Property Servidor As String
        Get
            Return "127.0.0.1," & Porta
        End Get
    End Property

    ''' <summary>Starts the server; with bAmostra it first creates the sample databases (Sample/*.sql).</summary>
    Public Sub New(Optional bAmostra As Boolean = False)
        Dim escuta As New TcpListener(IPAddress.Loopback, 0)
        escuta.Start()
        Porta = CType(escuta.LocalEndpoint, IPEndPoint).Port
        escuta.Stop()
        PastaDados = Path.Combine(Path.GetTempPath(), "sqlstandin-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(PastaDados)
        ' CodeBase: the test runner may run a shadow copy of the assembly
        Dim sExe = Path.Combine(Path.GetDirectoryName(New Uri(GetType(SqlStandIn).Assembly.CodeBase).LocalPath), "SqlServer.exe")
        Dim info As New ProcessStartInfo("mono", """" & sExe & """ " & Porta & " """ & PastaDados & """ " & Password & If(bAmostra, " --sample", "") & " --parent " & Process.GetCurrentProcess().Id) With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
        mProcesso = Process.Start(info)
        mProcesso.BeginOutputReadLine()
        mProcesso.BeginErrorReadLine()
        ' wait until it accepts connections (creating the sample databases may take a while)
        Dim limite = DateTime.Now.AddSeconds(If(bAmostra, 120, 30))
        Do
            Try
                Using c As New TcpClient()
                    c.Connect(IPAddress.Loopback, Porta)
                    Exit Do
                End Using
            Catch ex As SocketException
                If mProcesso.HasExited OrElse DateTime.Now > limite Then
                    Throw New InvalidOperationException("The SQL Server stand-in did not start (" & sExe & ").")
                End If
                Threading.Thread.Sleep(100)
            End Try
        Loop
    End Sub

    ''' <summary>A connection string for one database ("" = master).</summary>
    Public Function ConnectionString(sBaseDados As String, Optional sPassword As String = Password) As String
        Dim b As New SqlConnectionStringBuilder With {
            .DataSource = Servidor, .InitialCatalog = sBaseDados, .UserID = Utilizador, .Password = sPassword,
            .PersistSecurityInfo = True}
        Return b.ConnectionString
    End Function

    ''' <summary>The rows a statement gives on one database, with its values as @p0, @p1... (a statement
    ''' without rows gives an empty table).</summary>
    Public Function Ler(sBaseDados As String, sSql As String, ParamArray valores() As Object) As DataTable
        Dim dt As New DataTable
        Using cn As New SqlConnection(ConnectionString(sBaseDados))
            Dim cmd As New SqlCommand(sSql, cn)
            For i As Integer = 0 To valores.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, valores(i))
            Next
            Using da As New SqlDataAdapter(cmd)
                da.Fill(dt)
            End Using
        End Using
        Return dt
    End Function

    ''' <summary>Creates an empty database.</summary>
    Public Sub CriaBaseDados(sNome As String)
        Using c As New SqlConnection(ConnectionString(""))
            c.Open()
            Using cmd As New SqlCommand("CREATE DATABASE [" & sNome.Replace("]", "]]") & "]", c)
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        SqlConnection.ClearAllPools()
        Try
            If mProcesso IsNot Nothing AndAlso Not mProcesso.HasExited Then
                mProcesso.Kill()
                mProcesso.WaitForExit(5000)
            End If
        Catch ex As Exception
        End Try
        mProcesso = Nothing
        Try
            Directory.Delete(PastaDados, True)
        Catch ex As Exception
        End Try
    End Sub

End Class
