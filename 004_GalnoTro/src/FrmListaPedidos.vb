' Lists pending internal or order requests in a Syncfusion grouping grid so they can be approved
' or turned into quotes or orders. On load, iTipo and iOp pick the window title, the state code
' sent to the data layer and the empty-list message. ERP parameters are then read, and
' CarregaGrelha copies the requests from oDados.LerPedidos into dtFinal, whose columns
' CriaDataTableFinal defines. ActGrelha and ActGrelhaCampos then style the grid. Double-clicking a
' row opens FrmMovimentos modally for that request number and reloads the list if that form sets
' bRefresca.
Imports System.ComponentModel
Imports Syncfusion.Grouping
Imports Syncfusion.ComponentModel
Imports Syncfusion.Windows.Forms.Grid
Imports Syncfusion.Windows.Forms.Grid.Grouping

Public Class FrmListaPedidos
    ''' <summary>
    ''' Set by the caller before the form loads: iTipo 0 means internal requests and any other value
    ''' means order requests; iOp 0 means approval and any other value means generation.
    ''' </summary>
    Public iOp As Short
    Public iTipo As Short
    Dim sSetor As String
    Dim sTpDocENF As String
    Dim sSerieENF As String
    Dim sTpDocORF As String
    Dim sSerieORF As String
    Dim sArm As String
    Dim DtAplic As DataTable
    Dim oDados As New Cl_Dados
    Dim IgnoraKeyDown As Boolean = False
    ''' <summary>
    ''' State code passed to LerPedidos, derived in Load as 1, 2, 5 or 6 from iTipo and iOp.
    ''' </summary>
    Dim iEstado As Short
    Dim sTextoAviso As String = ""
    ''' <summary>
    ''' Rebuilt from scratch on every CarregaGrelha call, so a reload replaces the rows instead of
    ''' appending to them.
    ''' </summary>
    Dim dtFinal As DataTable 'tabela final

    Private Sub FrmListaPedidos_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.Top = My.Computer.Screen.WorkingArea.Height \ 2 - Me.Height \ 2
        Me.Left = My.Computer.Screen.WorkingArea.Width \ 2 - Me.Width \ 2
        Me.Icon = FrmMain.Icon
        KeyPreview = True

        ' Each of the four combinations fixes one state, for example iTipo = 1 and iOp = 0 gives
        ' iEstado 5 and the order-approval title.
        If iTipo = 0 Then
            If iOp = 0 Then
                Me.Text = "Aprovação de Pedidos Internos"
                iEstado = 1
                sTextoAviso = "Não existem Pedidos Internos para Aprovar!"
            Else
                Me.Text = "Geração de Orçamentos"
                iEstado = 2
                sTextoAviso = "Não existem Pedidos Internos para gerar Orçamentos!"
            End If
        Else
            If iOp = 0 Then
                Me.Text = "Aprovação de Pedidos Encomendas"
                iEstado = 5
                sTextoAviso = "Não existem Pedidos de Encomendas para Aprovar!"
            Else
                Me.Text = "Geração de Encomendas"
                iEstado = 6
                sTextoAviso = "Não existem Pedidos de Encomendas para gerar Encomendas!"
            End If
        End If

        ' Only the first row of parameter set 1 is used, and each of its six fields is converted
        ' to String on assignment.
        DtAplic = oDados.LerParametros(1)
        If DtAplic.Rows.Count > 0 Then
            sArm = DtAplic.Rows(0).Item("Arm")
            sSetor = DtAplic.Rows(0).Item("Setor")
            sTpDocENF = DtAplic.Rows(0).Item("TpDocEnc")
            sSerieENF = DtAplic.Rows(0).Item("SerieEnc")
            sTpDocORF = DtAplic.Rows(0).Item("TpDocOrc")
            sSerieORF = DtAplic.Rows(0).Item("SerieOrc")
        Else
            MsgBox("Os parâmetros de ligação ao ERP não estão preenchidos!", MsgBoxStyle.Critical, "Projetos STEP")
            ' Close does not end this method, so it returns here to skip the button text and the
            ' grid load below.
            bt_sair_Click(sender, e)
            Return
        End If

        ' States 1 and 5 are the two approval modes (iOp = 0); states 2 and 6 generate documents.
        If iEstado = 1 Or iEstado = 5 Then 'Aprovação de pedidos internos                
            Bt_Conf.Text = "&Aprovar"
        Else
            Bt_Conf.Text = "&Gerar"
        End If

        ' With no requests, CarregaGrelha shows the warning and closes the form while it is still
        ' loading.
        CarregaGrelha()
    End Sub

    Private Sub bt_sair_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bt_sair.Click
        Me.Close()
    End Sub

    Private Sub FrmListaPedidos_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles Me.Closing
        ' Closing is never cancelled here.
        e.Cancel = False
    End Sub

    ''' <summary>
    ''' Moves the current cell to the next editable cell and starts editing it, wrapping to the next
    ''' row at the end of a row.
    ''' </summary>
    Private Sub Grid_TableControlCurrentCellKeyDown(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.Grouping.GridTableControlKeyEventArgs) Handles Grid.TableControlCurrentCellKeyDown
        Dim hcurrentcell As Syncfusion.Windows.Forms.Grid.GridCurrentCell = Grid.TableControl.CurrentCell

        ' One-shot flag: when set, exactly one key press is ignored and the flag is cleared.
        If IgnoraKeyDown = True Then
            IgnoraKeyDown = False
            Return
        End If

        ' And binds tighter than Or, so this fires on Enter in any column, but on Tab only in the
        ' last column.
        If (e.Inner.KeyCode = Windows.Forms.Keys.Enter) Or (hcurrentcell.ColIndex = Grid.TableDescriptor.GetLastColumnIndex) And (e.Inner.KeyCode = Windows.Forms.Keys.Tab) Then

            ' With five visible columns, leaving column 5 gives 6 > 5, so the cell wraps to column
            ' 1 of the next row.
            If hcurrentcell.ColIndex + 1 > Grid.TableDescriptor.VisibleColumns.Count Then
                hcurrentcell.MoveTo(hcurrentcell.RowIndex + 1, 1)
            Else
                hcurrentcell.MoveTo(hcurrentcell.RowIndex, hcurrentcell.ColIndex + 1)

                If hcurrentcell.ColIndex < Grid.TableDescriptor.VisibleColumns.Count Then
                End If

            End If

            ' Every column except Data is read-only, so this loop skips ahead to the next Data
            ' cell. It returns if it cannot move to a next row, for example on the last record.
            While Grid.TableControl.GetTableViewStyleInfo(hcurrentcell.RowIndex, hcurrentcell.ColIndex).ReadOnly
                If hcurrentcell.ColIndex < Grid.TableDescriptor.VisibleColumns.Count Then
                    hcurrentcell.MoveTo(hcurrentcell.RowIndex, hcurrentcell.ColIndex + 1)
                Else
                    If Not hcurrentcell.MoveTo(hcurrentcell.RowIndex + 1, 1) Then
                        Return
                    End If
                End If

            End While
            hcurrentcell.BeginEdit()

        End If
    End Sub

    ''' <summary>
    ''' KeyPreview makes this run before the focused control sees the key. Enter is swallowed and
    ''' sent as Tab, and Escape as Shift+Tab. KeyData is compared whole, so combinations such as
    ''' Shift+Enter are not matched.
    ''' </summary>
    Private Sub FrmListaPedidos_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        If (e.KeyData = Windows.Forms.Keys.Enter) Then
            e.SuppressKeyPress = True
            SendKeys.Send("{TAB}")
        End If

        If (e.KeyData = Windows.Forms.Keys.Escape) Then
            e.SuppressKeyPress = True
            SendKeys.Send("+{TAB}")
        End If

    End Sub

    Sub CarregaGrelha()
        Dim dtPedidos As DataTable
        Dim row As DataRow
        Dim row1 As DataRow
        'Ler cabeçalho dos pedidos
        dtPedidos = oDados.LerPedidos(iTipo, iEstado)
        If dtPedidos.Rows.Count > 0 Then

            ' Builds the columns before any rows are added; the names copied below must exist
            ' there.
            CriaDataTableFinal() 'cria estrutura da tabela dtFinal
            For Each row In dtPedidos.Rows 'passa dados para a tabela dtFinal 
                row1 = dtFinal.NewRow
                ' The target columns are typed, so Numero must convert to Int64 and Data to
                ' DateTime, or Add fails.
                row1.Item("Numero") = row.Item("Numero")
                row1.Item("Data") = row.Item("Data")
                row1.Item("Ref") = row.Item("Ref")
                row1.Item("Fornecedor") = row.Item("Fornecedor")
                row1.Item("Nome") = row.Item("Nome")

                dtFinal.Rows.Add(row1)
            Next
            ' Editing is allowed, but adding and removing rows are not.
            ActGrelha(Grid, False, False, True)
            ActGrelhaCampos(Grid, dtFinal)
        Else
            MsgBox(sTextoAviso, MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, "Projetos STEP")
            Me.Close()
        End If

    End Sub

    Public Sub CriaDataTableFinal()
        dtFinal = New DataTable()
        ' These names are also used by ActGrelhaCampos and by the double-click handler, so
        ' renaming one means changing all three.
        dtFinal.Columns.Add("Numero", GetType(System.Int64))
        dtFinal.Columns.Add("Data", GetType(System.DateTime))
        dtFinal.Columns.Add("Ref", GetType(System.String))
        dtFinal.Columns.Add("Fornecedor", GetType(System.String))
        dtFinal.Columns.Add("Nome", GetType(System.String))
    End Sub

    ''' <summary>
    ''' Applies the shared look and the edit, add and remove permissions. It does not depend on the
    ''' data source.
    ''' </summary>
    Public Sub ActGrelha(ByVal Grelha As GridGroupingControl, ByVal bPodeAdicionar As Boolean, ByVal bPodeApagar As Boolean, ByVal bPodeEditar As Boolean)

        With Grelha

            .GridVisualStyles = Syncfusion.Windows.Forms.GridVisualStyles.Office2016Colorful
            .EnableAutoSize = True
            .Table.DefaultRecordRowHeight = 20
            .Table.DefaultColumnHeaderRowHeight = 20
            .AllowedOptimizations = EngineOptimizations.DisableCounters
            .TableOptions.AllowSortColumns = True
            .TableOptions.ListBoxSelectionColorOptions = GridListBoxSelectionColorOptions.ApplySelectionColor
            .TableDescriptor.AllowEdit = bPodeEditar
            .TableDescriptor.AllowNew = bPodeAdicionar
            .TableDescriptor.AllowRemove = bPodeApagar
            .TopLevelGroupOptions.ShowCaption = False 'para nao visualizar a descrição da tabela
            .BorderStyle = System.Windows.Forms.BorderStyle.None

        End With

    End Sub

    ''' <summary>
    ''' Binds dt first, then looks up its columns by name, so dt must contain Numero, Data, Ref,
    ''' Fornecedor and Nome.
    ''' </summary>
    Public Sub ActGrelhaCampos(ByVal Grelha As GridGroupingControl, ByVal dt As DataTable)

        With Grelha

            .DataSource = dt
            .TableOptions.AllowSelection = GridSelectionFlags.Row Or GridSelectionFlags.AlphaBlend
            .TableModel.Options.AlphaBlendSelectionColor = System.Drawing.Color.Violet 'cor de selecao da célula
            .TopLevelGroupOptions.ShowCaption = False 'para nao visualizar a descrição da tabela

            .TableDescriptor.Columns("Numero").Width = 80
            .TableDescriptor.Columns("Numero").HeaderText = "Nº Pedido"
            .TableDescriptor.Columns("Numero").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Numero").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            ' Numero, Ref, Fornecedor and Nome are read-only, which leaves Data as the only cell
            ' the keyboard navigation stops on.
            .TableDescriptor.Columns("Numero").ReadOnly = True

            .TableDescriptor.Columns("Data").Width = 80
            .TableDescriptor.Columns("Data").HeaderText = "Data"
            ' Shows day, month and four-digit year separated by hyphens.
            .TableDescriptor.Columns("Data").Appearance.AnyRecordFieldCell.Format = "dd-MM-yyyy"
            .TableDescriptor.Columns("Data").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Data").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            ' Shows the cell's drop-down button so the date can be picked.
            .TableDescriptor.Columns("Data").Appearance.AnyRecordFieldCell.ShowButtons = GridShowButtons.Show

            .TableDescriptor.Columns("Ref").Width = 170
            .TableDescriptor.Columns("Ref").HeaderText = "Referência"
            .TableDescriptor.Columns("Ref").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Ref").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("Ref").ReadOnly = True

            .TableDescriptor.Columns("Fornecedor").Width = 90
            .TableDescriptor.Columns("Fornecedor").HeaderText = "Forn."
            .TableDescriptor.Columns("Fornecedor").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Fornecedor").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("Fornecedor").ReadOnly = True

            .TableDescriptor.Columns("Nome").Width = 390
            .TableDescriptor.Columns("Nome").HeaderText = "Nome Fornecedor"
            .TableDescriptor.Columns("Nome").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Nome").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("Nome").ReadOnly = True

        End With

    End Sub

    Private Sub Bt_Conf_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Bt_Conf.Click
    End Sub

    ''' <summary>
    ''' Opens the detail form for the request on the current record; it does nothing when no record
    ''' is current.
    ''' </summary>
    Private Sub Grid_TableControlCurrentCellControlDoubleClick(sender As Object, e As GridTableControlControlEventArgs) Handles Grid.TableControlCurrentCellControlDoubleClick
        Dim record As Syncfusion.Grouping.Record
        Dim iNumero As Long
        record = e.TableControl.Table.CurrentRecord

        If Not record Is Nothing Then
            ' The value goes through ToString and is converted back to Long on assignment.
            iNumero = record.GetValue("Numero").ToString
            Dim frm As New FrmMovimentos()
            frm.inNumero = iNumero
            ' Reset before the dialog opens, so the list reloads only when FrmMovimentos sets it
            ' to True.
            frm.bRefresca = False
            frm.inTipo = iTipo
            frm.inbMenu = True
            frm.ShowDialog()

            If frm.bRefresca Then
                ' Reloading can close this form if no requests remain in the current state.
                Call CarregaGrelha()
            End If

            ' A form shown with ShowDialog is not disposed when it closes, so it is released here
            ' after its flag has been read.
            frm.Dispose()
            frm = Nothing
        End If

    End Sub
End Class
