' Stand-in for Syncfusion's grid-to-Excel converter (GridGroupingExcelConverterControl), written
' from the suite's callers: it writes the grid's visible columns and filtered records, in the order
' shown, to an .xls or .xlsx file (by its extension) through NPOI.

Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel
Imports NPOI.XSSF.UserModel
Imports Syncfusion.Windows.Forms.Grid.Grouping

Namespace Syncfusion.GridExcelConverter

    Public Class GridGroupingExcelConverterBase
        Public Enum ExportingMode
            Grid = 0
        End Enum

        Public Property ExportMode As ExportingMode
        ''' <summary>Cabeçalhos a negrito e larguras das colunas da grelha.</summary>
        Public Property ExportStyle As Boolean
    End Class

End Namespace

Namespace Syncfusion.GroupingGridExcelConverter

    Public Class ExcelExportingOptions
    End Class

    Public Class QueryExportCellRangeEventArgs
        Inherits EventArgs
    End Class

    Public Class GridGroupingExcelConverterControl
        Inherits Global.Syncfusion.GridExcelConverter.GridGroupingExcelConverterBase

        ''' <summary>
        ''' The options argument is never read, and neither is the inherited ExportMode: the output
        ''' is always the visible columns, a header row and the filtered records in one sheet named
        ''' "Sheet1". Syncfusion's converter takes its export settings from these.
        ''' </summary>
        Public Sub ExportToExcel(ByVal grid As GridGroupingControl, ByVal fileName As String, ByVal options As ExcelExportingOptions)
            Dim wb As IWorkbook
            If IO.Path.GetExtension(fileName).ToLowerInvariant() = ".xls" Then wb = New HSSFWorkbook() Else wb = New XSSFWorkbook()
            Dim sh As ISheet = wb.CreateSheet("Sheet1")
            Dim cols As List(Of DataGridViewColumn) = grid.ColunasVisiveis()
            Dim negrito As ICellStyle = wb.CreateCellStyle()
            Dim letra As IFont = wb.CreateFont()
            letra.IsBold = True
            negrito.SetFont(letra)
            Dim estilosData As New Dictionary(Of String, ICellStyle)

            Dim cab As IRow = sh.CreateRow(0)
            For c As Integer = 0 To cols.Count - 1
                Dim cel As ICell = cab.CreateCell(c)
                cel.SetCellValue(cols(c).HeaderText)
                If ExportStyle Then
                    cel.CellStyle = negrito
                    sh.SetColumnWidth(c, Math.Min(cols(c).Width * 256 \ 7, 255 * 256))
                End If
            Next
            Dim r As Integer = 1
            For Each drv As DataRowView In grid.RegistosFiltrados()
                Dim linha As IRow = sh.CreateRow(r)
                For c As Integer = 0 To cols.Count - 1
                    Dim v As Object = drv(cols(c).DataPropertyName)
                    Dim cel As ICell = linha.CreateCell(c)
                    If IsDBNull(v) Then Continue For
                    If TypeOf v Is Date Then
                        ' O formato de data da coluna, em notação do Excel (mês em minúsculas).
                        Dim sFmt As String = cols(c).DefaultCellStyle.Format
                        sFmt = If(sFmt = "" OrElse Not sFmt.Contains("y"), "dd-mm-yyyy", sFmt.Replace("M", "m").Replace("H", "h"))
                        If Not estilosData.ContainsKey(sFmt) Then
                            estilosData(sFmt) = wb.CreateCellStyle()
                            estilosData(sFmt).DataFormat = wb.CreateDataFormat().GetFormat(sFmt)
                        End If
                        cel.SetCellValue(CDate(v))
                        cel.CellStyle = estilosData(sFmt)
                    ElseIf TypeOf v Is Boolean Then
                        cel.SetCellValue(CBool(v))
                    ElseIf TypeOf v Is String Then
                        cel.SetCellValue(CStr(v))
                    ElseIf IsNumeric(v) Then
                        cel.SetCellValue(Convert.ToDouble(v))
                    Else
                        cel.SetCellValue(v.ToString())
                    End If
                Next
                r += 1
            Next
            Using fs As New IO.FileStream(fileName, IO.FileMode.Create, IO.FileAccess.Write)
                wb.Write(fs)
            End Using
            wb.Close()
        End Sub
    End Class

End Namespace
