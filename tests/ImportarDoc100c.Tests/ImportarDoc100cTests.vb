Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' The jobs of 008 in each edition, behind the licence check: the parameters screen; choosing a
''' file and checking it (the grid's Existe drives its colours); confirming and what it writes;
''' the grid's Excel export and the document and database choices.
''' </summary>
Public Class ImportarDoc100cTests

    ' The documents' date that Programa picks.
    Private Const iAno As Integer = 2026

#Region "Ficheiros"

    ' Editions A, B, C and E read the first sheet row as column names and skip the next one.
    Private Shared Function FolhaA(ByVal p As Programa, ByVal ParamArray aLinhas()() As Object) As String
        ' The header goes in twice. The first copy names the columns and the second is the row
        ' that is skipped, so data starts on the third sheet row.
        Dim aCab As Object() = {"Cliente", "Artigo", "Descr", "Qtd", "PrUnit", "RAL", "Comp", "Larg", "Prof", "VNumero", "Obs"}
        Return p.Excel("VA.xlsx", {aCab, aCab}.Concat(aLinhas).ToArray())
    End Function

    Private Shared Function FolhaB(ByVal p As Programa, ByVal ParamArray aLinhas()() As Object) As String
        Dim aCab As Object() = {"Data", "Forn", "Descritor", "PrUnit", "VNumero", "RgIva", "RubOrc", "CCusto", "Custeio", "IVA"}
        Return p.Excel("VB.xlsx", {aCab, aCab}.Concat(aLinhas).ToArray())
    End Function

    Private Shared Function FolhaC(ByVal p As Programa, ByVal ParamArray aLinhas()() As Object) As String
        Dim aCab As Object() = {"Entidade", "Processo", "Terceiro", "NomeTerc", "Artigo", "NomeArtigo", "Quant", "PrUnit", "Unidade"}
        Return p.Excel("VC.xlsx", {aCab, aCab}.Concat(aLinhas).ToArray())
    End Function

    Private Shared Function FolhaE(ByVal p As Programa, ByVal ParamArray aLinhas()() As Object) As String
        ' Edition E takes only article and quantity from the sheet. The price the grid shows later
        ' does not come from this file.
        Dim aCab As Object() = {"Artigo", "Qtd"}
        Return p.Excel("VE.xlsx", {aCab, aCab}.Concat(aLinhas).ToArray())
    End Function

    ' Edition D: a ";" CSV purchase register, one header line; by column: 2 supplier, 4 NIF,
    ' 5 date, 8 origin, 9 type, 10 number, 12-15 rate/base/VAT/total (16-18 when no rate).
    Private Const sCabD As String = "Setor;Id;Fornecedor;Pais;NIF;Data;Estado;Moeda;Origem;Tipo;Numero;Hash;Taxa;Base;IVA;Total;BaseIsenta;IVAIsento;TotalIsento"

    Private Shared Function LinhaD(ByVal sNif As String, ByVal sData As String, ByVal sTipo As String, ByVal sNumero As String, ByVal sTaxa As String, ByVal sBase As String) As String
        ' Only NIF, date, type, number, rate and base vary. VAT and total are fixed, and the base
        ' also fills columns 16 and 18, with 0 between them.
        Return String.Join(";", {"S", "1", "Fornecedor", "PT", sNif, sData, "Registado", "EUR", "Adquirente", sTipo, sNumero, "", sTaxa, sBase, "23.00", "123.00", sBase, "0", sBase})
    End Function

#End Region

#Region "Versão A"

    <Fact>
    Public Sub VA_Carregar_MarcaClienteEArtigoEmFalta()
        Using p As New Programa("A")
            p.Abrir()
            p.Carregar(FolhaA(p, {"C001", "A001", "Parafuso", 10, 0.5, "RAL9010", 100, 50, 2, "PO-77", "Urgente"},
                                 {"X999", "A999", "Inexistente", 1, 1, "", 1, 1, 1, "", ""}))

            ' Registos joins each row's named grid columns with |. Existe 0 means no anomaly and 1
            ' an error, and both messages of the second row run together without a separator.
            Assert.Equal({"C001|A001|0|", "X999|A999|1|Cliente não existente!Artigo não existente!"}, p.Registos("Cliente", "Artigo", "Existe", "Erro"))
            Assert.Equal("Existem anomalias na importação!", p.Mensagens.Last())
            ' With an error row present, edition A keeps BtConf disabled.
            Assert.False(p.Controlo("BtConf").Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub VA_Confirmar_EncomendaProducaoVendaMedidasERAL()
        Using p As New Programa("A")
            p.Abrir()
            p.Carregar(FolhaA(p, {"C001", "A001", "Parafuso", 10, 0.5, "RAL9010", 100, 50, 2, "PO-77", "Urgente"},
                                 {"C001", "A002", "Porca", 5, 0.2, "", 20, 10, 1, "", ""}))
            ' Chamar runs the form's handler by name, as a click would.
            p.Chamar("BtConf_Click")

            ' Confirming writes an EPR for third party S01 and the customer's FT number 4. Both
            ' carry the sheet's VNumero PO-77, and only the FT takes the Obs text.
            Assert.Equal({"EPR A 1 3 S01 PO-77 ", "FT A 4 2 C001 PO-77 Urgente"},
                         p.Ler("SELECT TpDoc, Serie, NNumDoc, TpTerc, Terceiro, VNumDoc, Observ FROM DocGcCab WHERE TpDoc='EPR' OR (TpDoc='FT' AND NNumDoc=4) ORDER BY TpDoc"))
            ' The expected text shows 0.5 as 0,5, a comma decimal separator, and every line goes
            ' in warehouse A1.
            Assert.Equal({"1 A001 A1 10 0,5", "2 A002 A1 5 0,2"}, p.Ler("SELECT NumLinha, Artigo, Armazem, Quant, PrUnit FROM DocGcLin WHERE TpDocum='FT' AND NNumDoc=4 ORDER BY NumLinha"))
            ' There is one VlMedida row per FT line, holding Comp, Larg and Prof and keyed by
            ' iAno, type, series, number and line.
            Assert.Equal({iAno & " FT A 4 1 100 50 2", iAno & " FT A 4 2 20 10 1"}, p.Ler("SELECT Ano, TpDoc, Serie, NumDoc, Linha, Comp, Larg, Prof FROM VlMedida ORDER BY Linha"))
            Assert.Equal({"FT A 4 " & iAno & " 1 RAL9010"}, p.Ler("SELECT TpDocum, Serie, NNumDoc, Ano, NumLinha, RAL FROM U_ISI_VNDLIN WHERE TpDocum='FT' AND NNumDoc=4"))
            ' The completion message starts with its title and a line break, followed by the
            ' generated document.
            Assert.Contains("Foi gerado o documento FT/A/4", p.Mensagens.Single(Function(m) m.StartsWith("Operação concluída!" & vbNewLine)))
        End Using
    End Sub

    <Fact>
    Public Sub VA_Carregar_DescricaoVazia()
        Using p As New Programa("A")
            p.Abrir()
            ' An empty description cell gives an empty Descr and no anomaly.
            p.Carregar(FolhaA(p, {"C001", "A001", Nothing, 10, 0.5, "", 100, 50, 2, "", ""}))

            Assert.Equal({"C001|A001||0|"}, p.Registos("Cliente", "Artigo", "Descr", "Existe", "Erro"))
        End Using
    End Sub

#End Region

#Region "Versão B"

    <Fact>
    Public Sub VB_Carregar_MarcaDocumentoJaLancado()
        Using p As New Programa("B")
            p.Abrir()
            p.Carregar(FolhaB(p, {"10/12/2026", "F001", "D001", 100, "FF 2026/300", "1", "R01", "CC01", "CU01", 23},
                                 {"15/09/2026", "F001", "D001", 50, "FF 2026/155", "1", "R01", "CC01", "CU01", 23}))

            ' The second document number is flagged as already imported, with Existe 1.
            Assert.Equal({"F001|FF 2026/300|0|", "F001|FF 2026/155|1|Documento já imprtado!"}, p.Registos("Forn", "VNumero", "Existe", "Erro"))
            ' Edition B may still confirm: the rows with anomalies are left out.
            Assert.True(p.Controlo("BtConf").Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub VB_Confirmar_FaturaFornecedorComContabilidadeAnaliticaEResultado()
        Using p As New Programa("B")
            p.Abrir()
            p.Carregar(FolhaB(p, {"10/12/2026", "F001", "D001", 100, "FF 2026/300", "1", "R01", "CC01", "CU01", 23},
                                 {"15/09/2026", "F001", "D001", 50, "FF 2026/155", "1", "R01", "CC01", "CU01", 23}))
            p.Chamar("BtConf_Click")

            ' Only the unflagged row becomes a document. NNumDoc>2 picks out the newly generated
            ' VFA number 3, whose date is the one from the sheet.
            Assert.Equal({"VFA A 3 1 F001 FF 2026/300 10-12-2026"}, p.Ler("SELECT TpDoc, Serie, NNumDoc, TpTerc, Terceiro, VNumDoc, FORMAT(Data, 'dd-MM-yyyy') FROM DocGcCab WHERE TpDoc='VFA' AND NNumDoc>2"))
            ' The whole price goes on one line with quantity 1.
            Assert.Equal({"D001 1 100"}, p.Ler("SELECT Artigo, Quant, PrUnit FROM DocGcLin WHERE TpDocum='VFA' AND NNumDoc=3"))
            Assert.Equal({"1 R01 CC01 CU01"}, p.Ler("SELECT NumLinha, RubOrc, CCustOrc, Custeio FROM MovCTB WHERE TpDoc='VFA' AND NumDoc=3"))
            ' After confirming, each grid row's Mensagem holds either the generated document or
            ' the reason the row was left out.
            Assert.Equal({"F001 FF 2026/300|Foi gerado o documento VFA/A/3", "F001 FF 2026/155|Documento já imprtado!"}, p.Registos("DocOriginal", "Mensagem"))
        End Using
    End Sub

#End Region

#Region "Versão C"

    <Fact>
    Public Sub VC_Carregar_ArtigoNovoAvisoTerceiroEmFaltaErro()
        Using p As New Programa("C")
            p.Abrir()
            p.Carregar(FolhaC(p, {"F", "P2", "F999", "Forn X", "A001", "Parafuso", 1, 0.3, "UN"},
                                 {"C", "P1", "C001", "Cliente", "A001", "Parafuso", 2, 0.5, "UN"},
                                 {"C", "P1", "C001", "Cliente", "N100", "Artigo Novo", 1, 3, "UN"}))

            ' Sorted by Entidade and Terceiro; a new article is only a warning (orange).
            Assert.Equal({"C001|A001|0|", "C001|N100|2|Artigo não existente!", "F999|A001|1|Fornecedor não existente!"}, p.Registos("Terceiro", "Artigo", "Existe", "Erro"))
            ' Existe 2 marks a warning and 1 an error. With these rows, BtConf stays disabled.
            Assert.False(p.Controlo("BtConf").Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub VC_Confirmar_DocumentoPorTerceiroECriaArtigoNovo()
        Using p As New Programa("C")
            p.Abrir()
            p.Carregar(FolhaC(p, {"C", "P1", "C001", "Cliente", "A001", "Parafuso", 2, 0.5, "UN"},
                                 {"C", "P1", "C001", "Cliente", "N100", "Artigo Novo", 1, 3, "CX"},
                                 {"F", "P2", "F001", "Fornecedor", "A002", "Porca", 3, 0.1, "UN"}))
            p.Chamar("BtConf_Click")

            ' The default article A001's settings (family), not its stock, orders or movement dates.
            Assert.Equal({"N100 10 Artigo Novo CX F01 0 0 0 0 "}, p.Ler("SELECT Codigo, Numero, Nome, UnBase, Familia, StDisp, VlrExist, TotEncCl, TotEncFo, DtUltCp FROM Artigos WHERE Codigo='N100'"))
            ' One document is made per third party: customer C001's two rows become FT 4 and
            ' supplier F001's row becomes VFA 3, each keeping the sheet's Processo.
            Assert.Equal({"FT 4 2 C001 P1", "VFA 3 1 F001 P2"}, p.Ler("SELECT TpDoc, NNumDoc, TpTerc, Terceiro, Processo FROM DocGcCab WHERE (TpDoc='FT' AND NNumDoc=4) OR (TpDoc='VFA' AND NNumDoc=3) ORDER BY TpDoc"))
            ' The new article N100 sits on the FT with the price from its sheet row.
            Assert.Equal({"FT A001 2 0,5", "FT N100 1 3", "VFA A002 3 0,1"}, p.Ler("SELECT TpDocum, Artigo, Quant, PrUnit FROM DocGcLin WHERE (TpDocum='FT' AND NNumDoc=4) OR (TpDocum='VFA' AND NNumDoc=3) ORDER BY TpDocum, NumLinha"))
            Assert.Equal("Operação concluída!", p.Mensagens.Last())
        End Using
    End Sub

#End Region

#Region "Versão D"

    <Fact>
    Public Sub VD_Carregar_ExcluiNifSaltaResumoMarcaFornecedorEDuplicado()
        Using p As New Programa("D")
            p.Abrir()
            ' Of the five lines, the third (another NIF) and the fourth (a RESUMO type) are
            ' expected to be dropped, since the grid below has three rows.
            p.Carregar(p.Texto("VD.csv", sCabD,
                               LinhaD("503456789", "2026-12-01", "FACTURA", "FF 2026/400", "23", "100.00"),
                               LinhaD("503456789", "2026-09-15", "FACTURA", "FF 2026/155", "23", "240.00"),
                               LinhaD("504567890", "2026-12-02", "FACTURA", "X 1", "23", "10.00"),
                               LinhaD("503456789", "2026-12-03", "FACTURA RESUMO", "R 1", "23", "10.00"),
                               LinhaD("999999990", "2026-12-04", "FACTURA", "Z 1", "23", "10.00")))

            ' Dates show the day first. For an unknown NIF the Fornec column keeps the CSV name
            ' Fornecedor, and the already imported number is only a warning, Existe 2.
            Assert.Equal({"01-12-2026|F001|0|", "15-09-2026|F001|2|Documento já importado!", "04-12-2026|Fornecedor|1|Fornecedor não existente!"}, p.Registos("Data", "Fornec", "Existe", "Erro"))
            ' With the missing-supplier error present, BtConf is disabled.
            Assert.False(p.Controlo("BtConf").Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub VD_Confirmar_FaturaENotaCreditoLiquidadasSemODuplicado()
        Using p As New Programa("D")
            p.Abrir()
            p.Carregar(p.Texto("VD.csv", sCabD,
                               LinhaD("503456789", "2026-12-01", "FACTURA", "FF 2026/400", "23", "100.00"),
                               LinhaD("503456789", "2026-09-15", "FACTURA", "FF 2026/155", "23", "240.00"),
                               LinhaD("503456789", "05-12-2026", "NOTA DE CREDITO", "NC 2026/9", "0", "20.00")))
            p.Chamar("BtConf_Click")

            ' The duplicate gives no document. The invoice becomes VFA 3 and the credit note VNC
            ' 1, both with JaLiq -1.
            Assert.Equal({"VFA 3 F001 FF 2026/400 -1", "VNC 1 F001 NC 2026/9 -1"}, p.Ler("SELECT TpDoc, NNumDoc, Terceiro, VNumDoc, JaLiq FROM DocGcCab WHERE (TpDoc='VFA' AND NNumDoc>2) OR TpDoc='VNC' ORDER BY TpDoc"))
            ' Each document has one line, with article D001, quantity 1, the CSV base as price and
            ' the CSV rate as Iva.
            Assert.Equal({"VFA D001 1 100 23", "VNC D001 1 20 0"}, p.Ler("SELECT TpDocum, Artigo, Quant, PrUnit, Iva FROM DocGcLin WHERE (TpDocum='VFA' AND NNumDoc>2) OR TpDocum='VNC' ORDER BY TpDocum"))
            ' The final message lists each generated document on its own line, each followed by a
            ' line break.
            Assert.Equal("Foram gerados os seguintes documentos:" & vbNewLine & "VFA/A/3" & vbNewLine & "VNC/A/1" & vbNewLine, p.Mensagens.Last())
        End Using
    End Sub

    <Fact>
    Public Sub VD_EscolherBaseDados_PassaParaAEmpresaEscolhida()
        Using p As New Programa("D")
            p.Abrir()
            Dim cb As ComboBox = CType(p.Controlo("cb_BD"), ComboBox)
            ' The database combo offers DEMO and DEMONOVA. Selecting the second changes Label3 to
            ' that company's name.
            Assert.Equal({"DEMO", "DEMONOVA"}, cb.Items.Cast(Of String).ToArray())
            cb.SelectedIndex = 1

            Assert.Equal("Empresa Demonstração, Lda (nova base)", p.Controlo("Label3").Text)
            p.Carregar(p.Texto("VD.csv", sCabD, LinhaD("503456789", "2026-12-01", "FACTURA", "FF 2026/400", "23", "100.00")))
            p.Chamar("BtConf_Click")
            ' Ler's second argument names the database: the document is in DEMONOVA and absent
            ' from the default one.
            Assert.Equal({"VFA F001 FF 2026/400"}, p.Ler("SELECT TpDoc, Terceiro, VNumDoc FROM DocGcCab WHERE VNumDoc='FF 2026/400'", "DEMONOVA"))
            Assert.Empty(p.Ler("SELECT TpDoc FROM DocGcCab WHERE VNumDoc='FF 2026/400'"))
        End Using
    End Sub

#End Region

#Region "Versão E"

    <Fact>
    Public Sub VE_Carregar_MarcaStockInsuficienteEArtigoEmFalta()
        Using p As New Programa("E")
            p.Abrir()
            p.Carregar(FolhaE(p, {"A001", 10}, {"A004", 5}, {"X999", 1}))

            ' A004 has too little stock in the origin warehouse. X999 gets both the
            ' missing-article and stock messages and no price, and edition E ends each message
            ' with a comma.
            Assert.Equal({"A001|0,3|0|", "A004|60|1|Qtd insuficiente no Armazém Origem,", "X999||1|Artigo não existente,Qtd insuficiente no Armazém Origem,"}, p.Registos("Artigo", "PrUnit", "Existe", "Erro"))
        End Using
    End Sub

    <Fact>
    Public Sub VE_Carregar_QuantidadeNaoNumericaMarcada()
        Using p As New Programa("E")
            p.Abrir()
            p.Carregar(FolhaE(p, {"A001", "dez"}))

            ' Text in the quantity column is flagged with Existe 1.
            Assert.Equal({"A001|1|Quantidade errada,"}, p.Registos("Artigo", "Existe", "Erro"))
        End Using
    End Sub

    <Fact>
    Public Sub VE_Confirmar_TransferenciaDaOrigemParaODestino()
        Using p As New Programa("E")
            p.Abrir()
            p.Carregar(FolhaE(p, {"A001", 10}, {"A002", 20}))
            p.Chamar("BtConf_Click")

            Assert.Equal({"TRF A 1 3 S01"}, p.Ler("SELECT TpDoc, Serie, NNumDoc, TpTerc, Terceiro FROM DocGcCab WHERE TpDoc='TRF'"))
            ' Each article gives two lines: the quantity taken from A1 as a negative and added to
            ' A2.
            Assert.Equal({"A001 A1 -10", "A001 A2 10", "A002 A1 -20", "A002 A2 20"}, p.Ler("SELECT Artigo, Armazem, Quant FROM DocGcLin WHERE TpDocum='TRF' ORDER BY NumLinha"))
        End Using
    End Sub

    <Fact>
    Public Sub VE_Excel_ExportaAGrelha()
        Using p As New Programa("E")
            p.Abrir()
            p.Carregar(FolhaE(p, {"A001", 10}))
            ' The export is expected at this path with .xlsx appended.
            Dim sFicheiro As String = IO.Path.Combine(p.Sql.PastaDados, "grelha")
            Janelas.EscolherFicheiro(sFicheiro)
            p.Chamar("Bt_Excel_Click")

            Using oMotor As New Syncfusion.XlsIO.ExcelEngine
                Dim oFolha = oMotor.Excel.Workbooks.Open(sFicheiro & ".xlsx").Worksheets(0)
                Dim dt As DataTable = oFolha.ExportDataTable(oFolha.UsedRange, Syncfusion.XlsIO.ExcelExportDataTableOptions.ColumnNames)
                ' The sheet's header uses the grid captions, and a row without anomalies leaves
                ' Erro empty.
                Assert.Equal({"Artigo", "Descritivo", "Quant", "Pr.Unit.", "Erro"}, dt.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName).ToArray())
                Assert.Equal("A001 Parafuso M6x20 10 0,3 ", String.Join(" ", dt.Rows(0).ItemArray))
            End Using
        End Using
    End Sub

#End Region

#Region "Parâmetros e documento"

    <Theory>
    <InlineData("C", "ArtDef")>
    <InlineData("D", "Descritor")>
    Public Sub Parametros_GravaNoIniEReleComoAVersao(ByVal sVersao As String, ByVal sChaveArtigo As String)
        Using p As New Programa(sVersao)
            p.Abrir()
            ' Quando is registered before the click that opens FrmParametros, and c finds that
            ' form's controls by name.
            Programa.Quando("FrmParametros", Sub(c)
                                                 c("Tb_Doc").Text = "ENC,A;ENF,A"
                                                 c("Tb_Setor").Text = "S02"
                                                 c("Tb_Arm").Text = "A2"
                                                 c("Tb_Artigo").Text = "A002"
                                                 CType(c("BtConf"), Button).PerformClick()
                                             End Sub)
            p.Chamar("Bt_Param_Click")

            ' Edition C saves the default article under ArtDef and edition D under Descritor, and
            ' both reload into sArtDef.
            Assert.Equal({"ENC,A;ENF,A", "S02", "A2", "A002"}, {p.Ini("Diversos", "Documentos"), p.Ini("Diversos", "Setor"), p.Ini("Diversos", "Armazem"), p.Ini("Diversos", sChaveArtigo)})
            ' The first element of sDocs is left out of the comparison. The rest are the types
            ' before each comma.
            Assert.Equal({"ENC", "ENF"}, CType(p.Campo("sDocs"), String()).Skip(1))
            Assert.Equal({"S02", "A2", "A002"}, {p.Campo("sSetor"), p.Campo("sArmazem"), p.Campo("sArtDef")})
        End Using
    End Sub

    <Fact>
    Public Sub Parametros_VersaoE_ArmazensOrigemDestinoETipoDocumento()
        Using p As New Programa("E")
            p.Abrir()
            Programa.Quando("FrmParametros", Sub(c)
                                                 c("Tb_Doc").Text = "TRF,B"
                                                 c("Tb_Setor").Text = "S02"
                                                 ' In edition E, Armazem holds origin then
                                                 ' destination: A2,A1 gives origin A2 and destination
                                                 ' A1, and TRF,B gives type TRF and series B.
                                                 c("Tb_Arm").Text = "A2,A1"
                                                 CType(c("BtConf"), Button).PerformClick()
                                             End Sub)
            p.Chamar("Bt_Param_Click")

            Assert.Equal({"TRF,B", "S02", "A2,A1"}, {p.Ini("Diversos", "Documentos"), p.Ini("Diversos", "Setor"), p.Ini("Diversos", "Armazem")})
            Assert.Equal({"A2", "A1", "S02", "TRF", "B"}, {p.Campo("sArm_Or_E"), p.Campo("sArm_Ds_E"), p.Campo("sSetor_E"), p.Campo("sDoc_E"), p.Campo("sSerie_E")})
        End Using
    End Sub

    <Fact>
    Public Sub VA_EscolherDocumento_VendaNoTipoEscolhido()
        Using p As New Programa("A")
            ' Written before Abrir so that cb_Doc is built with two choices. Index 1 is ENC,A.
            p.EscreverIni("Diversos", "Documentos", "FT,A;ENC,A")
            p.Abrir()
            CType(p.Controlo("cb_Doc"), ComboBox).SelectedIndex = 1
            p.Carregar(FolhaA(p, {"C001", "A001", "Parafuso", 10, 0.5, "", 100, 50, 2, "", ""}))
            p.Chamar("BtConf_Click")

            Assert.Equal({"ENC A 2 C001"}, p.Ler("SELECT TpDoc, Serie, NNumDoc, Terceiro FROM DocGcCab WHERE TpDoc='ENC' AND NNumDoc=2"))
            Assert.Equal({"ENC A 2 1"}, p.Ler("SELECT TpDoc, Serie, NumDoc, Linha FROM VlMedida"))
        End Using
    End Sub

#End Region

End Class
