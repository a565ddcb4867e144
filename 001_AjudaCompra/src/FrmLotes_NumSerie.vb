''' <summary>
''' A form that lists lot movements for a single document line in a read-only grid with a quantity
''' total. Callers must set insChave and inLotes before showing it, because Load calls Processa
''' straight away. Processa splits the key, fetches the rows through Cl_Dados, and then hands the
''' grid first to ActGrelha for look and behaviour and then to ActGrelhaCampos for binding and
''' column setup. If no rows come back, the user sees a message and the form closes itself.
''' </summary>
Public Class FrmLotes_NumSerie

#Region "Propriedades"
    Dim odados As New Cl_Dados
    ''' <summary>
    ''' Holds five fields separated by "/". The second, fourth and fifth are converted to Short,
    ''' Long and Short, so "A/3/B/120/1" gives ("A", 3, "B", 120, 1). Fewer parts, or text in those
    ''' three fields, throws an exception in Processa.
    ''' </summary>
    Public insChave As String
    Public inLotes As Boolean
    Public inNumSerie As Boolean

#End Region

#Region "Eventos do Form"

    Private Sub FrmLotes_NumSerie_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Centrar o Form
        Me.Top = (My.Computer.Screen.WorkingArea.Height \ 2) - (Me.Height \ 2)
        Me.Left = (My.Computer.Screen.WorkingArea.Width \ 2) - (Me.Width \ 2)

        Me.KeyPreview = True

        ' Runs before the form is first shown, so the data and the grid are ready when it appears.
        Processa()
    End Sub

    Public Sub Processa()
        Dim dt_RV As DataTable
        Dim linha() As String = Split(insChave, "/")

        ' When inLotes is False, nothing is loaded and the grid stays as the designer left it.
        If inLotes Then
            dt_RV = _
            odados.LerMovimentos_Lotes(linha(0), CShort(linha(1)), linha(2), CLng(linha(3)), CShort(linha(4)))
            If dt_RV.Rows.Count > 0 Then
                Grid.Visible = True
                ' Turns off add, remove and edit before binding, so the grid is only for viewing.
                ActGrelha(Grid, False, False, False)
                ActGrelhaCampos(dt_RV)
            Else
                MsgBox("Não existe informação para as condições solicitadas!", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Ajuda à Compra")
                ' Closing inside the Load handler ends the form, so an empty result never leaves a
                ' blank grid open.
                Me.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The Grid parameter hides the form's own Grid field, so these settings go to whichever
    ''' control is passed in.
    ''' </summary>
    Public Sub ActGrelha(ByVal Grid As Syncfusion.Windows.Forms.Grid.Grouping.GridGroupingControl, ByVal bPodeAdicionar As Boolean, ByVal bPodeApagar As Boolean, ByVal bPodeEditar As Boolean)
        With Grid
            .GridVisualStyles = Syncfusion.Windows.Forms.GridVisualStyles.Office2016Colorful
            .GridOfficeScrollBars = Syncfusion.Windows.Forms.OfficeScrollBars.Metro
            .EnableAutoSize = True
            .Table.DefaultRecordRowHeight = 20
            .Table.DefaultColumnHeaderRowHeight = 20
            .AllowedOptimizations = Syncfusion.Grouping.EngineOptimizations.Sorting
            .TableOptions.AllowSortColumns = False
            .TableOptions.ListBoxSelectionMode = SelectionMode.One
            .TableOptions.ListBoxSelectionColorOptions = Syncfusion.Windows.Forms.Grid.Grouping.GridListBoxSelectionColorOptions.ShowSelectionAlways
            .TableDescriptor.AllowEdit = bPodeEditar
            .TableDescriptor.AllowNew = bPodeAdicionar
            .TableDescriptor.AllowRemove = bPodeApagar
            .TopLevelGroupOptions.ShowCaption = False
            .BorderStyle = BorderStyle.None
            .BrowseOnly = True
        End With
    End Sub

    ''' <summary>
    ''' The table must contain the columns CodLot, VossLote and Quant. Column descriptors come from
    ''' the DataSource, so binding has to happen before they are looked up by name.
    ''' </summary>
    Public Sub ActGrelhaCampos(ByVal dtMov As DataTable)
        Dim sumtypeQuant As Syncfusion.Windows.Forms.Grid.Grouping.GridSummaryColumnDescriptor
        Dim rowDescriptor_1 As Syncfusion.Windows.Forms.Grid.Grouping.GridSummaryRowDescriptor
        With Grid
            .DataSource = dtMov
            .TableOptions.AllowSelection = Syncfusion.Windows.Forms.Grid.GridSelectionFlags.Row Or Syncfusion.Windows.Forms.Grid.GridSelectionFlags.AlphaBlend
            Grid.TableModel.Options.AlphaBlendSelectionColor = System.Drawing.Color.SlateGray
            .TopLevelGroupOptions.ShowCaption = False
            .TableDescriptor.Columns("CodLot").Width = 215
            .TableDescriptor.Columns("CodLot").HeaderText = "Código Lote"
            .TableDescriptor.Columns("CodLot").Appearance.AnyRecordFieldCell.HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Left
            .TableDescriptor.Columns("CodLot").Appearance.AnyRecordFieldCell.VerticalAlignment = Syncfusion.Windows.Forms.Grid.GridVerticalAlignment.Middle
            .TableDescriptor.Columns("VossLote").Width = 215
            .TableDescriptor.Columns("VossLote").HeaderText = "Vosso Lote"
            .TableDescriptor.Columns("VossLote").Appearance.AnyRecordFieldCell.HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Left
            .TableDescriptor.Columns("VossLote").Appearance.AnyRecordFieldCell.VerticalAlignment = Syncfusion.Windows.Forms.Grid.GridVerticalAlignment.Middle

            .TableDescriptor.Columns("Quant").Width = 100
            .TableDescriptor.Columns("Quant").HeaderText = "Quant."
            .TableDescriptor.Columns("Quant").Appearance.AnyRecordFieldCell.HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Center
            .TableDescriptor.Columns("Quant").Appearance.AnyRecordFieldCell.VerticalAlignment = Syncfusion.Windows.Forms.Grid.GridVerticalAlignment.Middle

            ' This three-section format covers positive, negative and zero values. Because the
            ' zero section is blank, a zero quantity shows as an empty cell.
            .TableDescriptor.Columns("Quant").Appearance.AnyRecordFieldCell.Format = "### ### ##0.00;-### ### ##0.00;  "

            .TableDescriptor.SummaryRows = Nothing
            sumtypeQuant = New Syncfusion.Windows.Forms.Grid.Grouping.GridSummaryColumnDescriptor()
            sumtypeQuant.DataMember = "Quant"
            ' Sum comes from the DoubleAggregate summary type set below, added up over the Quant
            ' values of all records.
            sumtypeQuant.Format = "{Sum:### ### ##0.00}"
            sumtypeQuant.Name = "Total"
            sumtypeQuant.SummaryType = Syncfusion.Grouping.SummaryType.DoubleAggregate
            sumtypeQuant.Appearance.AnySummaryCell.HorizontalAlignment = Syncfusion.Windows.Forms.Grid.GridHorizontalAlignment.Center
            ' The "Total" name here matches sumtypeQuant.Name, which is what ties this row to that
            ' column summary.
            rowDescriptor_1 = New Syncfusion.Windows.Forms.Grid.Grouping.GridSummaryRowDescriptor("row 1", "Total", sumtypeQuant)
            ' Paints the total row a light yellow, with RGB 255, 231, 162.
            rowDescriptor_1.Appearance.AnySummaryCell.Interior = New Syncfusion.Drawing.BrushInfo(System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(231, Byte), Integer), CType(CType(162, Byte), Integer)))
            .TableDescriptor.SummaryRows.Add(rowDescriptor_1)
        End With
    End Sub

    Private Sub Bt_sair_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_sair.Click
        Me.Close()
    End Sub

    Private Sub FrmLotes_NumSerie_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Never cancels, so every close request goes through, including the one from Processa.
        e.Cancel = False
    End Sub

#End Region

End Class
