' Exports the form's grid to an Excel workbook and then adds a header block. The button handler
' gets a file name from OpenFile_Excel and forces an xls or xlsx extension. It writes the grid
' with its styles, then reopens the file with XlsIO to add the company name, a merged title and
' the emission time above the data, saves it and opens it. The company name comes from the shared
' sNomeEmpresa, which LerEmpresa fills, so LerEmpresa must run first for the name to appear.
Imports ISI.Geral

Imports System.IO
Imports Syncfusion.GridConverter.Windows 'Conversao Excel Syncfusion
Imports Syncfusion.GridHelperClasses.Windows
Imports Syncfusion.GroupingGridExcelConverter
Imports Syncfusion.Windows.Forms.Grid.Grouping


Partial Public Class FrmAjuda
    Inherits System.Windows.Forms.Form


#Region "EVENTOS"

    Private Sub Bt_Excel_Click(sender As Object, e As EventArgs) Handles Bt_Excel.Click

        Dim dtExcel As New DataTable
        Dim sNomeFicheiro As String
        Dim bOK As Boolean = True

        Dim nomes() As String

        sNomeFicheiro = OpenFile_Excel()
        ' The last dot-separated piece is treated as the extension: "C:\dados\lista" gets ".xlsx"
        ' appended, "lista.csv" becomes "lista.csv.xlsx", and "lista.XLS" is kept because the
        ' check uses UCase.
        nomes = Split(sNomeFicheiro, ".")

        ' A cancelled dialog returns Nothing, which VB compares equal to an empty string, so
        ' nothing is exported.
        If sNomeFicheiro <> "" Then
            If UBound(nomes) >= 1 Then
                If UCase(nomes(UBound(nomes))) = "XLS" Or UCase(nomes(UBound(nomes))) = "XLSX" Then
                Else
                    sNomeFicheiro = sNomeFicheiro & ".xlsx"
                End If
            Else
                sNomeFicheiro = sNomeFicheiro & ".xlsx"
            End If
        End If

        Dim ExcelConverter As New GridGroupingExcelConverterControl

        Try
            If sNomeFicheiro <> "" Then
                ExcelConverter.ExportStyle = True

                Dim options As New ExcelExportingOptions

                ExcelConverter.ExportToExcel(Grid, sNomeFicheiro, options)

                ' Open excel file, insert the header rows and save the document.
                Using excelEngine As New Syncfusion.XlsIO.ExcelEngine

                    Dim xlApp As Syncfusion.XlsIO.IApplication = excelEngine.Excel
                    Dim Workbook As Syncfusion.XlsIO.IWorkbook = xlApp.Workbooks.Open(sNomeFicheiro)

                    Dim XlSheet As Syncfusion.XlsIO.IWorksheet = Workbook.Worksheets(0)

                    XlSheet.Name = "Ajuda Compra"

                    ' Inserting seven rows at row 1 moves the exported grid's first row down to
                    ' row 8, leaving rows 1 to 7 for the header.
                    XlSheet.InsertRow(1)
                    XlSheet.InsertRow(1)
                    XlSheet.InsertRow(1)
                    XlSheet.InsertRow(1)
                    XlSheet.InsertRow(1)
                    XlSheet.InsertRow(1)
                    XlSheet.InsertRow(1)

                    ' Only A1 gets the company name, but the font settings apply to the whole of
                    ' row 1.
                    XlSheet.Range("A1:A1").Value = sNomeEmpresa

                    With XlSheet.Range("A1:A1")
                        'Set value to bold
                        .EntireRow.CellStyle.Font.Size = 16
                        .EntireRow.CellStyle.Font.Bold = True
                    End With

                    XlSheet.Range("A2:V2").Value = "Ajuda à Compra"
                    XlSheet.Range("A2:V2").Merge()
                    XlSheet.Range("A2:V2").HorizontalAlignment = Syncfusion.XlsIO.ExcelHAlign.HAlignCenter

                    With XlSheet.Range("A2:V2")
                        'Set value to bold
                        .EntireRow.CellStyle.Font.Size = 20
                        .EntireRow.CellStyle.Font.Bold = True
                    End With


                    ' The timestamp is taken when the header is written, just before saving.
                    XlSheet.Range("A6:A6").Value = "Data Emissão: " & Format(Now, "dd-MM-yyyy HH:mm:ss")

                    ' Save the excel file.
                    Workbook.SaveAs(sNomeFicheiro)
                    System.Diagnostics.Process.Start(New ProcessStartInfo(sNomeFicheiro) With {.UseShellExecute = True})


                End Using

            End If
        Catch ex As Exception
            ' Any failure in export, reopen, save or launch is shown in a message box, and the
            ' handler ends without rethrowing.
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Ajuda à Compra")
        End Try

    End Sub

#End Region

#Region "FUNCOES"


    Public Function OpenFile_Excel() As String

        Dim dlgOFExcel As New OpenFileDialog
        Dim result As Windows.Forms.DialogResult


        With dlgOFExcel
            .AddExtension = True
            .Filter = "Excel" & " |*.xls*"
            .Multiselect = False
            .Title = "Selecione um Ficheiro"
            ' The file is not required to exist, so the open dialog also lets the user type a new
            ' name to create.
            .CheckFileExists = False
            .CheckPathExists = True
            .FileName = ""
        End With

        result = dlgOFExcel.ShowDialog

        If result = Windows.Forms.DialogResult.OK Then
            Return dlgOFExcel.FileName
        Else
            Return Nothing
        End If

    End Function

    Public Sub LerEmpresa()

        Dim dtEmpresa As DataTable

        dtEmpresa = oDados.LerEmpresa()

        ' With no company row the name becomes empty, and the header's first cell is left blank.
        If dtEmpresa.Rows.Count > 0 Then
            sNomeEmpresa = dtEmpresa.Rows(0).Item("Nome").ToString
        Else
            sNomeEmpresa = ""
        End If

    End Sub

#End Region

End Class
