' Shows a read-only grid of detail rows for one article. The caller sets the public in* fields
' before the form loads, and inTipo decides both the caption and where the data comes from:
' historical movements for 3 and 4, lots for 7 and 8, and current movements for every other value.
' The Load handler centres the form and sets the caption. It then reads the article's lot and
' serial-number flags and calls Processa. Processa fills the shared dtMov table from Cl_Dados,
' applies the common grid settings, and then applies one of two column layouts. If no rows come
' back, it shows a message and closes the form. Pressing F6 on a grid row opens FrmLotes_NumSerie,
' but only when lot control is on.
Imports Syncfusion.Windows.Forms.Grid.Grouping
Imports Syncfusion.Drawing
Imports Syncfusion.Windows.Forms
Imports System.ComponentModel
Imports Syncfusion.Windows.Forms.Grid

Public Class FrmDetalhe
    ''' <summary>
    ''' Chooses the caption in Load and the data path in Processa. A value with no matching Case
    ''' keeps the designer caption but still reaches the LerMovimentos branch.
    ''' </summary>
    Public inTipo As Short
    Public inArtigo, inNomeArtigo As String
    ''' <summary>
    ''' These are passed unchanged to Cl_Dados. inVersao has one local effect: the value "D" makes
    ''' types 3 and 4 look up an alternate article code first.
    ''' </summary>
    Public inDataI, inDataF, inArm, inHistorico, inVersao As String
    Dim oDados As New Cl_Dados
    ''' <summary>
    ''' Filled once by Processa and bound as the grid's DataSource by whichever column-layout method
    ''' runs next, so those methods must not be called before Processa loads it.
    ''' </summary>
    Dim dtMov As New DataTable
    ''' <summary>
    ''' Gates the F6 lot lookup in the grid key handler. Load sets it from the article and then
    ''' forces it off for lot views.
    ''' </summary>
    Dim bLotes As Boolean
    Dim bNumSerie As Boolean
    Private Sub FrmDetalhe_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Integer division centres the form on the working area, which excludes the taskbar. For
        ' example, a working height of 1040 and a form height of 600 give Top = 520 - 300 = 220.
        Me.Top = (My.Computer.Screen.WorkingArea.Height \ 2) - (Me.Height \ 2)
        Me.Left = (My.Computer.Screen.WorkingArea.Width \ 2) - (Me.Width \ 2)

        Select Case inTipo
            Case 1
                Me.Text = "Detalhe Encomendas de Cliente"
            Case 2
                Me.Text = "Detalhe Encomendas a Fornecedor"
            Case 3
                Me.Text = "Detalhe Vendas do Período"
            Case 4
                Me.Text = "Detalhe Compras do Período"
            Case 5
                Me.Text = "Detalhe Vendas do Ano"
            Case 6
                Me.Text = "Detalhe Compras do Ano"
            Case 7
                Me.Text = "Lotes por Armazém"
            Case 8
                Me.Text = "Lotes (Todos Armazéns)"
            ' Types 9 and 12 share one caption, but both still fetch their rows through
            ' LerMovimentos with their own type number.
            Case 9, 12
                Me.Text = "Detalhe Encomendas de Cliente (Reservas)"
            Case 10
                Me.Text = "Detalhe Vendas do Ano-1"
            Case 11
                Me.Text = "Detalhe Vendas do Ano-2"
        End Select
        Me.KeyPreview = True

        ' The flag columns count as set only when they equal -1. Any other value, including 0,
        ' leaves the feature off.
        Dim dtArt As DataTable = oDados.LerArtigo(inArtigo)
        If dtArt.Rows.Count > 0 Then
            If dtArt.Rows(0).Item("Controlo_Lotes") = -1 Then
                bLotes = True
                lb_Lotes.Visible = True
            Else
                bLotes = False
                lb_Lotes.Visible = False
            End If
            If dtArt.Rows(0).Item("Controlo_NumSerie") = -1 Then
                bNumSerie = True
            Else
                bNumSerie = False
            End If
        Else
            ' When the article is not found, both flags are cleared and the lots label is hidden,
            ' so F6 does nothing.
            bLotes = False
            bNumSerie = False
            lb_Lotes.Visible = False
        End If
        ' Lot listings turn off the F6 drill-down whatever the article flags say, and this must
        ' happen before Processa binds the grid.
        If inTipo = 7 Or inTipo = 8 Then
            bLotes = False
            bNumSerie = False
            lb_Lotes.Visible = False
        End If
        ' Processa may call Close when no rows are found. The account box is filled afterwards as
        ' code and name joined by a slash, for example "A100/Parafuso".
        Processa()
        Tb_Conta.Text = inArtigo + "/" + inNomeArtigo
    End Sub
    Sub Processa()
        ' Stays empty unless the type is 3 or 4 and the version is "D", so LerMovimentosHistorico
        ' receives an empty alternate code in every other case.
        Dim sv_ArtigoAlt As String = ""
        If inTipo = 3 Or inTipo = 4 Then
            ' With version "D", free field CL05 supplies the alternate code. If the article has no
            ' free-field row or CL05 is null, the article's own code is used instead, so A100
            ' without CL05 is sent as A100 twice.
            If inVersao = "D" Then
                Dim dtLCArt As DataTable = oDados.LerCampoLivreArtigo(inArtigo)
                If dtLCArt.Rows.Count > 0 AndAlso Not IsDBNull(dtLCArt.Rows(0).Item("CL05")) Then
                    sv_ArtigoAlt = dtLCArt.Rows(0).Item("CL05")
                Else
                    sv_ArtigoAlt = inArtigo
                End If
            End If
            ' The historical read takes both date limits and the history selector as well as the
            ' warehouse.
            dtMov = oDados.LerMovimentosHistorico(inArtigo, inTipo, inDataI, inDataF, inHistorico, sv_ArtigoAlt, inArm)
            ' An empty result leaves the grid hidden, tells the user nothing matched, and closes
            ' the form.
            If dtMov.Rows.Count > 0 Then
                Grid.Visible = True
                ' ActGrelha is called with all three edit permissions false, and its styling runs
                ' before the columns are configured.
                ActGrelha(Grid, False, False, False)
                ActGrelhaCampos()
            Else
                MsgBox("Não existe informação para as condições solicitadas!", MsgBoxStyle.Information, "Ajuda à Compra")
                Me.Close()
            End If
        ElseIf inTipo = 7 Or inTipo = 8 Then
            ' The lots read takes only the article, the type and the warehouse. The date range is
            ' not used here.
            dtMov = oDados.Ler_Lotes(inArtigo, inTipo, inArm)
            If dtMov.Rows.Count > 0 Then
                Grid.Visible = True
                ActGrelha(Grid, False, False, False)
                ActGrelhaCampos_Lotes()
            Else
                MsgBox("Não existe informação para as condições solicitadas!", MsgBoxStyle.Information, "Ajuda à Compra")
                Me.Close()
            End If
        Else
            ' The default path for 1, 2, 5, 6 and 9 to 12, plus any other type value, passes the
            ' version through to the data layer.
            dtMov = oDados.LerMovimentos(inArtigo, inTipo, inDataI, inDataF, inArm, inVersao)
            If dtMov.Rows.Count > 0 Then
                Grid.Visible = True
                ActGrelha(Grid, False, False, False)
                ActGrelhaCampos()
            Else
                MsgBox("Não existe informação para as condições solicitadas!", MsgBoxStyle.Information, "Ajuda à Compra")
                Me.Close()
            End If
        End If

    End Sub
    Private Sub Bt_sair_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_sair.Click
        Me.Close()
    End Sub
    Private Sub FrmDetalhe_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Explicitly lets every close request through, including the one Processa makes during
        ' Load.
        e.Cancel = False
    End Sub
    ''' <summary>
    ''' The Grid parameter shadows the form's Grid field, so these settings apply to whatever
    ''' control is passed in. The style, scrollbar and optimization values are set by casting
    ''' numbers to the library enums. Sorting is turned off so rows stay in the order the query
    ''' returned them, and only one row can be selected at a time.
    ''' </summary>
    Sub ActGrelha(ByVal Grid As GridGroupingControl, ByVal bPodeAdicionar As Boolean, ByVal bPodeApagar As Boolean, ByVal bPodeEditar As Boolean)
        With Grid
            .GridVisualStyles = CType(12, GridVisualStyles)
            .GridOfficeScrollBars = CType(2, Syncfusion.Windows.Forms.OfficeScrollBars)
            .EnableAutoSize = True
            .Table.DefaultRecordRowHeight = 20
            .Table.DefaultColumnHeaderRowHeight = 20

            .AllowedOptimizations = CType(1, Syncfusion.Grouping.EngineOptimizations)
            .TableOptions.AllowSortColumns = False
            .TableOptions.ListBoxSelectionMode = SelectionMode.One
            .TableOptions.ListBoxSelectionColorOptions = GridListBoxSelectionColorOptions.AlwaysShowSelectionColor
            .TableDescriptor.AllowEdit = bPodeEditar
            .TableDescriptor.AllowNew = bPodeAdicionar
            .TableDescriptor.AllowRemove = bPodeApagar
            .TopLevelGroupOptions.ShowCaption = False
            .BorderStyle = BorderStyle.None
            .BrowseOnly = True
        End With
    End Sub
    ''' <summary>
    ''' The movement layout needs dtMov to contain the columns Doc, DataDoc, Terceiro, Nome, Quant,
    ''' PrUnit, Valor and DataEntrega, because each one is addressed by name.
    ''' </summary>
    Sub ActGrelhaCampos()
        With Grid
            .DataSource = dtMov
            ' Selecting a cell highlights the whole row with a slate-grey alpha-blend colour.
            .TableOptions.AllowSelection = GridSelectionFlags.AlphaBlend Or GridSelectionFlags.Row
            .TableModel.Options.AlphaBlendSelectionColor = Color.SlateGray
            .TopLevelGroupOptions.ShowCaption = False
            .TableDescriptor.Columns("Doc").Width = 170
            .TableDescriptor.Columns("Doc").HeaderText = "Doc."
            .TableDescriptor.Columns("Doc").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Doc").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("DataDoc").Width = 90
            .TableDescriptor.Columns("DataDoc").HeaderText = "Data Doc."
            .TableDescriptor.Columns("DataDoc").Appearance.AnyRecordFieldCell.Format = "dd-MM-yyyy"
            .TableDescriptor.Columns("DataDoc").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("DataDoc").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("DataDoc").Appearance.AnyRecordFieldCell.ShowButtons = GridShowButtons.Show
            .TableDescriptor.Columns("Terceiro").Width = 100
            .TableDescriptor.Columns("Terceiro").HeaderText = "Cód.Terc."
            .TableDescriptor.Columns("Terceiro").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Terceiro").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("Nome").Width = 360
            .TableDescriptor.Columns("Nome").HeaderText = "Nome"
            .TableDescriptor.Columns("Nome").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Nome").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("Quant").Width = 100
            .TableDescriptor.Columns("Quant").HeaderText = "Quant."
            .TableDescriptor.Columns("Quant").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Right
            .TableDescriptor.Columns("Quant").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            ' The format has three sections, for positive, negative and zero values. The third
            ' section prints zero quantities as blanks instead of 0.00.
            .TableDescriptor.Columns("Quant").Appearance.AnyRecordFieldCell.Format = "### ### ##0.00;-### ### ##0.00;  "
            .TableDescriptor.Columns("PrUnit").Width = 100
            .TableDescriptor.Columns("PrUnit").HeaderText = "Pr.Unit."
            .TableDescriptor.Columns("PrUnit").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Right
            .TableDescriptor.Columns("PrUnit").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("PrUnit").Appearance.AnyRecordFieldCell.Format = "### ### ##0.00;-### ### ##0.00;  "
            .TableDescriptor.Columns("Valor").Width = 120
            .TableDescriptor.Columns("Valor").HeaderText = "Valor"
            .TableDescriptor.Columns("Valor").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Right
            .TableDescriptor.Columns("Valor").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("Valor").Appearance.AnyRecordFieldCell.Format = "### ### ##0.00;-### ### ##0.00;  "
            .TableDescriptor.Columns("DataEntrega").Width = 90
            .TableDescriptor.Columns("DataEntrega").HeaderText = "Data Entr."
            .TableDescriptor.Columns("DataEntrega").Appearance.AnyRecordFieldCell.Format = "dd-MM-yyyy"
            .TableDescriptor.Columns("DataEntrega").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("DataEntrega").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("DataEntrega").Appearance.AnyRecordFieldCell.ShowButtons = GridShowButtons.Show

            ' The summary rows are reset before the single totals row is built.
            .TableDescriptor.SummaryRows = Nothing
            Dim colS1 As New GridSummaryColumnDescriptor
            colS1.DataMember = "Quant"


            colS1.Format = "{Sum:### ### ##0.00}"
            colS1.Name = "Total"
            ' DoubleAggregate supplies the Sum value that the {Sum:...} format string reads.
            colS1.SummaryType = Syncfusion.Grouping.SummaryType.DoubleAggregate
            colS1.Appearance.AnySummaryCell.HorizontalAlignment = GridHorizontalAlignment.Right

            Dim colS2 As New GridSummaryColumnDescriptor
            colS2.DataMember = "Valor"
            colS2.Format = "{Sum:### ### ##0.00}"
            colS2.Name = "Total1"
            colS2.SummaryType = Syncfusion.Grouping.SummaryType.DoubleAggregate
            colS2.Appearance.AnySummaryCell.HorizontalAlignment = GridHorizontalAlignment.Right

            ' A single "Totais" row totals Quant and Valor. PrUnit is left without a total because
            ' adding up unit prices has no meaning.
            Dim srd1 As New GridSummaryRowDescriptor("row 1", "Totais", colS1)
            srd1.SummaryColumns.AddRange(New GridSummaryColumnDescriptor() {colS2})

            ' The totals row gets a pale yellow background so it stands out from the record rows.
            srd1.Appearance.AnySummaryCell.Interior = New BrushInfo(Color.FromArgb(255, 231, 162))
            .TableDescriptor.SummaryRows.Add(srd1)
        End With
    End Sub
    ''' <summary>
    ''' The lots layout needs the columns CodLote, VossLote, Quant, Armazem and NomeArmazem in
    ''' dtMov, and only Quant is totalled.
    ''' </summary>
    Sub ActGrelhaCampos_Lotes()
        With Grid
            .DataSource = dtMov
            .TableOptions.AllowSelection = GridSelectionFlags.AlphaBlend Or GridSelectionFlags.Row
            .TableModel.Options.AlphaBlendSelectionColor = Color.SlateGray
            .TopLevelGroupOptions.ShowCaption = False
            .TableDescriptor.Columns("CodLote").Width = 150
            .TableDescriptor.Columns("CodLote").HeaderText = "Nosso Lote"
            .TableDescriptor.Columns("CodLote").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("CodLote").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("VossLote").Width = 300
            .TableDescriptor.Columns("VossLote").HeaderText = "Vosso Lote"
            .TableDescriptor.Columns("VossLote").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("VossLote").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("Quant").Width = 100
            .TableDescriptor.Columns("Quant").HeaderText = "Quant."
            .TableDescriptor.Columns("Quant").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Right
            .TableDescriptor.Columns("Quant").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            ' The negative section is empty, so negatives use the positive pattern with a minus
            ' sign, while zero shows as a single space.
            .TableDescriptor.Columns("Quant").Appearance.AnyRecordFieldCell.Format = "### ### ##0.00;;' '"
            .TableDescriptor.Columns("Armazem").Width = 150
            .TableDescriptor.Columns("Armazem").HeaderText = "Arm"
            .TableDescriptor.Columns("Armazem").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Armazem").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("NomeArmazem").Width = 400
            .TableDescriptor.Columns("NomeArmazem").HeaderText = "Nome Armazém"
            .TableDescriptor.Columns("NomeArmazem").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("NomeArmazem").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle


            .TableDescriptor.SummaryRows = Nothing
            Dim colS1 As New GridSummaryColumnDescriptor
            colS1.DataMember = "Quant"
            colS1.Format = "{Sum:### ### ##0.00}"
            colS1.Name = "Total"
            colS1.SummaryType = Syncfusion.Grouping.SummaryType.DoubleAggregate
            colS1.Appearance.AnySummaryCell.HorizontalAlignment = GridHorizontalAlignment.Right
            Dim srd1 As New GridSummaryRowDescriptor("row 1", "Totais", colS1)
            srd1.Appearance.AnySummaryCell.Interior = New BrushInfo(Color.FromArgb(255, 231, 162))
            .TableDescriptor.SummaryRows.Add(srd1)
        End With
    End Sub
    ''' <summary>
    ''' F6 works only when lot control is on. It takes the value in column index 1 of the current
    ''' row as the key and opens FrmLotes_NumSerie modally with that key and the lot flag. The grid
    ''' stays blocked until that form closes.
    ''' </summary>
    Private Sub Grid_TableControlCurrentCellKeyDown(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.Grouping.GridTableControlKeyEventArgs) Handles Grid.TableControlCurrentCellKeyDown
        If e.Inner.KeyCode = Keys.F6 Then
            If bLotes = True Then
                Dim inChave As String
                Dim rg As Integer = e.TableControl.CurrentCell.RowIndex
                inChave = e.TableControl.Table.TableModel(rg, 1).CellValue.ToString()
                Dim Form As New FrmLotes_NumSerie
                Form.insChave = inChave
                Form.inLotes = bLotes
                Form.ShowDialog()
                Form = Nothing
            End If
        End If

    End Sub


End Class
