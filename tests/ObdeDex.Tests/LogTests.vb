Imports System.Windows.Forms
Imports NPOI.XSSF.UserModel
Imports Syncfusion.Windows.Forms.Grid.Grouping
Imports Xunit

Public Class LogTests

    ''' <summary>Sets the log window's period and presses Atualizar; gives the headers shown.</summary>
    Private Shared Function Carregar(ByVal f As Form, ByVal dInicio As Date, ByVal dFim As Date) As List(Of Syncfusion.Grouping.Record)
        ' Both pickers are set before bt_Atual is pressed, so each call filters on its own period
        ' only.
        CType(Programa.Campo(f, "dtp_PrData"), DateTimePicker).Value = dInicio
        CType(Programa.Campo(f, "dtp_UltData"), DateTimePicker).Value = dFim
        Programa.Carregar(f, "bt_Atual")
        Dim oGrelha As GridGroupingControl = CType(Programa.Campo(f, "Grid"), GridGroupingControl)
        ' A hidden grid gives an empty list instead of the records still held from the previous
        ' load, and the November call depends on this.
        Return If(oGrelha.Visible, oGrelha.Table.Records.Cast(Of Syncfusion.Grouping.Record).ToList(), New List(Of Syncfusion.Grouping.Record))
    End Function

    ''' <summary>
    ''' The sales log and the purchase log each list only their own rows within the chosen period.
    ''' </summary>
    <Fact>
    Public Sub LogsVendasECompras_FiltroPorPeriodo()
        Using p As New Programa
            p.EscreverIni()
            p.Abrir()
            ' One sale to C001 on 5 December (TpTerc 2) and one purchase from F001 on 7 December
            ' (TpTerc 1). VB date literals are month/day, and the dates go in as @p0 and @p1.
            p.Executar("INSERT INTO isi_Imp_DocCab (TpDocExterno,NoDocExterno,DataDoc,Terceiro,Vendedor,Matricula,TpDocERP,SerieERP,AnoERP,NoDocERP,Estado,DescrErro,TpTerc) " &
                       "VALUES ('F','00000101',@p0,'C001','','','FT','A',2026,4,9,'',2), ('F','00000201',@p1,'F001','','','VFA','A',2026,3,9,'',1)", #12/5/2026#, #12/7/2026#)
            p.Executar("INSERT INTO isi_Imp_DocLin (TpDocExterno,NoDocExterno,NoLinhaExterno,Artigo,Descr,Quant,Unidade,PrUnit,Desc1,Desc2,Estado,DescrErro,TpTerc,Terceiro) " &
                       "VALUES ('F','00000101',1,'A001','Parafuso',2,'UN',0.3,'','',9,'',2,'C001')")
            Dim lVendas As List(Of Syncfusion.Grouping.Record) = Nothing
            Dim lForaDoPeriodo As List(Of Syncfusion.Grouping.Record) = Nothing
            ' The sales and purchase menus open the same form type. AoAbrir acts on the first
            ' visible FrmDiagVendas, so the two windows are driven one at a time.
            Programa.AoAbrir(Of FrmDiagVendas)(Sub(f)
                                                   lVendas = Carregar(f, #12/1/2026#, #12/31/2026#)
                                                   ' November holds neither row, so the grid is hidden
                                                   ' and the message asserted below is shown.
                                                   lForaDoPeriodo = Carregar(f, #11/1/2026#, #11/30/2026#)
                                                   f.Close()
                                               End Sub)
            p.Menu("VendasToolStripMenuItem")
            Dim lCompras As List(Of Syncfusion.Grouping.Record) = Nothing
            Programa.AoAbrir(Of FrmDiagVendas)(Sub(f)
                                                   lCompras = Carregar(f, #12/1/2026#, #12/31/2026#)
                                                   f.Close()
                                               End Sub)
            p.Menu("ToolStripDiagCompras")
            Assert.Empty(Programa.Erros)

            ' DocERP joins TpDocERP, SerieERP, NoDocERP and AnoERP of the inserted sale:
            ' FT/A/4/2026. The December purchase is not listed here.
            Assert.Equal({"FT/A/4/2026"}, lVendas.Select(Function(r) CStr(r.GetValue("DocERP"))).ToArray())
            Assert.Equal("C001", lVendas(0).GetValue("Terceiro"))
            Assert.Empty(lForaDoPeriodo)
            Assert.Contains("Não existe informação para as condições solicitadas!", p.Mensagens)
            ' The purchase window lists only F001, not the sale to C001.
            Assert.Equal({"F001"}, lCompras.Select(Function(r) CStr(r.GetValue("Terceiro"))).ToArray())
        End Using
    End Sub

    ''' <summary>
    ''' The receipt log lists receipts for a period and exports its grid to an .xlsx with a title
    ''' block.
    ''' </summary>
    <Fact>
    Public Sub LogRecibos_FiltroEExportacaoExcel()
        Using p As New Programa
            p.EscreverIni()
            p.Abrir()
            ' A single receipt, F/1001, dated 5 December, for client C001.
            p.Executar("INSERT INTO isi_Imp_DocRec (TpDocExterno,NoDocExterno,DocInterno,DataDoc,Terceiro,Valor,TpDocERP,SerieERP,AnoERP,NoDocERP,Estado,DescrErro,Desconto,Conta,ModoPgt,Banco,Balcao,ContaBanco,SerieRec) " &
                       "VALUES ('F',1001,'FT/A/1/2026',@p0,'C001',11.07,'REC','A',2026,1,9,'',0,'1201','TRF','0033','0001','PT50000101','A')", #12/5/2026#)
            Dim sFicheiro As String = IO.Path.Combine(p.Sql.PastaDados, "recibos")
            Dim lRecibos As List(Of Syncfusion.Grouping.Record) = Nothing
            Programa.AoAbrir(Of FrmDiagRecibos)(Sub(f)
                                                    lRecibos = Carregar(f, #12/1/2026#, #12/31/2026#)
                                                    ' This is queued inside the action after the records
                                                    ' are read, so it answers a dialog shown after this
                                                    ' point, such as one raised by Bt_Excel.
                                                    Programa.EscolherFicheiro(sFicheiro)
                                                    Programa.Carregar(f, "Bt_Excel")
                                                    f.Close()
                                                End Sub)
            p.Menu("RecibosToolStripMenuItem")
            Assert.Empty(Programa.Erros)

            ' DocExterno joins TpDocExterno and NoDocExterno with '/'.
            Assert.Equal({"F/1001"}, lRecibos.Select(Function(r) CStr(r.GetValue("DocExterno"))).ToArray())
            ' The log row holds no name, so this one comes from client C001 of the sample company.
            Assert.Equal("Cliente Exemplo, Lda", lRecibos(0).GetValue("Nome"))
            ' Without an extension the file gets .xlsx; the grid comes after the five title rows.
            Using fs As New IO.FileStream(sFicheiro & ".xlsx", IO.FileMode.Open)
                Dim ws = New XSSFWorkbook(fs).GetSheetAt(0)
                Assert.Equal("Recibos", ws.SheetName)
                Assert.Equal("Log Importação de Recibos", ws.GetRow(0).GetCell(0).StringCellValue)
                ' Range(5, LastRowNum - 4) covers rows 5 through LastRowNum inclusive. Missing
                ' rows are skipped and every cell's text goes into one list, so the asserts do not
                ' depend on column positions.
                Dim lTextos = Enumerable.Range(5, ws.LastRowNum - 4).Select(Function(i) ws.GetRow(i)).Where(Function(r) r IsNot Nothing).
                    SelectMany(Function(r) r.Cells.Select(Function(c) c.ToString())).ToList()
                Assert.Contains("F/1001", lTextos)
                Assert.Contains("C001", lTextos)
            End Using
        End Using
    End Sub

End Class
