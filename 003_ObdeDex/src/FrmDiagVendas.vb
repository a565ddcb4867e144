' Shows a read-only master-detail grid of sales or purchase documents for a chosen date range.
' Load centres the form, picks the title from inOp and calls Limpar, which resets the dates and
' hides the grid. The refresh button runs Carrega: it reads header rows through Cl_Dados and, only
' when some exist, reads line rows too. It then styles the grid with ActGrelha and binds both
' tables with ActGrelhaCampos. The bLimpaFiltros flag, set by Limpar and cleared after each bind,
' decides whether existing record filters are wiped on the next load.
Imports Syncfusion.Grouping
Imports Syncfusion.Windows.Forms.Grid
Imports Syncfusion.Windows.Forms.Grid.Grouping
Imports Syncfusion.GridHelperClasses
Imports Syncfusion.Windows.Forms
Public Class FrmDiagVendas
    ''' <summary>
    ''' Set to True whenever Enter or Escape moves focus, and to False when a load finds no header
    ''' rows.
    ''' </summary>
    Private bValidar As Boolean

    ''' <summary>
    ''' Set to True on both exit paths, the exit button and the Closing handler.
    ''' </summary>
    Private myQueroSair As Boolean
    ''' <summary>
    ''' Data-access object that Carrega uses to read the header table and the line table for the
    ''' date range.
    ''' </summary>
    Private oImportar As New Cl_Dados
    ''' <summary>
    ''' While True, the next ActGrelhaCampos clears record filters. Limpar sets it and each bind
    ''' clears it, so filters chosen in the filter bar survive repeated refreshes until Limpar runs
    ''' again.
    ''' </summary>
    Dim bLimpaFiltros As Boolean = True
    ''' <summary>
    ''' Must be set by the caller before the form loads. A value of 1 gives the purchases title and
    ''' any other value the sales title. It is also passed to both data reads.
    ''' </summary>
    Public inOp As Short

    Private Sub FrmDiagVendas_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim LocalProvider As Syncfusion.Windows.Forms.ILocalizationProvider

        ' Assigned to the shared Syncfusion LocalizationProvider before the grid is used, so grid
        ' texts come from Localizer.
        LocalProvider = New Localizer
        LocalizationProvider.Provider = LocalProvider

        ' Integer division centres the form in the working area. For example, a height of 1040 and
        ' a form of 600 give 520 - 300 = 220.
        Me.Top = My.Computer.Screen.WorkingArea.Height \ 2 - Me.Height \ 2
        Me.Left = My.Computer.Screen.WorkingArea.Width \ 2 - Me.Width \ 2
        ' Lets the form's KeyDown see keys before the focused control does, which the Enter/Escape
        ' navigation below depends on.
        KeyPreview = True
        If inOp = 1 Then
            Me.Text = "Diagnóstico de Compras"
        Else
            Me.Text = "Diagnóstico de Vendas"
        End If

        ' Starts with today's dates and a hidden grid, so nothing is read until the user asks.
        Limpar()

    End Sub
    ''' <summary>
    ''' Resets both pickers to the current date and time, hides the grid and arms filter clearing.
    ''' Load, cancel and an empty result all call it.
    ''' </summary>
    Public Sub Limpar()

        dtp_PrData.Value = Now
        dtp_UltData.Value = Now
        Grid.Visible = False
        bLimpaFiltros = True
    End Sub
    Private Sub Bt_cancelar_Click(sender As Object, e As EventArgs) Handles Bt_cancelar.Click
        Limpar()
        ' Returns focus to the first date so the user can enter a new range.
        dtp_PrData.Select()

    End Sub

    Private Sub Bt_sair_Click(sender As Object, e As EventArgs) Handles Bt_sair.Click
        myQueroSair = True
        Close()
    End Sub

    Private Sub FrmDiagVendas_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        myQueroSair = True
        ' Never vetoes closing.
        e.Cancel = False

    End Sub
    ''' <summary>
    ''' Enter acts as Tab and Escape as Shift+Tab. SuppressKeyPress stops the key from reaching the
    ''' focused control, so Escape moves focus back instead of doing anything else.
    ''' </summary>
    Private Sub FrmDiagVendas_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyData = Keys.Enter Then
            e.SuppressKeyPress = True
            SendKeys.Send("{TAB}")
            bValidar = True
        End If
        If e.KeyData = Keys.Escape Then
            e.SuppressKeyPress = True
            SendKeys.Send("+{TAB}")
            bValidar = True
        End If
    End Sub

    Private Sub bt_Atual_Click(sender As Object, e As EventArgs) Handles bt_Atual.Click
        Carrega()
    End Sub

    ''' <summary>
    ''' Reads and shows the documents between the two picker dates. When there are no header rows,
    ''' it resets the form instead of showing an empty grid.
    ''' </summary>
    Public Sub Carrega()
        Dim DtCab As DataTable
        Dim DtLin As DataTable
        Dim strData1, strData2 As String
        ' The fixed time parts make the range cover whole days. Picking the 3rd and the 5th gives
        ' "…-03 00:00:00" through "…-05 23:59:59". No check orders the two dates; they are passed
        ' as chosen.
        strData1 = Format(dtp_PrData.Value, "yyyy-MM-dd 00:00:00")
        strData2 = Format(dtp_UltData.Value, "yyyy-MM-dd 23:59:59")
        DtCab = oImportar.LerDiagVendasCab(strData1, strData2, inOp)
        ' Line rows are read only when at least one header row exists.
        If DtCab.Rows.Count > 0 Then
            DtLin = oImportar.LerDiagVendasLin(strData1, strData2, inOp)

            Grid.Visible = True
            ' All three flags are False, so the parent table cannot be edited, added to or deleted
            ' from.
            ActGrelha(Grid, False, False, False)
            ActGrelhaCampos(DtCab, DtLin)
        Else
            ' Empty result: reset the form, tell the user, and put focus back on the first date.
            bValidar = False
            Grid.Visible = False
            Limpar()
            MsgBox("Não existe informação para as condições solicitadas!", vbInformation, "ObdeDex")
            dtp_PrData.Select()
        End If

    End Sub

    ''' <summary>
    ''' Applies the visual style, row heights, single-row selection and the add/delete/edit
    ''' permissions to the top-level table of the grid passed in. That parameter shadows the form's
    ''' own Grid field.
    ''' </summary>
    Public Sub ActGrelha(ByVal Grid As GridGroupingControl, ByVal bPodeAdicionar As Boolean, ByVal bPodeApagar As Boolean, ByVal bPodeEditar As Boolean)

        With Grid
            .GridVisualStyles = GridVisualStyles.Metro
            .EnableAutoSize = True
            .Table.DefaultRecordRowHeight = 20
            .Table.DefaultColumnHeaderRowHeight = 20
            .AllowedOptimizations = EngineOptimizations.DisableCounters
            .TableOptions.AllowSortColumns = False
            .TableOptions.ListBoxSelectionMode = SelectionMode.One
            .TableOptions.ListBoxSelectionColorOptions = GridListBoxSelectionColorOptions.ApplySelectionColor
            .TableDescriptor.AllowEdit = bPodeEditar
            .TableDescriptor.AllowNew = bPodeAdicionar
            .TableDescriptor.AllowRemove = bPodeApagar
            .TopLevelGroupOptions.ShowCaption = False
            .BorderStyle = BorderStyle.None
        End With
    End Sub
    ''' <summary>
    ''' Binds DtCab as the parent list and DtLin as the child list "Linhas". Sets up filtering and
    ''' then styles, hides and locks the columns of both levels.
    ''' </summary>
    Public Sub ActGrelhaCampos(ByVal DtCab As DataTable, ByVal DtLin As DataTable)
        Dim tableLinhas As GridTableDescriptor

        ' First, remove any existing data sources for the table descriptor prior to setting new data sources
        Grid.DataSource = Nothing
        ' Set up the relationships (if it not set up in the designer)
        ' Then add as many relationships as you want
        ' The following example adds a relation between the table descriptor and the child table named "Linhas"
        ' Then binds the relations to the DataSource

        Grid.DataSource = DtCab
        ' Rows are joined as master-details: a header row shows the line rows whose TpDocExterno,
        ' NoDocExterno and Terceiro all match its own. Both tables therefore need those three
        ' columns.
        Dim myRelationDescriptor As GridRelationDescriptor = New GridRelationDescriptor()
        myRelationDescriptor.ChildTableName = "Linhas"
        myRelationDescriptor.RelationKind = Syncfusion.Grouping.RelationKind.RelatedMasterDetails
        myRelationDescriptor.RelationKeys.Add("TpDocExterno", "TpDocExterno")
        myRelationDescriptor.RelationKeys.Add("NoDocExterno", "NoDocExterno")
        myRelationDescriptor.RelationKeys.Add("Terceiro", "Terceiro")
        Grid.TableDescriptor.Relations.Add(myRelationDescriptor)
        ' You can also add your child lists here
        Grid.Engine.SourceListSet.Add("MyParentTable", DtCab)
        Grid.Engine.SourceListSet.Add("Linhas", DtLin)

        With Grid
            .TableOptions.AllowSelection = GridSelectionFlags.Row Or GridSelectionFlags.AlphaBlend
            .TableModel.Options.AlphaBlendSelectionColor = Color.BlueViolet
            .TopLevelGroupOptions.ShowCaption = False
            ' A Static local keeps its value per form instance, so the dynamic filter is created
            ' and wired to the grid only on the first bind. Later refreshes reuse it.
            Static filter As GridDynamicFilter
            If filter Is Nothing Then
                filter = New GridDynamicFilter
                filter.WireGrid(Grid)
            End If
            ' Record filters are cleared only while bLimpaFiltros is True.
            If bLimpaFiltros Then
                .TableDescriptor.RecordFilters.Clear()
            End If
            .TopLevelGroupOptions.ShowFilterBar = True
            ' Every parent column can be filtered from the filter bar, but the custom-filter
            ' choice is turned off.
            For Each col As GridColumnDescriptor In .TableDescriptor.Columns
                col.AllowFilter = True

                col.FilterRowOptions.AllowCustomFilter = False
            Next
            bLimpaFiltros = False

            ' The header columns styled below are expected in the table returned by
            ' LerDiagVendasCab.
            .TableDescriptor.Columns("DocExterno").Width = 100
            .TableDescriptor.Columns("DocExterno").HeaderText = "Doc.Externo"
            .TableDescriptor.Columns("DocExterno").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("DocExterno").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle

            .TableDescriptor.Columns("DataDoc").Width = 80
            .TableDescriptor.Columns("DataDoc").HeaderText = "Data Doc."
            ' Document dates appear as day-month-year.
            .TableDescriptor.Columns("DataDoc").Appearance.AnyRecordFieldCell.Format = "dd-MM-yyyy"
            .TableDescriptor.Columns("DataDoc").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("DataDoc").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("DataDoc").Appearance.AnyRecordFieldCell.ShowButtons = GridShowButtons.Show

            .TableDescriptor.Columns("Terceiro").Width = 80
            .TableDescriptor.Columns("Terceiro").HeaderText = "Cliente"
            .TableDescriptor.Columns("Terceiro").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Terceiro").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle

            .TableDescriptor.Columns("Nome").Width = 300
            .TableDescriptor.Columns("Nome").HeaderText = "Nome Cliente"
            .TableDescriptor.Columns("Nome").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Nome").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle

            .TableDescriptor.Columns("DocERP").Width = 150
            .TableDescriptor.Columns("DocERP").HeaderText = "Doc.ERP"
            .TableDescriptor.Columns("DocERP").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("DocERP").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle


            .TableDescriptor.Columns("Estado").Width = 70
            .TableDescriptor.Columns("Estado").HeaderText = "Estado"
            .TableDescriptor.Columns("Estado").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Center
            .TableDescriptor.Columns("Estado").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle

            .TableDescriptor.Columns("DescrErro").Width = 270
            .TableDescriptor.Columns("DescrErro").HeaderText = "Erro"
            .TableDescriptor.Columns("DescrErro").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("DescrErro").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle

        End With
#Region "Colunas a true"
        ' The join keys stay in the parent data for the relation but are hidden from view.
        Grid.TableDescriptor.VisibleColumns.Remove("TpDocExterno")
        Grid.TableDescriptor.VisibleColumns.Remove("NoDocExterno")

        ' Marks every parent column read-only, on top of AllowEdit being False.
        For Each colCab As GridColumnDescriptor In Grid.TableDescriptor.Columns
            colCab.ReadOnly = True
        Next
#End Region

        ' The child descriptor is fetched by the relation name. It gets its own edit, add and
        ' remove locks because ActGrelha only set the parent table.
        tableLinhas = Grid.GetTableDescriptor("Linhas")
        tableLinhas.AllowEdit = False
        tableLinhas.AllowNew = False
        tableLinhas.AllowRemove = False

        tableLinhas.Columns("DocExterno").Width = 100
        tableLinhas.Columns("DocExterno").HeaderText = "Doc.Externo"
        tableLinhas.Columns("DocExterno").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
        tableLinhas.Columns("DocExterno").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle

        tableLinhas.Columns("Artigo").Width = 80
        tableLinhas.Columns("Artigo").HeaderText = "Artigo"
        tableLinhas.Columns("Artigo").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
        tableLinhas.Columns("Artigo").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle

        tableLinhas.Columns("Descr").Width = 200
        tableLinhas.Columns("Descr").HeaderText = "Descritivo"
        tableLinhas.Columns("Descr").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
        tableLinhas.Columns("Descr").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle

        tableLinhas.Columns("Quant").Width = 80
        tableLinhas.Columns("Quant").HeaderText = "Quant."
        tableLinhas.Columns("Quant").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Center
        tableLinhas.Columns("Quant").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
        ' This format has a positive section, an empty negative section and a zero section that
        ' prints a space. A quantity of 0 shows as an empty cell, and 12.5 ends in "12.50".
        tableLinhas.Columns("Quant").Appearance.AnyRecordFieldCell.Format = "### ### ##0.00;;' '"

        tableLinhas.Columns("PrUnit").Width = 80
        tableLinhas.Columns("PrUnit").HeaderText = "Pr.Unit."
        tableLinhas.Columns("PrUnit").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Center
        tableLinhas.Columns("PrUnit").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
        tableLinhas.Columns("PrUnit").Appearance.AnyRecordFieldCell.Format = "### ### ##0.00;;' '"

        tableLinhas.Columns("Desc1").Width = 80
        tableLinhas.Columns("Desc1").HeaderText = "Desc. 1"
        tableLinhas.Columns("Desc1").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Center
        tableLinhas.Columns("Desc1").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
        tableLinhas.Columns("Desc1").Appearance.AnyRecordFieldCell.Format = "### ### ##0.00;;' '"

        tableLinhas.Columns("Desc2").Width = 80
        tableLinhas.Columns("Desc2").HeaderText = "Desc. 2"
        tableLinhas.Columns("Desc2").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Center
        tableLinhas.Columns("Desc2").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
        tableLinhas.Columns("Desc2").Appearance.AnyRecordFieldCell.Format = "### ### ##0.00;;' '"

        tableLinhas.Columns("Estado").Width = 70
        tableLinhas.Columns("Estado").HeaderText = "Estado"
        tableLinhas.Columns("Estado").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Center
        tableLinhas.Columns("Estado").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle

        tableLinhas.Columns("DescrErro").Width = 260
        tableLinhas.Columns("DescrErro").HeaderText = "Erro"
        tableLinhas.Columns("DescrErro").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
        tableLinhas.Columns("DescrErro").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle

        ' The join keys are hidden in the line rows, including Terceiro, which stays visible in
        ' the header rows as "Cliente".
        tableLinhas.VisibleColumns.Remove("TpDocExterno")
        tableLinhas.VisibleColumns.Remove("NoDocExterno")
        tableLinhas.VisibleColumns.Remove("Terceiro")

        ' Every line column is made read-only as well.
        For Each colLin As GridColumnDescriptor In tableLinhas.Columns
            colLin.ReadOnly = True
        Next

    End Sub



End Class
