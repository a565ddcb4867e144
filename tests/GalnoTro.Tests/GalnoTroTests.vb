Imports System.ComponentModel
Imports System.Windows.Forms
Imports Syncfusion.Windows.Forms.Grid.Grouping
Imports Xunit

Public Class GalnoTroTests

    <Fact>
    Public Sub Catalogo_CriadoNumaBaseNovaEAtualizadoDaVersao1()
        Using p As New Programa
            p.Arrancar()
            ' Row Numero 77 of isi_sistema holds the catalogue version.
            Assert.Equal(2, CInt(p.Valor("SELECT VersaoCatalogo FROM isi_sistema WHERE Numero = 77")))
            Assert.Equal({"isi_STP_Mov_Cab", "isi_STP_Mov_Lin", "isi_STP_Parametros", "isi_STP_PedidosOrc", "isi_Utilizadores", "isi_Utilizadores_EXT"},
                         p.Linhas("SELECT TABLE_NAME FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME LIKE 'isi%' AND TABLE_NAME <> 'isi_sistema' ORDER BY TABLE_NAME"))

            p.Executar("UPDATE isi_sistema SET VersaoCatalogo = 1 WHERE Numero = 77")
            ' Call is needed because a VB statement cannot begin with a parenthesised New
            ' expression.
            Call (New cl_DataBaseUpdate).dbUpdate(2)
            Assert.Equal(2, CInt(p.Valor("SELECT VersaoCatalogo FROM isi_sistema WHERE Numero = 77")))
        End Using
    End Sub

    <Fact>
    Public Sub Login_PasswordErradaRecusada_BomUtilizadorEntra()
        Using p As New Programa
            Dim oLogin As FrmLogin = p.Arrancar()
            p.CriarUtilizadores()
            ' A wrong password makes Entrar return False and shows the refusal message.
            Assert.False(p.Entrar(oLogin, "ANA", "errada"))
            Assert.Equal("Password errada", p.Mensagens.Last())

            Assert.True(p.Entrar(oLogin, "ANA", "ana1"))
            ' CStr turns level 0 into "0", so all four session values compare as strings.
            Assert.Equal({"ANA", "Ana Compras", "0", "ana@demo.pt"}, {mySession.User_Id, mySession.User_Name, CStr(mySession.User_Nivel), mySession.User_Mail})
            ' A successful login leaves the user code in the INI under Diversos/Login.
            Assert.Equal("ANA", (New Geral.ini With {.FicheiroIni = p.FicheiroIni}).Ler("Diversos", "Login"))
        End Using
    End Sub

    <Fact>
    Public Sub PedidoInterno_CriarProcurarAlterarCopiarAnular()
        Using p As New Programa
            p.Preparar()
            Dim f As FrmMovimentos = p.AbrirPedidos(0)
            Assert.Equal(1, p.NovoPedidoInterno(f))
            Assert.Equal("Foi criado o Pedido Interno 1", p.Mensagens.Last())
            ' Columns in order: number 1, type 0, state 0, reference "Obra 1", not cancelled,
            ' created by RUI.
            Assert.Equal({"1 0 0 Obra 1 0 RUI"}, p.Linhas("SELECT Numero, Tipo, Estado, Ref, Anulado, OpNovo FROM isi_STP_Mov_Cab"))
            Assert.Equal({"A001 10 UN A1 CC01", "A002 4 UN A1 CC01"}, p.Linhas("SELECT Artigo, Quant, Unidade, Arm, CCusto FROM isi_STP_Mov_Lin WHERE Numero = 1 ORDER BY Id"))

            ' find it (request list), change a quantity
            Dim lMostradas As New List(Of String)
            ' Registered before the click that opens the request list; lMostradas collects the
            ' rows that list shows.
            Programa.EscolherNaLista(0, lMostradas)
            Programa.Chamar(f, "Bt_Pedidos_Click")
            ' A row shows the number, today's date as dd-MM-yyyy and the state text.
            Assert.Equal({"1 " & Format(Now, "dd-MM-yyyy") & " Ped. Interno"}, lMostradas)
            Assert.Equal("1", f.Tb_Numero.Text)
            p.Carregar(f, "1")
            Assert.Equal("Ped. Interno", f.Lb_Estado.Text)
            Assert.Equal(2, f.Grid.Table.Records.Count)
            ' Records follow Id order, so record 1 is A002; its 4 becomes 6.
            f.Grid.Table.Records(1).SetValue("Quant", 6)
            Programa.Chamar(f, "Bt_Conf_Click")
            Assert.Equal({"6"}, p.Linhas("SELECT Quant FROM isi_STP_Mov_Lin WHERE Artigo = 'A002'"))

            ' copy it into request 2, cancel request 2
            p.Carregar(f, "1")
            ' The copy takes the quantities as saved, so request 2 gets A002 with 6, not 4.
            Programa.Chamar(f, "bt_Copiar_Click")
            Assert.Equal("Foi criado o Pedido Interno 2", p.Mensagens.Last())
            Assert.Equal({"A001 10", "A002 6"}, p.Linhas("SELECT Artigo, Quant FROM isi_STP_Mov_Lin WHERE Numero = 2 ORDER BY Id"))
            p.Carregar(f, "2")
            Programa.Chamar(f, "bt_Anular_Click")
            ' Only request 2 is cancelled; request 1 keeps Anulado 0.
            Assert.Equal({"1 0", "2 1"}, p.Linhas("SELECT Numero, Anulado FROM isi_STP_Mov_Cab ORDER BY Numero"))
        End Using
    End Sub

    <Fact>
    Public Sub Aprovacao_PedirAprovarRejeitar_MudaEstadoEEnviaMail()
        Using p As New Programa
            p.Preparar()
            Dim f As FrmMovimentos = p.AbrirPedidos(0)
            p.NovoPedidoInterno(f)
            p.NovoPedidoInterno(f, "Obra 2")

            ' ask for approval of 1 and 2: to the approvers
            For Each s As String In {"1", "2"}
                p.Carregar(f, s)
                Programa.Chamar(f, "bt_Aprov_Click")
            Next
            Assert.Equal({"1 1", "2 1"}, p.Linhas("SELECT Numero, Estado FROM isi_STP_Mov_Cab ORDER BY Numero"))
            ' The first mail goes to the approver only.
            Dim m As CaixaSmtp.Mensagem = p.Correio.Mensagens(0)
            Assert.Equal({"rui@demo.pt"}, m.Para)
            Assert.Equal("Pedido de Aprovação - Empresa Demonstração, Lda", m.Assunto)

            ' approve 1 (from the approval list): to the requesters
            Programa.Chamar(p.AbrirDoMenu(0, 1), "bt_Aprov_Click")
            Assert.Equal({"2 RUI"}, p.Linhas("SELECT Estado, QuemAprovPI FROM isi_STP_Mov_Cab WHERE Numero = 1"))
            ' Mails 0 and 1 were the two approval requests, so index 2 is the approval notice.
            m = p.Correio.Mensagens(2)
            Assert.Equal({"ana@demo.pt", "rui@demo.pt"}, m.Para)
            Assert.Equal("Envio de Aprovação - Empresa Demonstração, Lda", m.Assunto)

            ' reject 2 with notes: back to state 0
            Dim g As FrmMovimentos = p.AbrirDoMenu(0, 2)
            ' Rejection takes two steps: the not-approved button, then the notes, then Bt_Validar
            ' to confirm.
            Programa.Chamar(g, "bt_NaoAprov_Click")
            g.Tb_Notas.Text = "Falta o preco" & vbCrLf & "Rever"
            Programa.Chamar(g, "Bt_Validar_Click")
            ' A rejected request returns to state 0, so it can be edited and sent again.
            Assert.Equal(0, CInt(p.Valor("SELECT Estado FROM isi_STP_Mov_Cab WHERE Numero = 2")))
            m = p.Correio.Mensagens(3)
            Assert.Equal("Envio de Não Aprovação - Empresa Demonstração, Lda", m.Assunto)
            Assert.Equal({"ana@demo.pt", "rui@demo.pt"}, m.Para)
            ' The body: the program's template (beside the program; the test host runs elsewhere) with the notes.
            Dim sPasta As String = IO.Path.GetDirectoryName(GetType(FrmMovimentos).Assembly.Location)
            ' The template is read from the program's own folder, since the test host's working
            ' folder is elsewhere.
            Dim sHtml As String = g.LerModeloHTML(sPasta & "\Modelos\ModeloMailEnviarNaoAprov.html", "", sPasta)
            g.SubstituirVariaveis(2, "Pedido Interno ", "Rui Gestor", "", sHtml)
            ' Each line of the notes becomes its own blockquote; the double space comes from the
            ' trailing space in "Pedido Interno ".
            Assert.Contains("O Pedido Interno  N&ordm; 2 n&atilde;o foi aprovado.</p><p>Notas: <blockquote>Falta o preco</blockquote><blockquote>Rever</blockquote></p>", sHtml)
        End Using
    End Sub

    <Fact>
    Public Sub Orcamentos_UmPorFornecedorNoErp_LinhasCotadas_PedidoFechado()
        Using p As New Programa
            p.Preparar()
            Dim n As Long = p.PedidoAprovado()
            ' One quotation per supplier/currency pair, so two documents are expected.
            p.GerarOrcamentos(n, {"F001/EUR", "F003/USD"})

            Dim aDocs() As String = p.Linhas("SELECT TpDoc, Ano, Serie, NNumDoc, Terceiro, Moeda FROM DocGcCab WHERE Processo = 'Obra 1' ORDER BY NNumDoc")
            Assert.Equal(2, aDocs.Length)
            ' Skip(4) keeps Terceiro and Moeda: F001 with EUR and F003 with USD.
            Assert.Equal({"F001 EUR", "F003 USD"}, aDocs.Select(Function(s) String.Join(" ", s.Split(" "c).Skip(4))).ToArray())
            ' IdDoc is TpDoc/Ano/Serie/NNumDoc joined by "/"; for example, "ORF 2026 A 5 F001 EUR"
            ' must appear as "n ORF/2026/A/5 F001".
            Assert.Equal(aDocs.Select(Function(s) n & " " & String.Join("/", s.Split(" "c).Take(4)) & " " & s.Split(" "c)(4)).ToArray(),
                         p.Linhas("SELECT NoPedido, IdDoc, Fornec FROM isi_STP_PedidosOrc ORDER BY Id"))
            Dim aNum() As String = aDocs(0).Split(" "c)
            ' The first quotation line is a text line with an empty article and quantity 0, hence
            ' the leading space; only A001 follows it.
            Assert.Equal({" Pedido Interno Nº 1 0", "A001 Parafuso M6x20 10"},
                         p.Linhas("SELECT Artigo, Descr, Quant FROM DocGcLin WHERE TpDocum = 'ORF' AND NNumDoc = @p0 AND Ano = @p1 ORDER BY NumLinha", CInt(aNum(3)), CInt(aNum(1))))
            ' Only A001 is flagged Cotada, and only it reached the quotation.
            Assert.Equal({"A001 True", "A002 False"}, p.Linhas("SELECT Artigo, Cotada FROM isi_STP_Mov_Lin WHERE Numero = @p0 ORDER BY Id", n))
            ' The request stays in state 2, now with AbertoParaOrc set.
            Assert.Equal({"2 1"}, p.Linhas("SELECT Estado, AbertoParaOrc FROM isi_STP_Mov_Cab WHERE Numero = @p0", n))
            Dim m As CaixaSmtp.Mensagem = p.Correio.Mensagens.Last()
            Assert.Equal("Documento Gerado - Empresa Demonstração, Lda", m.Assunto)
            Assert.Equal({"rui@demo.pt"}, m.Para)

            ' closed by a level-2 user once quotations exist
            Dim f As FrmMovimentos = p.AbrirPedidos(0)
            p.Carregar(f, CStr(n))
            Assert.True(f.Bt_Fechar.Visible)
            ' Closing a request that has quotations moves it to state 3.
            Programa.Chamar(f, "Bt_Fechar_Click")
            Assert.Equal(3, CInt(p.Valor("SELECT Estado FROM isi_STP_Mov_Cab WHERE Numero = @p0", n)))
        End Using
    End Sub

    <Fact>
    Public Sub Orcamentos_LinhaJaEncomendadaNaoSeSeleciona()
        Using p As New Programa
            p.Preparar()
            Dim n As Long = p.PedidoAprovado()
            ' A001 is on a supplier order made from a quotation of this request
            p.Executar("INSERT INTO isi_STP_PedidosOrc (NoPedido, IdDoc, Fornec) VALUES (@p0, 'ORF/2026/A/9', 'F001')", n)
            ' An active (LinAnu 0) ENF line with that quotation as its origin means A001 already
            ' counts as ordered.
            p.Executar("INSERT INTO DocGcLin (TpDocum, Serie, NNumDoc, Ano, NumLinha, Artigo, OrDoc, OrAno, OrSerie, OrNum, LinAnu) VALUES ('ENF', 'A', 9, 2026, 1, 'A001', 'ORF', 2026, 'A', 9, 0)")
            Dim f As FrmMovimentos = p.AbrirDoMenu(0, n)
            ' Cleared so that only the messages caused by the two edits remain.
            p.Mensagens.Clear()
            Editar(f.Grid, 0, "Cotada", Nothing)
            Editar(f.Grid, 1, "Cotada", Nothing)
            Assert.Equal({"Impossível selecionar!"}, p.Mensagens)
            ' A001 stays unflagged after the refusal, while A002 could be flagged.
            Assert.Equal({False, True}, f.Grid.Table.Records.Select(Function(r) CBool(r.GetValue("Cotada"))))
        End Using
    End Sub

    <Fact>
    Public Sub PedidoEncomenda_PrecoEscritoComPonto()
        Using p As New Programa
            p.Preparar()
            Dim f As FrmMovimentos = p.AbrirPedidos(1)
            p.Carregar(f, "")
            Programa.Linha(f, "A001", 2)
            ' A price typed with a dot must be accepted as 1.15, although the database values read
            ' elsewhere show a comma as the decimal sign.
            Assert.True(Editar(f.Grid, 0, "PrUnit", "1.15"))
            Assert.Equal(1.15D, CDec(f.Grid.Table.Records(0).GetValue("PrUnit")))
        End Using
    End Sub

    <Fact>
    Public Sub Orcamentos_EscolhaDeFornecedoresCancelada_NadaGerado()
        Using p As New Programa
            p.Preparar()
            Dim n As Long = p.PedidoAprovado()
            Dim f As FrmMovimentos = p.AbrirDoMenu(0, n)
            ' With a line flagged, approving asks for suppliers in FrmPedeFornec.
            f.Grid.Table.Records(0).SetValue("Cotada", True)
            ' Leaving that screen with its exit button cancels the choice, so neither an ERP
            ' document nor a link row may appear.
            Programa.QuandoAbrir("FrmPedeFornec", Sub(x) Programa.Chamar(x, "Bt_sair_Click"))
            Programa.Chamar(f, "bt_Aprov_Click")
            Assert.Empty(p.Linhas("SELECT * FROM DocGcCab WHERE Processo = 'Obra 1'"))
            Assert.Empty(p.Linhas("SELECT * FROM isi_STP_PedidosOrc"))
        End Using
    End Sub

    <Fact>
    Public Sub Encomenda_ImportaOrcamentoAprovaEGeraEncomendaNoErp()
        Using p As New Programa
            p.Preparar()
            Dim n As Long = p.PedidoAprovado()
            p.GerarOrcamentos(n, {"F001/EUR"})
            Dim sOrc As String = CStr(p.Valor("SELECT IdDoc FROM isi_STP_PedidosOrc"))
            ' The parts are TpDoc, Ano, Serie and NNumDoc, in the order IdDoc joins them.
            Dim aOrc() As String = sOrc.Split("/"c)
            ' the supplier's price, entered on the quotation in the ERP
            p.Executar("UPDATE DocGcLin SET PrUnit = 0.3 WHERE TpDocum = 'ORF' AND NNumDoc = @p0 AND Ano = @p1 AND Artigo = 'A001'", CInt(aOrc(3)), CInt(aOrc(1)))

            ' a new order request: supplier, then its quotation picked from the list
            Dim f As FrmMovimentos = p.AbrirPedidos(1)
            p.Carregar(f, "")
            f.Tb_Forn.Text = "F001"
            Dim lMostradas As New List(Of String)
            Programa.EscolherNaLista(0, lMostradas)
            Programa.Chamar(f, "Bt_Importar_Click")
            Assert.Equal({n & " " & sOrc & " F001 Fornecedor Parafusos, SA"}, lMostradas)
            ' Importing fills the quotation label and takes the quotation's currency.
            Assert.Equal(sOrc, f.lb_Orcamento.Text)
            Assert.Equal("EUR", f.Tb_Moeda.Text)
            Programa.Chamar(f, "Bt_Conf_Click")
            Assert.Equal("Foi criado o Pedido de Encomenda 1", p.Mensagens.Last())
            ' An order request is Tipo 1; after confirmation it is in state 4 and points to the
            ' quotation.
            Assert.Equal({"4 F001 EUR " & sOrc}, p.Linhas("SELECT Estado, Fornecedor, Moeda, Id_Doc FROM isi_STP_Mov_Cab WHERE Tipo = 1"))
            Assert.Equal({"A001 10 0,3 " & sOrc & "/2"}, p.Linhas("SELECT Artigo, Quant, PrUnit, DocOrcDetalhe FROM isi_STP_Mov_Lin WHERE Tipo = 1"))

            ' ask for approval, approve, generate the supplier order
            p.Carregar(f, "1")
            Programa.Chamar(f, "bt_Aprov_Click")
            Programa.Chamar(p.AbrirDoMenu(1, 1), "bt_Aprov_Click")
            ' Approving an order request gives state 6 and records RUI in QuemAprovPE.
            Assert.Equal({"6 RUI"}, p.Linhas("SELECT Estado, QuemAprovPE FROM isi_STP_Mov_Cab WHERE Tipo = 1"))
            ' A second action from the approval menu generates the supplier order in the ERP.
            Programa.Chamar(p.AbrirDoMenu(1, 1), "bt_Aprov_Click")

            Dim aEnc() As String = p.Linhas("SELECT TpDoc, Ano, Serie, NNumDoc, Terceiro, Moeda FROM DocGcCab WHERE TpDoc = 'ENF' AND Processo = 'Obra 1'")
            Assert.Single(aEnc)
            Dim e() As String = aEnc(0).Split(" "c)
            Assert.Equal("F001 EUR", e(4) & " " & e(5))
            Assert.Equal({"A001 10 0,3 " & String.Join(" ", aOrc) & " 2"},
                         p.Linhas("SELECT Artigo, Quant, PrUnit, OrDoc, OrAno, OrSerie, OrNum, OrLin FROM DocGcLin WHERE TpDocum = 'ENF' AND NNumDoc = @p0 AND Ano = @p1 AND Artigo <> ''", CInt(e(3)), CInt(e(1))))
            ' State 7, and Doc_Seg holds the ENF document as TpDoc/Ano/Serie/NNumDoc.
            Assert.Equal({"7 " & String.Join("/", e.Take(4))}, p.Linhas("SELECT Estado, Doc_Seg FROM isi_STP_Mov_Cab WHERE Tipo = 1"))
            Assert.Equal("Documento Gerado - Empresa Demonstração, Lda", p.Correio.Mensagens.Last().Assunto)

            ' the internal request lists its quotations, and marks the line already ordered
            Dim g As FrmMovimentos = p.AbrirPedidos(0)
            p.Carregar(g, CStr(n))
            lMostradas.Clear()
            Programa.EscolherNaLista(-1, lMostradas)
            Programa.Chamar(g, "Bt_Orc_Click")
            Assert.Equal({n & " " & sOrc & " F001 Fornecedor Parafusos, SA"}, lMostradas)
            Dim h As FrmMovimentos = p.AbrirDoMenu(0, n)
            ' Cor 1 marks A001, which is already ordered; A002 has 0.
            Assert.Equal({"A001 1", "A002 0"}, h.Grid.Table.Records.Select(Function(r) r.GetValue("Artigo") & " " & r.GetValue("Cor")).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub Principal_MenuAbreCadaJanela_FecharTerminaASessaoDaApi()
        Using p As New Programa
            p.Preparar()
            Dim m As FrmMain = p.Mostrar(Of FrmMain)()
            Dim lTitulos As New List(Of String)
            ' Each menu item gets a handler for the form it should open; the handler records the
            ' title and closes the form, so the loop never blocks.
            For Each oItem As ToolStripMenuItem In {m.Mn_PedInternos, m.Mn_PedEncomendas, m.Mn_Parametros, m.Mn_Utilizadores}
                Programa.QuandoAbrir(If(oItem Is m.Mn_Parametros, "FrmParametros", If(oItem Is m.Mn_Utilizadores, "FrmUtilizadores", "FrmMovimentos")),
                                     Sub(x)
                                         lTitulos.Add(x.Text)
                                         x.Close()
                                     End Sub)
                oItem.PerformClick()
            Next
            Assert.Equal({"Pedidos Internos", "Pedidos de Encomendas", "Parâmetros", "Utilizadores"}, lTitulos)
            ' the four lists (empty here: each says so and closes)
            For Each oItem As ToolStripMenuItem In {m.Mn_AprovPedInternos, m.Mn_GerarOrcamentos, m.Mn_AprovPedEncomendas, m.Mn_GerarEncomendas}
                oItem.PerformClick()
            Next
            ' With no data, each list only shows its message, so the four texts are all of
            ' Mensagens.
            Assert.Equal({"Não existem Pedidos Internos para Aprovar!", "Não existem Pedidos Internos para gerar Orçamentos!",
                          "Não existem Pedidos de Encomendas para Aprovar!", "Não existem Pedidos de Encomendas para gerar Encomendas!"}, p.Mensagens)

            m.Close()
            ' Terminar is called after the main screen has closed; Estado must then report the API
            ' as not initialized.
            mApiXGCO.Terminar()
            Assert.Contains("Initialized=false", mApiXGCO.Estado().Mensagem)
        End Using
    End Sub

    <Fact>
    Public Sub Utilizadores_CriarAlterarApagarComDireitos()
        Using p As New Programa
            p.Preparar()
            Dim f As FrmUtilizadores = p.Mostrar(Of FrmUtilizadores)()
            Dim sSelect As String = "SELECT u.CodUtil, u.Nome, u.Password, u.eMail, e.Nivel, e.PedidoInterno, e.AprovarPedInterno, e.GerarOrcamento, e.PedidoEncomenda, e.AprovarPedEncomenda, e.GerarEncomenda FROM isi_Utilizadores u INNER JOIN isi_Utilizadores_EXT e ON e.CodUtil = u.CodUtil WHERE u.CodUtil = 'JOAO'"
            f.Tb_codigo.Text = "JOAO"
            ' Validating an unknown code prepares the screen for a new user.
            Programa.Chamar(f, "Tb_codigo_Validating", New CancelEventArgs)
            f.tb_nome.Text = "Joao Armazem"
            f.tb_password.Text = "j123"
            ' Index 1 is stored as level 1 and reads back as "Gestor".
            f.cb_Nivel.SelectedIndex = 1
            f.Tb_Mail.Text = "joao@demo.pt"
            f.cb_PedInternos.Checked = True
            f.Cb_GeraOrc.Checked = True
            Programa.Chamar(f, "Bt_Conf_Click")
            ' The stored password is the Encripta result, not the typed text.
            Dim sPass As String = (New Geral.Base).Encripta("j123")
            ' Flag order: level 1, PedidoInterno 1, AprovarPedInterno 0, GerarOrcamento 1, and the
            ' three order flags 0.
            Assert.Equal({"JOAO Joao Armazem " & sPass & " joao@demo.pt 1 1 0 1 0 0 0"}, p.Linhas(sSelect))

            ' read back and changed
            f.Tb_codigo.Text = "JOAO"
            Programa.Chamar(f, "Tb_codigo_Validating", New CancelEventArgs)
            ' Reading the user back shows the password decrypted.
            Assert.Equal({"Joao Armazem", "j123", "Gestor"}, {f.tb_nome.Text, f.tb_password.Text, f.cb_Nivel.Text})
            f.cb_Nivel.SelectedIndex = 2
            f.Cb_AprPedidos.Checked = True
            Programa.Chamar(f, "Bt_Conf_Click")
            ' Only the level (2) and AprovarPedInterno (1) change; the other flags keep their
            ' values.
            Assert.Equal({"JOAO Joao Armazem " & sPass & " joao@demo.pt 2 1 1 1 0 0 0"}, p.Linhas(sSelect))

            ' deleted
            f.Tb_codigo.Text = "JOAO"
            Programa.Chamar(f, "Tb_codigo_Validating", New CancelEventArgs)
            Programa.Chamar(f, "Bt_Anular_Click")
            ' Deleting removes the row from both tables.
            Assert.Empty(p.Linhas(sSelect))
            Assert.Empty(p.Linhas("SELECT * FROM isi_Utilizadores_EXT WHERE CodUtil = 'JOAO'"))
        End Using
    End Sub

    <Fact>
    Public Sub Utilizadores_CodigoNovoDepoisDeOutro_NaoLevaOsDadosDoAnterior()
        Using p As New Programa
            p.Preparar()
            Dim f As FrmUtilizadores = p.Mostrar(Of FrmUtilizadores)()
            ' RUI is loaded first, then the new code JOAO is validated over it.
            For Each s As String In {"RUI", "JOAO"}
                f.Tb_codigo.Text = s
                Programa.Chamar(f, "Tb_codigo_Validating", New CancelEventArgs)
            Next
            f.tb_nome.Text = "Joao Armazem"
            Programa.Chamar(f, "Bt_Conf_Click")
            ' The double space is JOAO's empty password; the level and the approval flag are 0,
            ' not RUI's.
            Assert.Equal({"JOAO Joao Armazem  0 0"}, p.Linhas("SELECT u.CodUtil, u.Nome, u.Password, e.Nivel, e.AprovarPedInterno FROM isi_Utilizadores u INNER JOIN isi_Utilizadores_EXT e ON e.CodUtil = u.CodUtil WHERE u.CodUtil = 'JOAO'"))
        End Using
    End Sub

    <Fact>
    Public Sub Parametros_SemRegisto_ConfirmarMantemOMailDoIni()
        Using p As New Programa
            ' Preparar(False) leaves no isi_STP_Parametros record.
            p.Preparar(False)
            Dim oIni As New Geral.ini With {.FicheiroIni = p.FicheiroIni}
            oIni.Escrever("EMAIL_Clientes", "CC", "chefe@demo.pt")
            Programa.Chamar(p.Mostrar(Of FrmParametros)(), "Bt_Conf_Click")
            ' Confirming without a record must not blank the CC address already in the INI.
            Assert.Equal("chefe@demo.pt", oIni.Ler("EMAIL_Clientes", "CC"))
        End Using
    End Sub

    <Fact>
    Public Sub Parametros_EConfiguracaoSmtp_GravadosEUsadosNoMail()
        Using p As New Programa
            p.Preparar(False)
            Dim f As FrmParametros = p.Mostrar(Of FrmParametros)()
            f.Tb_Setor.Text = "S01"
            f.Tb_ArmMP.Text = "A1"
            f.Tb_TpEnc.Text = "ENF"
            f.Tb_SeEnc.Text = "A"
            f.Tb_TpOrc.Text = "ORF"
            f.Tb_SeOrc.Text = "A"
            f.Tb_CC.Text = "chefe@demo.pt"
            ' The mail-configuration screen is answered from inside, filling the emitter, the
            ' password and the local server.
            Programa.QuandoAbrir("FrmConfigMail", Sub(x)
                                                     Dim c As FrmConfigMail = CType(x, FrmConfigMail)
                                                     c.Tb_Emissor.Text = "pedidos@demo.pt"
                                                     c.Tb_Password.Text = "s3gredo"
                                                     c.Tb_Servidor.Text = "127.0.0.1"
                                                     c.Tb_Porta.Text = CStr(p.Correio.Porta)
                                                     ' SSL is off because CaixaSmtp offers no TLS.
                                                     c.Cb_Ssl.Checked = False
                                                     Programa.Chamar(c, "Bt_Conf_Click")
                                                 End Sub)
            Programa.Chamar(f, "Bt_EMail_Click")
            Programa.Chamar(f, "Bt_Conf_Click")
            Assert.Equal({"1 S01 A1 ENF A ORF A"}, p.Linhas("SELECT Numero, Setor, Arm, TpDocEnc, SerieEnc, TpDocOrc, SerieOrc FROM isi_STP_Parametros"))
            Dim oIni As New Geral.ini With {.FicheiroIni = p.FicheiroIni}
            ' The INI holds the encrypted password, ssl as "0" and the CC from the parameters
            ' screen.
            Assert.Equal({"pedidos@demo.pt", (New Geral.Base).Encripta("s3gredo"), "127.0.0.1", CStr(p.Correio.Porta), "0", "chefe@demo.pt"},
                         {oIni.Ler("SMTP", "emailEmissor"), oIni.Ler("SMTP", "Password"), oIni.Ler("SMTP", "Servidor"), oIni.Ler("SMTP", "Porta"), oIni.Ler("SMTP", "ssl"), oIni.Ler("EMAIL_Clientes", "CC")})
            Dim c2 As FrmConfigMail = p.Mostrar(Of FrmConfigMail)()
            ' Reopening the configuration shows the password decrypted.
            Assert.Equal({"pedidos@demo.pt", "s3gredo"}, {c2.Tb_Emissor.Text, c2.Tb_Password.Text})

            ' a request's mail goes out with them
            Dim g As FrmMovimentos = p.AbrirPedidos(0)
            p.Carregar(g, CStr(p.NovoPedidoInterno(g)))
            Programa.Chamar(g, "bt_Aprov_Click")
            ' The single mail goes to the approver plus the CC from the parameters.
            Assert.Equal({"rui@demo.pt", "chefe@demo.pt"}, p.Correio.Mensagens.Single().Para)
        End Using
    End Sub

    <Fact>
    Public Sub StockPorArmazem_ListasDeAprovacao_ExportacaoExcel()
        Using p As New Programa
            p.Preparar()
            Dim f As FrmMovimentos = p.AbrirPedidos(0)
            Dim n As Long = p.NovoPedidoInterno(f)
            p.Carregar(f, CStr(n))

            ' double click on a line: stock per warehouse (existence + supplier orders - customer orders)
            Dim lArm As New List(Of String)
            ' Row 0 is A001, the article whose warehouses are listed.
            Programa.Posicionar(f.Grid, 0)
            Programa.QuandoAbrir("FrmArmazens", Sub(x)
                                                   Dim a As FrmArmazens = CType(x, FrmArmazens)
                                                   lArm.Add(a.Lb_Artigo.Text & " " & a.Lb_NomeArtigo.Text)
                                                   lArm.AddRange(a.Grid.Table.Records.Select(Function(r) CStr(r.GetValue("Armazem") & " " & r.GetValue("StkDisp") & " " & r.GetValue("StkPrz"))))
                                                   x.Close()
                                               End Sub)
            Programa.DuploClique(f, f.Grid, "Grid_TableControlCurrentCellControlDoubleClick")
            ' StkPrz minus StkDisp is the pending balance: A1 has 95 − 60 = 35 net on order, and
            ' A2 has none.
            Assert.Equal({"A001 Parafuso M6x20", "A1 60 95", "A2 20 20"}, lArm)

            ' Excel export of the request
            Dim sFicheiro As String = IO.Path.Combine(p.Sql.PastaDados, "Pedido.xlsx")
            ' The path is given before the export asks where to save.
            Programa.EscolherFicheiro(sFicheiro)
            Programa.Chamar(f, "BtExcel_Click")
            Using oMotor As New Syncfusion.XlsIO.ExcelEngine
                Dim oFolha As Syncfusion.XlsIO.IWorksheet = oMotor.Excel.Workbooks.Open(sFicheiro, Syncfusion.XlsIO.ExcelOpenType.Automatic).Worksheets.Item(0)
                ' A1 holds the company, A2 the title and A7 the reference; the lines start at row
                ' 11.
                Assert.Equal({"Empresa Demonstração, Lda", "Pedido Interno Nº 1", "Referência: Obra 1"},
                             {oFolha.Range("A1").Value, oFolha.Range("A2").Value, oFolha.Range("A7").Value})
                Assert.Equal({"A001", "A002"}, {oFolha.Range("A11").Value, oFolha.Range("A12").Value})
            End Using

            ' the approval list opens the request; approved there, it leaves the list
            Programa.Chamar(f, "bt_Aprov_Click")
            Dim l As FrmListaPedidos = p.Mostrar(Of FrmListaPedidos)(Sub(x)
                                                                                   ' iTipo 0 and iOp 0 give the internal-request
                                                                                   ' approval list, as the title asserted next shows.
                                                                                   x.iTipo = 0
                                                                                   x.iOp = 0
                                                                               End Sub)
            Assert.Equal("Aprovação de Pedidos Internos", l.Text)
            Assert.Equal({n & " Obra 1"}, l.Grid.Table.Records.Select(Function(r) r.GetValue("Numero") & " " & r.GetValue("Ref")).ToArray())
            Dim sEstado As String = ""
            Programa.Posicionar(l.Grid, 0)
            Programa.QuandoAbrir("FrmMovimentos", Sub(x)
                                                     sEstado = CType(x, FrmMovimentos).Lb_Estado.Text
                                                     Programa.Chamar(x, "bt_Aprov_Click")
                                                 End Sub)
            Programa.DuploClique(l, l.Grid, "Grid_TableControlCurrentCellControlDoubleClick")
            ' Inside the list the request opens in its approval state, and is approved from there.
            Assert.Equal("Ped. Interno-Em Aprovação", sEstado)
            Assert.Equal(2, CInt(p.Valor("SELECT Estado FROM isi_STP_Mov_Cab WHERE Numero = @p0", n)))
            ' After the approval the list refreshes, finds nothing and says so.
            Assert.Equal("Não existem Pedidos Internos para Aprovar!", p.Mensagens.Last())
        End Using
    End Sub

    <Fact>
    Public Sub Encomenda_ChaveSslVazia_EncomendaGeradaUmaVezComMail()
        Using p As New Programa
            p.Preparar()
            Dim f As FrmMovimentos = p.AbrirPedidos(1)
            p.Carregar(f, "")
            f.Tb_Forn.Text = "F001"
            f.Tb_Moeda.Text = "EUR"
            f.Tb_Ref.Text = "Obra 9"
            Programa.Linha(f, "A003", 2)
            Programa.Chamar(f, "Bt_Conf_Click")
            p.Carregar(f, "1")
            Programa.Chamar(f, "bt_Aprov_Click")
            Programa.Chamar(p.AbrirDoMenu(1, 1), "bt_Aprov_Click")
            ' Empties the ssl key after both approvals, so the order generation and its mail run
            ' with it blank.
            Call (New Geral.ini With {.FicheiroIni = p.FicheiroIni}).Escrever("SMTP", "ssl", "")

            Programa.Chamar(p.AbrirDoMenu(1, 1), "bt_Aprov_Click")
            ' Exactly one ENF document, so the empty key neither stops nor repeats the generation.
            Assert.Single(p.Linhas("SELECT * FROM DocGcCab WHERE TpDoc = 'ENF' AND Processo = 'Obra 9'"))
            Assert.Equal(7, CInt(p.Valor("SELECT Estado FROM isi_STP_Mov_Cab WHERE Tipo = 1")))
            Assert.Equal("Documento Gerado - Empresa Demonstração, Lda", p.Correio.Mensagens.Last().Assunto)
        End Using
    End Sub

    <Fact>
    Public Sub LinhaEscrita_ArtigoPreencheNomeUnidadeEStock_IgualAoDaLinhaGravada()
        Using p As New Programa
            p.Preparar()
            Dim f As FrmMovimentos = p.AbrirPedidos(0)
            p.Carregar(f, "")
            Dim dt As DataTable = CType(f.Grid.DataSource, DataTable)
            ' A blank row is added to the DataTable behind the grid, giving the current cell
            ' somewhere to type.
            dt.Rows.Add(dt.NewRow())
            Programa.Posicionar(f.Grid, 0)
            ' a plain L is typed as part of a code; Ctrl+L opens the article list
            Dim bLista As Boolean = False
            Programa.QuandoAbrir("Lista", Sub(x)
                                              bLista = True
                                              Programa.Chamar(x, "bt_Cancelar_Click")
                                          End Sub)
            Programa.Chamar(f, "Grid_TableControlCurrentCellKeyUp", New GridTableControlKeyEventArgs(f.Grid.TableControl, New KeyEventArgs(Keys.L)))
            Application.DoEvents()
            ' A plain L opens no list.
            Assert.False(bLista)
            Programa.EscolherNaLista(0)
            Programa.Chamar(f, "Grid_TableControlCurrentCellKeyUp", New GridTableControlKeyEventArgs(f.Grid.TableControl, New KeyEventArgs(Keys.L Or Keys.Control)))
            ' Ctrl+L picks A001 into the cell's text.
            Assert.Equal("A001", f.Grid.TableControl.CurrentCell.Renderer.ControlText)

            Programa.Chamar(f, "Grid_TableControlCurrentCellValidating", New GridTableControlCancelEventArgs(f.Grid.TableControl, New CancelEventArgs))
            Dim r As Syncfusion.Grouping.Record = f.Grid.Table.Records(0)
            r.SetValue("Artigo", "A001")
            r.SetValue("Quant", 3)
            ' The name, unit and stocks filled while typing are kept so they can be compared with
            ' the saved line.
            Dim sEscrita As String = r.GetValue("Nome") & " " & r.GetValue("Unidade") & " " & r.GetValue("StkDisp") & " " & r.GetValue("StkPrz")
            Programa.Chamar(f, "Bt_Conf_Click")
            p.Carregar(f, "1")
            r = f.Grid.Table.Records(0)
            Assert.Equal(sEscrita, r.GetValue("Nome") & " " & r.GetValue("Unidade") & " " & r.GetValue("StkDisp") & " " & r.GetValue("StkPrz"))
        End Using
    End Sub

    <Fact>
    Public Sub Encomenda_LinhaEscritaNoFim_LinhasImportadasGuardamAOrigem()
        Using p As New Programa
            p.Preparar()
            Dim n As Long = p.PedidoAprovado()
            p.GerarOrcamentos(n, {"F001/EUR"})
            Dim aOrc() As String = CStr(p.Valor("SELECT IdDoc FROM isi_STP_PedidosOrc")).Split("/"c)
            Dim f As FrmMovimentos = p.AbrirPedidos(1)
            p.Carregar(f, "")
            f.Tb_Forn.Text = "F001"
            Programa.EscolherNaLista(0)
            Programa.Chamar(f, "Bt_Importar_Click")
            Programa.Linha(f, "A003", 2)
            Programa.Chamar(f, "Bt_Conf_Click")
            p.Carregar(f, "1")
            Programa.Chamar(f, "bt_Aprov_Click")
            Programa.Chamar(p.AbrirDoMenu(1, 1), "bt_Aprov_Click")
            Programa.Chamar(p.AbrirDoMenu(1, 1), "bt_Aprov_Click")
            Assert.Equal({"A001 " & String.Join(" ", aOrc) & " 2", "A003  0  0 0"},
                         p.Linhas("SELECT l.Artigo, l.OrDoc, l.OrAno, l.OrSerie, l.OrNum, l.OrLin FROM DocGcLin l INNER JOIN DocGcCab c ON c.TpDoc = l.TpDocum AND c.Serie = l.Serie AND c.NNumDoc = l.NNumDoc AND c.Ano = l.Ano WHERE c.TpDoc = 'ENF' AND c.Processo = 'Obra 1' AND l.Artigo <> '' ORDER BY l.NumLinha"))
        End Using
    End Sub

End Class
