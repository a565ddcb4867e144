Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Each test builds a Programa, which starts the DEMO server, the PUBLIC folder and the answering
''' of message boxes, and disposes of it at the end. The windows run on the test thread and modal
''' ones block until closed, so a window a click will open must be queued with AoAbrir or Escolher
''' before that click.
''' </summary>
Public Class SubstituirArtigosTests

    <Fact>
    Public Sub Arranque_PedeSqlEApi_CriaTabelaEMostraEmpresaEPredefinicoes()
        Using p As New Programa
            ' Without an INI file the start-up shows the SQL dialog and then the API settings
            ' dialog; both are queued before Abrir because each blocks inside the main window's
            ' Load until confirmed.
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
            ' No argument, so the program uses the default INI under PUBLIC\LORVENO, which does
            ' not exist yet.
            p.Abrir()

            ' The two dialogs wrote to that default file, the server under SQL and the company
            ' under "Api 100C".
            Dim oIni As New Geral.ini With {.FicheiroIni = p.FicheiroIniPadrao}
            Assert.Equal(p.Sql.Servidor, oIni.Ler("SQL", "Servidor"))
            Assert.Equal("DEMO", oIni.Ler("Api 100C", "Empresa"))
            ' The start-up has created the isi_Subst_Art queue table in DEMO.
            Assert.Equal(1, CInt(p.Valor("SELECT COUNT(*) FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = 'isi_Subst_Art'")))
            Assert.True(Programa.ApiIniciada())
            Assert.Equal("DEMO", p.Texto("Lb_Empresa"))
            ' B_ is the default prefix; the exit type box is empty because no Docs section exists
            ' yet.
            Assert.Equal("B_", p.Texto("Tb_Pref"))
            Assert.Equal("", p.Texto("Tb_Doc_Sai"))
            Assert.Empty(p.Mensagens)
            ' Closed so the second start opens a new FrmProcessar.
            p.Principal.Close()

            ' The INI file named on the command line, with the documents of an earlier run: shown in their boxes.
            p.EscreverIni(p.FicheiroIniLoja)
            ' Nothing is queued with AoAbrir: with the INI file named and written, neither dialog
            ' shows, and one that did would block here.
            p.Abrir(p.FicheiroIniLoja)
            ' The six values EscreverIni writes under Docs, in the same order as the boxes.
            Assert.Equal({"S01", "SST", "A", "S01", "EST", "A"},
                         {"Tb_Set_Sai", "Tb_Doc_Sai", "Tb_Ser_Sai", "Tb_Set_Ent", "Tb_Doc_Ent", "Tb_Ser_Ent"}.Select(Function(s) p.Texto(s)).ToArray())
            Assert.Empty(p.Mensagens)
        End Using
    End Sub

    <Fact>
    Public Sub Listas_EscolhemSetorTipoESerie_CodigoDesconhecidoRecusado()
        Using p As New Programa
            ' bDocs False leaves the six document boxes empty for the lists to fill.
            p.EscreverIni(p.FicheiroIniLoja, bDocs:=False)
            p.Abrir(p.FicheiroIniLoja)

            For Each s In {"Set_Sai", "Doc_Sai", "Ser_Sai", "Set_Ent", "Doc_Ent", "Ser_Ent"}
                ' Queued before the click because the pick list opens modally from it; row 1 of
                ' each list is the expected code in DEMO.
                Programa.Escolher(1)
                Programa.Carregar(p.Principal, "Bt_" & s)
                ' Lets the focus changes and validation the choice causes run before the next list
                ' opens.
                Programa.Processar()
            Next
            Assert.Equal({"S01", "SST", "A", "S01", "EST", "A"},
                         {"Tb_Set_Sai", "Tb_Doc_Sai", "Tb_Ser_Sai", "Tb_Set_Ent", "Tb_Doc_Ent", "Tb_Ser_Ent"}.Select(Function(s) p.Texto(s)).ToArray())
            Assert.Empty(p.Mensagens)

            ' A code typed and confirmed with Enter is checked: an unknown sector, and an entry type in the exit box.
            For Each s In {"Tb_Set_Ent|X99", "Tb_Doc_Sai|EST"}
                ' Each entry is the box's name and the code to type, split on the bar.
                Dim oCaixa As Control = Programa.Campo(p.Principal, s.Split("|"c)(0))
                ' Escrever sends Enter to the form's KeyDown and moves focus on, so the box's
                ' Validating rejects the code, clears the box and shows a message.
                p.Escrever(oCaixa, s.Split("|"c)(1))
                Assert.Equal("", oCaixa.Text)
            Next
            ' The messages arrive in order: the unknown sector, then EST refused in the exit type
            ' box.
            Assert.Equal({"Setor indicado não existe!", "Tipo de Documento indicado não existe ou não é permitido!"}, p.Mensagens.ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub Substituir_CopiaArtigoETabelas_MoveStock_RetiraAntigo_ErroNaLinhaQueFalha()
        Using p As New Programa
            p.EscreverIni(p.FicheiroIniLoja)
            p.Abrir(p.FicheiroIniLoja)
            ' Texts with an apostrophe, as Portuguese names have them.
            p.Executar("UPDATE Artigos SET Observ = @p0 WHERE Codigo = 'A002'", "Porca d'aço zincada")
            p.Executar("UPDATE AjudaCmp SET Descr = @p0 WHERE Artigo = 'A002'", "Porca M6 d'aço")
            ' Each entry is old code, new code and new description; A005's new code A006 already
            ' exists in the sample, so that row fails, while A008 has no stock.
            For Each s In {"A002|N002|Porca M6 nova", "A003|N003|Tinta nova", "A004|N004|Berbequim novo", "A008|N008|Parafuso M5 novo", "A005|A006|Kit"}
                Dim a() As String = s.Split("|"c)
                p.Executar("INSERT INTO isi_Subst_Art (Codigo_A, Descr_A, Codigo_N, Descr_N, Feito, Erro) VALUES (@p0, '', @p1, @p2, 0, '')", a(0), a(1), a(2))
            Next

            ' One click processes all five queued rows; the message boxes it raises are answered
            ' and kept in Mensagens.
            Programa.Carregar(p.Principal, "Bt_Artigos")

            Assert.Contains(p.Mensagens, Function(s) s.Contains("4 Artigo(s) Substituído(s) com Sucesso") AndAlso s.Contains("1 Artigo(s) processado(s) com Erro(s)"))
            ' A done row has Feito -1 and an empty Erro; the failed row keeps Feito 0 and its
            ' reason.
            Dim dtFila As DataTable = p.Ler("SELECT Codigo_A, Feito, Erro FROM isi_Subst_Art ORDER BY Id")
            Assert.Equal({"A002|-1|", "A003|-1|", "A004|-1|", "A008|-1|", "A005|0|CODIGO_N já existente"},
                         dtFila.Rows.Cast(Of DataRow).Select(Function(r) r(0) & "|" & r(1) & "|" & r(2)).ToArray())

            ' The new article and its tables; the old one retired.
            Assert.Equal("Porca M6 nova|Porca d'aço zincada|0|17,5", String.Join("|", p.Ler("SELECT Nome, Observ, Inactivo, VlrExist FROM Artigos WHERE Codigo = 'N002'").Rows(0).ItemArray))
            ' The old article becomes inactive and points to its replacement through ArtSubst.
            Assert.Equal("-1|N002", String.Join("|", p.Ler("SELECT Inactivo, ArtSubst FROM Artigos WHERE Codigo = 'A002'").Rows(0).ItemArray))
            ' The references move to N002 unchanged, while A002 keeps copies with the B_ prefix
            ' shown in Tb_Pref, for purchases here and sales in AjudaVnd below.
            Assert.Equal({"A002|B_FP-P-M6|Porca M6 d'aço", "N002|FP-P-M6|Porca M6 d'aço"},
                         p.Ler("SELECT Artigo, RefArt, Descr FROM AjudaCmp WHERE Artigo IN ('A002','N002') ORDER BY Artigo").Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray)).ToArray())
            Assert.Equal("B_CLI-PM6", p.Valor("SELECT RefArt FROM AjudaVnd WHERE Artigo = 'A002'"))
            Assert.Equal("CLI-PM6", p.Valor("SELECT RefArt FROM AjudaVnd WHERE Artigo = 'N002'"))
            ' Each entry is table and column; the bar becomes " WHERE ", giving for example SELECT
            ' COUNT(*) FROM Precos WHERE Artigo = 'N002'.
            For Each sTabela In {"Precos|Artigo", "ArtIdiom|Artigo", "ClArt|Codigo", "OperaFac|Factor"}
                Assert.Equal(1, CInt(p.Valor("SELECT COUNT(*) FROM " & sTabela.Replace("|", " WHERE ") & " = 'N002'")))
            Next
            ' The bar code moves to N002 rather than being copied.
            Assert.Equal("N002", p.Valor("SELECT Artigo FROM CBarras WHERE Codigo = '5601234000028'"))
            Assert.Equal("N002|Porca M6 nova", String.Join("|", p.Ler("SELECT CorrelationId, CorrelationDescription FROM CDOC_DocStoreItems").Rows(0).ItemArray))

            ' Stock out of the old codes and into the new ones, revalued at the average cost; lots and serial numbers go along.
            Dim dtLin As DataTable = p.Ler("SELECT l.TpDocum, l.Artigo, l.Armazem, l.Quant, l.VlMovStk FROM DocGcLin l WHERE l.TpDocum IN ('SST','EST') ORDER BY l.TpDocum DESC, l.NNumDoc, l.NumLinha")
            ' SST sorts before EST because of DESC; each exit line has an entry line with the same
            ' warehouse, quantity and value under the new code. Decimals print with a comma
            ' because the harness sets pt-PT, as in 2,5.
            Assert.Equal({"SST|A002|A1|150|15", "SST|A002|A2|25|2,5", "SST|A003|A1|18|171", "SST|A003|A2|10|95", "SST|A004|A1|2|120",
                          "EST|N002|A1|150|15", "EST|N002|A2|25|2,5", "EST|N003|A1|18|171", "EST|N003|A2|10|95", "EST|N004|A1|2|120"},
                         dtLin.Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray)).ToArray())
            ' N003's two lots on the entry document hold 18 + 10 = 28, the quantity moved out of
            ' A003.
            Assert.Equal({"N003|L2026-01|18", "N003|L2026-02|10"},
                         p.Ler("SELECT Artigo, CodLot, Quant FROM LoteMovs WHERE TpDocum = 'EST' ORDER BY NumLinha").Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray)).ToArray())
            ' The serial numbers now belong to N004, one for each of the 2 units moved.
            Assert.Equal({"N004|SN0001", "N004|SN0002"},
                         p.Ler("SELECT Artigo, NumSer FROM NSerExis ORDER BY NumSer").Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray)).ToArray())
            ' The exit stamps today as the old lot's and warehouse's last exit.
            Assert.Equal(Date.Today, CDate(p.Valor("SELECT DtaUltS FROM ArtLot WHERE Artigo = 'A003' AND CodLote = 'L2026-01'")))
            Assert.Equal(Date.Today, CDate(p.Valor("SELECT DtSaid FROM ArtArm WHERE Artigo = 'A002' AND Armazem = 'A1'")))
            ' The article without stock is replaced without documents.
            Assert.Equal("N008", p.Valor("SELECT ArtSubst FROM Artigos WHERE Codigo = 'A008'"))
            ' The run leaves the INI file's exit type as it was.
            Assert.Equal("SST", New Geral.ini With {.FicheiroIni = p.FicheiroIniLoja}.Ler("Docs", "Doc_Sai"))
        End Using
    End Sub

    <Fact>
    Public Sub Substituir_DocumentoDeEntradaRecusado_AntigoFicaPorSubstituir()
        Using p As New Programa
            p.EscreverIni(p.FicheiroIniLoja)
            ' An entry type the company does not have: the API refuses the entry document.
            Call New Geral.ini With {.FicheiroIni = p.FicheiroIniLoja}.Escrever("Docs", "Doc_Ent", "EXX")
            p.Abrir(p.FicheiroIniLoja)
            ' A single queued row, so the refused entry document is the run's only outcome.
            p.Executar("INSERT INTO isi_Subst_Art (Codigo_A, Descr_A, Codigo_N, Descr_N, Feito, Erro) VALUES ('A002', '', 'N002', 'Porca M6 nova', 0, '')")

            Programa.Carregar(p.Principal, "Bt_Artigos")

            ' A message names EXX, and A002 stays active with its row not done, so it is not
            ' retired without an entry document.
            Assert.Contains(p.Mensagens, Function(s) s.Contains("EXX"))
            Assert.Equal(0, CInt(p.Valor("SELECT Inactivo FROM Artigos WHERE Codigo = 'A002'")))
            Assert.Equal(0, CInt(p.Valor("SELECT Feito FROM isi_Subst_Art WHERE Codigo_A = 'A002'")))
        End Using
    End Sub

    <Fact>
    Public Sub Substituir_LotesESeriesEmDoisArmazens_CadaLinhaAoCustoDoSeuArmazem()
        Using p As New Programa
            p.EscreverIni(p.FicheiroIniLoja)
            p.Abrir(p.FicheiroIniLoja)
            ' Lots: two in A1 at 5,00, one in A2 at 5,50. Serial numbers: two in A1 at 85, one in A2 at 90.
            For Each s In {"INSERT INTO ArtLot VALUES ('A003', 'A1', 'L2026-03', 'FL-7799', 2, 0, 0, 'F001', '2026-10-20', '2026-10-20', '2028-10-31')",
                           "UPDATE ArtArm SET Existenc = 20, VlrExist = 100 WHERE Artigo = 'A003' AND Armazem = 'A1'",
                           "UPDATE ArtArm SET VlrExist = 55 WHERE Artigo = 'A003' AND Armazem = 'A2'",
                           "UPDATE ArtArm SET VlrExist = 170 WHERE Artigo = 'A004'",
                           "INSERT INTO ArtArm VALUES ('A004', 'A2', 1, 90, 0, 0, 1, 1, 5, 'B-05', 90, 90, 90, 0, 0, 0, '2026-09-15', '2026-11-20', '2026-09-15')",
                           "INSERT INTO NSerExis VALUES ('A004', 'A2', 'SN0003')",
                           "INSERT INTO isi_Subst_Art (Codigo_A, Descr_A, Codigo_N, Descr_N, Feito, Erro) VALUES ('A003', '', 'N003', 'Tinta', 0, ''), ('A004', '', 'N004', 'Berbequim', 0, '')"}
                ' These rows give A003 and A004 stock in both warehouses at different unit costs.
                p.Executar(s)
            Next

            Programa.Carregar(p.Principal, "Bt_Artigos")

            ' Each line is priced at its own warehouse's cost, PrUnit being VlMovStk over Quant:
            ' A003 in A1 100 / 20 = 5, in A2 55 / 10 = 5,5.
            Assert.Equal({"SST|A003|A1|20|100|5", "SST|A003|A2|10|55|5,5", "SST|A004|A1|2|170|85", "SST|A004|A2|1|90|90",
                          "EST|N003|A1|20|100|5", "EST|N003|A2|10|55|5,5", "EST|N004|A1|2|170|85", "EST|N004|A2|1|90|90"},
                         p.Ler("SELECT TpDocum, Artigo, Armazem, Quant, VlMovStk, PrUnit FROM DocGcLin WHERE TpDocum IN ('SST','EST') ORDER BY TpDocum DESC, NNumDoc, NumLinha").Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray)).ToArray())
            ' The new articles' totals add both warehouses: N003 100 + 55 = 155 over 30 units
            ' gives 5,166667, N004 170 + 90 = 260 over 3 gives 86,666667.
            Assert.Equal({"N003|155|5,166667", "N004|260|86,666667"},
                         p.Ler("SELECT Codigo, VlrExist, UltPMP FROM Artigos WHERE Codigo IN ('N003','N004') ORDER BY Codigo").Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray)).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub CancelarESair_LimpamOpcoesETerminamApi()
        Using p As New Programa
            p.EscreverIni(p.FicheiroIniLoja)
            p.Abrir(p.FicheiroIniLoja)
            Programa.Preencher(p.Principal, "Tb_Pref", "X_", "Tb_Processo", "P1", "Tb_Like", "A%")
            For Each s In {"Cb_EIN", "Cb_GEF", "Cb_PTID", "Cb_DIN"}
                CType(Programa.Campo(p.Principal, s), CheckBox).Checked = True
            Next

            ' Cancelar restores the prefix B_, empties the process and filter boxes and unticks
            ' the four options, but keeps the document boxes read from the INI.
            Programa.Carregar(p.Principal, "Bt_Cancelar")
            Assert.Equal({"B_", "", ""}, {p.Texto("Tb_Pref"), p.Texto("Tb_Processo"), p.Texto("Tb_Like")})
            Assert.Equal({False, False, False, False}, {"Cb_EIN", "Cb_GEF", "Cb_PTID", "Cb_DIN"}.Select(Function(s) p.Marcado(s)).ToArray())
            Assert.Equal("SST", p.Texto("Tb_Doc_Sai"))

            ' Sair disposes of the window and ends the API session, read here through reflection;
            ' no message box shows on the way.
            Programa.Carregar(p.Principal, "Bt_sair")
            Assert.True(p.Principal.IsDisposed)
            Assert.False(Programa.ApiIniciada())
            Assert.Empty(p.Mensagens)
        End Using
    End Sub

End Class
