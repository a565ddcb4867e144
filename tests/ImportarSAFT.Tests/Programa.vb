Imports System.Data.SqlClient
Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' 009 behind its licence check: the SQL Server stand-in with the sample company DEMO, a PUBLIC folder
''' with the INI file (SQL, ERP API and the hand-edited [Diversos] settings), the ERP API stand-in on the
''' same server, and FrmImportar with what its Load does up to the check (LigaBD, Limpar, LerDadosIni).
''' Every message box is answered and its text kept in Mensagens.
''' </summary>
Public Class Programa
    Implements IDisposable

    Public ReadOnly Sql As SqlStandIn
    Public ReadOnly PastaPublica As String
    Public ReadOnly PastaLog As String
    Public ReadOnly Mensagens As List(Of String)
    Public Principal As FrmImportar

    Private ReadOnly mJanelas As Janelas

    Public Sub New()
        Sql = New SqlStandIn(True)
        mJanelas = New Janelas(Sql)
        Mensagens = mJanelas.Mensagens
        PastaPublica = IO.Path.Combine(Sql.PastaDados, "PUBLIC")
        PastaLog = IO.Path.Combine(Sql.PastaDados, "Logs")
        IO.Directory.CreateDirectory(PastaPublica)
        IO.Directory.CreateDirectory(PastaLog)
        Environment.SetEnvironmentVariable("PUBLIC", PastaPublica)
        EscreverIni()
    End Sub

    ''' <summary>The INI file as FrmImportar names it (PUBLIC\LORVENO\product name.isi).</summary>
    Public ReadOnly Property FicheiroIni As String
        Get
            Return PastaPublica & "\" & "LORVENO" & "\" & Application.ProductName & ".isi"
        End Get
    End Property

    ''' <summary>What the two start-up dialogs write, and the [Diversos] settings edited by hand.</summary>
    Private Sub EscreverIni()
        Dim oBase As New Geral.Base
        oBase.Directoria_Criar(PastaPublica & "\" & "LORVENO")
        Dim oIni As New Geral.ini With {.FicheiroIni = FicheiroIni}
        oIni.Escrever("SQL", "Servidor", Sql.Servidor)
        oIni.Escrever("SQL", "Empresa", "DEMO")
        oIni.Escrever("SQL", "Username", SqlStandIn.Utilizador)
        oIni.Escrever("SQL", "Password", oBase.Encripta(SqlStandIn.Password))
        Dim oSage As New Geral.cl_Sage100c With {.FicheiroIni = FicheiroIni, .PercursoSage = PastaPublica, .PercursoLog = PastaPublica,
                                                 .Empresa = "DEMO", .User = "admin", .Password = "admin"}
        oSage.Escrever()
        oIni.Escrever("Diversos", "Faturas", "FT,FR")
        oIni.Escrever("Diversos", "Creditos", "NC")
        oIni.Escrever("Diversos", "Armazem", "A1")
        oIni.Escrever("Diversos", "Consumo", "CPR,A,S01")
        oIni.Escrever("Diversos", "Entrada", "EST,A,S01")
        oIni.Escrever("Diversos", "Log", PastaLog & IO.Path.DirectorySeparatorChar)
    End Sub

    ''' <summary>Creates the window and does what its Load does before the licence check.</summary>
    Public Sub Abrir()
        Principal = New FrmImportar
        Chamar("LigaBD")
        Principal.Limpar()
        Principal.LerDadosIni()
    End Sub

    ''' <summary>Runs a handler or routine of the window (its buttons are not shown, so PerformClick does nothing).</summary>
    Public Sub Chamar(ByVal sNome As String)
        Dim m As MethodInfo = GetType(FrmImportar).GetMethod(sNome, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance)
        m.Invoke(Principal, If(m.GetParameters().Length = 0, Nothing, New Object() {Principal, EventArgs.Empty}))
    End Sub

    Public Function Texto(ByVal sNome As String) As String
        Return Principal.Controls.Find(sNome, True).First().Text
    End Function

    Public Function Ler(ByVal sSql As String, ParamArray ByVal aValores() As Object) As DataTable
        Return Sql.Ler("DEMO", sSql, aValores)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        mJanelas.Dispose()
        If Principal IsNot Nothing Then Principal.Dispose()
        Janelas.TerminarApi(GetType(FrmImportar).Assembly.GetType("ImportarSAFT.Variaveis"))
        Sql.Dispose()
    End Sub

End Class
