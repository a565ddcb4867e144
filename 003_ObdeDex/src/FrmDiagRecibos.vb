' A dialog that loads rows for a chosen date range through Cl_Dados.LerDiagRecibos and shows them
' in a read-only Syncfusion grouping grid with a filter bar, and exports that grid to an Excel
' workbook with a heading block. Carrega drives a load: it turns the two date pickers into
' whole-day text bounds, fetches the table, then calls ActGrelha for look and permissions and
' ActGrelhaCampos for binding and column setup. Limpar and ActGrelhaCampos share the bLimpaFiltros
' flag, so record filters are cleared on the first bind after a reset and kept on later reloads.
' The Excel export writes the grid with the Syncfusion converter, then reopens the file with XlsIO
' to insert the heading rows.
Imports System.IO.FileStream
Imports System.Data
Public Class FrmDiagRecibos
    Dim bValidar As Boolean
    Dim myQueroSair As Boolean
    Dim oImportar As New Cl_Dados
    ''' <summary>
    ''' When True, the next ActGrelhaCampos clears the grid's record filters; it starts True, Limpar
    ''' sets it again, and ActGrelhaCampos turns it off after binding.
    ''' </summary>
    Dim bLimpaFiltros As Boolean = True
    Dim DtTemp As DataTable
    ''' <summary>
    ''' Created on the first bind and then reused, so the dynamic filter is wired to the grid only
    ''' once.
    ''' </summary>
    Dim myFilter As Syncfusion.GridHelperClasses.GridDynamicFilter

    Private Sub FrmDiagRecibos_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Set before the grid is first shown, so the grid's built-in texts come from the Localizer
        ' class.
        Syncfusion.Windows.Forms.LocalizationProvider.Provider = New Global.ObdeDex.Localizer
        ' Centres the form in the screen working area with integer division; for a working height
        ' of 1040 and a form height of 400, Top becomes 520 - 200 = 320.
        Me.Top = My.Computer.Screen.WorkingArea.Height \ 2 - Me.Height \ 2
        Me.Left = My.Computer.Screen.WorkingArea.Width \ 2 - Me.Width \ 2
        ' KeyPreview lets the form's KeyDown see Enter and Escape before the focused control does.
        Me.KeyPreview = True
        Limpar()
    End Sub
    Public Sub Limpar()
        dtp_PrData.Value = Now
        dtp_UltData.Value = Now
        Grid.Visible = False
        bLimpaFiltros = True
    End Sub
    Private Sub FrmDiagRecibos_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Enter moves focus to the next control; suppressing the key stops the focused control
        ' from also acting on it.
        If e.KeyData = Keys.Enter Then
            e.SuppressKeyPress = True
            SendKeys.Send("{TAB}")
            bValidar = True
        End If
        ' Escape moves focus back one control, because "+" is Shift in SendKeys, instead of
        ' closing the form.
        If e.KeyData = Keys.Escape Then
            e.SuppressKeyPress = True
            SendKeys.Send("+{TAB}")
            bValidar = True
        End If
    End Sub
    Private Sub Bt_sair_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Bt_sair.Click
        myQueroSair = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Closing is never cancelled here, whether it comes from the exit button or the window frame.
    ''' </summary>
    Private Sub FrmDiagRecibos_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        myQueroSair = True
        e.Cancel = False
    End Sub

    Private Sub Bt_cancelar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Bt_cancelar.Click
        Limpar()
        dtp_PrData.Select()
    End Sub
    Private Sub bt_Atual_Click(ByVal sender As Object, ByVal e As EventArgs) Handles bt_Atual.Click
        Carrega()
    End Sub
    Public Sub Carrega()
        Dim DataIni As String
        Dim DataFim As String

        ' Both bounds are text: the start is midnight of the first picker's day and the end is
        ' 23:59:59 of the second's, so picking the same day in both covers that whole day.
        DataIni = Format(dtp_PrData.Value, "yyyy-MM-dd 00:00:00")
        DataFim = Format(dtp_UltData.Value, "yyyy-MM-dd 23:59:59")

        DtTemp = oImportar.LerDiagRecibos(DataIni, DataFim)
        ' On an empty result, Limpar also resets both pickers to now and hides the grid before the
        ' message is shown.
        If DtTemp.Rows.Count > 0 Then
            Grid.Visible = True
            ActGrelha(Grid, False, False, False)
            ActGrelhaCampos(DtTemp)
        Else
            bValidar = False
            Grid.Visible = False
            Limpar()
            MsgBox("Não existe informação para as condições solicitadas!", vbInformation, "ObdeDex")
            dtp_PrData.Select()
        End If
    End Sub
    ''' <summary>
    ''' Carrega passes False for all three flags, so no rows can be added, removed or edited; the
    ''' Grid parameter hides the form field of the same name.
    ''' </summary>
    Public Sub ActGrelha(ByVal Grid As Syncfusion.Windows.Forms.Grid.Grouping.GridGroupingControl, ByVal bPodeAdicionar As Boolean, ByVal bPodeApagar As Boolean, ByVal bPodeEditar As Boolean)
        With Grid
            .GridVisualStyles = Syncfusion.Windows.Forms.GridVisualStyles.Office2016Colorful
            .EnableAutoSize = True
            .Table.DefaultRecordRowHeight = 20
            .Table.DefaultColumnHeaderRowHeight = 20
            .AllowedOptimizations = Syncfusion.Grouping.EngineOptimizations.DisableCounters
            ' Sorting is turned off and only one row can be selected at a time.
            .TableOptions.AllowSortColumns = False
            .TableOptions.ListBoxSelectionMode = SelectionMode.One
            .TableOptions.ListBoxSelectionColorOptions = Syncfusion.Windows.Forms.Grid.Grouping.GridListBoxSelectionColorOptions.ApplySelectionColor
            .TableDescriptor.AllowEdit = bPodeEditar
            .TableDescriptor.AllowNew = bPodeAdicionar
            .TableDescriptor.AllowRemove = bPodeApagar
            .TopLevelGroupOptions.ShowCaption = False
            .BorderStyle = BorderStyle.None
        End With
    End Sub
    Public Sub ActGrelhaCampos(ByVal DtTemp As DataTable)

        ' This uses the form's Grid field, while the DtTemp parameter hides the field of the same
        ' name.
        With Grid
            .DataSource = DtTemp
            .TableOptions.AllowSelection = Syncfusion.Windows.Forms.Grid.GridSelectionFlags.Row Or Syncfusion.Windows.Forms.Grid.GridSelectionFlags.AlphaBlend
            .TableModel.Options.AlphaBlendSelectionColor = Color.BlueViolet
            .TopLevelGroupOptions.ShowCaption = False
            ' Configura colunas
            If myFilter Is Nothing Then
                myFilter = New Syncfusion.GridHelperClasses.GridDynamicFilter
                myFilter.WireGrid(Me.Grid)
            End If
            ' - Dynamic Filter
            If bLimpaFiltros Then .TableDescriptor.RecordFilters.Clear()
            .TopLevelGroupOptions.ShowFilterBar = True
            Dim ColBC As Syncfusion.Windows.Forms.Grid.Grouping.GridColumnDescriptorCollectionEnumerator
            ColBC = .TableDescriptor.Columns.GetEnumerator
            ' Each column gets a filter-bar entry, but the custom-filter choice in that bar is
            ' turned off.
            While ColBC.MoveNext
                With ColBC.Current
                    .AllowFilter = True
                    .FilterRowOptions.AllowCustomFilter = False
                End With
            End While
            bLimpaFiltros = False

            ' These column names must be present in the table LerDiagRecibos returns, because each
            ' one is looked up by name.
            .TableDescriptor.Columns("DocExterno").Width = 100
            .TableDescriptor.Columns("DocExterno").HeaderText = "Doc.Externo"
            .TableDescriptor.Columns("DocExterno").Appearance.AnyRecordFieldCell.HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Left
            .TableDescriptor.Columns("DocExterno").Appearance.AnyRecordFieldCell.VerticalAlignment = Syncfusion.Windows.Forms.Grid.GridVerticalAlignment.Middle
            .TableDescriptor.Columns("DocInterno").Width = 150
            .TableDescriptor.Columns("DocInterno").HeaderText = "Doc.Interno"
            .TableDescriptor.Columns("DocInterno").Appearance.AnyRecordFieldCell.HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Left
            .TableDescriptor.Columns("DocInterno").Appearance.AnyRecordFieldCell.VerticalAlignment = Syncfusion.Windows.Forms.Grid.GridVerticalAlignment.Middle
            .TableDescriptor.Columns("DataDoc").Width = 80
            .TableDescriptor.Columns("DataDoc").HeaderText = "Data Doc."
            ' Only the date part is shown, so the time part of DataDoc is hidden.
            .TableDescriptor.Columns("DataDoc").Appearance.AnyRecordFieldCell.Format = "dd-MM-yyyy"
            .TableDescriptor.Columns("DataDoc").Appearance.AnyRecordFieldCell.HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Left
            .TableDescriptor.Columns("DataDoc").Appearance.AnyRecordFieldCell.VerticalAlignment = Syncfusion.Windows.Forms.Grid.GridVerticalAlignment.Middle
            .TableDescriptor.Columns("DataDoc").Appearance.AnyRecordFieldCell.ShowButtons = Syncfusion.Windows.Forms.Grid.GridShowButtons.Hide
            .TableDescriptor.Columns("Terceiro").Width = 80
            .TableDescriptor.Columns("Terceiro").HeaderText = "Cliente"
            .TableDescriptor.Columns("Terceiro").Appearance.AnyRecordFieldCell.HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Terceiro").Appearance.AnyRecordFieldCell.VerticalAlignment = Syncfusion.Windows.Forms.Grid.GridVerticalAlignment.Middle
            .TableDescriptor.Columns("Nome").Width = 200
            .TableDescriptor.Columns("Nome").HeaderText = "Nome Cliente"
            .TableDescriptor.Columns("Nome").Appearance.AnyRecordFieldCell.HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Nome").Appearance.AnyRecordFieldCell.VerticalAlignment = Syncfusion.Windows.Forms.Grid.GridVerticalAlignment.Middle

            .TableDescriptor.Columns("Valor").Width = 80
            .TableDescriptor.Columns("Valor").HeaderText = "Valor"
            .TableDescriptor.Columns("Valor").Appearance.AnyRecordFieldCell.HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Center
            .TableDescriptor.Columns("Valor").Appearance.AnyRecordFieldCell.VerticalAlignment = Syncfusion.Windows.Forms.Grid.GridVerticalAlignment.Middle
            ' The concatenation gives three sections: positive values, an empty negative section,
            ' and a zero section that shows a blank, so a zero amount appears as an empty cell.
            .TableDescriptor.Columns("Valor").Appearance.AnyRecordFieldCell.Format = "### ### ##0.00;" & ";' '"

            .TableDescriptor.Columns("DocERP").Width = 150
            .TableDescriptor.Columns("DocERP").HeaderText = "Doc.ERP"
            .TableDescriptor.Columns("DocERP").Appearance.AnyRecordFieldCell.HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Left
            .TableDescriptor.Columns("DocERP").Appearance.AnyRecordFieldCell.VerticalAlignment = Syncfusion.Windows.Forms.Grid.GridVerticalAlignment.Middle
            .TableDescriptor.Columns("DescrErro").Width = 260
            .TableDescriptor.Columns("DescrErro").HeaderText = "Erro"
            .TableDescriptor.Columns("DescrErro").Appearance.AnyRecordFieldCell.HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Left
            .TableDescriptor.Columns("DescrErro").Appearance.AnyRecordFieldCell.VerticalAlignment = Syncfusion.Windows.Forms.Grid.GridVerticalAlignment.Middle
        End With
        ' Impede Alteração Células
        Dim ColRO As Syncfusion.Windows.Forms.Grid.Grouping.GridColumnDescriptorCollectionEnumerator
        ' Each column is also marked ReadOnly, so no cell can be edited even if editing is turned
        ' on again through the descriptor.
        ColRO = Grid.TableDescriptor.Columns.GetEnumerator
        While ColRO.MoveNext
            With ColRO.Current
                .ReadOnly = True
            End With
        End While
    End Sub
    Private Sub Bt_Excel_Click(sender As Object, e As EventArgs) Handles Bt_Excel.Click
        ' A cancelled dialog returns Nothing, which VB compares as equal to "", so the extension
        ' logic and the export are both skipped.
        Dim FicEcel = OpenFile_Excel()
        Dim Len = Split(FicEcel, ".")

        If FicEcel <> "" Then
            ' The last part after a dot is the extension; for example "C:\my.dir\recibos" ends in
            ' "dir\recibos", so ".xlsx" is appended, and "a.XLS" is kept as it is.
            If UBound(Len) >= 1 Then
                If UCase(Len(UBound(Len))) = "XLS" Or UCase(Len(UBound(Len))) = "XLSX" Then
                Else
                    FicEcel = FicEcel + ".xlsx"
                End If
            Else
                FicEcel = FicEcel + ".xlsx"
            End If
        End If

        ' The converter first writes the grid, with its styles, to the chosen path, and that file
        ' is then reopened below to add the heading.
        Dim ExGr As New Syncfusion.GroupingGridExcelConverter.GridGroupingExcelConverterControl
        Try
            If Not FicEcel = "" Then
                ExGr.ExportStyle = True
                Dim Op As New Syncfusion.GroupingGridExcelConverter.ExcelExportingOptions()
                ExGr.ExportToExcel(Grid, FicEcel, Op)
                Using ExcelEngine As New Syncfusion.XlsIO.ExcelEngine()

                    'Instantiate the Excel application object
                    Dim application As Syncfusion.XlsIO.IApplication = ExcelEngine.Excel
                    Dim workbook As Syncfusion.XlsIO.IWorkbook = application.Workbooks.Open(FicEcel, Syncfusion.XlsIO.ExcelOpenType.Automatic)
                    Dim worksheet = workbook.Worksheets(0)
                    worksheet.Name = "Recibos"
                    ' Five inserts at row 1 push the exported grid down to start at row 6, which
                    ' leaves rows 1 to 5 free for the title, the date range and the print time.
                    worksheet.InsertRow(1)
                    worksheet.InsertRow(1)
                    worksheet.InsertRow(1)
                    worksheet.InsertRow(1)
                    worksheet.InsertRow(1)
                    ' Título
                    worksheet.Range("A1:I1").Value = "Log Importação de Recibos"
                    worksheet.Range("A1:I1").Merge()
                    worksheet.Range("A1:I1").HorizontalAlignment = Syncfusion.XlsIO.ExcelHAlign.HAlignCenter
                    With worksheet.Range("A1:I1")
                        .EntireRow.CellStyle.Font.Size = 20
                        .EntireRow.CellStyle.Font.Bold = True
                    End With
                    ' Row 3 shows the picker dates as they are now, which may differ from the
                    ' range last loaded if the user changed them after loading.
                    worksheet.Range("A3:I3").Value = Format(dtp_PrData.Value, "dd-MM-yyyy") & " a " & Format(dtp_UltData.Value, "dd-MM-yyyy")
                    worksheet.Range("A3:I3").Merge()
                    worksheet.Range("A3:I3").HorizontalAlignment = Syncfusion.XlsIO.ExcelHAlign.HAlignCenter
                    With worksheet.Range("A3:I3")
                        .EntireRow.CellStyle.Font.Size = 14
                        .EntireRow.CellStyle.Font.Bold = True
                    End With
                    worksheet.Range("A5:A5").Value = "Data Emissão: " & Format(Now, "dd-MM-yyyy HH:mm:ss")
                    ' The workbook is saved over the file the converter just wrote and is then
                    ' opened with its default application through the shell.
                    workbook.SaveAs(FicEcel)
                    Process.Start(New ProcessStartInfo(FicEcel) With {.UseShellExecute = True})
                End Using
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "ObdeDex")
        End Try
    End Sub
    Function OpenFile_Excel() As String
        ' An open-file dialog is used as a save picker: CheckFileExists is False, so a new file
        ' name can be typed.
        Dim D1 As New OpenFileDialog
        With D1
            .AddExtension = True
            .Filter = "Excel |*.xls*"
            .Multiselect = False
            .Title = "Selecione um Ficheiro"
            .CheckFileExists = False
            .CheckPathExists = True
            .FileName = ""
        End With
        If (D1.ShowDialog = Windows.Forms.DialogResult.OK) Then
            Return D1.FileName

        Else
            ' Returns Nothing on cancel; Bt_Excel_Click treats that the same as an empty name.
            Return Nothing
        End If
    End Function
End Class
