Imports Syncfusion.GroupingGridExcelConverter
Imports Syncfusion.Windows.Forms.Grid.Grouping
Imports Syncfusion.XlsIO
Imports Xunit

Public Class ExcelTests

    <Fact>
    Public Sub Excel_GrelhaParaXlsxComCabecalho_E_TabelaParaXls()
        Dim sPasta As String = IO.Path.Combine(IO.Path.GetTempPath(), "sf_" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(sPasta)
        Try
            ' .xlsx: a grelha é exportada, reaberta, ganha duas linhas de título e é gravada.
            Dim sXlsx As String = IO.Path.Combine(sPasta, "grelha.xlsx")
            Using grid As New GridGroupingControl
                grid.DataSource = GrelhaTests.Artigos()
                grid.TableDescriptor.VisibleColumns.Remove("Nome")
                grid.TableDescriptor.Columns("Codigo").HeaderText = "Artigo"
                Dim conv As New GridGroupingExcelConverterControl With {.ExportStyle = True}
                conv.ExportToExcel(grid, sXlsx, New ExcelExportingOptions)
            End Using
            Using eng As New ExcelEngine
                Dim wb As IWorkbook = eng.Excel.Workbooks.Open(sXlsx, ExcelOpenType.Automatic)
                Dim ws As IWorksheet = wb.Worksheets(0)
                ws.Name = "Lista"
                ws.InsertRow(1)
                ws.InsertRow(1)
                ws.Range("A1:B1").Value = "Título"
                ws.Range("A1:B1").Merge()
                ws.Range("A1:B1").HorizontalAlignment = ExcelHAlign.HAlignCenter
                ws.Range("A1:B1").EntireRow.CellStyle.Font.Bold = True
                wb.SaveAs(sXlsx)
                wb.Close()
            End Using
            Using eng As New ExcelEngine
                Dim wb As IWorkbook = eng.Excel.Workbooks.Open(sXlsx)
                Dim ws As IWorksheet = wb.Worksheets(0)
                Assert.Equal("Lista", ws.Name)
                Assert.Equal("Título", ws.Range("A1").Value)
                Dim dt As DataTable = ws.ExportDataTable(ws.Range("A3:B6"), ExcelExportDataTableOptions.ColumnNames)
                Assert.Equal({"Artigo", "Quant"}, dt.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName).ToArray())
                Assert.Equal(3, dt.Rows.Count)
                Assert.Equal("B1", CStr(dt.Rows(2)("Artigo")))
                Assert.Equal(7.5, CDbl(dt.Rows(2)("Quant")))
            End Using
            Using npoiWb As NPOI.SS.UserModel.IWorkbook = NPOI.SS.UserModel.WorkbookFactory.Create(sXlsx)
                Dim sh As NPOI.SS.UserModel.ISheet = npoiWb.GetSheetAt(0)
                Assert.Equal(1, sh.NumMergedRegions)
                Assert.True(sh.GetRow(0).GetCell(0).CellStyle.GetFont(npoiWb).IsBold)
            End Using

            ' .xls: uma tabela é escrita num livro novo de formato 97-2003 e lida de volta.
            Dim sXls As String = IO.Path.Combine(sPasta, "tabela.xls")
            Using eng As New ExcelEngine
                eng.Excel.DefaultVersion = ExcelVersion.Excel97to2003
                Dim wb As IWorkbook = eng.Excel.Workbooks.Create(1)
                Dim ws As IWorksheet = wb.Worksheets(0)
                ws.Name = "Documentos"
                ws.ImportDataTable(GrelhaTests.Artigos(), True, 1, 1)
                ws.Range("C2:C4").NumberFormat = "0.00"
                wb.SaveAs(sXls)
                wb.Close()
            End Using
            Using eng As New ExcelEngine
                Dim wb As IWorkbook = eng.Excel.Workbooks.Open(sXls)
                Dim ws As IWorksheet = wb.Worksheets(0)
                Dim dt As DataTable = ws.ExportDataTable(ws.UsedRange, ExcelExportDataTableOptions.ColumnNames Or ExcelExportDataTableOptions.DetectColumnTypes)
                Assert.Equal(3, dt.Rows.Count)
                Assert.Equal(GetType(Double), dt.Columns("Quant").DataType)
                Assert.Equal("Porca", CStr(dt.Rows(1)("Nome")))
                Assert.Equal(5.0, CDbl(dt.Rows(1)("Quant")))
                wb.Close()
            End Using
            Using npoiWb As NPOI.SS.UserModel.IWorkbook = NPOI.SS.UserModel.WorkbookFactory.Create(sXls)
                Assert.IsType(Of NPOI.HSSF.UserModel.HSSFWorkbook)(npoiWb)
                Assert.Equal("0.00", npoiWb.GetSheetAt(0).GetRow(2).GetCell(2).CellStyle.GetDataFormatString())
            End Using
        Finally
            IO.Directory.Delete(sPasta, True)
        End Try
    End Sub

End Class
