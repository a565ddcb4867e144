Imports System.Data.SqlClient
Imports System.Reflection
Imports System.Windows.Forms
Imports Syncfusion.Windows.Forms.Grid.Grouping
Imports Xunit

''' <summary>
''' 001 behind its licence check: the SQL Server stand-in with the sample company DEMO (and its
''' history database DEMOHIST), the INI file (SQL, ERP API and [Diversos]), the ERP API stand-in on
''' the same server, and FrmAjuda with what its Load does past the check, for the edition letter the
''' licence would give. FrmAjuda is never shown (its Load would end the process at the licence), so
''' its grid is shown in a window of its own. Every message box is answered and its text kept in
''' Mensagens; other windows are answered with Janelas.Quando.
''' </summary>
Public Class Programa
    Implements IDisposable

    Public ReadOnly Sql As SqlStandIn
    Public ReadOnly Pasta As String
    Public ReadOnly Mensagens As List(Of String)
    Public Principal As FrmAjuda
    Public Grelha As GridGroupingControl
    Private mJanela As Form
    Private ReadOnly mJanelas As Janelas
    Private ReadOnly sPastaPerfil As String = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile) & "\Lorveno"
    Private ReadOnly bPastaPerfil As Boolean = IO.Directory.Exists(sPastaPerfil)

    Public Sub New()
        Sql = New SqlStandIn(True)
        mJanelas = New Janelas(Sql)
        Mensagens = mJanelas.Mensagens
        ' As LANG=pt_PT does for the program (under Mono the form's decimal separator comes from Application).
        Application.CurrentCulture = Threading.Thread.CurrentThread.CurrentCulture
        Pasta = IO.Path.Combine(Sql.PastaDados, "PUBLIC")
        IO.Directory.CreateDirectory(Pasta)
        EscreverIni()
        ' The sample's documents are of 2026 (its day is 15-12-2026): they are moved by whole years
        ' to this year, so that this year's sales, numbering and history stand as on that day.
        For Each a In {({"DEMO", "DocGcCab"}), ({"DEMO", "DocGcLin"}), ({"DEMOHIST", "DocGcCab"}), ({"DEMOHIST", "DocGcLin"})}
            LerEm(a(0), "UPDATE " & a(1) & " SET Ano = Ano + @p0, Data = DATEADD(year, @p0, Data)", Ano - 2026)
        Next
        Ler("UPDATE LoteMovs SET Ano = Ano + @p0", Ano - 2026)
    End Sub

    ''' <summary>This year, to which the sample's 2026 is moved.</summary>
    Public ReadOnly Property Ano As Integer = Today.Year

    ''' <summary>
    ''' The INI base name the program takes from its command line, here a relative path from
    ''' %USERPROFILE%\Lorveno\ into the test's folder, so that nothing is written in the profile.
    ''' </summary>
    Public ReadOnly Property NomeIni As String
        Get
            Return String.Concat(Enumerable.Repeat("/..", 30)) & Pasta.Replace("\", "/") & "/AjudaCompra"
        End Get
    End Property

    ''' <summary>The INI file as LigaBD names it.</summary>
    Public ReadOnly Property FicheiroIni As String
        Get
            Return sPastaPerfil & "\" & NomeIni & ".isi"
        End Get
    End Property

    ''' <summary>What the two start-up dialogs write, and the [Diversos] parameters.</summary>
    Private Sub EscreverIni()
        Dim oBase As New Geral.Base
        Dim oIni As New Geral.ini With {.FicheiroIni = FicheiroIni}
        oIni.Escrever("SQL", "Servidor", Sql.Servidor)
        oIni.Escrever("SQL", "Empresa", "DEMO")
        oIni.Escrever("SQL", "Username", SqlStandIn.Utilizador)
        oIni.Escrever("SQL", "Password", oBase.Encripta(SqlStandIn.Password))
        Dim oSage As New Geral.cl_Sage100c With {.FicheiroIni = FicheiroIni, .PercursoSage = Pasta, .PercursoLog = Pasta,
                                                 .Empresa = "DEMO", .User = "admin", .Password = "admin"}
        oSage.Escrever()
        For Each kv In {({"Controlados", "CL01"}), ({"DocENF", "ENF"}), ({"SerieENF", "A"}), ({"SetorENF", "S01"}),
                        ({"Armazem", "A1"}), ({"Datas", "1"}), ({"Decisao", "1"}), ({"Opcao", "1"}),
                        ({"CamposControlados", "2"}), ({"BDHistorico", "DEMOHIST"})}
            oIni.Escrever("Diversos", kv(0), kv(1))
        Next
    End Sub

    ''' <summary>
    ''' Creates the window for edition sVersao (what Licenca.Versao gives) and does what its Load does
    ''' past the licence check; its grid goes into a window of its own, shown.
    ''' </summary>
    Public Sub Abrir(Optional ByVal sVersao As String = "")
        Principal = New FrmAjuda
        Campo("sFicheiroisi") = NomeIni
        Campo("sVersaoAPP") = sVersao
        Chamar("LigaBD")
        Principal.LerParametros()
        Principal.LerEmpresa()
        Dim cbContr As ComboBox = Controlo(Of ComboBox)("cb_Contr")
        cbContr.Items.AddRange({"Só Controlados", "Não Controlados", "Todos"})
        Controlo(Of ComboBox)("Cb_Opcao").Items.AddRange({"Necessidades", "Stock Mínimo", "Ambos", "Livre"})
        Principal.Limpar()
        ' The period [Diversos] Datas gives (two quarters), up to the sample's day in this year.
        Controlo(Of DateTimePicker)("dtp_UltData").Value = New Date(Ano, 12, 15)
        Controlo(Of DateTimePicker)("dtp_PrData").Value = New Date(Ano, 6, 15)
        Campo("dtFornecGrelha") = New Cl_Dados().ListaFornecedores
        Grelha = Controlo(Of GridGroupingControl)("Grid")
        mJanela = New Form With {.Width = 1600, .Height = 600}
        Grelha.Dock = DockStyle.Fill
        mJanela.Controls.Add(Grelha)
        mJanela.Show()
        Application.DoEvents()
    End Sub

    ''' <summary>Runs a handler or routine of the window (it is not shown, so PerformClick does nothing).</summary>
    Public Function Chamar(ByVal sNome As String, ParamArray ByVal aArgs() As Object) As Object
        Return Chamar(Principal, sNome, aArgs)
    End Function

    Public Shared Function Chamar(ByVal oForm As Object, ByVal sNome As String, ParamArray ByVal aArgs() As Object) As Object
        Dim m As MethodInfo = oForm.GetType().GetMethod(sNome, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance)
        If aArgs.Length = 0 AndAlso m.GetParameters().Length = 2 Then aArgs = {oForm, EventArgs.Empty}
        Try
            Return m.Invoke(oForm, aArgs)
        Catch ex As TargetInvocationException
            Throw ex.InnerException
        End Try
    End Function

    Public Property Campo(ByVal sNome As String) As Object
        Get
            Return GetType(FrmAjuda).GetField(sNome, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Principal)
        End Get
        Set(value As Object)
            GetType(FrmAjuda).GetField(sNome, BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(Principal, value)
        End Set
    End Property

    Public Function Controlo(Of T As Control)(ByVal sNome As String) As T
        Return CType(Principal.Controls.Find(sNome, True).First(), T)
    End Function

    ''' <summary>A grid column's value, by article code.</summary>
    Public Function Valor(ByVal sArtigo As String, ByVal sColuna As String) As Object
        For Each r As Syncfusion.Grouping.Record In Grelha.Table.FilteredRecords
            If CStr(r.GetValue("Codigo")) = sArtigo Then Return r.GetValue(sColuna)
        Next
        Return Nothing
    End Function

    ''' <summary>The grid row (1-based) and visible column (1-based) of an article's field.</summary>
    Public Sub IrPara(ByVal sArtigo As String, ByVal sColuna As String)
        Dim iLinha As Integer = 1
        For Each r As Syncfusion.Grouping.Record In Grelha.Table.FilteredRecords
            If CStr(r.GetValue("Codigo")) = sArtigo Then Exit For
            iLinha += 1
        Next
        Dim iColuna As Integer = 1
        For i As Integer = 0 To Grelha.TableDescriptor.VisibleColumns.Count - 1
            If Grelha.TableDescriptor.VisibleColumns.Item(i).Name = sColuna Then iColuna = i + 1
        Next
        Assert.True(Grelha.TableControl.CurrentCell.MoveTo(iLinha, iColuna))
    End Sub

    Public Function Ler(ByVal sSql As String, ParamArray ByVal aValores() As Object) As DataTable
        Return LerEm("DEMO", sSql, aValores)
    End Function

    Public Function LerEm(ByVal sBase As String, ByVal sSql As String, ParamArray ByVal aValores() As Object) As DataTable
        Return Sql.Ler(sBase, sSql, aValores)
    End Function

    ''' <summary>Rows as text, fields joined by spaces (numbers and dates as pt-PT writes them).</summary>
    Public Shared Function Linhas(ByVal dt As DataTable) As String()
        Return dt.Rows.Cast(Of DataRow).Select(Function(r) String.Join(" ", r.ItemArray.Select(Function(v) If(TypeOf v Is Date, CDate(v).ToString("yyyy-MM-dd"), CStr(v & ""))))).ToArray()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        mJanelas.Dispose()
        If mJanela IsNot Nothing Then mJanela.Dispose()
        If Principal IsNot Nothing Then Principal.Dispose()
        Janelas.TerminarApi(GetType(FrmAjuda).Assembly.GetType("AjudaCompra.Variaveis"))
        ' LigaBD makes the profile's Lorveno folder; it stays only if it was there before.
        If Not bPastaPerfil AndAlso IO.Directory.Exists(sPastaPerfil) Then IO.Directory.Delete(sPastaPerfil, True)
        Sql.Dispose()
    End Sub

End Class
