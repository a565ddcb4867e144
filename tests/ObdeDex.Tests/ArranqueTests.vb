Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit

Public Class ArranqueTests

    ''' <summary>The program's API session (Variaveis.mApiXGCO) is started.</summary>
    Private Shared Function ApiIniciada() As Boolean
        ' Reads the shared field mApiXGCO of the program's Variaveis module, then the private
        ' mInitialized flag declared on that object's own type.
        Dim oApi As Object = GetType(FrmMain).Assembly.GetType("ObdeDex.Variaveis").GetField("mApiXGCO").GetValue(Nothing)
        Return CBool(oApi.GetType().GetField("mInitialized", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(oApi))
    End Function

    <Fact>
    Public Sub PrimeiroArranque_PedeSqlEApiIniciaETerminaSessao()
        Using p As New Programa
            ' These handlers are registered before Abrir, so the frmSql and Sage100C dialogs of a
            ' first start are filled and confirmed; they write the [SQL] and [Api 100C] sections
            ' that are read back from the INI below.
            Programa.AoAbrir(Of Geral.frmSql)(Sub(f)
                                                  Programa.Preencher(f, "cb_Servidor", p.Sql.Servidor, "campo_username", SqlStandIn.Utilizador,
                                                                     "campo_password", SqlStandIn.Password, "cb_BaseDeDados", "DEMO")
                                                  Programa.Carregar(f, "bt_Confirmar")
                                              End Sub)
            Programa.AoAbrir(Of Geral.Sage100C)(Sub(f)
                                                    Programa.Preencher(f, "tb_PercursoSage", p.PastaPublica, "tb_PercursoLog", p.PastaPublica,
                                                                       "tb_Empresa", "DEMO", "tb_User", "admin", "tb_Password", "admin")
                                                    Programa.Carregar(f, "bt_Confirmar")
                                                End Sub)
            p.Abrir()
            Assert.Empty(Programa.Erros)

            Dim oIni As New Geral.ini With {.FicheiroIni = p.FicheiroIni}
            Assert.Equal(p.Sql.Servidor, oIni.Ler("SQL", "Servidor"))
            Assert.Equal("DEMO", oIni.Ler("Api 100C", "Empresa"))
            ' The sb_bd panel of the status strip shows the database picked in frmSql.
            Assert.Equal("Base de Dados: DEMO", CType(Programa.Campo(p.Principal, "StatusStrip1"), StatusStrip).Items("sb_bd").Text)
            Assert.Empty(p.Mensagens)
            Assert.True(ApiIniciada())

            ' Closing the main window must end the API session, which turns the flag back to
            ' false.
            p.Principal.Close()
            Assert.False(ApiIniciada())
        End Using
    End Sub

    <Fact>
    Public Sub PasswordSqlErrada_MostraOErroEFicaSemLigacao()
        Using p As New Programa
            ' The settings are written up front with a wrong SQL password.
            p.EscreverIni("errada")
            p.Abrir()
            ' The failed test connection is not reported as such (FrmMain ignores it): each read
            ' that follows shows that it has no connection.
            Assert.NotEmpty(p.Mensagens)
            Assert.All(p.Mensagens, Sub(s) Assert.Contains("ConnectionString", s))
            ' With no connection the status strip panel is left with an empty database name.
            Assert.Equal("Base de Dados: ", CType(Programa.Campo(p.Principal, "StatusStrip1"), StatusStrip).Items("sb_bd").Text)
            ' Valor reads through the test's own connection, so a count of zero shows that the
            ' program created none of its isi_Imp_ tables.
            Assert.Equal(0, CInt(p.Valor("SELECT COUNT(*) FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME LIKE 'isi_Imp_%'")))
        End Using
    End Sub

    <Fact>
    Public Sub TabelasProprias_CriadasEMigradasSemDanoNoArranqueSeguinte()
        Using p As New Programa
            p.EscreverIni()
            p.Abrir()
            p.Principal.Close()
            ' Each column is listed as table.column, so the checks below cover both the tables
            ' created and the columns added to them.
            Dim lColunas = p.Ler("SELECT TABLE_NAME, COLUMN_NAME FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME LIKE 'isi_Imp_%'").Rows.Cast(Of DataRow).
                Select(Function(r) r(0).ToString() & "." & r(1).ToString()).ToList()
            Assert.Contains("isi_Imp_DocLin.Terceiro", lColunas)
            Assert.Contains("isi_Imp_Parametros.FornDef", lColunas)
            Assert.Contains("isi_Imp_Parametros.TpDocInv", lColunas)
            Assert.Contains("isi_Imp_DocRec.Desconto", lColunas)
            Assert.Contains("isi_Imp_DocRec.SerieRec", lColunas)
            Assert.Contains("isi_Imp_Contas.ContaBanco", lColunas)

            ' A receipt waiting with its bank data keeps it through the next start.
            p.Executar("INSERT INTO isi_Imp_DocRec (TpDocExterno,NoDocExterno,Terceiro,Valor,Estado,Desconto,Conta,ModoPgt,Banco,Balcao,ContaBanco,SerieRec) " &
                       "VALUES ('F',1,'C001',10,0,0,@p0,@p1,@p2,@p3,@p4,@p5)", "1201", "TRF", "0033", "0001", "PT500001", "A")
            ' A second start runs table creation and migration again over existing tables; the
            ' inserted bank account must survive it and no message may be shown.
            p.Abrir()
            p.Principal.Close()
            Assert.Equal("PT500001", p.Valor("SELECT ContaBanco FROM isi_Imp_DocRec WHERE NoDocExterno=1"))
            Assert.Empty(p.Mensagens)
        End Using
    End Sub

End Class
