' Lays out a Syncfusion grouping grid that shows the rows read into myExcel, in one of two column
' layouts that share the same steps. Each layout binds Grid to myExcel and enables whole-row
' selection with a blended highlight. It also wires the single dynamic filter held in
' mFiltroGrelha, shows the filter bar, and paints record cells red where the Existe field is above
' zero. It then sets width, header text, alignment and numeric format column by column, looked up
' by name, so myExcel must already hold those columns when a layout runs. Existe stays in the
' table only to drive the colouring and is hidden afterwards, as is IVA in the VB layout.
Imports System.Data.OleDb
Imports System.Data.SqlClient

Imports Syncfusion.Windows.Forms.Grid.Grouping
Imports Syncfusion.Drawing
Imports Syncfusion.Windows.Forms.Grid
Imports Syncfusion.GridHelperClasses


Partial Public Class FrmImportar
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds the one filter object shared by both layouts; it stays Nothing until the first layout
    ''' runs and is reused afterwards.
    ''' </summary>
    Private mFiltroGrelha As GridDynamicFilter

    ''' <summary>
    ''' Wires one GridDynamicFilter to the grid on the first call; every layout of the grid calls it
    ''' each time a file is loaded.
    ''' </summary>
    Private Sub LigaFiltroGrelha()
        ' Testing the field makes repeated calls harmless, so loading several files in a row, or
        ' switching between the VA and VB layouts, keeps the grid tied to the same filter instead
        ' of wiring a new one each time.
        If mFiltroGrelha Is Nothing Then
            mFiltroGrelha = New GridDynamicFilter
            ' WireGrid attaches the filter to Grid; it runs once, right after creation, because
            ' the field is set first.
            mFiltroGrelha.WireGrid(Grid)
        End If
    End Sub

#Region "Actualizar : Grelha"

    ''' <summary>
    ''' Builds the VA layout: binds myExcel, applies selection, filter and highlight settings, then
    ''' configures the item columns from Cliente through Existe.
    ''' </summary>
    Public Sub ActGrelhaCampos_VA()
        'Executa o preenhcimento e inicializaçäo dos parametros da grelha com caracte...
        With Me.Grid
            ' The data source is assigned before any column is touched, because the columns looked
            ' up by name below come from the bound table.
            .DataSource = myExcel
            ' Row plus AlphaBlend selects whole rows and draws them with the translucent colour
            ' set on the next line rather than an opaque fill.
            .TableOptions.AllowSelection = GridSelectionFlags.Row Or GridSelectionFlags.AlphaBlend

            .TableModel.Options.AlphaBlendSelectionColor = System.Drawing.Color.BlueViolet
            ' Hides the caption bar of the top-level group, leaving the filter bar as the first
            ' row above the records.
            .TopLevelGroupOptions.ShowCaption = False

            'Apresenta lista de selecção
            LigaFiltroGrelha()

            'Apresenta filterbar
            .TopLevelGroupOptions.ShowFilterBar = True

            ' Turns filtering on for every column of the bound table, including Existe, which is
            ' hidden later, so each column gets a filter cell in the filter bar.
            Dim value As GridColumnDescriptor
            For Each value In .TableDescriptor.Columns
                value.AllowFilter = True
            Next

            'Formata as células que não estão válidas
            Dim cFormat As New GridConditionalFormatDescriptor
            ' Red background with white text marks the record; AnyRecordFieldCell applies it to
            ' every field of the matching record, not only to Existe.
            cFormat.Appearance.AnyRecordFieldCell.Interior = New BrushInfo(System.Drawing.Color.Red)
            cFormat.Appearance.AnyRecordFieldCell.TextColor = System.Drawing.Color.White
            ' The expression is evaluated per record against the Existe field: a row whose Existe
            ' is 1 is painted and one with 0 is left plain. Existe must therefore remain a column
            ' of the table even though it is hidden further down.
            cFormat.Expression = "[Existe] >0"
            ' Registering the format on the table descriptor makes the rule apply across all
            ' records of the table.
            .TableDescriptor.ConditionalFormats.Add(cFormat)




            '====================================== COLUNAS ==============================================
            .TableDescriptor.Columns("Cliente").Width = 100
            ' Each column block follows the same pattern: width, header label, then horizontal and
            ' vertical alignment of its record cells; text columns align left and numeric ones
            ' right.
            .TableDescriptor.Columns("Cliente").HeaderText = "Cliente"
            .TableDescriptor.Columns("Cliente").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Cliente").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle


            .TableDescriptor.Columns("Artigo").Width = 100
            .TableDescriptor.Columns("Artigo").HeaderText = "Artigo"
            .TableDescriptor.Columns("Artigo").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Artigo").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle


            .TableDescriptor.Columns("Descr").Width = 270
            .TableDescriptor.Columns("Descr").HeaderText = "Descritivo"
            .TableDescriptor.Columns("Descr").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Descr").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle


            .TableDescriptor.Columns("Qtd").Width = 70
            .TableDescriptor.Columns("Qtd").HeaderText = "Quant"
            .TableDescriptor.Columns("Qtd").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Right
            .TableDescriptor.Columns("Qtd").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            ' The pattern always shows two decimals and at least one integer digit, so a quantity
            ' of 12 has its digits shown as 12.00 and 0.5 as 0.50; the spaces between the # groups
            ' are literal characters.
            .TableDescriptor.Columns("Qtd").Appearance.AnyRecordFieldCell.Format = "### ### ##0.00"


            ' PrUnit takes the same width, alignment and format as Qtd, so the two numeric columns
            ' line up.
            .TableDescriptor.Columns("PrUnit").Width = 70
            .TableDescriptor.Columns("PrUnit").HeaderText = "Pr.Unit."
            .TableDescriptor.Columns("PrUnit").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Right
            .TableDescriptor.Columns("PrUnit").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("PrUnit").Appearance.AnyRecordFieldCell.Format = "### ### ##0.00"


            ' RAL is left-aligned like the text columns and has no Format set, so its values are
            ' displayed as given.
            .TableDescriptor.Columns("RAL").Width = 90
            .TableDescriptor.Columns("RAL").HeaderText = "RAL"
            .TableDescriptor.Columns("RAL").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("RAL").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle


            ' Comp, Larg and Prof share width 65 and the same numeric format used for Qtd.
            .TableDescriptor.Columns("Comp").Width = 65
            .TableDescriptor.Columns("Comp").HeaderText = "Comp."
            .TableDescriptor.Columns("Comp").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Right
            .TableDescriptor.Columns("Comp").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("Comp").Appearance.AnyRecordFieldCell.Format = "### ### ##0.00"

            .TableDescriptor.Columns("Larg").Width = 65
            .TableDescriptor.Columns("Larg").HeaderText = "Larg."
            .TableDescriptor.Columns("Larg").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Right
            .TableDescriptor.Columns("Larg").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("Larg").Appearance.AnyRecordFieldCell.Format = "### ### ##0.00"

            .TableDescriptor.Columns("Prof").Width = 65
            .TableDescriptor.Columns("Prof").HeaderText = "Prof."
            .TableDescriptor.Columns("Prof").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Right
            .TableDescriptor.Columns("Prof").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("Prof").Appearance.AnyRecordFieldCell.Format = "### ### ##0.00"


            ' Here the VNumero field is headed Ref.Cliente, while the VB layout labels the same
            ' field V/Numero.
            .TableDescriptor.Columns("VNumero").Width = 120
            .TableDescriptor.Columns("VNumero").HeaderText = "Ref.Cliente"
            .TableDescriptor.Columns("VNumero").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("VNumero").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle


            .TableDescriptor.Columns("Obs").Width = 120
            .TableDescriptor.Columns("Obs").HeaderText = "Observações"
            .TableDescriptor.Columns("Obs").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Obs").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle

            ' Erro is given a width of 130 here and 155 in the VB layout.
            .TableDescriptor.Columns("Erro").Width = 130
            .TableDescriptor.Columns("Erro").HeaderText = "Erro"
            .TableDescriptor.Columns("Erro").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Erro").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle

            ' These settings only show if Existe is put back into VisibleColumns.
            .TableDescriptor.Columns("Existe").Width = 70
            .TableDescriptor.Columns("Existe").HeaderText = "Existe"
            .TableDescriptor.Columns("Existe").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Existe").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle

            ' Removing Existe from VisibleColumns hides it while leaving it in Columns, which is
            ' where the conditional format above reads it; deleting the column instead would leave
            ' the expression with no field to test.
            .TableDescriptor.VisibleColumns.Remove("Existe")

        End With
    End Sub

    '''<Summary>
    ''' Actualiza a grelha com os campos pretendidos
    '''</Summary>
    Public Sub ActGrelhaCampos_VB()
        'Executa o preenhcimento e inicializaçäo dos parametros da grelha com caracte...
        With Me.Grid
            ' Builds the VB layout over the same myExcel source and repeats the VA setup for
            ' selection, filter and the Existe highlight. It then configures a different set of
            ' columns, from Data through IVA. Since it runs on the same Grid, calling it after the
            ' VA layout reuses the filter created there.
            .DataSource = myExcel

            .TableOptions.AllowSelection = GridSelectionFlags.Row Or GridSelectionFlags.AlphaBlend

            .TableModel.Options.AlphaBlendSelectionColor = System.Drawing.Color.BlueViolet
            .TopLevelGroupOptions.ShowCaption = False

            'Apresenta lista de selecção
            LigaFiltroGrelha()

            'Apresenta filterbar
            .TopLevelGroupOptions.ShowFilterBar = True

            ' As in VA, filtering is enabled on every bound column before the layout hides any of
            ' them.
            Dim value As GridColumnDescriptor
            For Each value In .TableDescriptor.Columns
                value.AllowFilter = True
            Next

            'Formata as células que não estão válidas
            Dim cFormat As New GridConditionalFormatDescriptor
            cFormat.Appearance.AnyRecordFieldCell.Interior = New BrushInfo(System.Drawing.Color.Red)
            cFormat.Appearance.AnyRecordFieldCell.TextColor = System.Drawing.Color.White
            ' Same rule as the VA layout: a record with Existe above zero is painted red with
            ' white text, so Existe 2 is marked and 0 is not.
            cFormat.Expression = "[Existe] >0"
            .TableDescriptor.ConditionalFormats.Add(cFormat)


            ' Data is left-aligned with no Format set, so its cells show the bound value as it
            ' comes.
            .TableDescriptor.Columns("Data").Width = 80
            .TableDescriptor.Columns("Data").HeaderText = "Data"
            .TableDescriptor.Columns("Data").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Data").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle

            .TableDescriptor.Columns("Forn").Width = 80
            .TableDescriptor.Columns("Forn").HeaderText = "Forn."
            .TableDescriptor.Columns("Forn").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Forn").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle

            ' NomeForn and NomeDescr get 205 each, the widest columns of this layout.
            .TableDescriptor.Columns("NomeForn").Width = 205
            .TableDescriptor.Columns("NomeForn").HeaderText = "Nome Fornecedor"
            .TableDescriptor.Columns("NomeForn").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("NomeForn").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle


            .TableDescriptor.Columns("Descritor").Width = 90
            .TableDescriptor.Columns("Descritor").HeaderText = "Descritor"
            .TableDescriptor.Columns("Descritor").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Descritor").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle

            .TableDescriptor.Columns("NomeDescr").Width = 205
            .TableDescriptor.Columns("NomeDescr").HeaderText = "Designação Descritor"
            .TableDescriptor.Columns("NomeDescr").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("NomeDescr").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle


            ' PrUnit repeats the VA settings exactly, so both layouts show unit prices the same
            ' way.
            .TableDescriptor.Columns("PrUnit").Width = 70
            .TableDescriptor.Columns("PrUnit").HeaderText = "Pr.Unit."
            .TableDescriptor.Columns("PrUnit").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Right
            .TableDescriptor.Columns("PrUnit").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("PrUnit").Appearance.AnyRecordFieldCell.Format = "### ### ##0.00"

            .TableDescriptor.Columns("VNumero").Width = 120
            .TableDescriptor.Columns("VNumero").HeaderText = "V/Numero"
            .TableDescriptor.Columns("VNumero").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("VNumero").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle


            ' RgIva, RubOrc, CCusto and Custeio are short left-aligned columns between 50 and 70
            ' wide.
            .TableDescriptor.Columns("RgIva").Width = 50
            .TableDescriptor.Columns("RgIva").HeaderText = "Rg Iva"
            .TableDescriptor.Columns("RgIva").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("RgIva").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle


            .TableDescriptor.Columns("RubOrc").Width = 70
            .TableDescriptor.Columns("RubOrc").HeaderText = "Rub."
            .TableDescriptor.Columns("RubOrc").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("RubOrc").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle

            .TableDescriptor.Columns("CCusto").Width = 70
            .TableDescriptor.Columns("CCusto").HeaderText = "CC"
            .TableDescriptor.Columns("CCusto").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("CCusto").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle

            .TableDescriptor.Columns("Custeio").Width = 70
            .TableDescriptor.Columns("Custeio").HeaderText = "Cust."
            .TableDescriptor.Columns("Custeio").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Custeio").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle


            ' Erro is wider here than in VA, 155 against 130.
            .TableDescriptor.Columns("Erro").Width = 155
            .TableDescriptor.Columns("Erro").HeaderText = "Erro"
            .TableDescriptor.Columns("Erro").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Erro").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle

            .TableDescriptor.Columns("Existe").Width = 70
            .TableDescriptor.Columns("Existe").HeaderText = "Existe"
            .TableDescriptor.Columns("Existe").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Existe").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle

            ' Existe is hidden but kept in Columns, so the highlight expression can still read it.
            .TableDescriptor.VisibleColumns.Remove("Existe")


            ' IVA gets a full numeric setup even though it is hidden right after; it stays in
            ' Columns, and its settings show only if it is made visible again.
            .TableDescriptor.Columns("IVA").Width = 70
            .TableDescriptor.Columns("IVA").HeaderText = "IVA"
            .TableDescriptor.Columns("IVA").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Right
            .TableDescriptor.Columns("IVA").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            ' Uses the same two-decimal pattern as PrUnit.
            .TableDescriptor.Columns("IVA").Appearance.AnyRecordFieldCell.Format = "### ### ##0.00"
            .TableDescriptor.VisibleColumns.Remove("IVA")

        End With
    End Sub

#End Region

End Class
