' These routines bind the form's Syncfusion grouping grid, Grid, to myExcel and lay it out for
' three kinds of imported data, one routine per layout. Each runs the same steps in order. It
' binds the data, sets row selection, hides group captions and calls LigaFiltroGrelha. It then
' turns on the filter bar and per-column filtering, adds colour rules keyed on the Existe column,
' and sets each column's width, header, alignment and format. Last, it hides helper columns from
' view. The column descriptors are read by name from the bound table, so each layout depends on
' myExcel having exactly those columns when it runs.
Imports Syncfusion.Windows.Forms
Imports Syncfusion.Windows.Forms.Grid
Imports Syncfusion.Windows.Forms.Grid.Grouping
Imports Syncfusion.GridHelperClasses


Partial Public Class FrmImportar
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Lays out the VC grid, with columns from Entidade through Erro. Rows are coloured red when
    ''' Existe is 1 and orange when it is 2, and Existe itself is hidden. No column is set ReadOnly
    ''' here, so each cell keeps the grid's default edit state.
    ''' </summary>
    Sub ActGrelhaCampos_VC()

        With Grid

            ' Binding must come first, because the TableDescriptor.Columns entries used below are
            ' built from myExcel's columns once it becomes the data source.
            .DataSource = myExcel

            ''Allow Single Selection Only
            .TableOptions.AllowSelection = GridSelectionFlags.Row Or GridSelectionFlags.AlphaBlend


            'Highlight Color
            .TableModel.Options.AlphaBlendSelectionColor = Color.BlueViolet

            .TopLevelGroupOptions.ShowCaption = False 'dont show group captions

            ' add dynamic filter support
            LigaFiltroGrelha()


            ' The filter bar only offers a filter for columns whose descriptor allows it, which is
            ' why the loop below follows.
            .TopLevelGroupOptions.ShowFilterBar = True

            Dim col As GridColumnDescriptor
            ' The loop covers every column descriptor, including Existe, which is hidden further
            ' down. Hiding it removes it from view, and with it its filter cell.
            For Each col In .TableDescriptor.Columns

                col.AllowFilter = True

            Next

            ' AnyRecordFieldCell applies the style to every field cell of a matching record, so
            ' the whole row turns red with white text when Existe equals 1.
            Dim oFC As GridConditionalFormatDescriptor
            oFC = New GridConditionalFormatDescriptor
            oFC.Appearance.AnyRecordFieldCell.Interior = New Syncfusion.Drawing.BrushInfo(Color.Red)
            oFC.Appearance.AnyRecordFieldCell.TextColor = Color.White
            oFC.Expression = "[Existe] =1"
            .TableDescriptor.ConditionalFormats.Add(oFC)


            ' Adds a second, separate rule for Existe equal to 2, shown in orange. Rows with any
            ' other Existe value, such as 0, match neither rule and keep the normal appearance.
            Dim oFC2 As GridConditionalFormatDescriptor
            oFC2 = New GridConditionalFormatDescriptor
            oFC2.Appearance.AnyRecordFieldCell.Interior = New Syncfusion.Drawing.BrushInfo(Color.Orange)
            oFC2.Appearance.AnyRecordFieldCell.TextColor = Color.White
            oFC2.Expression = "[Existe] =2"
            .TableDescriptor.ConditionalFormats.Add(oFC2)


            ' Each name passed to Columns must match a column of myExcel exactly, since the
            ' descriptor is looked up by that name.
            .TableDescriptor.Columns("Entidade").Width = 60
            .TableDescriptor.Columns("Entidade").HeaderText = "Entidade"
            .TableDescriptor.Columns("Entidade").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Entidade").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle

            .TableDescriptor.Columns("Processo").Width = 150
            .TableDescriptor.Columns("Processo").HeaderText = "Processo"
            .TableDescriptor.Columns("Processo").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Processo").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle

            .TableDescriptor.Columns("Terceiro").Width = 80
            .TableDescriptor.Columns("Terceiro").HeaderText = "Terceiro"
            .TableDescriptor.Columns("Terceiro").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Terceiro").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle

            .TableDescriptor.Columns("NomeTerc").Width = 180
            .TableDescriptor.Columns("NomeTerc").HeaderText = "Nome Terceiro"
            .TableDescriptor.Columns("NomeTerc").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("NomeTerc").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle

            .TableDescriptor.Columns("Artigo").Width = 100
            .TableDescriptor.Columns("Artigo").HeaderText = "Artigo"
            .TableDescriptor.Columns("Artigo").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Artigo").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle

            .TableDescriptor.Columns("NomeArtigo").Width = 180
            .TableDescriptor.Columns("NomeArtigo").HeaderText = "Nome Artigo"
            .TableDescriptor.Columns("NomeArtigo").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("NomeArtigo").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle

            .TableDescriptor.Columns("Quant").Width = 80
            .TableDescriptor.Columns("Quant").HeaderText = "Quant"
            .TableDescriptor.Columns("Quant").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Right
            .TableDescriptor.Columns("Quant").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            ' In this custom .NET format, the 0 before the decimal point forces a leading digit
            ' and .00 fixes two decimals. For example, 0.5 shows as 0.50 and 3 shows as 3.00. The
            ' # placeholders drop leading zeros, and the spaces are printed as literal separators.
            .TableDescriptor.Columns("Quant").Appearance.AnyRecordFieldCell.Format = "### ### ##0.00"

            .TableDescriptor.Columns("PrUnit").Width = 80
            .TableDescriptor.Columns("PrUnit").HeaderText = "Pr.Unit."
            .TableDescriptor.Columns("PrUnit").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Right
            .TableDescriptor.Columns("PrUnit").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            ' Uses the same two-decimal format as Quant, so 12.345 displays rounded to 12.35.
            .TableDescriptor.Columns("PrUnit").Appearance.AnyRecordFieldCell.Format = "### ### ##0.00"

            .TableDescriptor.Columns("Unidade").Width = 40
            .TableDescriptor.Columns("Unidade").HeaderText = "Un."
            .TableDescriptor.Columns("Unidade").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Unidade").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle

            .TableDescriptor.Columns("Erro").Width = 320
            .TableDescriptor.Columns("Erro").HeaderText = "Erro"
            .TableDescriptor.Columns("Erro").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Erro").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle

            .TableDescriptor.Columns("Existe").Width = 70
            .TableDescriptor.Columns("Existe").HeaderText = "Existe"
            .TableDescriptor.Columns("Existe").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Existe").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            ' VisibleColumns controls display only. Existe stays in TableDescriptor.Columns and in
            ' the record data, so the two colour rules above can still read it.
            .TableDescriptor.VisibleColumns.Remove("Existe")

        End With

    End Sub

    ''' <summary>
    ''' Lays out the VD grid, showing dated supplier rows with tax and totals. It uses the same two
    ''' colour rules on Existe as VC, marks every displayed column read-only, and hides three helper
    ''' columns: Existe, Origem and Doc.
    ''' </summary>
    Sub ActGrelhaCampos_VD()

        With Grid

            ' Clearing the source before reassigning it makes the grid see a change in DataSource
            ' even when myExcel is the same object that was already bound. The descriptors are
            ' then built again from its current columns.
            .DataSource = Nothing
            .DataSource = myExcel

            ''Allow Single Selection Only
            .TableOptions.AllowSelection = GridSelectionFlags.Row Or GridSelectionFlags.AlphaBlend


            'Highlight Color
            .TableModel.Options.AlphaBlendSelectionColor = Color.BlueViolet

            .TopLevelGroupOptions.ShowCaption = False 'dont show group captions

            ' add dynamic filter support
            LigaFiltroGrelha()


            .TopLevelGroupOptions.ShowFilterBar = True

            Dim col As GridColumnDescriptor
            For Each col In .TableDescriptor.Columns

                col.AllowFilter = True

            Next

            Dim oFC As GridConditionalFormatDescriptor
            oFC = New GridConditionalFormatDescriptor
            oFC.Appearance.AnyRecordFieldCell.Interior = New Syncfusion.Drawing.BrushInfo(Color.Red)
            oFC.Appearance.AnyRecordFieldCell.TextColor = Color.White
            oFC.Expression = "[Existe] =1"
            .TableDescriptor.ConditionalFormats.Add(oFC)

            Dim oFC2 As GridConditionalFormatDescriptor
            oFC2 = New GridConditionalFormatDescriptor
            oFC2.Appearance.AnyRecordFieldCell.Interior = New Syncfusion.Drawing.BrushInfo(Color.Orange)
            oFC2.Appearance.AnyRecordFieldCell.TextColor = Color.White
            oFC2.Expression = "[Existe] =2"
            .TableDescriptor.ConditionalFormats.Add(oFC2)

            .TableDescriptor.Columns("Data").Width = 80
            .TableDescriptor.Columns("Data").HeaderText = "Data"
            ' Dates show with day and month padded to two digits and a four-digit year, separated
            ' by hyphens. The time part is not shown.
            .TableDescriptor.Columns("Data").Appearance.AnyRecordFieldCell.Format = "dd-MM-yyyy"
            .TableDescriptor.Columns("Data").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Data").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle

            ' ReadOnly blocks editing through the grid for this column. Every column shown in this
            ' layout gets the same setting, so the grid works as a review view.
            .TableDescriptor.Columns("Data").ReadOnly = True


            .TableDescriptor.Columns("NIF").Width = 100
            .TableDescriptor.Columns("NIF").HeaderText = "NIF"
            .TableDescriptor.Columns("NIF").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("NIF").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle

            .TableDescriptor.Columns("NIF").ReadOnly = True

            .TableDescriptor.Columns("Fornec").Width = 80
            .TableDescriptor.Columns("Fornec").HeaderText = "Fornec."
            .TableDescriptor.Columns("Fornec").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Fornec").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle

            .TableDescriptor.Columns("Fornec").ReadOnly = True

            .TableDescriptor.Columns("NomeFornec").Width = 200
            .TableDescriptor.Columns("NomeFornec").HeaderText = "Nome Fornecedor"
            .TableDescriptor.Columns("NomeFornec").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("NomeFornec").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle

            .TableDescriptor.Columns("NomeFornec").ReadOnly = True

            .TableDescriptor.Columns("VNumero").Width = 150
            .TableDescriptor.Columns("VNumero").HeaderText = "V/Número"
            .TableDescriptor.Columns("VNumero").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("VNumero").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle

            .TableDescriptor.Columns("VNumero").ReadOnly = True

            .TableDescriptor.Columns("TxIva").Width = 70
            .TableDescriptor.Columns("TxIva").HeaderText = "Tx Iva"
            .TableDescriptor.Columns("TxIva").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Right
            .TableDescriptor.Columns("TxIva").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            ' The tax rate uses the same two-decimal format as the amounts, so a rate stored as 23
            ' shows as 23.00.
            .TableDescriptor.Columns("TxIva").Appearance.AnyRecordFieldCell.Format = "### ### ##0.00"

            .TableDescriptor.Columns("TxIva").ReadOnly = True

            .TableDescriptor.Columns("Incidencia").Width = 90
            .TableDescriptor.Columns("Incidencia").HeaderText = "Incid."
            .TableDescriptor.Columns("Incidencia").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Right
            .TableDescriptor.Columns("Incidencia").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            ' Incidencia, Iva and Total share width, alignment and format, so their figures line
            ' up in right-aligned columns with two decimals.
            .TableDescriptor.Columns("Incidencia").Appearance.AnyRecordFieldCell.Format = "### ### ##0.00"

            .TableDescriptor.Columns("Incidencia").ReadOnly = True

            .TableDescriptor.Columns("Iva").Width = 90
            .TableDescriptor.Columns("Iva").HeaderText = "IVA"
            .TableDescriptor.Columns("Iva").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Right
            .TableDescriptor.Columns("Iva").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("Iva").Appearance.AnyRecordFieldCell.Format = "### ### ##0.00"

            .TableDescriptor.Columns("Iva").ReadOnly = True

            .TableDescriptor.Columns("Total").Width = 90
            .TableDescriptor.Columns("Total").HeaderText = "Total"
            .TableDescriptor.Columns("Total").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Right
            .TableDescriptor.Columns("Total").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("Total").Appearance.AnyRecordFieldCell.Format = "### ### ##0.00"

            .TableDescriptor.Columns("Total").ReadOnly = True

            .TableDescriptor.Columns("Erro").Width = 320
            .TableDescriptor.Columns("Erro").HeaderText = "Erro"
            .TableDescriptor.Columns("Erro").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Erro").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle

            ' Erro gets the widest column so that longer messages can be read without resizing.
            .TableDescriptor.Columns("Erro").ReadOnly = True

            .TableDescriptor.Columns("Existe").Width = 70
            .TableDescriptor.Columns("Existe").HeaderText = "Existe"
            .TableDescriptor.Columns("Existe").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Existe").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            ' Existe is hidden here just as in VC. It still drives the red and orange rules
            ' because it stays in the data.
            .TableDescriptor.VisibleColumns.Remove("Existe")

            .TableDescriptor.Columns("Origem").Width = 70
            .TableDescriptor.Columns("Origem").HeaderText = "Origem"
            .TableDescriptor.Columns("Origem").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Origem").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            ' Origem is given a width and header even though it is hidden. These settings only
            ' show if the column is added back to VisibleColumns.
            .TableDescriptor.VisibleColumns.Remove("Origem")

            .TableDescriptor.Columns("Doc").Width = 70
            .TableDescriptor.Columns("Doc").HeaderText = "Doc"
            .TableDescriptor.Columns("Doc").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Doc").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            ' Doc is hidden the same way as Origem. It remains reachable through the record data.
            .TableDescriptor.VisibleColumns.Remove("Doc")

        End With

    End Sub


    ''' <summary>
    ''' Lays out the VE grid, a per-article view with quantity and unit price. It uses one colour
    ''' rule for any positive Existe, makes every displayed column read-only, and hides Existe.
    ''' </summary>
    Sub ActGrelhaCampos_VE()

        With Grid

            ' Unlike VD, this routine assigns the source without clearing it first.
            .DataSource = myExcel

            ''Allow Single Selection Only
            .TableOptions.AllowSelection = GridSelectionFlags.Row Or GridSelectionFlags.AlphaBlend


            'Highlight Color
            .TableModel.Options.AlphaBlendSelectionColor = Color.BlueViolet

            .TopLevelGroupOptions.ShowCaption = False 'dont show group captions

            ' add dynamic filter support
            LigaFiltroGrelha()


            .TopLevelGroupOptions.ShowFilterBar = True

            Dim col As GridColumnDescriptor
            For Each col In .TableDescriptor.Columns

                col.AllowFilter = True

            Next

            Dim oFC As GridConditionalFormatDescriptor
            oFC = New GridConditionalFormatDescriptor
            oFC.Appearance.AnyRecordFieldCell.Interior = New Syncfusion.Drawing.BrushInfo(Color.Red)
            oFC.Appearance.AnyRecordFieldCell.TextColor = Color.White
            ' A single rule replaces VC's two. Existe 1 and Existe 2 both match >0 and show red,
            ' while 0 or a negative value gets no colour. For example, a row with Existe 2 is
            ' orange under VC but red here.
            oFC.Expression = "[Existe] >0"
            .TableDescriptor.ConditionalFormats.Add(oFC)

            .TableDescriptor.Columns("Artigo").Width = 200
            .TableDescriptor.Columns("Artigo").HeaderText = "Artigo"
            .TableDescriptor.Columns("Artigo").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Artigo").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle

            .TableDescriptor.Columns("Artigo").ReadOnly = True


            ' Descr takes the widest share of the row after Erro, since it holds free text.
            .TableDescriptor.Columns("Descr").Width = 390
            .TableDescriptor.Columns("Descr").HeaderText = "Descritivo"
            .TableDescriptor.Columns("Descr").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Descr").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle

            .TableDescriptor.Columns("Descr").ReadOnly = True

            .TableDescriptor.Columns("Qtd").Width = 140
            .TableDescriptor.Columns("Qtd").HeaderText = "Quant"
            .TableDescriptor.Columns("Qtd").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Right
            .TableDescriptor.Columns("Qtd").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            ' Quantities keep two decimals, so 7 shows as 7.00.
            .TableDescriptor.Columns("Qtd").Appearance.AnyRecordFieldCell.Format = "### ### ##0.00"

            .TableDescriptor.Columns("Qtd").ReadOnly = True

            .TableDescriptor.Columns("PrUnit").Width = 140
            .TableDescriptor.Columns("PrUnit").HeaderText = "Pr.Unit."
            .TableDescriptor.Columns("PrUnit").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Right
            .TableDescriptor.Columns("PrUnit").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            ' Unit prices here use four decimals, unlike the two in VC, so 1.5 shows as 1.5000 and
            ' 0.12345 rounds to 0.1235.
            .TableDescriptor.Columns("PrUnit").Appearance.AnyRecordFieldCell.Format = "### ### ##0.0000"

            .TableDescriptor.Columns("PrUnit").ReadOnly = True

            .TableDescriptor.Columns("Erro").Width = 390
            .TableDescriptor.Columns("Erro").HeaderText = "Erro"
            .TableDescriptor.Columns("Erro").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Erro").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle

            ' Erro is set to the same width as Descr, so the two text columns are equally wide.
            .TableDescriptor.Columns("Erro").ReadOnly = True

            .TableDescriptor.Columns("Existe").Width = 70
            .TableDescriptor.Columns("Existe").HeaderText = "Existe"
            .TableDescriptor.Columns("Existe").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Existe").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            ' Hiding Existe here leaves it available to the >0 rule above, in the same way as in
            ' the other two layouts.
            .TableDescriptor.VisibleColumns.Remove("Existe")

        End With

    End Sub

End Class
