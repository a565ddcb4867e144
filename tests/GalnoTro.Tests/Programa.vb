Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' 004 behind its licence check: the SQL Server stand-in with the sample company DEMO, the INI file
''' (SQL, ERP API and SMTP settings) under the user's LORVENO folder with a name of its own, the ERP
''' API stand-in on the same server, a local SMTP sink, and FrmLogin with what its Shown does after
''' the check (SQL connection, API session, isi_sistema, catalogue). Every message box is answered
''' with its first button (OK, Yes) and its text kept in Mensagens.
''' </summary>
Public Class Programa
    Implements IDisposable

    Public ReadOnly Sql As SqlStandIn
    Public ReadOnly Correio As New CaixaSmtp
    Public ReadOnly Mensagens As List(Of String)
    Public ReadOnly NomeIni As String = "GalnoTro-Teste-" & Guid.NewGuid().ToString("N").Substring(0, 8)
    Public ReadOnly FicheiroIni As String

    Private ReadOnly mPastaLorveno As String
    Private ReadOnly mCriouPasta As Boolean
    Private ReadOnly mJanelas As Janelas
    Private ReadOnly mAbertas As New List(Of Form)

    Public Sub New()
        Sql = New SqlStandIn(True)
        mJanelas = New Janelas(Sql)
        Mensagens = mJanelas.Mensagens
        Environment.SetEnvironmentVariable("PUBLIC", Sql.PastaDados)
        Dim sPerfil As String = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile)
        mPastaLorveno = IO.Path.Combine(sPerfil, "LORVENO")
        mCriouPasta = Not IO.Directory.Exists(mPastaLorveno)
        IO.Directory.CreateDirectory(mPastaLorveno)
        ' As FrmLogin names it: %USERPROFILE%\LORVENO\<name>.isi
        FicheiroIni = sPerfil & "\LORVENO\" & NomeIni & ".isi"
        EscreverIni()
    End Sub

    ''' <summary>What the SQL and API dialogs of the first start write, and the SMTP settings (to the sink).</summary>
    Private Sub EscreverIni()
        Dim oBase As New Geral.Base
        Dim oIni As New Geral.ini With {.FicheiroIni = FicheiroIni}
        oIni.Escrever("SQL", "Servidor", Sql.Servidor)
        oIni.Escrever("SQL", "Empresa", "DEMO")
        oIni.Escrever("SQL", "Username", SqlStandIn.Utilizador)
        oIni.Escrever("SQL", "Password", oBase.Encripta(SqlStandIn.Password))
        Dim oSage As New Geral.cl_Sage100c With {.FicheiroIni = FicheiroIni, .PercursoSage = Sql.PastaDados, .PercursoLog = Sql.PastaDados,
                                                 .Empresa = "DEMO", .User = "admin", .Password = "admin"}
        oSage.Escrever()
        oIni.Escrever("SMTP", "emailEmissor", "compras@demo.pt")
        oIni.Escrever("SMTP", "Password", oBase.Encripta("segredo"))
        oIni.Escrever("SMTP", "Servidor", "127.0.0.1")
        oIni.Escrever("SMTP", "Porta", CStr(Correio.Porta))
        oIni.Escrever("SMTP", "ssl", "0")
    End Sub

#Region "Arranque"

    ''' <summary>
    ''' FrmLogin's Load, then what its Shown does after the licence check: the SQL connection into the
    ''' session, the API session, Geral.Sistema and the catalogue (cl_DataBaseUpdate).
    ''' </summary>
    Public Function Arrancar() As FrmLogin
        Dim oLogin As New FrmLogin
        mAbertas.Add(oLogin)
        Chamar(oLogin, "FrmLogin_Load")
        GetType(FrmLogin).GetField("sFicheiroisi", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(oLogin, NomeIni)
        mySession.FicheiroIni = FicheiroIni
        Dim sCn As String = "", sSvr As String = "", sUt As String = "", sPw As String = "", sBd As String = ""
        If (New Geral.Base).LigacaoBaseDados(sCn, sSvr, sUt, sPw, sBd, FicheiroIni) Then
            mySession.ConnectionString = sCn
            mySession.Servidor = sSvr
            mySession.SqlUser = sUt
            mySession.SqlPassword = sPw
            mySession.NomeBaseDados = sBd
        End If
        Dim oResultado As evbeVia.Result = CType(Chamar(oLogin, "ApiInicializar"), evbeVia.Result)
        Assert.Equal(evbeVia.Result.EnumResultType.Information, oResultado.Tipo)
        Call (New Geral.Sistema).sistema(77, GetType(FrmLogin).Assembly.GetName().Version.ToString, mySession.ConnectionString)
        Call (New cl_DataBaseUpdate).dbUpdate(2)
        ' What the start showed (e.g. Geral.Sistema's complaint about isi_sistema) is not the job's.
        Mensagens.Clear()
        Return oLogin
    End Function

    ''' <summary>Types the user and password into the login and presses OK.</summary>
    Public Function Entrar(ByVal oLogin As FrmLogin, ByVal sUtilizador As String, ByVal sPassword As String) As Boolean
        oLogin.tb_Utilizador.Text = sUtilizador
        oLogin.tb_password.Text = sPassword
        Chamar(oLogin, "bt_ok_Click")
        Return oLogin.PodeSeguir
    End Function

    ''' <summary>The usual start of a job: catalogue, parameters (unless told), users ANA and RUI, RUI logged in.</summary>
    Public Sub Preparar(Optional ByVal bParametros As Boolean = True)
        Dim oLogin As FrmLogin = Arrancar()
        If bParametros Then Executar("INSERT INTO isi_STP_Parametros (Numero, Setor, Arm, TpDocEnc, SerieEnc, TpDocOrc, SerieOrc) VALUES (1, @p0, @p1, @p2, @p3, @p4, @p5)",
                 "S01", "A1", "ENF", "A", "ORF", "A")
        CriarUtilizadores()
        Assert.True(Entrar(oLogin, "RUI", "rui1"))
    End Sub

    ''' <summary>ANA asks for requests (level 0); RUI (level 2) has every right. Written by Cl_Utilizadores.</summary>
    Public Sub CriarUtilizadores()
        CriarUtilizador("ANA", "Ana Compras", "ana1", 0, "ana@demo.pt", 1, 0, 0, 1, 0, 0)
        CriarUtilizador("RUI", "Rui Gestor", "rui1", 2, "rui@demo.pt", 1, 1, 1, 1, 1, 1)
    End Sub

    Private Sub CriarUtilizador(ByVal sCodigo As String, ByVal sNome As String, ByVal sPassword As String, ByVal iNivel As Integer, ByVal sMail As String,
                                ParamArray ByVal aDireitos() As Integer)
        Dim oUti As New Cl_Utilizadores
        Dim dt As DataTable = oUti.Ler(sCodigo)
        Dim r As DataRow = dt.NewRow
        r("CodUtil") = sCodigo : r("Nome") = sNome : r("Password") = sPassword : r("Nivel") = iNivel : r("eMail") = sMail
        Dim aCampos() As String = {"PedidoInterno", "AprovarPedInterno", "GerarOrcamento", "PedidoEncomenda", "AprovarPedEncomenda", "GerarEncomenda"}
        For i As Integer = 0 To 5
            r(aCampos(i)) = aDireitos(i)
        Next
        dt.Rows.Add(r)
        Assert.True(oUti.Escrever(dt, sCodigo))
    End Sub

#End Region

#Region "Pedidos"

    ''' <summary>A window, set up and shown (not modal): its Load has run.</summary>
    Public Function Mostrar(Of T As {Form, New})(Optional ByVal acerto As Action(Of T) = Nothing) As T
        Dim f As New T
        If acerto IsNot Nothing Then acerto(f)
        mAbertas.Add(f)
        f.Show()
        Return f
    End Function

    ''' <summary>Answers the next file dialog with this file, once the message loop is idle.</summary>
    Public Shared Sub EscolherFicheiro(ByVal sFicheiro As String)
        QuandoAbrir("DialogForm", Sub(f) Janelas.ResponderDialogo(f, sFicheiro))
    End Sub

    ''' <summary>FrmMovimentos as FrmMain opens it (inTipo), shown; its Load has run.</summary>
    Public Function AbrirPedidos(ByVal iTipo As Short) As FrmMovimentos
        Dim f As New FrmMovimentos With {.inTipo = iTipo}
        mAbertas.Add(f)
        f.Show()
        Return f
    End Function

    ''' <summary>FrmMovimentos as FrmListaPedidos opens it: one request, from the approval/generation menu.</summary>
    Public Function AbrirDoMenu(ByVal iTipo As Short, ByVal lNumero As Long) As FrmMovimentos
        Dim f As New FrmMovimentos With {.inTipo = iTipo, .inNumero = lNumero, .inbMenu = True}
        mAbertas.Add(f)
        f.Show()
        Chamar(f, "FrmMovimentos_Shown")
        Return f
    End Function

    ''' <summary>Types a request number and leaves the box ("" = a new request).</summary>
    Public Sub Carregar(ByVal f As FrmMovimentos, ByVal sNumero As String)
        f.Tb_Numero.Text = sNumero
        Chamar(f, "Tb_Numero_Validating", New CancelEventArgs)
    End Sub

    ''' <summary>Adds a line to the grid as typed: article, name, quantity, unit.</summary>
    Public Shared Sub Linha(ByVal f As FrmMovimentos, ByVal sArtigo As String, ByVal dQuant As Decimal, Optional ByVal sCCusto As String = "CC01")
        Dim dt As DataTable = CType(f.Grid.DataSource, DataTable)
        Dim r As DataRow = dt.NewRow
        r("Artigo") = sArtigo
        r("Nome") = (New Cl_Dados).LerArtigo(sArtigo).Rows(0)("Nome")
        r("Quant") = dQuant
        r("Unidade") = "UN"
        r("CCusto") = sCCusto
        r("PrUnit") = 0
        r("Desconto") = 0
        r("Cotada") = False
        r("DocOrcDetalhe") = ""
        dt.Rows.Add(r)
    End Sub

    ''' <summary>A new internal request (A001 x 10, A002 x 4) saved through Bt_Conf; its number.</summary>
    Public Function NovoPedidoInterno(ByVal f As FrmMovimentos, Optional ByVal sRef As String = "Obra 1") As Long
        Carregar(f, "")
        f.Tb_Ref.Text = sRef
        Linha(f, "A001", 10)
        Linha(f, "A002", 4)
        Chamar(f, "Bt_Conf_Click")
        Return CLng(Valor("SELECT MAX(Numero) FROM isi_STP_Mov_Cab WHERE Tipo = 0"))
    End Function

    ''' <summary>A new internal request asked for and approved (state 2); its number.</summary>
    Public Function PedidoAprovado() As Long
        Dim f As FrmMovimentos = AbrirPedidos(0)
        Dim n As Long = NovoPedidoInterno(f)
        Carregar(f, CStr(n))
        Chamar(f, "bt_Aprov_Click")
        Chamar(AbrirDoMenu(0, n), "bt_Aprov_Click")
        Return n
    End Function

    ''' <summary>
    ''' Quotations of an approved request, from the generation list: the first line marked, the
    ''' suppliers ("F001/EUR") typed into FrmPedeFornec and confirmed.
    ''' </summary>
    Public Sub GerarOrcamentos(ByVal n As Long, ByVal aFornecedores() As String)
        Dim f As FrmMovimentos = AbrirDoMenu(0, n)
        f.Grid.Table.Records(0).SetValue("Cotada", True)
        QuandoAbrir("FrmPedeFornec", Sub(x)
                                         Dim dt As DataTable = CType(CType(x, FrmPedeFornec).Grid.DataSource, DataTable)
                                         For Each s As String In aFornecedores
                                             dt.Rows.Add(s.Split("/"c)(0), "", s.Split("/"c)(1))
                                         Next
                                         Chamar(x, "Bt_Validar_Click")
                                     End Sub)
        Chamar(f, "bt_Aprov_Click")
    End Sub

    ''' <summary>Picks a row of the next pick list (Geral.Lista; -1 cancels it); the rows it showed go to lMostradas.</summary>
    Public Shared Sub EscolherNaLista(ByVal iLinha As Integer, Optional ByVal lMostradas As List(Of String) = Nothing)
        QuandoAbrir("Lista", Sub(x)
                                 Dim g As Syncfusion.Windows.Forms.Grid.Grouping.GridGroupingControl =
                                     CType(x.Controls.Find("Grelha", True).First(), Syncfusion.Windows.Forms.Grid.Grouping.GridGroupingControl)
                                 If lMostradas IsNot Nothing Then
                                     Dim dt As DataTable = CType(g.DataSource, DataTable)
                                     lMostradas.AddRange(dt.Rows.Cast(Of DataRow).Select(Function(r) String.Join(" ", r.ItemArray)))
                                 End If
                                 If iLinha < 0 Then
                                     Chamar(x, "bt_Cancelar_Click")
                                 Else
                                     Posicionar(g, iLinha)
                                     Chamar(x, "bt_Escolher_Click")
                                 End If
                             End Sub)
    End Sub

#End Region

#Region "Janelas"

    ''' <summary>Runs a handler or routine of a window by name (sender = the window).</summary>
    Public Shared Function Chamar(ByVal f As Object, ByVal sNome As String, Optional ByVal e As EventArgs = Nothing) As Object
        Dim m As MethodInfo = f.GetType().GetMethod(sNome, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance)
        Return m.Invoke(f, If(m.GetParameters().Length = 0, Nothing, New Object() {f, If(e, EventArgs.Empty)}))
    End Function

    ''' <summary>When a window of this class next shows (a modal one), runs the action on it from its message loop.</summary>
    Public Shared Sub QuandoAbrir(ByVal sClasse As String, ByVal acao As Action(Of Form))
        Dim lJaAbertas As List(Of Form) = Application.OpenForms.Cast(Of Form).ToList()
        Dim h As EventHandler = Nothing
        h = Sub(s, e)
                Dim f As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(x) x.Visible AndAlso x.GetType().Name = sClasse AndAlso Not lJaAbertas.Contains(x))
                If f IsNot Nothing Then
                    RemoveHandler Application.Idle, h
                    f.BeginInvoke(Sub()
                                      Try
                                          acao(f)
                                      Catch ex As Exception
                                          ErroNaJanela = ex
                                          f.Close()
                                      End Try
                                  End Sub)
                End If
            End Sub
        AddHandler Application.Idle, h
    End Sub

    ''' <summary>What failed in an action on a modal window (the window is then closed); checked at the end.</summary>
    Public Shared ErroNaJanela As Exception

    ''' <summary>Makes a row of a grid the current one (as a click on it does).</summary>
    Public Shared Sub Posicionar(ByVal g As Syncfusion.Windows.Forms.Grid.Grouping.GridGroupingControl, ByVal iLinha As Integer)
        Dim dgv As DataGridView = g.Controls.OfType(Of DataGridView).First(Function(x) x.Dock = DockStyle.Fill)
        dgv.CurrentCell = dgv.Rows(iLinha).Cells.Cast(Of DataGridViewCell).First(Function(c) c.Visible)
    End Sub

    ''' <summary>A double click on the current cell of a grid, as the form handles it.</summary>
    Public Shared Sub DuploClique(ByVal f As Form, ByVal g As Syncfusion.Windows.Forms.Grid.Grouping.GridGroupingControl, ByVal sHandler As String)
        Chamar(f, sHandler, New Syncfusion.Windows.Forms.Grid.Grouping.GridTableControlControlEventArgs(g.TableControl, Nothing))
    End Sub

#End Region

#Region "Dados"

    Public Function Ler(ByVal sSql As String, ParamArray ByVal aValores() As Object) As DataTable
        Return Sql.Ler("DEMO", sSql, aValores)
    End Function

    ''' <summary>The rows as "a b c" lines (decimals without trailing zeros).</summary>
    Public Function Linhas(ByVal sSql As String, ParamArray ByVal aValores() As Object) As String()
        Return Ler(sSql, aValores).Rows.Cast(Of DataRow).Select(Function(r) String.Join(" ", r.ItemArray.Select(Function(x) If(TypeOf x Is Decimal, CDec(x).ToString("G29"), Convert.ToString(x))))).ToArray()
    End Function

    Public Function Valor(ByVal sSql As String, ParamArray ByVal aValores() As Object) As Object
        Dim dt As DataTable = Ler(sSql, aValores)
        Return If(dt.Rows.Count = 0, Nothing, dt.Rows(0)(0))
    End Function

    Public Sub Executar(ByVal sSql As String, ParamArray ByVal aValores() As Object)
        Sql.Ler("DEMO", sSql, aValores)
    End Sub

#End Region

    Public Sub Dispose() Implements IDisposable.Dispose
        Dim oErro As Exception = ErroNaJanela
        ErroNaJanela = Nothing
        mJanelas.Dispose()
        For Each f As Form In mAbertas
            f.Dispose()
        Next
        ' The API session lives in the module for the whole process: end it, as FrmMain's closing does.
        If mApiXGCO IsNot Nothing Then mApiXGCO.Terminar()
        mApiXGCO = Nothing
        mySession = Nothing
        Correio.Dispose()
        Sql.Dispose()
        Try
            IO.File.Delete(IO.Path.Combine(mPastaLorveno, NomeIni & ".isi"))
            If mCriouPasta Then IO.Directory.Delete(mPastaLorveno)
        Catch ex As Exception
        End Try
        If oErro IsNot Nothing Then Throw New Exception("Numa janela: " & oErro.ToString, oErro)
    End Sub

End Class
