Imports System.Data.SqlClient
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

''' <summary>
''' 005 as its start runs it: the SQL Server stand-in with the sample company DEMO, a PUBLIC folder
''' for the INI file, the ERP API stand-in on the same server, and the main window FrmProcessar with
''' the program's command line (no argument, or the INI file's path). Every message box is answered
''' Yes (or OK) and its text kept in Mensagens; other modal windows are driven with AoAbrir.
''' </summary>
Public Class Programa
    Implements IDisposable

    Public ReadOnly Sql As SqlStandIn
    Public ReadOnly PastaPublica As String
    Public ReadOnly Mensagens As List(Of String)
    Public Principal As FrmProcessar

    Private ReadOnly mJanelas As Janelas

    ''' <summary>The command line Command() reads: Mono keeps it in the runtime, set here as the program's own start would get it.</summary>
    <DllImport("__Internal", EntryPoint:="mono_runtime_set_main_args")>
    Private Shared Function DefinirArgumentos(ByVal argc As Integer, ByVal argv() As IntPtr) As Integer
    End Function

    Public Sub New()
        Sql = New SqlStandIn(True)
        mJanelas = New Janelas(Sql)
        Mensagens = mJanelas.Mensagens
        PastaPublica = IO.Path.Combine(Sql.PastaDados, "PUBLIC")
        IO.Directory.CreateDirectory(PastaPublica)
        Environment.SetEnvironmentVariable("PUBLIC", PastaPublica)
    End Sub

    ''' <summary>The INI file the program uses without an argument (PUBLIC\LORVENO\isiSubstituirArtigos.isi).</summary>
    Public ReadOnly Property FicheiroIniPadrao As String
        Get
            Return PastaPublica & "\" & "LORVENO" & "\" & "isiSubstituirArtigos.isi"
        End Get
    End Property

    ''' <summary>An INI file named on the command line, as a Windows path (folder\file).</summary>
    Public ReadOnly Property FicheiroIniLoja As String
        Get
            Return PastaPublica & "\" & "Loja.isi"
        End Get
    End Property

    ''' <summary>The settings the two start-up dialogs write, and the document defaults of a confirmed run.</summary>
    Public Sub EscreverIni(ByVal sFicheiro As String, Optional ByVal bDocs As Boolean = True)
        Dim oBase As New Geral.Base
        Dim oIni As New Geral.ini With {.FicheiroIni = sFicheiro}
        oIni.Escrever("SQL", "Servidor", Sql.Servidor)
        oIni.Escrever("SQL", "Empresa", "DEMO")
        oIni.Escrever("SQL", "Username", SqlStandIn.Utilizador)
        oIni.Escrever("SQL", "Password", oBase.Encripta(SqlStandIn.Password))
        Dim oSage As New Geral.cl_Sage100c With {.FicheiroIni = sFicheiro, .PercursoSage = PastaPublica, .PercursoLog = PastaPublica,
                                                 .Empresa = "DEMO", .User = "admin", .Password = "admin"}
        oSage.Escrever()
        If bDocs Then
            oIni.Escrever("Docs", "Setor_Sai", "S01")
            oIni.Escrever("Docs", "Doc_Sai", "SST")
            oIni.Escrever("Docs", "Serie_Sai", "A")
            oIni.Escrever("Docs", "Setor_Ent", "S01")
            oIni.Escrever("Docs", "Doc_Ent", "EST")
            oIni.Escrever("Docs", "Serie_Ent", "A")
        End If
    End Sub

    ''' <summary>Starts the program: its command line (nothing, or the INI file), then the main window, whose Load does the start-up.</summary>
    Public Sub Abrir(Optional ByVal sArgumento As String = Nothing)
        Dim lArgs As New List(Of String) From {GetType(FrmProcessar).Assembly.Location}
        If sArgumento IsNot Nothing Then lArgs.Add(sArgumento)
        DefinirArgumentos(lArgs.Count, lArgs.Select(Function(s) Marshal.StringToHGlobalAnsi(s)).ToArray())
        Principal = New FrmProcessar
        Principal.Show()
    End Sub

    ''' <summary>The program's API session (Variaveis.mApiXGCO) is open.</summary>
    Public Shared Function ApiIniciada() As Boolean
        Dim oApi As Object = GetType(FrmProcessar).Assembly.GetType("SubstituirArtigos.Variaveis").GetField("mApiXGCO").GetValue(Nothing)
        Return oApi IsNot Nothing AndAlso CBool(oApi.GetType().GetField("mInitialized", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(oApi))
    End Function

#Region "Base de dados"

    Public Function Ler(ByVal sSql As String, ParamArray ByVal aValores() As Object) As DataTable
        Return Sql.Ler("DEMO", sSql, aValores)
    End Function

    Public Function Valor(ByVal sSql As String, ParamArray ByVal aValores() As Object) As Object
        Dim dt As DataTable = Ler(sSql, aValores)
        Return If(dt.Rows.Count = 0, Nothing, dt.Rows(0)(0))
    End Function

    Public Sub Executar(ByVal sSql As String, ParamArray ByVal aValores() As Object)
        Sql.Ler("DEMO", sSql, aValores)
    End Sub

#End Region

#Region "Janelas"

    ''' <summary>Runs acao on the first visible window of class T once the message loop is idle.</summary>
    Public Shared Sub AoAbrir(Of T As Form)(ByVal acao As Action(Of T))
        Janelas.Quando(GetType(T).Name, Sub(f) acao(CType(f, T)))
    End Sub

    ''' <summary>Picks row iLinha (1 = first) of the next pick list.</summary>
    Public Shared Sub Escolher(ByVal iLinha As Integer)
        AoAbrir(Of Geral.Lista)(Sub(f)
                                    f.Grelha.TableControl.CurrentCell.MoveTo(iLinha, 1)
                                    Carregar(f, "bt_Escolher")
                                End Sub)
    End Sub

    Public Shared Function Campo(ByVal f As Control, ByVal sNome As String) As Control
        Return f.Controls.Find(sNome, True).First()
    End Function

    Public Shared Sub Preencher(ByVal f As Form, ParamArray ByVal aValores() As String)
        For i As Integer = 0 To aValores.Length - 1 Step 2
            Campo(f, aValores(i)).Text = aValores(i + 1)
        Next
    End Sub

    Public Shared Sub Carregar(ByVal f As Form, ByVal sBotao As String)
        CType(Campo(f, sBotao), Button).PerformClick()
    End Sub

    Public Function Texto(ByVal sCampo As String) As String
        Return Campo(Principal, sCampo).Text
    End Function

    Public Function Marcado(ByVal sCampo As String) As Boolean
        Return CType(Campo(Principal, sCampo), CheckBox).Checked
    End Function

    ''' <summary>
    ''' Types a code in a box and confirms it with Enter: the form's KeyDown (KeyPreview) sees the key, then focus
    ''' moves on and the box's Validating runs. Under Xvfb no window manager makes the window active, so SendKeys
    ''' has no target: the key goes to the form's handler, and focus moves as the Tab that handler sends would.
    ''' </summary>
    Public Sub Escrever(ByVal oCaixa As Control, ByVal sTexto As String)
        oCaixa.Focus()
        oCaixa.Text = sTexto
        GetType(FrmProcessar).GetMethod("FrmProcessar_KeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Principal, {Principal, New KeyEventArgs(Keys.Enter)})
        Principal.SelectNextControl(oCaixa, True, True, True, True)
        Processar()
    End Sub

    ''' <summary>Lets the main window handle what is queued (SendKeys' Tab, focus changes and their Validating).</summary>
    Public Shared Sub Processar()
        For i As Integer = 1 To 5
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Next
    End Sub

#End Region

    Public Sub Dispose() Implements IDisposable.Dispose
        mJanelas.Dispose()
        If Principal IsNot Nothing AndAlso Not Principal.IsDisposed Then Principal.Close()
        Sql.Dispose()
    End Sub

End Class
