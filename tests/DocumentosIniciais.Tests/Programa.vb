Imports System.Data.SqlClient
Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' 006 behind its licence check: the SQL Server stand-in with the sample companies DEMO (the old one,
''' with data) and DEMONOVA (the new one, masters only), the INI file in the home folder the
''' program reads (home\Lorveno, with LORVENO, which the settings panels write, as a link to it), the
''' ERP API stand-in on the same server, and FrmDocumentos with what its Load does past the check
''' (LigaBD, Limpar). Every message box is answered and its text kept in Mensagens.
''' </summary>
Public Class Programa
    Implements IDisposable

    Public ReadOnly Sql As SqlStandIn
    Public ReadOnly PastaLog As String
    Public ReadOnly Mensagens As List(Of String)
    Public Principal As FrmDocumentos

    Private ReadOnly mJanelas As Janelas

    ''' <summary>With bBdNova the INI also holds the new database's SQL and API settings.</summary>
    Public Sub New(Optional ByVal bBdNova As Boolean = True)
        Sql = New SqlStandIn(True)
        mJanelas = New Janelas(Sql)
        Mensagens = mJanelas.Mensagens
        PastaLog = IO.Path.Combine(Sql.PastaDados, "Logs")
        IO.Directory.CreateDirectory(PastaLog)
        EscreverIni(bBdNova)
    End Sub

    ''' <summary>
    ''' The INI file as LigaBD names it (home\Lorveno\product name.isi). The program has no product
    ''' attribute: WinForms names it after its assembly, as seen from the program's own code.
    ''' </summary>
    Public ReadOnly Property FicheiroIni As String
        Get
            Return Environment.GetFolderPath(Environment.SpecialFolder.UserProfile) & "\Lorveno\" & NomeProduto & ".isi"
        End Get
    End Property

    Private ReadOnly Property NomeProduto As String
        Get
            Return GetType(FrmDocumentos).Assembly.GetName().Name
        End Get
    End Property

    Public Function Ini(ByVal sSeccao As String, ByVal sChave As String) As String
        Return New Geral.ini With {.FicheiroIni = FicheiroIni}.Ler(sSeccao, sChave)
    End Function

    ''' <summary>The old database's settings, those of the new one, and one section per job.</summary>
    Private Sub EscreverIni(ByVal bBdNova As Boolean)
        Dim sCasa As String = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile)
        Dim oBase As New Geral.Base
        oBase.Directoria_Criar(sCasa & "\Lorveno")
        If Not IO.Directory.Exists(sCasa & "\LORVENO") Then
            Process.Start("ln", "-sfn Lorveno """ & IO.Path.Combine(sCasa, "LORVENO") & """").WaitForExit()
        End If
        IO.File.Delete(FicheiroIni)

        Dim oIni As New Geral.ini With {.FicheiroIni = FicheiroIni}
        oIni.Escrever("SQL", "Servidor", Sql.Servidor)
        oIni.Escrever("SQL", "Empresa", "DEMO")
        oIni.Escrever("SQL", "Username", SqlStandIn.Utilizador)
        oIni.Escrever("SQL", "Password", oBase.Encripta(SqlStandIn.Password))
        If bBdNova Then
            oIni.Escrever("SQLBDNOVA", "Servidor", Sql.Servidor)
            oIni.Escrever("SQLBDNOVA", "Empresa", "DEMONOVA")
            oIni.Escrever("SQLBDNOVA", "Username", SqlStandIn.Utilizador)
            oIni.Escrever("SQLBDNOVA", "Password", oBase.Encripta(SqlStandIn.Password))
            oIni.Escrever("APIBDNOVA", "PercWindows", Sql.PastaDados)
            oIni.Escrever("APIBDNOVA", "PercLog", PastaLog)
            oIni.Escrever("APIBDNOVA", "Empresa", "DEMONOVA")
            oIni.Escrever("APIBDNOVA", "Login", "admin")
            oIni.Escrever("APIBDNOVA", "Password", oBase.Encripta("admin"))
        End If
        oIni.Escrever("PENDENTESCLI", "Setor", "S01")
        oIni.Escrever("PENDENTESCLI", "Descritor", "D001")
        oIni.Escrever("PENDENTESCLI", "TiposDocs", "FT,A,SIC,A")
        oIni.Escrever("PENDENTESFORN", "Setor", "S01")
        oIni.Escrever("PENDENTESFORN", "Descritor", "D001")
        oIni.Escrever("PENDENTESFORN", "TiposDocs", "VFA,SIF,A")
        oIni.Escrever("INVENTARIO", "TipoDoc", "INV")
        oIni.Escrever("INVENTARIO", "Setor", "S01")
        oIni.Escrever("INVENTARIO", "Serie", "A")
        oIni.Escrever("INVENTARIO", "Data", "31-12-2026")
        oIni.Escrever("DOCINTERNO", "Setor", "S01")
        oIni.Escrever("DOCINTERNO", "TiposDocs", "DIN,DIN,A")
        oIni.Escrever("DOCENF", "Setor", "S01")
        oIni.Escrever("DOCENF", "TiposDocs", "ENF,ENF,A")
    End Sub

    ''' <summary>Creates the window and does what its Load does past the licence check.</summary>
    Public Sub Abrir()
        Principal = New FrmDocumentos
        ' Load's first line, before the check: sFicheiroisi = Application.ProductName.
        GetType(FrmDocumentos).GetField("sFicheiroisi", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(Principal, NomeProduto)
        Chamar("LigaBD")
        Principal.Limpar()
    End Sub

    ''' <summary>Ticks the sections given and presses Gerar.</summary>
    Public Sub Gerar(ByVal ParamArray aSeccoes() As String)
        For Each sNome As String In aSeccoes
            CType(Principal.Controls.Find(sNome, True).First(), CheckBox).Checked = True
        Next
        Chamar("BtGerar_Click")
    End Sub

    ''' <summary>Runs a handler or routine of the window (its buttons are not shown, so PerformClick does nothing).</summary>
    Public Sub Chamar(ByVal sNome As String)
        Dim m As MethodInfo = GetType(FrmDocumentos).GetMethod(sNome, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance)
        m.Invoke(Principal, If(m.GetParameters().Length = 0, Nothing, New Object() {Principal, EventArgs.Empty}))
    End Sub

    Public Sub Escrever(ByVal sNome As String, ByVal sTexto As String)
        Principal.Controls.Find(sNome, True).First().Text = sTexto
    End Sub

    ''' <summary>Rows of a query on one database, each as its fields joined by spaces.</summary>
    Public Function Ler(ByVal sBaseDados As String, ByVal sSql As String) As String()
        Dim dt As New DataTable
        Using da As New SqlDataAdapter(sSql, Sql.ConnectionString(sBaseDados))
            da.Fill(dt)
        End Using
        Return dt.Rows.Cast(Of DataRow).Select(Function(r) String.Join(" ", r.ItemArray)).ToArray()
    End Function

    ''' <summary>Closes the window and ends the API session, which lives in the module for the whole process, as the program's exit would.</summary>
    Public Sub Fechar()
        If Principal IsNot Nothing Then Principal.Dispose()
        Principal = Nothing
        Janelas.TerminarApi(GetType(FrmDocumentos).Assembly.GetType("DocumentosIniciais.Variaveis"))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mJanelas.Dispose()
        Fechar()
        Sql.Dispose()
    End Sub

End Class
