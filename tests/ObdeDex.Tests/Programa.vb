Imports System.Data.SqlClient
Imports System.Windows.Forms

''' <summary>
''' 003 as its start runs it: the SQL Server stand-in with the sample company DEMO, a PUBLIC folder
''' for the INI file, the ERP API stand-in on the same server, and the main window FrmMain (what
''' Program.Main runs). Every message box is answered (Yes, or OK) and its text kept in Mensagens;
''' other modal windows are driven with AoAbrir once they are shown.
''' </summary>
Public Class Programa
    Implements IDisposable

    Public ReadOnly Sql As SqlStandIn
    Public ReadOnly PastaPublica As String
    Public ReadOnly Mensagens As List(Of String)
    Public Principal As FrmMain

    Private ReadOnly mJanelas As Janelas

    Public Sub New()
        Sql = New SqlStandIn(True)
        mJanelas = New Janelas(Sql)
        Mensagens = mJanelas.Mensagens
        PastaPublica = IO.Path.Combine(Sql.PastaDados, "PUBLIC")
        IO.Directory.CreateDirectory(PastaPublica)
        Environment.SetEnvironmentVariable("PUBLIC", PastaPublica)
        Erros.Clear()
    End Sub

    ''' <summary>The INI file as FrmMain names it (PUBLIC\LORVENO\product name.isi).</summary>
    Public ReadOnly Property FicheiroIni As String
        Get
            Return PastaPublica & "\" & "LORVENO" & "\" & "ObdeDex.isi"
        End Get
    End Property

    ''' <summary>The settings the two start-up dialogs write, with the SQL password given.</summary>
    Public Sub EscreverIni(Optional ByVal sPassword As String = SqlStandIn.Password)
        Dim oBase As New Geral.Base
        oBase.Directoria_Criar(PastaPublica & "\" & "LORVENO")
        Dim oIni As New Geral.ini With {.FicheiroIni = FicheiroIni}
        oIni.Escrever("SQL", "Servidor", Sql.Servidor)
        oIni.Escrever("SQL", "Empresa", "DEMO")
        oIni.Escrever("SQL", "Username", SqlStandIn.Utilizador)
        oIni.Escrever("SQL", "Password", oBase.Encripta(sPassword))
        Dim oSage As New Geral.cl_Sage100c With {.FicheiroIni = FicheiroIni, .PercursoSage = PastaPublica, .PercursoLog = PastaPublica,
                                                 .Empresa = "DEMO", .User = "admin", .Password = "admin"}
        oSage.Escrever()
    End Sub

    ''' <summary>Opens the main window; its Load connects, prepares the tables and starts the API.</summary>
    Public Sub Abrir()
        Principal = New FrmMain
        Principal.Show()
    End Sub

    ''' <summary>Clicks a menu item of the main window (the item opens its window modally).</summary>
    Public Sub Menu(ByVal sNome As String)
        Dim oMenu As MenuStrip = CType(Campo(Principal, "MenuStrip1"), MenuStrip)
        Itens(oMenu.Items).Single(Function(i) i.Name = sNome).PerformClick()
    End Sub

    Private Shared Function Itens(ByVal oItens As ToolStripItemCollection) As IEnumerable(Of ToolStripItem)
        Return oItens.Cast(Of ToolStripItem).SelectMany(Function(i) {i}.Concat(If(TypeOf i Is ToolStripMenuItem, Itens(CType(i, ToolStripMenuItem).DropDownItems), {})))
    End Function

#Region "Base de dados"

    Public Function Ligacao() As String
        Return Sql.ConnectionString("DEMO")
    End Function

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

    ''' <summary>Parameters row 1 as the parameters screen saves it, for the sample company.</summary>
    Public Sub GravarParametros()
        Executar("INSERT INTO isi_Imp_Parametros (Numero,Arm,Setor,ArtDef,CliDef,TpDocFt,SeFt,TpDocNC,SeNC,TpDocRec,SeRec,TpDocEPR,SeEPR," &
                 "Path_Cli,Path_Art,Path_Cab,Path_Lin,FornDef,TpDocFtForn,SeFtForn,TpDocNCForn,SeNCForn,Path_Forn,Path_Art_Forn,Path_Cab_Forn,Path_Lin_Forn,TpDocInv,SeInv) " &
                 "VALUES (1,@p0,@p1,@p2,@p3,@p4,@p5,@p6,@p7,@p8,@p9,@p10,@p11,'','','','',@p12,@p13,@p14,@p15,@p16,'','','','',@p17,@p18)",
                 "A1", "S01", "A001", "C001", "FT", "A", "NC", "A", "REC", "A", "EPR", "A", "F001", "VFA", "A", "VNC", "A", "INV", "A")
    End Sub

#End Region

#Region "Janelas"

    ''' <summary>Exceptions thrown by the actions of AoAbrir (the window is then closed).</summary>
    Public Shared ReadOnly Erros As New List(Of Exception)

    ''' <summary>Runs acao on the first visible window of type T (that passes bFiltro) once the message loop is idle.</summary>
    Public Shared Sub AoAbrir(Of T As Form)(ByVal acao As Action(Of T), Optional ByVal bFiltro As Func(Of T, Boolean) = Nothing)
        Dim h As EventHandler = Nothing
        h = Sub(s, e)
                Dim f As T = Application.OpenForms.OfType(Of T).FirstOrDefault(Function(x) x.Visible AndAlso (bFiltro Is Nothing OrElse bFiltro(x)))
                If f IsNot Nothing Then
                    RemoveHandler Application.Idle, h
                    f.BeginInvoke(Sub()
                                      Try
                                          acao(f)
                                      Catch ex As Exception
                                          Erros.Add(ex)
                                          f.Close()
                                      End Try
                                  End Sub)
                End If
            End Sub
        AddHandler Application.Idle, h
    End Sub

    ''' <summary>Answers the next file dialog with this file.</summary>
    Public Shared Sub EscolherFicheiro(ByVal sFicheiro As String)
        AoAbrir(Of Form)(Sub(f) Janelas.ResponderDialogo(f, sFicheiro), Function(f) f.GetType().Name = "DialogForm")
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

#End Region

    Public Sub Dispose() Implements IDisposable.Dispose
        mJanelas.Dispose()
        If Principal IsNot Nothing AndAlso Not Principal.IsDisposed Then Principal.Close()
        Sql.Dispose()
    End Sub

End Class
