Imports System.Data.SqlClient
Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' 002 as its start leaves it: the SQL Server stand-in with the sample company DEMO, a PUBLIC folder
''' with the INI file that the two start-up dialogs write (SQL and ERP API), and the ERP API stand-in
''' on the same server. A screen is created and shown, so its Load runs as after Program.Main. Every
''' message box is answered (Yes, else its first button) and its text kept in Mensagens.
''' </summary>
Public Class Programa
    Implements IDisposable

    Public ReadOnly Sql As SqlStandIn
    Public ReadOnly PastaPublica As String
    Public ReadOnly Mensagens As List(Of String)

    Private ReadOnly mJanelas As Janelas
    Private ReadOnly mAbertas As New List(Of Form)

    Public Sub New()
        Sql = New SqlStandIn(True)
        mJanelas = New Janelas(Sql)
        Mensagens = mJanelas.Mensagens
        PastaPublica = IO.Path.Combine(Sql.PastaDados, "PUBLIC")
        IO.Directory.CreateDirectory(PastaPublica)
        Environment.SetEnvironmentVariable("PUBLIC", PastaPublica)
        EscreverIni()
    End Sub

    ''' <summary>The INI file the screens read (PUBLIC\LORVENO\product name.isi).</summary>
    Public ReadOnly Property FicheiroIni As String

    ''' <summary>What Geral's frmSql and Sage100C dialogs write on the first start.</summary>
    Private Sub EscreverIni()
        Dim oBase As New Geral.Base
        oBase.Directoria_Criar(PastaPublica & "\LORVENO")
        ' The product name is the program's (Mono asks the calling assembly when there is no entry
        ' one), so the file is named by one of its own routines: FrmImportar.GravaParametros.
        Using f As New Export_Import.FrmImportar
            f.GravaParametros()
        End Using
        _FicheiroIni = IO.Directory.GetFiles(Sql.PastaDados, "*.isi", IO.SearchOption.AllDirectories).Single()
        Dim oIni As New Geral.ini With {.FicheiroIni = FicheiroIni}
        oIni.Escrever("SQL", "Servidor", Sql.Servidor)
        oIni.Escrever("SQL", "Empresa", "DEMO")
        oIni.Escrever("SQL", "Username", SqlStandIn.Utilizador)
        oIni.Escrever("SQL", "Password", oBase.Encripta(SqlStandIn.Password))
        Dim oSage As New Geral.cl_Sage100c With {.FicheiroIni = FicheiroIni, .PercursoSage = PastaPublica, .PercursoLog = PastaPublica,
                                                 .Empresa = "DEMO", .User = "admin", .Password = "admin"}
        oSage.Escrever()
    End Sub

#Region "Janelas"

    ''' <summary>Creates a screen and shows it (its Load runs).</summary>
    Public Function Abrir(Of T As {Form, New})() As T
        Dim f As New T
        mAbertas.Add(f)
        f.Show()
        f.Activate()
        Application.DoEvents()
        Return f
    End Function

    Public Shared Function Campo(ByVal f As Form, ByVal sNome As String) As Control
        Return f.Controls.Find(sNome, True).First()
    End Function

    Public Shared Sub Preencher(ByVal f As Form, ParamArray ByVal aValores() As String)
        For i As Integer = 0 To aValores.Length - 1 Step 2
            Campo(f, aValores(i)).Text = aValores(i + 1)
        Next
    End Sub

    ''' <summary>Clicks a button of the screen, then lets the queued keys (SendKeys) run.</summary>
    Public Shared Sub Carregar(ByVal f As Form, ByVal sBotao As String)
        CType(Campo(f, sBotao), Button).PerformClick()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' The Tab a pick queues with SendKeys: under Xvfb with no window manager no window is active once
    ''' the list closes, so Mono drops it; it is given here as the focus move it makes.
    ''' </summary>
    Public Shared Sub Tab(ByVal f As Form)
        f.SelectNextControl(f.ActiveControl, True, True, True, True)
        Application.DoEvents()
    End Sub

    ''' <summary>Runs a handler or routine of the screen (private ones too, in the class or a base class).</summary>
    Public Shared Sub Chamar(ByVal f As Form, ByVal sNome As String, ParamArray ByVal aArgumentos() As Object)
        Dim t As Type = f.GetType()
        Dim m As MethodInfo = Nothing
        Do While m Is Nothing AndAlso t IsNot Nothing
            m = t.GetMethod(sNome, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.DeclaredOnly)
            t = t.BaseType
        Loop
        m.Invoke(f, aArgumentos)
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Answers the next pick list (Geral.Lista): keeps the codes it shows and chooses the row of this
    ''' code with its Escolher button.
    ''' </summary>
    Public Shared Function EscolherNaLista(ByVal sCodigo As String) As List(Of String)
        Dim lCodigos As New List(Of String)
        Janelas.Quando("Lista", Sub(f)
                                    Dim rede As DataGridView = Janelas.Todos(f).OfType(Of DataGridView).First()
                                    For Each r As DataGridViewRow In rede.Rows
                                        Dim sLinha As String = CType(r.DataBoundItem, DataRowView)("Código").ToString()
                                        lCodigos.Add(sLinha)
                                        If sLinha = sCodigo Then rede.CurrentCell = r.Cells.Cast(Of DataGridViewCell).First(Function(c) c.Visible)
                                    Next
                                    CType(Campo(f, "bt_Escolher"), Button).PerformClick()
                                End Sub)
        Return lCodigos
    End Function

#End Region

#Region "Dados"

    Public Function Ler(ByVal sSql As String, ParamArray ByVal aValores() As Object) As DataTable
        Return Sql.Ler("DEMO", sSql, aValores)
    End Function

    ''' <summary>Each row of the table as its values joined by spaces.</summary>
    Public Shared Function Linhas(ByVal dt As DataTable) As String()
        Return dt.Rows.Cast(Of DataRow).Select(Function(r) String.Join(" ", r.ItemArray)).ToArray()
    End Function

    Public Function FicheiroTemp(ByVal sExtensao As String) As String
        Return IO.Path.Combine(Sql.PastaDados, Guid.NewGuid().ToString("N") & sExtensao)
    End Function

#End Region

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Closing a screen ends its API session (FrmImportar_Closing), as the program's exit does.
        For Each f As Form In mAbertas
            If Not f.IsDisposed Then f.Close()
            f.Dispose()
        Next
        Application.DoEvents()
        mJanelas.Dispose()
        ' The API object lives in the module for the whole process: the next start makes a new one.
        GetType(Export_Import.FrmImportar).Assembly.GetType("Export_Import.Variaveis").GetField("mApiXGCO").SetValue(Nothing, Nothing)
        Sql.Dispose()
    End Sub

End Class
