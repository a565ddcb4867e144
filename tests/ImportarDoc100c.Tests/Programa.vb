Imports System.Data.SqlClient
Imports System.Reflection
Imports System.Windows.Forms
Imports Syncfusion.XlsIO

''' <summary>
''' 008 behind its licence check: the SQL Server stand-in with the sample companies, the INI file in
''' the home folder the program reads (home\Lorveno) with the SQL and ERP API settings and the
''' [Diversos] parameters of the edition, the ERP API stand-in on the same server, and FrmImportar
''' with what its Load does past the check: the edition set as Licenciamento sets it from the
''' licence, then its parameters, Limpar and (D) the database list. Every message box is answered
''' with its first button and its text kept in Mensagens.
''' </summary>
Public Class Programa
    Implements IDisposable

    Public ReadOnly Sql As SqlStandIn
    Public ReadOnly Versao As String
    Public ReadOnly Mensagens As List(Of String)
    Public Principal As FrmImportar

    Private ReadOnly mJanelas As Janelas

    Public Sub New(ByVal sVersao As String)
        Versao = sVersao
        Sql = New SqlStandIn(True)
        mJanelas = New Janelas(Sql)
        Mensagens = mJanelas.Mensagens
        EscreverIni()
    End Sub

    ''' <summary>The INI file as LigaBD names it (home\Lorveno\product name.isi).</summary>
    Public ReadOnly Property FicheiroIni As String
        Get
            Return Environment.GetFolderPath(Environment.SpecialFolder.UserProfile) & "\Lorveno\" & NomeProduto & ".isi"
        End Get
    End Property

    ''' <summary>The program has no product attribute: WinForms names it after its assembly.</summary>
    Private ReadOnly Property NomeProduto As String
        Get
            Return GetType(FrmImportar).Assembly.GetName().Name
        End Get
    End Property

    Public Function Ini(ByVal sSeccao As String, ByVal sChave As String) As String
        Return New Geral.ini With {.FicheiroIni = FicheiroIni}.Ler(sSeccao, sChave)
    End Function

    Public Sub EscreverIni(ByVal sSeccao As String, ByVal sChave As String, ByVal sValor As String)
        Dim oIni As New Geral.ini With {.FicheiroIni = FicheiroIni}
        oIni.Escrever(sSeccao, sChave, sValor)
    End Sub

    ''' <summary>What the two start-up dialogs write, and the [Diversos] parameters of the edition.</summary>
    Private Sub EscreverIni()
        Dim oBase As New Geral.Base
        oBase.Directoria_Criar(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile) & "\Lorveno")
        IO.File.Delete(FicheiroIni)
        EscreverIni("SQL", "Servidor", Sql.Servidor)
        EscreverIni("SQL", "Empresa", "DEMO")
        EscreverIni("SQL", "Username", SqlStandIn.Utilizador)
        EscreverIni("SQL", "Password", oBase.Encripta(SqlStandIn.Password))
        Dim oSage As New Geral.cl_Sage100c With {.FicheiroIni = FicheiroIni, .PercursoSage = Sql.PastaDados, .PercursoLog = Sql.PastaDados,
                                                 .Empresa = "DEMO", .User = "admin", .Password = "admin"}
        oSage.Escrever()

        EscreverIni("Diversos", "Setor", "S01")
        EscreverIni("Diversos", "Armazem", "A1")
        Select Case Versao
            Case "A"
                EscreverIni("Diversos", "Documentos", "FT,A")
                EscreverIni("Diversos", "DocumentoEntrada", "EPR,A")
            Case "B"
                EscreverIni("Diversos", "Documentos", "VFA,A")
            Case "C"
                EscreverIni("Diversos", "Documentos", "FT,A;VFA,A")
                EscreverIni("Diversos", "ArtDef", "A001")
            Case "D"
                EscreverIni("Diversos", "Documentos", "VFA,A;VNC,A")
                EscreverIni("Diversos", "Descritor", "D001")
                ' NIFs left out of the register.
                EscreverIni("Diversos", "Fornec", "504567890")
                EscreverIni("BD", "BD01", "DEMO")
                EscreverIni("BD", "BD02", "DEMONOVA")
            Case "E"
                EscreverIni("Diversos", "Armazem", "A1,A2")
                EscreverIni("Diversos", "Documentos", "TRF,A")
        End Select
    End Sub

    ''' <summary>Creates the window and does what its Load does past the licence check.</summary>
    Public Sub Abrir()
        Principal = New FrmImportar
        ' Load's first line: sFicheiroisi = Application.ProductName.
        Campo("sFicheiroisi") = NomeProduto
        Chamar("LigaBD")
        ' What Licenciamento sets from a licence that passes.
        Campo("sVersaoAPP") = Versao
        Chamar("LerParametros_V" & Versao)
        Principal.Limpar()
        If Versao = "D" Then Principal.CarregarBD()
        ' The documents' date, as the user picks it (Limpar gives today): the year of the sample
        ' documents, so that the ERP numbers them after those.
        CType(Controlo("dtp_PrData"), DateTimePicker).Value = New Date(2026, 12, 15)
    End Sub

    ''' <summary>Chooses the file in the window's dialog (Bt_Folder) and checks it.</summary>
    Public Sub Carregar(ByVal sFicheiro As String)
        Janelas.EscolherFicheiro(sFicheiro)
        Chamar("Bt_Folder_Click")
    End Sub

    ''' <summary>Runs a handler or routine of the window (its buttons are not shown, so PerformClick does nothing).</summary>
    Public Sub Chamar(ByVal sNome As String)
        Dim m As MethodInfo = GetType(FrmImportar).GetMethod(sNome, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance)
        m.Invoke(Principal, If(m.GetParameters().Length = 0, Nothing, New Object() {Principal, EventArgs.Empty}))
    End Sub

    Public Property Campo(ByVal sNome As String) As Object
        Get
            Return GetType(FrmImportar).GetField(sNome, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Principal)
        End Get
        Set(value As Object)
            GetType(FrmImportar).GetField(sNome, BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(Principal, value)
        End Set
    End Property

    Public Function Controlo(ByVal sNome As String) As Control
        Return Principal.Controls.Find(sNome, True).First()
    End Function

    ''' <summary>The grid's records (those past the filter), each as the given fields joined by "|".</summary>
    Public Function Registos(ByVal ParamArray aCampos() As String) As String()
        Dim oGrid = CType(Controlo("Grid"), Syncfusion.Windows.Forms.Grid.Grouping.GridGroupingControl)
        Dim l As New List(Of String)
        For i As Integer = 0 To oGrid.Table.Records.Count - 1
            Dim r = oGrid.Table.Records(i)
            l.Add(String.Join("|", aCampos.Select(Function(c) Convert.ToString(r.GetValue(c)))))
        Next
        Return l.ToArray()
    End Function

    ''' <summary>Rows of a query on a database, each as its fields joined by spaces.</summary>
    Public Function Ler(ByVal sSql As String, Optional ByVal sBaseDados As String = "DEMO") As String()
        Dim dt As New DataTable
        Using da As New SqlDataAdapter(sSql, Sql.ConnectionString(sBaseDados))
            da.Fill(dt)
        End Using
        Return dt.Rows.Cast(Of DataRow).Select(Function(r) String.Join(" ", r.ItemArray)).ToArray()
    End Function

#Region "Ficheiros"

    ''' <summary>An .xlsx in the data folder with these rows from the first sheet row on.</summary>
    Public Function Excel(ByVal sNome As String, ByVal ParamArray aLinhas()() As Object) As String
        Dim sFicheiro As String = IO.Path.Combine(Sql.PastaDados, sNome)
        Dim dt As New DataTable
        For c As Integer = 0 To aLinhas(0).Length - 1
            dt.Columns.Add("C" & c, GetType(Object))
        Next
        For Each aLinha As Object() In aLinhas
            dt.Rows.Add(aLinha)
        Next
        Using oMotor As New ExcelEngine
            Dim oLivro As IWorkbook = oMotor.Excel.Workbooks.Create(1)
            oLivro.Worksheets(0).ImportDataTable(dt, False, 1, 1)
            oLivro.SaveAs(sFicheiro)
            oLivro.Close()
        End Using
        Return sFicheiro
    End Function

    ''' <summary>A text file in the data folder.</summary>
    Public Function Texto(ByVal sNome As String, ByVal ParamArray aLinhas() As String) As String
        Dim sFicheiro As String = IO.Path.Combine(Sql.PastaDados, sNome)
        IO.File.WriteAllLines(sFicheiro, aLinhas)
        Return sFicheiro
    End Function

#End Region

#Region "Janelas"

    ''' <summary>Once a window of this type shows, does this to it (with its controls by name).</summary>
    Public Shared Sub Quando(ByVal sTipo As String, ByVal acao As Action(Of Func(Of String, Control)))
        Janelas.Quando(sTipo, Sub(f) acao(Function(sNome) f.Controls.Find(sNome, True).First()))
    End Sub

#End Region

    ''' <summary>Closes the window and ends the API session, which lives in the module for the whole process, as the program's exit would.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        mJanelas.Dispose()
        If Principal IsNot Nothing Then Principal.Dispose()
        Janelas.TerminarApi(GetType(FrmImportar).Assembly.GetType("ImportarDoc100c.Variaveis"))
        Sql.Dispose()
    End Sub

End Class
