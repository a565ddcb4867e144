Imports System.Data.SqlClient
Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit

' The windows are modal and WinForms runs on one thread at a time under Mono.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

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
    Public ReadOnly Mensagens As New List(Of String)
    Public Principal As FrmImportar

    Private mVistas As New HashSet(Of Form)

    Public Sub New()
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("pt-PT")
        Sql = New SqlStandIn(True)
        PastaPublica = IO.Path.Combine(Sql.PastaDados, "PUBLIC")
        PastaLog = IO.Path.Combine(Sql.PastaDados, "Logs")
        IO.Directory.CreateDirectory(PastaPublica)
        IO.Directory.CreateDirectory(PastaLog)
        Environment.SetEnvironmentVariable("PUBLIC", PastaPublica)
        Environment.SetEnvironmentVariable("ERPAPI_SERVER", Sql.Servidor)
        Environment.SetEnvironmentVariable("ERPAPI_USER", SqlStandIn.Utilizador)
        Environment.SetEnvironmentVariable("ERPAPI_PASSWORD", SqlStandIn.Password)
        AddHandler Application.Idle, AddressOf ResponderMensagens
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
        Dim dt As New DataTable
        Using cn As New SqlConnection(Sql.ConnectionString("DEMO"))
            Dim cmd As New SqlCommand(sSql, cn)
            For i As Integer = 0 To aValores.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, aValores(i))
            Next
            Using da As New SqlDataAdapter(cmd)
                da.Fill(dt)
            End Using
        End Using
        Return dt
    End Function

#Region "Janelas"

    ''' <summary>Answers the next file dialog with this file, once the message loop is idle.</summary>
    Public Shared Sub EscolherFicheiro(ByVal sFicheiro As String)
        Dim h As EventHandler = Nothing
        h = Sub(s, e)
                Dim f As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(x) x.Visible AndAlso x.GetType().Name = "DialogForm")
                If f IsNot Nothing Then
                    RemoveHandler Application.Idle, h
                    f.BeginInvoke(Sub()
                                      Todos(f).OfType(Of ComboBox).First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = sFicheiro
                                      Todos(f).OfType(Of Button).First(Function(b) b.Text = "Open").PerformClick()
                                  End Sub)
                End If
            End Sub
        AddHandler Application.Idle, h
    End Sub

    Private Shared Function Todos(ByVal c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control).SelectMany(Function(x) {x}.Concat(Todos(x)))
    End Function

    Private Sub ResponderMensagens(ByVal sender As Object, ByVal e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If f.Visible AndAlso f.GetType().Name = "MessageBoxForm" AndAlso mVistas.Add(f) Then
                Mensagens.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                Dim oBotao As Button = f.Controls.OfType(Of Button).First()
                f.BeginInvoke(Sub() oBotao.PerformClick())
            End If
        Next
    End Sub

#End Region

    Public Sub Dispose() Implements IDisposable.Dispose
        RemoveHandler Application.Idle, AddressOf ResponderMensagens
        If Principal IsNot Nothing Then Principal.Dispose()
        ' The API session lives in the module for the whole process: end it, as the program's exit does.
        Dim oCampo As FieldInfo = GetType(FrmImportar).Assembly.GetType("ImportarSAFT.Variaveis").GetField("mApiXGCO")
        Dim oApi As brileVex.BaseXGCOApi = CType(oCampo.GetValue(Nothing), brileVex.BaseXGCOApi)
        If oApi IsNot Nothing Then oApi.Terminar()
        oCampo.SetValue(Nothing, Nothing)
        Sql.Dispose()
    End Sub

End Class
