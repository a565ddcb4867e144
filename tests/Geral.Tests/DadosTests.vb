Imports System.Windows.Forms
Imports Xunit

''' <summary>One SQL stand-in for the database tests, with an empty database TESTE.</summary>
Public Class ServidorTeste
    Implements IDisposable

    Public ReadOnly Servidor As New SqlStandIn()

    Public Sub New()
        ' Creating TESTE in the constructor means the database exists before any test asks for
        ' Dados.
        Servidor.CriaBaseDados("TESTE")
    End Sub

    Public Function Dados() As Geral.AcessoDados
        ' Each call builds a new AcessoDados on the TESTE connection string, so tests never hold
        ' the same object.
        Return New Geral.AcessoDados With {.ConectionString = Servidor.ConnectionString("TESTE")}
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Servidor.Dispose()
    End Sub
End Class

''' <summary>
''' xUnit builds one ServidorTeste for the whole class and hands it to each test's constructor.
''' Tests share the database and keep apart by making their own tables.
''' </summary>
Public Class DadosTests
    Implements IClassFixture(Of ServidorTeste)

    Private ReadOnly oTeste As ServidorTeste

    Public Sub New(ByVal oServidor As ServidorTeste)
        oTeste = oServidor
    End Sub

    Private Function NovaTabela() As String
        ' T plus the first eight hex digits of a new Guid gives each test its own table in the
        ' shared database. The CREATE result is asserted so that a failure stops the test here.
        Dim sTabela As String = "T" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Assert.True(oTeste.Dados.ExecutaSql("CREATE TABLE " & sTabela & " (Codigo nvarchar(20) NOT NULL PRIMARY KEY, Nome nvarchar(50) NULL, Preco float NULL)"))
        Return sTabela
    End Function

    <Fact>
    Public Sub AcessoDados_LeEGravaPeloCommandBuilder()
        Dim sTabela As String = NovaTabela()
        Dim oDados As Geral.AcessoDados = oTeste.Dados
        Dim sSelect As String = "SELECT * FROM " & sTabela

        ' No rows yet: the columns are there for NewRow.
        Dim dt As DataTable = oDados.DataTable_Get(sSelect)
        Assert.Equal({"Codigo", "Nome", "Preco"}, dt.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName))
        dt.Rows.Add("A1", "Parafuso", 1.5)
        dt.Rows.Add("B1", "Porca", 0.5)
        ' DataTable_Set gets the same SELECT the table was read with, and the two new rows are
        ' expected to be inserted from it.
        Assert.True(oDados.DataTable_Set(dt, sSelect))

        dt = oDados.DataTable_Get(sSelect & " ORDER BY Codigo")
        dt.Rows(0)("Nome") = "Parafuso M6"
        ' One DataTable_Set call applies an edit, a delete and an insert. A1 is renamed, B1
        ' (second by Codigo) is removed and C1 is added, which leaves A1 and C1 after the reread.
        dt.Rows(1).Delete()
        dt.Rows.Add("C1", "Anilha", 0.1)
        Assert.True(oDados.DataTable_Set(dt, sSelect))

        dt = oDados.DataTable_Get(sSelect & " ORDER BY Codigo")
        ' Take(2) keeps only Codigo and Nome, so the float Preco does not enter the compared text.
        Assert.Equal({"A1|Parafuso M6", "C1|Anilha"}, dt.Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray.Take(2))))
    End Sub

    <Fact>
    Public Sub AcessoDados_TransacaoQueFalhaNaoDeixaNada()
        Dim sTabela As String = NovaTabela()
        Dim oDados As Geral.AcessoDados = oTeste.Dados

        ' An unknown table makes ExecutaSql return False rather than throw.
        Assert.False(oDados.ExecutaSql("INSERT INTO " & sTabela & "_Nao (Codigo) VALUES ('X')"))
        ' The second insert repeats the key A1. The empty table afterwards shows that the first
        ' insert was undone with it.
        Assert.False(oDados.ExecutaSqlEmTransacao(New List(Of String) From {
            "INSERT INTO " & sTabela & " (Codigo, Nome) VALUES ('A1', 'um')",
            "INSERT INTO " & sTabela & " (Codigo, Nome) VALUES ('A1', 'repetido')"}))
        Assert.Equal(0, oDados.DataTable_Get("SELECT * FROM " & sTabela).Rows.Count)

        ' Within one transaction the UPDATE sees the row just inserted, so Nome ends as dois.
        Assert.True(oDados.ExecutaSqlEmTransacao(New List(Of String) From {
            "INSERT INTO " & sTabela & " (Codigo, Nome) VALUES ('A1', 'um')",
            "UPDATE " & sTabela & " SET Nome = 'dois' WHERE Codigo = 'A1'"}))
        Assert.Equal("dois", CStr(oDados.DataTable_Get("SELECT Nome FROM " & sTabela).Rows.Cast(Of DataRow).Single()(0)))
    End Sub

    <Fact>
    Public Sub Sistema_CriaTabelaEGuardaVersao()
        Dim oDados As Geral.AcessoDados = oTeste.Dados
        Dim oSistema As New Geral.Sistema
        Assert.True(oSistema.sistema(77, "1.0.0.0", oDados.ConectionString))
        Assert.True(oDados.ExecutaSql("UPDATE isi_sistema SET VersaoCatalogo = 2 WHERE Numero = 77"))
        Assert.True(oSistema.sistema(77, "1.1.0.0", oDados.ConectionString))
        Assert.True(oSistema.sistema(40, "3.0.0.0", oDados.ConectionString))

        Dim dt As DataTable = oDados.DataTable_Get("SELECT Numero, Versao, VersaoCatalogo FROM isi_sistema ORDER BY Numero")
        Assert.Equal({"40|3.0.0.0|0", "77|1.1.0.0|2"}, dt.Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray)))
    End Sub

    <Fact>
    Public Sub Base_LigacaoCriadaPeloDialogoETestada()
        Dim sFicheiro As String = FicheiroTemp(".isi")
        Dim oBase As New Geral.Base
        Dim sCs As String = "", sSrv As String = "", sUser As String = "", sPw As String = "", sBd As String = ""
        Try
            ' Cancelling writes nothing.
            AoAbrir(Of Form)(Sub(f) Carregar(f, "bt_Cancelar"), Function(f) f.Name = "frmSql")
            ' The handler is registered first because Ligacaodados_Criar shows frmSql modally and
            ' returns only after a button closes it.
            Assert.False(oBase.Ligacaodados_Criar(sFicheiro))
            Assert.False(IO.File.Exists(sFicheiro))

            Dim lBases As New List(Of String)
            AoAbrir(Of Form)(Sub(f)
                                 Preencher(f, "cb_Servidor", oTeste.Servidor.Servidor, "campo_username", SqlStandIn.Utilizador,
                                           "campo_password", SqlStandIn.Password)
                                 Dim cb As ComboBox = CType(Campo(f, "cb_BaseDeDados"), ComboBox)
                                 ' The drop-down is opened and closed before Items is read; after
                                 ' that step the server's database names are expected in the list.
                                 cb.DroppedDown = True
                                 cb.DroppedDown = False
                                 lBases.AddRange(cb.Items.Cast(Of String))
                                 cb.Text = "TESTE"
                                 Carregar(f, "bt_Confirmar")
                             End Sub, Function(f) f.Name = "frmSql")
            Assert.True(oBase.Ligacaodados_Criar(sFicheiro))
            Assert.Contains("TESTE", lBases)
            Assert.True(oBase.LigacaoBaseDados(sCs, sSrv, sUser, sPw, sBd, sFicheiro))
            ' sPw comes back as the password typed into the dialog, not as stored text.
            Assert.Equal({oTeste.Servidor.Servidor, "sa", SqlStandIn.Password, "TESTE"}, {sSrv, sUser, sPw, sBd})
            Assert.True(New Geral.AcessoDados With {.ConectionString = sCs}.ExecutaSql("SELECT 1"))
            Assert.True(New Geral.AcessoDados With {.ConectionString = oBase.ConnectionString_Get(sFicheiro)}.ExecutaSql("SELECT 1"))

            ' The same settings through LigacaoBaseDados_Verificar, then a wrong password.
            Assert.True(oBase.LigacaoBaseDados_Verificar(sCs, sSrv, sUser, sPw, sBd, sFicheiro))
            Dim oIni As New Geral.ini With {.FicheiroIni = sFicheiro}
            ' Replacing the stored password with the encryption of another text makes the
            ' connection fail, so LigacaoBaseDados returns False.
            oIni.Escrever("SQL", "Password", oBase.Encripta("errada"))
            Assert.False(oBase.LigacaoBaseDados(sCs, sSrv, sUser, sPw, sBd, sFicheiro))
        Finally
            IO.File.Delete(sFicheiro)
        End Try
    End Sub

End Class
