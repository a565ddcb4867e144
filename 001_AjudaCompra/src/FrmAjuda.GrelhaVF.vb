' Binds a DataTable of articles to the form's Syncfusion grouping grid and lays out its columns:
' widths, headers, alignment, number and date formats, read-only state, hidden columns, a supplier
' drop-down and two check-box columns. ActGrelhaCampos_VF sets the data source first, then turns
' on the filter bar through LigaFiltroGrelha, which builds the dynamic filter once and keeps it in
' mFiltroGrelha for every later rebind. The form-level flag bLimpaFiltros decides whether existing
' record filters are wiped on a pass and is reset to False afterwards. RecordFilters_Changed keeps
' the article-count label in step with the filtered records.
Imports Geral.clsGeral
Imports Geral.clsGlobalData
Imports Geral.clsUtilizador
Imports Geral.clsDeclModulos
Imports Geral.clsClientes
Imports Geral.clsVendedores
Imports Geral.clsDocumentos
Imports Geral.clsControlDoc
Imports Geral.clsArtigos
Imports Geral.clsStocksMasterFiles
Imports Geral.clsFornecedores
Imports Geral.clsContadores
Imports Geral.clsCondPagamento
Imports Geral.clsZonas
Imports Geral.clsMoedas
Imports Geral.clsTarifas
Imports Geral.clsListas
Imports Geral.clsSistema
Imports Geral.clsNovosIDX
Imports Syncfusion.Windows.Forms.Grid
Imports Syncfusion.Windows.Forms.Grid.Grouping

Partial Public Class FrmAjuda
    Inherits System.Windows.Forms.Form
    '
    '
    ''' <summary>
    ''' Wires one GridDynamicFilter to the grid on the first call; the grid's layouts all call it on
    ''' every rebind.
    ''' </summary>
    Private Sub LigaFiltroGrelha()
        ' The Nothing test makes later calls do nothing; without it each rebind would create and
        ' wire another filter object on the same grid.
        If mFiltroGrelha Is Nothing Then
            mFiltroGrelha = New Syncfusion.GridHelperClasses.GridDynamicFilter
            mFiltroGrelha.WireGrid(Grid)
        End If
    End Sub
    ''' <summary>
    ''' Holds the single filter for the lifetime of the form; it stays Nothing until the first
    ''' layout call reaches LigaFiltroGrelha.
    ''' </summary>
    Private mFiltroGrelha As Syncfusion.GridHelperClasses.GridDynamicFilter
    '
    Sub ActGrelhaCampos_VF(ByVal myDt As DataTable)
        '
        With Grid
            ' Dados da grelha
            .DataSource = myDt
            ' Permitir selecção da linha
            .TableOptions.AllowSelection = GridSelectionFlags.Row Or GridSelectionFlags.AlphaBlend
            ' Cor da Selecção
            .TableModel.Options.AlphaBlendSelectionColor = Color.SlateGray
            ' Ocultar Head of grid
            .TopLevelGroupOptions.ShowCaption = False
            ' Limpar as Colunas
            If bLimpaFiltros = True Then
                ' Runs only when a caller has raised bLimpaFiltros; the flag is lowered further
                ' down, so the next rebind keeps whatever the user filtered unless a caller sets
                ' it again.
                .TableDescriptor.RecordFilters.Clear()
            End If
            ' The dynamic filter supplies the filter-bar behaviour that is switched on just below.
            LigaFiltroGrelha()
            ' Opção filtrar
            .TopLevelGroupOptions.ShowFilterBar = True
            '
            Dim GridCols As Syncfusion.Windows.Forms.Grid.Grouping.GridColumnDescriptor
            '
            For Each GridCols In .TableDescriptor.Columns
                ' Coluna filtro
                GridCols.AllowFilter = True
                '
                GridCols.FilterRowOptions.AllowCustomFilter = False
                '
            Next
            '
            bLimpaFiltros = False
            ' Configurar a apresentação das colunas
            .TableDescriptor.Columns("Codigo").Width = 100
            ' Every column looked up by name from here on must exist in myDt, because the
            ' descriptors are built from the data source assigned at the top of this block.
            .TableDescriptor.Columns("Codigo").HeaderText = "Artigo"
            .TableDescriptor.Columns("Codigo").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Codigo").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("Codigo").ReadOnly = True
            '
            .TableDescriptor.Columns("Cor").Width = 60
            ' Most descriptive columns follow the same pattern as Codigo: left-aligned, vertically
            ' centred and read-only, so the user can filter and read them but not edit them.
            .TableDescriptor.Columns("Cor").HeaderText = "Côr"
            .TableDescriptor.Columns("Cor").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Cor").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("Cor").ReadOnly = True
            '
            .TableDescriptor.Columns("CodRef").Width = 100
            ' Reference code shown next to the article and colour; it is read-only like the other
            ' identifying columns.
            .TableDescriptor.Columns("CodRef").HeaderText = "Ref."
            .TableDescriptor.Columns("CodRef").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("CodRef").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("CodRef").ReadOnly = True
            '
            .TableDescriptor.Columns("Nome").Width = 200
            ' The widest column, since it carries the free-text reference description.
            .TableDescriptor.Columns("Nome").HeaderText = "Designação Referência"
            .TableDescriptor.Columns("Nome").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Nome").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("Nome").ReadOnly = True
            '
            .TableDescriptor.Columns("SubFamil").Width = 80
            ' Sub-family column, kept narrow and read-only; it is still filterable through the
            ' filter bar.
            .TableDescriptor.Columns("SubFamil").HeaderText = "Sub Famil.."
            .TableDescriptor.Columns("SubFamil").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("SubFamil").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("SubFamil").ReadOnly = True
            '
            .TableDescriptor.Columns("ArtAssoc").Width = 100
            ' Associated-article column, read-only.
            .TableDescriptor.Columns("ArtAssoc").HeaderText = "Art.Assoc."
            .TableDescriptor.Columns("ArtAssoc").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("ArtAssoc").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("ArtAssoc").ReadOnly = True
            '
            .TableDescriptor.Columns("UltimaCompra").Width = 75
            .TableDescriptor.Columns("UltimaCompra").HeaderText = "Ult. Compra"
            ' Shows the date as two-digit day, two-digit month and four-digit year, separated by
            ' dashes, whatever the regional date setting.
            .TableDescriptor.Columns("UltimaCompra").Appearance.AnyRecordFieldCell.Format = "dd-MM-yyyy"
            .TableDescriptor.Columns("UltimaCompra").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("UltimaCompra").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            ' Hiding the cell buttons keeps the date cells from showing a drop-down button, which
            ' would be of no use in a read-only column.
            .TableDescriptor.Columns("UltimaCompra").Appearance.AnyRecordFieldCell.ShowButtons = GridShowButtons.Hide
            .TableDescriptor.Columns("UltimaCompra").ReadOnly = True
            '
            .TableDescriptor.Columns("UltimaVenda").Width = 75
            .TableDescriptor.Columns("UltimaVenda").HeaderText = "Ult. Venda"
            ' Same day-month-year layout as the last-purchase column, so both dates line up when
            ' compared side by side.
            .TableDescriptor.Columns("UltimaVenda").Appearance.AnyRecordFieldCell.Format = "dd-MM-yyyy"
            .TableDescriptor.Columns("UltimaVenda").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("UltimaVenda").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("UltimaVenda").Appearance.AnyRecordFieldCell.ShowButtons = GridShowButtons.Hide
            .TableDescriptor.Columns("UltimaVenda").ReadOnly = True
            '
            .TableDescriptor.Columns("QtdMin").Width = 60
            .TableDescriptor.Columns("QtdMin").HeaderText = "Qtd Min."
            .TableDescriptor.Columns("QtdMin").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Right
            .TableDescriptor.Columns("QtdMin").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            ' Three format sections: positive, negative, then zero. The third section is two
            ' spaces, so a quantity of exactly 0 shows as an empty-looking cell instead of a
            ' figure, and negatives keep a leading minus.
            .TableDescriptor.Columns("QtdMin").Appearance.AnyRecordFieldCell.Format = "### ### ##0.00;-### ### ##0.00;  "
            .TableDescriptor.Columns("QtdMin").ReadOnly = True
            '
            .TableDescriptor.Columns("StkMin").Width = 60
            ' Uses the same blank-on-zero quantity format as Qtd Min.
            .TableDescriptor.Columns("StkMin").HeaderText = "Stk Min."
            .TableDescriptor.Columns("StkMin").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Right
            .TableDescriptor.Columns("StkMin").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("StkMin").Appearance.AnyRecordFieldCell.Format = "### ### ##0.00;-### ### ##0.00;  "
            .TableDescriptor.Columns("StkMin").ReadOnly = True
            '
            .TableDescriptor.Columns("ENC").Width = 65
            ' Right-aligned with two decimals, like every quantity column, so figures line up by
            ' their decimal part.
            .TableDescriptor.Columns("ENC").HeaderText = "ENC"
            .TableDescriptor.Columns("ENC").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Right
            .TableDescriptor.Columns("ENC").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("ENC").Appearance.AnyRecordFieldCell.Format = "### ### ##0.00;-### ### ##0.00;  "
            .TableDescriptor.Columns("ENC").ReadOnly = True
            '
            .TableDescriptor.Columns("Existenc").Width = 70
            ' The header shown to the user differs from the field name; filters and code still
            ' refer to the field as Existenc.
            .TableDescriptor.Columns("Existenc").HeaderText = "Disponível"
            .TableDescriptor.Columns("Existenc").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Right
            .TableDescriptor.Columns("Existenc").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("Existenc").Appearance.AnyRecordFieldCell.Format = "### ### ##0.00;-### ### ##0.00;  "
            .TableDescriptor.Columns("Existenc").ReadOnly = True
            '
            .TableDescriptor.Columns("ENF").Width = 65
            ' Same two-decimal, blank-on-zero format as ENC.
            .TableDescriptor.Columns("ENF").HeaderText = "ENF"
            .TableDescriptor.Columns("ENF").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Right
            .TableDescriptor.Columns("ENF").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("ENF").Appearance.AnyRecordFieldCell.Format = "### ### ##0.00;-### ### ##0.00;  "
            .TableDescriptor.Columns("ENF").ReadOnly = True
            '
            .TableDescriptor.Columns("Proposta").Width = 70
            ' Read-only like the other computed figures; the user sees it but cannot overwrite it
            ' here.
            .TableDescriptor.Columns("Proposta").HeaderText = "Proposta"
            .TableDescriptor.Columns("Proposta").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Right
            .TableDescriptor.Columns("Proposta").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("Proposta").Appearance.AnyRecordFieldCell.Format = "### ### ##0.00;-### ### ##0.00;  "
            .TableDescriptor.Columns("Proposta").ReadOnly = True
            '
            .TableDescriptor.Columns("QtdEnc").Width = 60
            ' Unlike the quantity columns around it, this one is not marked read-only, so the
            ' quantity to order stays open to editing in the grid.
            .TableDescriptor.Columns("QtdEnc").HeaderText = "Pedir"
            .TableDescriptor.Columns("QtdEnc").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Right
            .TableDescriptor.Columns("QtdEnc").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("QtdEnc").Appearance.AnyRecordFieldCell.Format = "### ### ##0.00;-### ### ##0.00;  "
            '
            .TableDescriptor.Columns("VendasAno").Width = 70
            ' Sales totals for the current year and the two years before it follow, all with the
            ' two-decimal blank-on-zero format.
            .TableDescriptor.Columns("VendasAno").HeaderText = "Vnd Ano"
            .TableDescriptor.Columns("VendasAno").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Right
            .TableDescriptor.Columns("VendasAno").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("VendasAno").Appearance.AnyRecordFieldCell.Format = "### ### ##0.00;-### ### ##0.00;  "
            .TableDescriptor.Columns("VendasAno").ReadOnly = True
            '
            .TableDescriptor.Columns("VendasAno_1").Width = 70
            ' Second of the three yearly sales columns, same layout as Vnd Ano.
            .TableDescriptor.Columns("VendasAno_1").HeaderText = "Vnd Ano-1"
            .TableDescriptor.Columns("VendasAno_1").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Right
            .TableDescriptor.Columns("VendasAno_1").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("VendasAno_1").Appearance.AnyRecordFieldCell.Format = "### ### ##0.00;-### ### ##0.00;  "
            .TableDescriptor.Columns("VendasAno_1").ReadOnly = True
            '
            .TableDescriptor.Columns("VendasAno_2").Width = 70
            ' Third yearly sales column; the three share width and format so they compare evenly.
            .TableDescriptor.Columns("VendasAno_2").HeaderText = "Vnd Ano-2"
            .TableDescriptor.Columns("VendasAno_2").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Right
            .TableDescriptor.Columns("VendasAno_2").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("VendasAno_2").Appearance.AnyRecordFieldCell.Format = "### ### ##0.00;-### ### ##0.00;  "
            .TableDescriptor.Columns("VendasAno_2").ReadOnly = True
            '
            '
            .TableDescriptor.Columns("NV_Ano").Width = 55
            .TableDescriptor.Columns("NV_Ano").HeaderText = "# Ano"
            .TableDescriptor.Columns("NV_Ano").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Right
            .TableDescriptor.Columns("NV_Ano").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            ' Count columns drop the decimal part: the format rounds to whole numbers, and a count
            ' of 0 again shows as blanks through the third section.
            .TableDescriptor.Columns("NV_Ano").Appearance.AnyRecordFieldCell.Format = "### ### ##0;-### ### ##0;  "
            .TableDescriptor.Columns("NV_Ano").ReadOnly = True
            '
            .TableDescriptor.Columns("NV_Ano_1").Width = 55
            .TableDescriptor.Columns("NV_Ano_1").HeaderText = "# Ano-1"
            .TableDescriptor.Columns("NV_Ano_1").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Right
            .TableDescriptor.Columns("NV_Ano_1").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            ' Same whole-number format as the current-year count.
            .TableDescriptor.Columns("NV_Ano_1").Appearance.AnyRecordFieldCell.Format = "### ### ##0;-### ### ##0;  "
            .TableDescriptor.Columns("NV_Ano_1").ReadOnly = True
            '
            .TableDescriptor.Columns("NV_Ano_2").Width = 55
            .TableDescriptor.Columns("NV_Ano_2").HeaderText = "# Ano-2"
            .TableDescriptor.Columns("NV_Ano_2").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Right
            .TableDescriptor.Columns("NV_Ano_2").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            ' Last of the three yearly count columns.
            .TableDescriptor.Columns("NV_Ano_2").Appearance.AnyRecordFieldCell.Format = "### ### ##0;-### ### ##0;  "
            .TableDescriptor.Columns("NV_Ano_2").ReadOnly = True
            '
            ' Alterado em 2021/02/25
            .TableDescriptor.Columns("Media").Width = 55
            ' Average column, formatted with two decimals rather than the whole-number format of
            ' the count columns next to it.
            .TableDescriptor.Columns("Media").HeaderText = "Média"
            .TableDescriptor.Columns("Media").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Right
            .TableDescriptor.Columns("Media").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("Media").Appearance.AnyRecordFieldCell.Format = "### ### ##0.00;-### ### ##0.00;  "
            .TableDescriptor.Columns("Media").ReadOnly = True
            '
            .TableDescriptor.Columns("PrUnit").Width = 70
            .TableDescriptor.Columns("PrUnit").HeaderText = "Preço"
            .TableDescriptor.Columns("PrUnit").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Right
            .TableDescriptor.Columns("PrUnit").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            ' Price is left editable, since no read-only setting is applied to it.
            .TableDescriptor.Columns("PrUnit").Appearance.AnyRecordFieldCell.Format = "### ### ##0.00;-### ### ##0.00;  "
            '
            .TableDescriptor.Columns("Desconto").Width = 70
            .TableDescriptor.Columns("Desconto").HeaderText = "Desconto"
            .TableDescriptor.Columns("Desconto").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Right
            .TableDescriptor.Columns("Desconto").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            ' The column is still fully configured before being hidden below, so putting it back
            ' into VisibleColumns would show it with this layout at once.
            .TableDescriptor.Columns("Desconto").Appearance.AnyRecordFieldCell.Format = "### ### ##0.00;-### ### ##0.00;  "
            ' A Pedido desativar a coluna Desconto
            .TableDescriptor.VisibleColumns.Remove("Desconto")
            ' Novas Colunas.
            .TableDescriptor.Columns("NewStkMin").Width = 90
            ' New minimum-stock figure, left editable like Pedir and Preço.
            .TableDescriptor.Columns("NewStkMin").HeaderText = "Novo Stk Min"
            .TableDescriptor.Columns("NewStkMin").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Right
            .TableDescriptor.Columns("NewStkMin").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("NewStkMin").Appearance.AnyRecordFieldCell.Format = "### ### ##0.00;-### ### ##0.00;  "
            '
            .TableDescriptor.Columns("ControlN").Width = 40
            .TableDescriptor.Columns("ControlN").HeaderText = "Ctr"
            .TableDescriptor.Columns("ControlN").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Center
            .TableDescriptor.Columns("ControlN").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            ' Removing it from VisibleColumns hides it from the user only; the field stays in the
            ' bound DataTable and in the descriptor's column list.
            .TableDescriptor.VisibleColumns.Remove("ControlN")
            '
            .TableDescriptor.Columns("Fornecedor").Width = 90
            .TableDescriptor.Columns("Fornecedor").HeaderText = "Fornec"
            .TableDescriptor.Columns("Fornecedor").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Fornecedor").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            '
            .TableDescriptor.Columns("Fornecedor").Appearance.AnyRecordFieldCell.CellType = GridCellTypeName.GridListControl
            ' Turns the supplier cell into a drop-down list fed by dtFornecGrelha, which must
            ' already be filled and must have a Código column when this runs.
            .TableDescriptor.Columns("Fornecedor").Appearance.AnyRecordFieldCell.DataSource = dtFornecGrelha
            ' The cell stores the Código value of the chosen supplier row, so the bound Fornecedor
            ' field holds a supplier code.
            .TableDescriptor.Columns("Fornecedor").Appearance.AnyRecordFieldCell.ValueMember = "Código"
            ' A resizable drop-down lets the user widen the supplier list when its columns do not
            ' fit.
            .TableDescriptor.Columns("Fornecedor").Appearance.AnyRecordFieldCell.DropDownStyle = GridDropDownStyle.Resizable
            '
            .TableDescriptor.Columns("Control").Width = 40
            .TableDescriptor.Columns("Control").HeaderText = "Ctr"
            .TableDescriptor.Columns("Control").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Center
            .TableDescriptor.Columns("Control").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            ' Check-box cell for the row's Control flag; it is explicitly editable below so the
            ' user can tick rows.
            .TableDescriptor.Columns("Control").Appearance.AnyRecordFieldCell.CellType = GridCellTypeName.CheckBox
            .TableDescriptor.Columns("Control").Appearance.AnyRecordFieldCell.ValueMember = "Control"
            ' Set explicitly to False so this column accepts clicks even though most columns above
            ' are read-only.
            .TableDescriptor.Columns("Control").ReadOnly = False
            '
            ' Pedir ou não pedir ENF
            .TableDescriptor.Columns("GeraENF").Width = 40
            .TableDescriptor.Columns("GeraENF").HeaderText = "Gera"
            .TableDescriptor.Columns("GeraENF").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Center
            .TableDescriptor.Columns("GeraENF").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            ' Second check-box column, deciding per row whether an ENF is generated; editable like
            ' Control.
            .TableDescriptor.Columns("GeraENF").Appearance.AnyRecordFieldCell.CellType = GridCellTypeName.CheckBox
            .TableDescriptor.Columns("GeraENF").Appearance.AnyRecordFieldCell.ValueMember = "GeraENF"
            .TableDescriptor.Columns("GeraENF").ReadOnly = False
            '
        End With
        ' The count label changes only when the filter collection raises Changed. A rebind that
        ' leaves the filters as they are does not refresh it. This handler is attached only once,
        ' however often this method runs.
        RemoveHandler Grid.TableDescriptor.RecordFilters.Changed, AddressOf RecordFilters_Changed
        ' The handler writes the number of records that pass the current filters, so with 120 rows
        ' of which a filter leaves 8, the label reads "Nº Artigos: 8".
        AddHandler Grid.TableDescriptor.RecordFilters.Changed, AddressOf RecordFilters_Changed

    End Sub
    'Actualizar o label
    Private Sub RecordFilters_Changed(ByVal sender As System.Object, ByVal e As Syncfusion.Collections.ListPropertyChangedEventArgs)
        ' Nº Artigos. 
        Label15.Text = "Nº Artigos: " & Grid.Table.FilteredRecords.Count.ToString()

    End Sub
End Class
