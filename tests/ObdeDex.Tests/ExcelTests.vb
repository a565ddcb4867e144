Imports NPOI.SS.UserModel
Imports NPOI.XSSF.UserModel
Imports Xunit

Public Class ExcelTests

    ''' <summary>An .xlsx whose first sheet has a header row and these rows (text, numbers and dates as typed cells).</summary>
    Private Shared Function Livro(ByVal p As Programa, ByVal aLinhas As IEnumerable(Of Object())) As String
        ' The name is a new GUID in "N" form (32 hex digits, no dashes) inside the data folder, so
        ' a test that calls this more than once gets a separate file each time.
        Dim sFicheiro As String = IO.Path.Combine(p.Sql.PastaDados, Guid.NewGuid().ToString("N") & ".xlsx")
        Dim wb As New XSSFWorkbook
        Dim ws As ISheet = wb.CreateSheet("Folha1")
        ' One style, created once per workbook, is shared by every date cell. A Date is stored as
        ' a numeric cell, and the dd-mm-yyyy format is what marks it as a date in the sheet.
        Dim estiloData As ICellStyle = wb.CreateCellStyle()
        estiloData.DataFormat = wb.CreateDataFormat().GetFormat("dd-mm-yyyy")
        ' Rows are numbered from 0, so the first array becomes the header row and the data starts
        ' at row 1. An empty array still takes a row index and leaves that row without cells.
        Dim iLinha As Integer = 0
        For Each aValores As Object() In aLinhas
            Dim r As IRow = ws.CreateRow(iLinha)
            For i As Integer = 0 To aValores.Length - 1
                Dim c As ICell = r.CreateCell(i)
                ' The order of the type tests matters. Date and String are tested first, and any
                ' other non-Nothing value goes through CDbl, so the Integer 1001 becomes the
                ' number 1001 and 0.5 stays numeric. Nothing still creates the cell but sets no
                ' value, which leaves it blank.
                If TypeOf aValores(i) Is Date Then
                    c.SetCellValue(CDate(aValores(i)))
                    c.CellStyle = estiloData
                ElseIf TypeOf aValores(i) Is String Then
                    c.SetCellValue(CStr(aValores(i)))
                ElseIf aValores(i) IsNot Nothing Then
                    c.SetCellValue(CDbl(aValores(i)))
                End If
            Next
            iLinha += 1
        Next
        ' FileMode.Create replaces any file of that name. The Using block closes the stream before
        ' the path is returned, so the window under test opens a finished file.
        Using fs As New IO.FileStream(sFicheiro, IO.FileMode.Create)
            wb.Write(fs)
        End Using
        ' The full path is what the tests pass to EscolherFicheiro.
        Return sFicheiro
    End Function

    ''' <summary>
    ''' A receipt row for external invoice 1001 of client C001, paid through account 1201, must be
    ''' posted as a REC document in the ERP and clear the pending entry of invoice FT/A/1/2026.
    ''' </summary>
    <Fact>
    Public Sub Recebimentos_ReciboPeloIsiDocFinanceiroELinhaEmDocRec()
        Using p As New Programa
            ' The order is fixed. The INI must exist before Abrir, whose main-window Load connects
            ' and prepares the tables, and GravarParametros inserts into one of those tables.
            p.EscreverIni()
            p.Abrir()
            p.GravarParametros()
            ' Account 1201 carries the bank data for the receipt. Column 9 of the row below names
            ' it, and the bank 0033 given here is what DocCcCab.BancoEmp must show.
            p.Executar("INSERT INTO isi_Imp_Contas (Conta,ModoPgt,Banco,Balcao,ContaBanco,SerieRec) VALUES ('1201','TRF','0033','0001','PT50000101','A')")
            ' Columns read by position: 1 date, 5 account 2111 + client, 7 discount, 8 external number, 9 account, 15 amount.
            Dim aCab As Object() = Enumerable.Range(0, 16).Select(Function(i) CObj("C" & i)).ToArray()
            ' Traced values: index 1 is 5 December 2026, because VB date literals are month/day.
            ' Index 5 is 2111 followed by client C001, and index 7 is the text "0". Index 8 is the
            ' number 1001, and index 15 is the text "11,07" with a comma decimal separator,
            ' asserted below as 11.07.
            Dim aRecibo As Object() = {"", #12/5/2026#, "", "", "", "2111C001", "", "0", 1001, "1201", "", "", "", "", "", "11,07"}
            Dim sFicheiro As String = Livro(p, {aCab, aRecibo})

            ' Both calls only subscribe to Application.Idle. They must be registered before
            ' p.Menu, which opens the window modally and does not return until it closes.
            Programa.EscolherFicheiro(sFicheiro)
            Programa.AoAbrir(Of FrmImportarRecibos)(Sub(f)
                                                        ' Any DialogForm shown after these clicks is
                                                        ' answered with sFicheiro by the handler registered
                                                        ' above. Close ends the modal loop so that p.Menu
                                                        ' can return.
                                                        Programa.Carregar(f, "Bt_Fic_Ar")
                                                        Programa.Carregar(f, "Bt_Conf")
                                                        f.Close()
                                                    End Sub)
            p.Menu("MensagensToolStripMenuItem")
            ' AoAbrir catches any exception thrown inside the action into Erros and closes the
            ' window, so this check comes before the data asserts.
            Assert.Empty(Programa.Erros)

            Assert.Contains("Operação terminada!", p.Mensagens)
            Dim dt As DataTable = p.Ler("SELECT DocInterno, Estado, TpDocERP, SerieERP, NoDocERP, Valor FROM isi_Imp_DocRec WHERE TpDocExterno='F' AND NoDocExterno=1001")
            ' FT/A/1/2026 is type FT, series A, number 1 and year 2026, the same keys the Pendente
            ' count uses at the end.
            Assert.Equal("FT/A/1/2026", dt.Rows(0)("DocInterno"))
            ' Estado 9 is the value every successful import in these tests asserts.
            Assert.Equal(9, CInt(dt.Rows(0)("Estado")))
            Assert.Equal(11.07D, CDec(dt.Rows(0)("Valor")))
            ' The log row's NoDocERP is passed as @p0 to find the REC header it points to.
            Dim dtRec As DataTable = p.Ler("SELECT Terceiro, ModoPag, BancoEmp, Valor FROM DocCcCab WHERE TpDoc='REC' AND NNumDoc=@p0", dt.Rows(0)("NoDocERP"))
            Assert.Equal("C001", dtRec.Rows(0)("Terceiro"))
            Assert.Equal("0033", dtRec.Rows(0)("BancoEmp"))
            Assert.Equal(11.07, CDbl(dtRec.Rows(0)("Valor")), 2)
            ' A count of 0 Pendente rows for that invoice means the receipt cleared it.
            Assert.Equal(0, CInt(p.Valor("SELECT COUNT(*) FROM Pendente WHERE TpDoc='FT' AND Serie='A' AND NNumDoc=1 AND Ano=2026")))
        End Using
    End Sub

    ''' <summary>
    ''' Pressing Bt_Conf before any file is loaded must do nothing, and a blank discount cell must
    ''' be stored as 0.
    ''' </summary>
    <Fact>
    Public Sub Recebimentos_ConfirmarSemFicheiroNadaFazEDescontoVazioValeZero()
        Using p As New Programa
            p.EscreverIni()
            p.Abrir()
            p.GravarParametros()
            p.Executar("INSERT INTO isi_Imp_Contas (Conta,ModoPgt,Banco,Balcao,ContaBanco,SerieRec) VALUES ('1201','TRF','0033','0001','PT50000101','A')")
            Dim aCab As Object() = Enumerable.Range(0, 16).Select(Function(i) CObj("C" & i)).ToArray()
            ' Index 7 is Nothing, so Livro creates that cell without a value.
            Dim aRecibo As Object() = {"", #12/5/2026#, "", "", "", "2111C001", "", Nothing, 1001, "1201", "", "", "", "", "", "11,07"}
            Dim sFicheiro As String = Livro(p, {aCab, aRecibo})

            Programa.EscolherFicheiro(sFicheiro)
            Programa.AoAbrir(Of FrmImportarRecibos)(Sub(f)
                                                        ' This first Bt_Conf has no file loaded. The single
                                                        ' message asserted below shows that it raised no
                                                        ' message box.
                                                        Programa.Carregar(f, "Bt_Conf")
                                                        Programa.Carregar(f, "Bt_Fic_Ar")
                                                        Programa.Carregar(f, "Bt_Conf")
                                                        f.Close()
                                                    End Sub)
            p.Menu("MensagensToolStripMenuItem")
            Assert.Empty(Programa.Erros)

            Assert.Equal({"Operação terminada!"}, p.Mensagens.ToArray())
            ' The Desconto=0 filter is part of the check. If the blank cell were stored any other
            ' way, no row would match, Valor would return Nothing, and CInt(Nothing) gives 0,
            ' which fails against 9.
            Assert.Equal(9, CInt(p.Valor("SELECT Estado FROM isi_Imp_DocRec WHERE TpDocExterno='F' AND NoDocExterno=1001 AND Desconto=0")))
        End Using
    End Sub

    ''' <summary>
    ''' The inventory import splits documents at 100 lines: 101 data rows must give one document of
    ''' 100 lines and a second document of 1 line.
    ''' </summary>
    <Fact>
    Public Sub Inventario_DocumentosDeAte100Linhas()
        Using p As New Programa
            p.EscreverIni()
            p.Abrir()
            p.GravarParametros()
            Dim lLinhas As New List(Of Object()) From {New Object() {"Artigo", "Qtd", "Custo"}}
            ' Exactly 100 A001 rows at cost 0.5 fill the first document to its limit, so the A008
            ' row is the 101st and must start a new document.
            For i As Integer = 1 To 100
                lLinhas.Add(New Object() {"A001", 1, 0.5})
            Next
            ' No cost, no stock: the last purchase price.
            lLinhas.Add(New Object() {"A008", 2, 0})
            Dim sFicheiro As String = Livro(p, lLinhas)

            Programa.EscolherFicheiro(sFicheiro)
            Programa.AoAbrir(Of FrmImportarInv)(Sub(f)
                                                    Programa.Carregar(f, "Bt_Fic_Ar")
                                                    Programa.Carregar(f, "Bt_Conf")
                                                    f.Close()
                                                End Sub)
            p.Menu("ToolStripMenuItem1")
            Assert.Empty(Programa.Erros)

            Assert.Contains("Operação terminada!", p.Mensagens)
            ' Lines are grouped per INV document and ordered by number, so row 0 is the first
            ' document. MAX(PrUnit) gives a document's price when all its lines share one price.
            Dim dt As DataTable = p.Ler("SELECT c.NNumDoc, COUNT(*) AS Linhas, MAX(l.PrUnit) AS Preco FROM DocGcCab c INNER JOIN DocGcLin l ON l.TpDocum=c.TpDoc AND l.Serie=c.Serie AND l.NNumDoc=c.NNumDoc AND l.Ano=c.Ano " &
                                        "WHERE c.TpDoc='INV' GROUP BY c.NNumDoc ORDER BY c.NNumDoc")
            Assert.Equal({100, 1}, dt.Rows.Cast(Of DataRow).Select(Function(r) CInt(r("Linhas"))).ToArray())
            Assert.Equal(0.5, CDbl(dt.Rows(0)("Preco")), 2)
            ' The 0.25 cannot come from the sheet, whose cost for A008 is 0.
            Assert.Equal(0.25, CDbl(dt.Rows(1)("Preco")), 2)
        End Using
    End Sub

    ''' <summary>
    ''' Three inventory paths are checked: Confirmar with no file, a document type the ERP refuses,
    ''' and numeric cells read under the en-US culture.
    ''' </summary>
    <Fact>
    Public Sub Inventario_SemFicheiroDocumentoRecusadoEDecimaisEmEnUS()
        Using p As New Programa
            p.EscreverIni()
            p.Abrir()
            p.GravarParametros()
            ' INX replaces INV in parameters row 1, so the first import fails with a message that
            ' names the type.
            p.Executar("UPDATE isi_Imp_Parametros SET TpDocInv='INX'")
            ' Quantity 2.5 and cost 0.75 are numeric cells, checked after the second run.
            Dim sFicheiro As String = Livro(p, {New Object() {"Artigo", "Qtd", "Custo"}, New Object() {"A001", 2.5, 0.75}})

            ' Confirmar before a file is chosen, with a document type the ERP refuses, and again
            ' once that import is over.
            Programa.EscolherFicheiro(sFicheiro)
            Programa.AoAbrir(Of FrmImportarInv)(Sub(f)
                                                    Programa.Carregar(f, "Bt_Conf")
                                                    Programa.Carregar(f, "Bt_Fic_Ar")
                                                    Programa.Carregar(f, "Bt_Conf")
                                                    Programa.Carregar(f, "Bt_Conf")
                                                    f.Close()
                                                End Sub)
            p.Menu("ToolStripMenuItem1")
            Assert.Empty(Programa.Erros)
            ' Four clicks produce exactly two messages: the first names INX and the second is the
            ' end-of-operation text.
            Assert.Equal(2, p.Mensagens.Count)
            Assert.Contains("INX", p.Mensagens(0))
            Assert.Equal("Operação terminada!", p.Mensagens(1))

            ' INV is restored so that the same file, still on disk, imports successfully on the
            ' second run.
            p.Executar("UPDATE isi_Imp_Parametros SET TpDocInv='INV'")
            ' en-US uses '.' as its decimal separator, yet the quantity and cost must still come
            ' out as 2.5 and 0.75. The Finally block restores the thread culture even if Menu
            ' throws, so later code on this thread keeps its culture.
            Dim oCultura As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-US")
            Try
                Programa.EscolherFicheiro(sFicheiro)
                Programa.AoAbrir(Of FrmImportarInv)(Sub(f)
                                                        Programa.Carregar(f, "Bt_Fic_Ar")
                                                        Programa.Carregar(f, "Bt_Conf")
                                                        f.Close()
                                                    End Sub)
                p.Menu("ToolStripMenuItem1")
            Finally
                Threading.Thread.CurrentThread.CurrentCulture = oCultura
            End Try
            Assert.Empty(Programa.Erros)
            ' The TpDocum='INV' filter leaves out anything from the refused INX run.
            Dim dtLinha As DataTable = p.Ler("SELECT Quant, PrUnit FROM DocGcLin WHERE TpDocum='INV'")
            Assert.Equal(2.5, CDbl(dtLinha.Rows(0)("Quant")), 3)
            Assert.Equal(0.75, CDbl(dtLinha.Rows(0)("PrUnit")), 3)
        End Using
    End Sub

End Class
