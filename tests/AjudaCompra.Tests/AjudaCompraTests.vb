Imports System.Windows.Forms
Imports Syncfusion.Windows.Forms.Grid.Grouping
Imports Xunit

''' <summary>
''' 001's jobs through FrmAjuda on the sample company, with [Diversos] as Programa writes it:
''' warehouse A1, option "Stock Mínimo", decision "Gera ENF", free field CL01, orders ENF A S01, the
''' last two quarters, history in DEMOHIST.
''' </summary>
Public Class AjudaCompraTests

    ''' <summary>Warehouse A1 minimum stocks that A001, A002 (supplier F001) and A005 (F002) fall under.</summary>
    Private Shared Sub StockMinimo(ByVal p As Programa)
        ' Each pair is an article and its minimum; the minimum kv(1) goes in as @p0 and the
        ' article kv(0) as @p1, so the argument order must follow the parameter numbers. The tests
        ' call this before Abrir, so the counts the form runs on already see these minimums.
        For Each kv In {({"A001", 200}), ({"A002", 200}), ({"A005", 10})}
            p.Ler("UPDATE ArtArm SET StcMinAr=@p0 WHERE Artigo=@p1 AND Armazem='A1'", kv(1), kv(0))
        Next
    End Sub

    ''' <summary>
    ''' Reads the main grid's filtered records in grid order and gives each row as the named columns
    ''' joined by single spaces. A null column becomes "" through the &amp; "" concatenation.
    ''' Numbers print in the current culture, which is why the expected strings use decimal commas
    ''' such as 0,2565.
    ''' </summary>
    Private Shared Function Grelha(ByVal p As Programa, ParamArray ByVal aColunas() As String) As String()
        Return p.Grelha.Table.FilteredRecords.Cast(Of Syncfusion.Grouping.Record).
            Select(Function(r) String.Join(" ", aColunas.Select(Function(c) CStr(r.GetValue(c) & "")))).ToArray()
    End Function

    ''' <summary>
    ''' Sets the options in the parameters dialog and checks that they reach both the ini file and
    ''' the main form's controls.
    ''' </summary>
    <Fact>
    Public Sub Parametros_GravaEFicamNoFormulario()
        Using p As New Programa
            p.Abrir()
            ' The handler is registered before Bt_Param_Click, so it is already in place when
            ' FrmParametros opens. It fills the dialog and confirms it from inside that form.
            Janelas.Quando("FrmParametros", Sub(f)
                                                f.Controls.Find("Tb_Arm", True).First().Text = "A2"
                                                CType(f.Controls.Find("cb_Datas", True).First(), ComboBox).SelectedIndex = 3
                                                CType(f.Controls.Find("Cb_Decidir", True).First(), ComboBox).SelectedIndex = 2
                                                CType(f.Controls.Find("Cb_Opcao", True).First(), ComboBox).SelectedIndex = 3
                                                CType(f.Controls.Find("cb_Contr", True).First(), ComboBox).SelectedIndex = 0
                                                Programa.Chamar(f, "BtConf_Click")
                                            End Sub)
            p.Chamar("Bt_Param_Click")

            Dim oIni As New Geral.ini With {.FicheiroIni = p.FicheiroIni}
            ' Combo choices are stored as their index strings (3, 2, 3, 0). Controlados and DocENF
            ' keep the sample's CL01 and ENF. Assert.Equal compares the two sequences in order, so
            ' the key list and the expected values must line up position by position.
            Assert.Equal({"A2", "3", "2", "3", "0", "CL01", "ENF"}, {"Armazem", "Datas", "Decisao", "Opcao", "CamposControlados", "Controlados", "DocENF"}.Select(Function(k) oIni.Ler("Diversos", k)))
            Assert.Equal("A2", p.Controlo(Of TextBox)("Tb_Arm").Text)
            ' Dates index 3 puts the start date twelve months before today.
            Assert.Equal(Today.AddMonths(-12), p.Controlo(Of DateTimePicker)("dtp_PrData").Value.Date)
            ' Decision index 2 leaves only the controlled-articles box checked out of the three.
            Assert.Equal({False, False, True}, {"Cb_Stk", "Cb_ENF", "Cb_Ctrl"}.Select(Function(c) p.Controlo(Of CheckBox)(c).Checked))
            Assert.Equal(3, p.Controlo(Of ComboBox)("Cb_Opcao").SelectedIndex)
            Assert.Equal(0, p.Controlo(Of ComboBox)("cb_Contr").SelectedIndex)
        End Using
    End Sub

    <Fact>
    Public Sub Listas_EscolhemEValidacaoRecusaCodigoDesconhecido()
        Using p As New Programa
            p.Abrir()
            Dim lTitulos As New List(Of String)
            ' Each triple is the button handler, the text box it fills and the code the list
            ' should hand back. Group comes before family and family before subfamily, so each
            ' lower list opens with the level above it already filled.
            For Each a In {({"Bt_Forn_Click", "Tb_Fornecedor", "F001"}), ({"bt_PrArtigo_Click", "Tb_PrArtigo", "A001"}), ({"Bt_Arm_Click", "Tb_Arm", "A1"}),
                           ({"Bt_Grupo_Click", "Tb_Grupo", "G01"}), ({"Bt_Fam_Click", "Tb_Fam", "F01"}), ({"Bt_SubFam_Click", "Tb_SubFam", "SF01"})}
                p.Controlo(Of TextBox)(a(1)).Text = ""
                ' The focus comes to the field first, as when the user moves on from the one before
                ' (leaving a group clears the family below it).
                p.Controlo(Of TextBox)(a(1)).Select()
                ' The handler is registered again on each pass, before the button that opens that
                ' pass's list. It keeps the window title and then chooses in the list.
                Janelas.Quando("Lista", Sub(f)
                                            lTitulos.Add(f.Text)
                                            Programa.Chamar(f, "bt_Escolher_Click")
                                        End Sub)
                p.Chamar(a(0))
                Assert.Equal(a(2), p.Controlo(Of TextBox)(a(1)).Text)
            Next
            ' The titles are compared without their common "Lista de " prefix, in the same order
            ' as the buttons above.
            Assert.Equal({"Fornecedores", "Artigos", "Armazéns", "Grupos", "Famílias", "SubFamílias"}, lTitulos.Select(Function(t) t.Replace("Lista de ", "")))

            ' F02 is a family of group G02, not of G01.
            Dim tbFam As TextBox = p.Controlo(Of TextBox)("Tb_Fam")
            tbFam.Text = "F02"
            ' A fresh CancelEventArgs is needed for each validation. Reusing one would carry
            ' Cancel=True from the previous check into the next.
            Dim e As New System.ComponentModel.CancelEventArgs
            p.Chamar("Tb_Fam_Validating", tbFam, e)
            Assert.True(e.Cancel)
            Assert.Equal("", tbFam.Text)
            ' A rejected family both cancels the validation and clears the field.
            Assert.Equal("A Família indicada não existe!", p.Mensagens.Last())

            Dim tbForn As TextBox = p.Controlo(Of TextBox)("Tb_Fornecedor")
            tbForn.Text = "F999"
            e = New System.ComponentModel.CancelEventArgs
            p.Chamar("Tb_Fornecedor_Validating", tbForn, e)
            Assert.True(e.Cancel)
            ' An unknown supplier cancels too. Only the family case is asserted to clear its text.
            Assert.Equal("O Fornecedor indicado não existe!", p.Mensagens.Last())
            tbForn.Text = "F002"
            e = New System.ComponentModel.CancelEventArgs
            p.Chamar("Tb_Fornecedor_Validating", tbForn, e)
            Assert.False(e.Cancel)
            ' Two messages in all: the family one and the F999 one. The accepted F002 adds none.
            Assert.Equal(2, p.Mensagens.Count)
        End Using
    End Sub

    ''' <summary>
    ''' Builds the proposal for warehouse A1 with the minimums above and checks every column of the
    ''' three lines.
    ''' </summary>
    <Fact>
    Public Sub Proposta_Normal()
        Using p As New Programa
            StockMinimo(p)
            p.Abrir()
            p.Chamar("bt_Atual_Click")
            ' A001: stock 60 + ENF 50 under minimum 200 gives 90, 100 in packages of 50, at 0,30 less 10+5%.
            Assert.Equal({"A001 100 0,2565 25,65 1 1 True True", "A002 100 0,1 10 0,5 3 True False", "A005 5 2 10 0,3 0 True False"},
                         Grelha(p, "Codigo", "QtdEnc", "PrUnit", "Valor", "Peso", "Media", "GeraENF", "Control"))
            ' The label counts the rows in the proposal, here three.
            Assert.Equal("Nº Artigos: 3", p.Controlo(Of Label)("Label15").Text)
            Assert.True(p.Controlo(Of Button)("BtConf").Enabled)
        End Using
    End Sub

    ''' <summary>
    ''' With no warehouse, the minimum is taken from Artigos.StMin and the stock from the article as
    ''' a whole. That is why only the article's StMin is set here, and StkTotal shows 80 where A1
    ''' alone had 60.
    ''' </summary>
    <Fact>
    Public Sub Proposta_SemArmazem_ContaOStockDoArtigo()
        Using p As New Programa
            p.Ler("UPDATE Artigos SET StMin=200 WHERE Codigo='A001'")
            p.Abrir()
            p.Controlo(Of TextBox)("Tb_Arm").Text = ""
            p.Chamar("bt_Atual_Click")
            ' Stock 80 + ENF 50 under 200 gives 70: 100 in packages of 50.
            Assert.Equal({"A001 80 100"}, Grelha(p, "Codigo", "StkTotal", "QtdEnc"))
        End Using
    End Sub

    ''' <summary>
    ''' Against Proposta_Normal's 0,2565, this shows that an unreadable discount string leaves the
    ''' list price untouched instead of applying part of it.
    ''' </summary>
    <Fact>
    Public Sub Proposta_DescontoIlegivelNaoConta()
        Using p As New Programa
            StockMinimo(p)
            ' A discount part with two decimal marks: the discount is not read, the price stays 0,30.
            p.Ler("UPDATE AjudaCmp SET Desconto='10+5,5,5' WHERE Artigo='A001'")
            p.Abrir()
            p.Chamar("bt_Atual_Click")
            Assert.Equal(0.3D, CDec(p.Valor("A001", "PrUnit")))
        End Using
    End Sub

    ''' <summary>
    ''' SelectionStart 3 is the end of "1,2", so ",5" lands as a paste at the end. The second comma
    ''' is dropped and its digit kept.
    ''' </summary>
    <Fact>
    Public Sub Ajuste_ColadoComDoisSeparadoresFicaComUm()
        Using p As New Programa
            p.Abrir()
            Dim tb As TextBox = p.Controlo(Of TextBox)("Tb_Ajust")
            tb.Text = "1,2"
            tb.SelectionStart = 3
            tb.SelectedText = ",5"
            Assert.Equal("1,25", tb.Text)
        End Using
    End Sub

    ''' <summary>
    ''' Edition C proposes two order rounds, QtdCalc_1 and QtdCalc_2, per article.
    ''' </summary>
    <Fact>
    Public Sub Proposta_VersaoC_DuasEncomendas()
        Using p As New Programa
            StockMinimo(p)
            p.Abrir("C")
            p.Chamar("bt_Atual_Click")
            ' Edition C counts the article's total stock (A001: 80 + ENF 50) and keeps the discount apart.
            Assert.Equal({"A001 100 100 0,3 14,5 25,65", "A002 100 100 0,1 0 10", "A005 2 2 2 0 4"},
                         Grelha(p, "Codigo", "QtdCalc_1", "QtdCalc_2", "PrUnit", "Desconto", "Valor_1"))
        End Using
    End Sub

    <Fact>
    Public Sub Proposta_VersaoC_CampoLivreVazioContaComoZero()
        Using p As New Programa
            StockMinimo(p)
            ' CL03 is '' in the sample's ClArt rows: Coalesce(cl.CL03,0) gives 0, not ''.
            Call New Geral.ini With {.FicheiroIni = p.FicheiroIni}.Escrever("Diversos", "Controlados", "CL03")
            p.Abrir("C")
            p.Chamar("bt_Atual_Click")
            ' All three come out not controlled, and the quantities match the plain edition C run.
            Assert.Equal({"A001 False 100", "A002 False 100", "A005 False 2"}, Grelha(p, "Codigo", "Control", "QtdCalc_1"))
        End Using
    End Sub

    <Fact>
    Public Sub Proposta_VersaoF_ArtigosDeReferencia()
        Using p As New Programa
            StockMinimo(p)
            ' A sale of A001 from warehouse A2, which the A1 counts leave out.
            p.Ler("INSERT INTO DocGcLin (TpDocum, Serie, NNumDoc, Ano, NumLinha, Artigo, Armazem, Quant, QtdOrig, MovStc, LinAnu) VALUES ('FT', 'A', 2, @p0, 3, 'A001', 'A2', 3, 3, -1, 0)", Year(Now))
            p.Abrir("F")
            p.Chamar("bt_Atual_Click")
            ' Only articles with a reference (CodRef) and, with "Só ENC", customer orders: A001.
            Assert.Equal({"A001 Parafuso M6x20 90 100 0,2565 8 30 2 1"},
                         Grelha(p, "Codigo", "Nome", "Proposta", "QtdEnc", "PrUnit", "VendasAno", "VendasAno_1", "NV_Ano", "NV_Ano_1"))
        End Using
    End Sub

    <Fact>
    Public Sub EditarLinhas_RecalculaEMarcaTodas()
        Using p As New Programa
            StockMinimo(p)
            p.Abrir()
            p.Chamar("bt_Atual_Click")
            ' The current-cell object is taken once and reused after every IrPara. Each value
            ' typed into its renderer is only checked after a move to another cell.
            Dim cc As Syncfusion.Windows.Forms.Grid.GridCurrentCell = p.Grelha.TableControl.CurrentCell

            p.IrPara("A005", "QtdEnc")
            ' GeraENF is cleared before the quantity is typed, so a True in the result shows the
            ' quantity edit marked the line again.
            p.Grelha.Table.CurrentRecord.SetValue("GeraENF", False)
            cc.BeginEdit()
            cc.Renderer.ControlText = "12"
            p.IrPara("A005", "PrUnit")
            cc.BeginEdit()
            cc.Renderer.ControlText = "2,5"
            ' Changing the supplier to F001 should also bring that supplier's name into
            ' NomeFornec.
            p.IrPara("A005", "Fornecedor")
            cc.BeginEdit()
            cc.Renderer.ControlText = "F001"
            p.IrPara("A005", "QtdEnc")
            ' 12 x 2,50 and 12 x 0,06 kg; a quantity marks the line again.
            Assert.Equal({"12 2,5 30 30 0,72 True F001 Fornecedor Parafusos, SA"},
                         Grelha(p, "QtdEnc", "PrUnit", "Valor", "ValorEnc", "Peso", "GeraENF", "Fornecedor", "NomeFornec").Skip(2))

            ' With one line unmarked, Marcar marks every line and the button turns to &Desmarcar.
            ' A second click clears every line and turns it back.
            p.Grelha.Table.FilteredRecords(0).SetValue("GeraENF", False)
            p.Chamar("bt_Marcar_Click")
            Assert.Equal({"True", "True", "True"}, Grelha(p, "GeraENF"))
            Assert.Equal("&Desmarcar", p.Controlo(Of Button)("bt_Marcar").Text)
            p.Chamar("bt_Marcar_Click")
            Assert.Equal({"False", "False", "False"}, Grelha(p, "GeraENF"))
            Assert.Equal("&Marcar", p.Controlo(Of Button)("bt_Marcar").Text)
        End Using
    End Sub

    <Fact>
    Public Sub EditarLinhas_VersaoC_QuantidadeSemEmbalagemFica()
        Using p As New Programa
            StockMinimo(p)
            ' QtMinCom=0 takes away A005's package size for this test.
            p.Ler("UPDATE Artigos SET QtMinCom=0 WHERE Codigo='A005'")
            p.Abrir("C")
            p.Chamar("bt_Atual_Click")
            Dim cc As Syncfusion.Windows.Forms.Grid.GridCurrentCell = p.Grelha.TableControl.CurrentCell
            p.IrPara("A005", "QtdEnc_1")
            cc.BeginEdit()
            cc.Renderer.ControlText = "7"
            ' Moving to QtdEnc_2 is what makes the grid take the 7 typed into QtdEnc_1.
            p.IrPara("A005", "QtdEnc_2")
            ' No package size: the 7 typed is ordered as it is, at 2,00.
            Assert.Equal("7 7 14", String.Join(" ", {"QtdEnc_1", "QtdCalc_1", "Valor_1"}.Select(Function(c) p.Valor("A005", c))))
        End Using
    End Sub

    <Fact>
    Public Sub EditarNaGrelha_QuantidadeEscritaFicaEmEmbalagens()
        Using p As New Programa
            StockMinimo(p)
            p.Abrir()
            p.Chamar("bt_Atual_Click")
            ' A001 comes in packages of 50: 70 typed is ordered as 100.
            Assert.True(Editar(p.Grelha, 0, "QtdEnc", "70"))
            Assert.Equal(100D, CDec(p.Valor("A001", "QtdEnc")))
        End Using
    End Sub

    <Fact>
    Public Sub EditarNaGrelha_ValorEPesoDaQuantidadeEmEmbalagens()
        Using p As New Programa
            StockMinimo(p)
            p.Abrir()
            p.Chamar("bt_Atual_Click")
            ' 70 typed is ordered as 100: value 100 x 0,2565 and weight 100 x 0,01 kg.
            Assert.True(Editar(p.Grelha, 0, "QtdEnc", "70"))
            ' Take(1) keeps A001, the record at index 0 that was edited.
            Assert.Equal({"100 25,65 25,65 1"}, Grelha(p, "QtdEnc", "Valor", "ValorEnc", "Peso").Take(1))
        End Using
    End Sub

    <Fact>
    Public Sub EditarNaGrelha_ListaDoFornecedorAbreNoDaLinha()
        Using p As New Programa
            StockMinimo(p)
            p.Abrir()
            p.Chamar("bt_Atual_Click")
            ' Enter opens A005's supplier list (F001, F002, ...); leaving it unchanged keeps F002.
            p.IrPara("A005", "Fornecedor")
            ' BeginEdit on the supplier cell opens the list. Moving away with nothing chosen must
            ' not replace the line's supplier.
            p.Grelha.TableControl.CurrentCell.BeginEdit()
            p.IrPara("A005", "QtdEnc")
            Assert.Equal("F002", p.Valor("A005", "Fornecedor"))
        End Using
    End Sub

    <Fact>
    Public Sub EditarNaGrelha_PrecoApagadoEObrigatorio()
        Using p As New Programa
            StockMinimo(p)
            p.Abrir()
            p.Chamar("bt_Atual_Click")
            ' An empty price gives False, shows the required-field message and keeps the earlier
            ' 0,2565.
            Assert.False(Editar(p.Grelha, 0, "PrUnit", ""))
            Assert.Equal("Campo Obrigatório!", p.Mensagens.Last())
            Assert.Equal(0.2565D, CDec(p.Valor("A001", "PrUnit")))
        End Using
    End Sub

    <Fact>
    Public Sub Detalhe_VendasDoPeriodoELotesDaLinha()
        Using p As New Programa
            ' A003 (lot-controlled) has an empty CL01, which SQL Server reads as 0 in Coalesce(CL01,0)
            ' and the SQL stand-in does not: given as 0 here.
            p.Ler("UPDATE ClArt SET CL01='0' WHERE Codigo='A003'")
            ' A sale of A003 in the history database in the period, one line from warehouse A1 and one from A2.
            p.LerEm("DEMOHIST", "INSERT INTO DocGcCab (TpDoc, Serie, NNumDoc, Ano, Data, TpTerc, Terceiro, NVias, AreaG, NatConta, SinalCt) VALUES ('FT', 'A', 6, @p0, @p1, 2, 'C001', 1, 4, 1, 1)", p.Ano, New Date(p.Ano, 10, 16))
            For Each a In {({1, "A1"}), ({2, "A2"})}
                ' Quant reuses @p1, so the line number also sets the quantity. The A1 line sells 1
                ' and the A2 line sells 2.
                p.LerEm("DEMOHIST", "INSERT INTO DocGcLin (TpDocum, Serie, NNumDoc, Ano, NumLinha, Artigo, Armazem, Quant, PrUnit, Valor, Data) VALUES ('FT', 'A', 6, @p0, @p1, 'A003', @p2, @p1, 15, 15, @p3)", p.Ano, a(0), a(1), New Date(p.Ano, 10, 16))
            Next
            p.Abrir()
            ' Option index 3 is chosen before the proposal is built, so the grid comes up with the
            ' VendasPeriodo column for A003.
            p.Controlo(Of ComboBox)("Cb_Opcao").SelectedIndex = 3
            p.Chamar("bt_Atual_Click")
            Dim sDetalhe As String = "", sLotes As String = ""
            ' Both handlers are registered before the double-click. The lots handler must already
            ' be in place when F6 is pressed inside FrmDetalhe.
            Janelas.Quando("FrmLotes_NumSerie", Sub(f)
                                                    sLotes = String.Join("|", Grelha(f, "CodLot", "VossLote", "Quant"))
                                                    f.Close()
                                                End Sub)
            Janelas.Quando("FrmDetalhe", Sub(f)
                                             Dim aLinhas As String() = Grelha(f, "Doc", "Quant")
                                             ' The rows are sorted only for the joined text, so
                                             ' that text does not depend on the grid's order.
                                             sDetalhe = f.Text & "|" & f.Controls.Find("Tb_Conta", True).First().Text & "|" & String.Join("|", aLinhas.OrderBy(Function(x) x))
                                             Dim g As GridGroupingControl = CType(f.Controls.Find("Grid", True).First(), GridGroupingControl)
                                             ' The unsorted aLinhas is searched for the FT …/A/2/1
                                             ' row, and MoveTo is given that position plus one,
                                             ' with column 1.
                                             g.TableControl.CurrentCell.MoveTo(Array.IndexOf(aLinhas, "FT/" & p.Ano & "/A/2/1 2") + 1, 1)
                                             Programa.Chamar(f, "Grid_TableControlCurrentCellKeyDown", g, New GridTableControlKeyEventArgs(g.TableControl, New KeyEventArgs(Keys.F6)))
                                             f.Close()
                                         End Sub)
            p.IrPara("A003", "VendasPeriodo")
            p.Chamar("Grid_TableControlCurrentCellControlDoubleClick", p.Grelha, New GridTableControlControlEventArgs(p.Grelha.TableControl, New ControlEventArgs(p.Grelha)))

            ' Warehouse A1 only, from both databases.
            Assert.Equal("Detalhe Vendas do Período|A003/Tinta Branca 5L|FT/" & p.Ano & "/A/2/1 2|FT/" & p.Ano & "/A/6/1 1", sDetalhe)
            Assert.Equal("L2026-01 FL-7781 2", sLotes)
        End Using
    End Sub

    <Fact>
    Public Sub Proposta_VersaoE_EncomendasDasReservasEDetalhe()
        Using p As New Programa
            StockMinimo(p)
            ' Reserve documents of A001: RES 4 and ENM 6 (ENC), RCL 2 (ENCR), ESS 3 (ENCS).
            For Each a In {({"RES", 4}), ({"ENM", 6}), ({"RCL", 2}), ({"ESS", 3})}
                ' Each reserve type gets number 1 in series A, so the different TpDoc values keep
                ' the keys apart. The dates fall n − 10 days before today: RES 6, ENM 4, RCL 8 and
                ' ESS 7 days back.
                p.Ler("INSERT INTO DocGcCab (TpDoc, Serie, NNumDoc, Ano, Data, TpTerc, Terceiro, NVias, SinalCt) VALUES (@p0, 'A', 1, @p1, @p2, 2, 'C001', 1, 1)", a(0), Year(Now), Today.AddDays(CInt(a(1)) - 10))
                p.Ler("INSERT INTO DocGcLin (TpDocum, Serie, NNumDoc, Ano, NumLinha, Artigo, Armazem, Quant, QtdOrig, PrUnit, Valor, Data) VALUES (@p0, 'A', 1, @p1, 1, 'A001', 'A1', @p2, @p2, 1, @p2, @p3)", a(0), Year(Now), a(1), Today)
            Next
            p.Abrir("E")
            p.Chamar("bt_Atual_Click")
            ' ENC adds RES 4 and ENM 6 to make 10. ENCR shows the RCL 2 and ENCS the ESS 3.
            Assert.Equal("A001 10 2 3", Grelha(p, "Codigo", "ENC", "ENCR", "ENCS")(0))

            Dim sDetalhe As String = ""
            For Each sColuna As String In {"ENC", "ENCS"}
                ' The handler is set again for each column. sDetalhe accumulates both windows,
                ' each part closed by a trailing "|".
                Janelas.Quando("FrmDetalhe", Sub(f)
                                                 sDetalhe &= f.Controls.Find("Tb_Conta", True).First().Text & "|" & String.Join("|", Grelha(f, "Doc", "Quant")) & "|"
                                                 f.Close()
                                             End Sub)
                p.IrPara("A001", sColuna)
                p.Chamar("Grid_TableControlCurrentCellControlDoubleClick", p.Grelha, New GridTableControlControlEventArgs(p.Grelha.TableControl, New ControlEventArgs(p.Grelha)))
            Next
            Dim iAno As Integer = Year(Now)
            Assert.Equal("A001/Parafuso M6x20|RES/" & iAno & "/A/1/1 4|ENM/" & iAno & "/A/1/1 6|A001/Parafuso M6x20|ESS/" & iAno & "/A/1/1 3|", sDetalhe)
        End Using
    End Sub

    Private Shared Function Grelha(ByVal f As Form, ParamArray ByVal aColunas() As String) As String()
        ' Finds the control named "Grid" at any depth of the form. .First() throws if there is
        ' none.
        Dim g As GridGroupingControl = CType(f.Controls.Find("Grid", True).First(), GridGroupingControl)
        Return g.Table.FilteredRecords.Cast(Of Syncfusion.Grouping.Record).
            Select(Function(r) String.Join(" ", aColunas.Select(Function(c) CStr(r.GetValue(c) & "")))).ToArray()
    End Function

    <Fact>
    Public Sub Excel_ExportaComCabecalho()
        Using p As New Programa
            StockMinimo(p)
            p.Abrir()
            p.Chamar("bt_Atual_Click")
            Dim sFicheiro As String = IO.Path.Combine(p.Pasta, "Proposta")
            ' The path is given without an extension, and the file is opened with ".xlsx" added.
            ' The export appends the extension itself.
            Janelas.EscolherFicheiro(sFicheiro)
            p.Chamar("Bt_Excel_Click")

            Using oExcel As New Syncfusion.XlsIO.ExcelEngine
                Dim oFolha As Syncfusion.XlsIO.IWorksheet = oExcel.Excel.Workbooks.Open(sFicheiro & ".xlsx").Worksheets(0)
                Assert.Equal("Ajuda Compra", oFolha.Name)
                Assert.Equal("Empresa Demonstração, Lda", oFolha.Range("A1").Value)
                Assert.Equal("Ajuda à Compra", oFolha.Range("A2").Value)
                Assert.StartsWith("Data Emissão: ", oFolha.Range("A6").Value)
                Assert.Equal("Artigo", oFolha.Range("A8").Value)
                ' The article rows start at A9, just under the A8 header, in the grid's order.
                Assert.Equal({"A001", "A002", "A005"}, {"A9", "A10", "A11"}.Select(Function(c) oFolha.Range(c).Value))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub Confirmar_UmaEncomendaPorFornecedorComDataDeEntrega()
        Using p As New Programa
            StockMinimo(p)
            p.Abrir()
            p.Chamar("bt_Atual_Click")
            p.Controlo(Of DateTimePicker)("Dtp_DataPrev").Value = New Date(Year(Now) + 1, 1, 15)
            p.Chamar("BtConf_Click")

            Dim iAno As Integer = Year(Now)
            ' One ENF per supplier, numbered on from the sample's existing ENF 1. The queries
            ' filter NNumDoc>1 to skip that one.
            Assert.Equal("Foram gerados os seguintes documentos:" & vbCrLf & "ENF/" & iAno & "/A/2" & vbCrLf & "ENF/" & iAno & "/A/3" & vbCrLf, p.Mensagens.Last())
            Assert.Equal({"2 F001 S01", "3 F002 S01"}, Programa.Linhas(p.Ler("SELECT NNumDoc, Terceiro, Sector FROM DocGcCab WHERE TpDoc='ENF' AND NNumDoc>1 ORDER BY NNumDoc")))
            ' F001's document carries A001 and A002, and F002's carries A005. Every line gets the
            ' Dtp_DataPrev date and warehouse A1.
            Assert.Equal({"2 A001 A1 100 0,2565 " & (iAno + 1) & "-01-15", "2 A002 A1 100 0,1 " & (iAno + 1) & "-01-15", "3 A005 A1 5 2 " & (iAno + 1) & "-01-15"},
                         Programa.Linhas(p.Ler("SELECT NNumDoc, Artigo, Armazem, Quant, PrUnit, Data FROM DocGcLin WHERE TpDocum='ENF' AND NNumDoc>1 ORDER BY NNumDoc, NumLinha")))
            ' After confirming, the proposal grid is hidden.
            Assert.False(p.Grelha.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub Confirmar_VersaoD_LinhasDeExtensao()
        Using p As New Programa
            StockMinimo(p)
            p.Abrir("D")
            p.Chamar("bt_Atual_Click")
            p.Chamar("BtConf_Click")
            ' The extension rows are keyed by document and line number: two lines on document 2
            ' and one on document 3.
            Assert.Equal({"2 1 Parafusaria PAR-M6", "2 2 Parafusaria POR-M6", "3 1 Parafusaria KIT-M6"},
                         Programa.Linhas(p.Ler("SELECT NNumDoc, NumLinha, FamDescr, ArtAbrev FROM U_ISI_CPDOCGCLIN WHERE TpDocum='ENF' ORDER BY NNumDoc, NumLinha")))
        End Using
    End Sub

    <Fact>
    Public Sub Confirmar_VersaoC_DuasRondasComAsSuasDatas()
        Using p As New Programa
            StockMinimo(p)
            p.Abrir("C")
            p.Chamar("bt_Atual_Click")
            p.Controlo(Of DateTimePicker)("dtp_Enc_1").Value = New Date(Year(Now) + 1, 1, 10)
            p.Controlo(Of DateTimePicker)("Dtp_Enc_2").Value = New Date(Year(Now) + 1, 2, 10)
            p.Chamar("BtConf_Click")
            Dim s1 As String = (Year(Now) + 1) & "-01-10", s2 As String = (Year(Now) + 1) & "-02-10"
            ' Each round makes one document per supplier: 2 and 3 with the first date, 4 and 5
            ' with the second. The compound 14,5 discount goes into TxDesc for A001 only.
            Assert.Equal({"2 F001 A001 100 14,5 " & s1, "2 F001 A002 100 0 " & s1, "3 F002 A005 2 0 " & s1,
                          "4 F001 A001 100 14,5 " & s2, "4 F001 A002 100 0 " & s2, "5 F002 A005 2 0 " & s2},
                         Programa.Linhas(p.Ler("SELECT l.NNumDoc, c.Terceiro, l.Artigo, l.Quant, l.TxDesc, l.Data FROM DocGcLin l INNER JOIN DocGcCab c ON c.TpDoc=l.TpDocum AND c.Serie=l.Serie AND c.NNumDoc=l.NNumDoc AND c.Ano=l.Ano WHERE l.TpDocum='ENF' AND l.NNumDoc>1 ORDER BY l.NNumDoc, l.NumLinha")))
        End Using
    End Sub

    <Fact>
    Public Sub Confirmar_DecisaoControlados_GravaCampoLivre()
        Using p As New Programa
            StockMinimo(p)
            p.Abrir()
            p.Chamar("bt_Atual_Click")
            p.Controlo(Of CheckBox)("Cb_Ctrl").Checked = True
            ' Checking Cb_Ctrl clears the other two decision boxes.
            p.Chamar("Cb_Ctrl_Click")
            Assert.Equal({False, False, True}, {"Cb_Stk", "Cb_ENF", "Cb_Ctrl"}.Select(Function(c) p.Controlo(Of CheckBox)(c).Checked))
            p.IrPara("A002", "Codigo")
            p.Grelha.Table.CurrentRecord.SetValue("Control", True)
            p.Chamar("BtConf_Click")

            ' A005 had no free-field row: one is made.
            Assert.Equal({"A001 -1", "A002 -1", "A003 ", "A005 0"}, Programa.Linhas(p.Ler("SELECT Codigo, CL01 FROM ClArt ORDER BY Codigo")))
            ' With the controlled decision, confirming writes the free field and makes no orders.
            Assert.Empty(p.Ler("SELECT * FROM DocGcCab WHERE TpDoc='ENF' AND NNumDoc>1").Rows)
        End Using
    End Sub

End Class
