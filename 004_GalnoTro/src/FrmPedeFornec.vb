' Shows a dialog where the user enters one or more suppliers, each with a currency, in an editable
' grid, and hands them back through the public fields once the form closes. On load the form
' fetches the currency list and binds the grid to the table returned for supplier number -22. Grid
' key handlers move the cursor between editable cells, and Ctrl+L fills the code cell from a
' supplier list. Cell validation checks codes and currencies against the data layer and fills in
' the supplier's name and currency. The IgnoraKeyDown flag passes a rejected validation on to the
' next key-down, so the cursor stays on the rejected cell.
Imports Syncfusion.Grouping
Imports Syncfusion.Windows.Forms.Grid.Grouping
Imports Syncfusion.Windows.Forms.Grid
Imports System.ComponentModel
Imports Syncfusion.Windows.Forms
Public Class FrmPedeFornec
    ''' <summary>
    ''' Filled by Bt_Validar_Click with the supplier codes joined by "/". The codes are appended to
    ''' any value the caller already set.
    ''' </summary>
    Public inFornec As String
    ''' <summary>
    ''' Holds the currencies in the same order as inFornec, one per supplier row, also joined by
    ''' "/".
    ''' </summary>
    Public inMoedas As String
    ''' <summary>
    ''' Set to True only when at least one grid row had a supplier code at validation time.
    ''' </summary>
    Public inSelForn As Boolean
    Private oDados As Cl_Dados = New Cl_Dados
    ''' <summary>
    ''' Set by the validating handler when it rejects a value, and cleared by the next grid
    ''' key-down, which then returns without moving the cursor.
    ''' </summary>
    Private IgnoraKeyDown As Boolean = False
    ''' <summary>
    ''' Serves as the list source for the Moeda column's dropdown.
    ''' </summary>
    Private dtMoedas As DataTable
    Private Sub FrmPedeFornec_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim TabAux As DataTable = New DataTable

        ' Integer division centres the form in the screen's working area.
        Top = My.Computer.Screen.WorkingArea.Height \ 2 - Height \ 2
        Left = My.Computer.Screen.WorkingArea.Width \ 2 - Width \ 2
        Icon = FrmMain.Icon
        ' Lets the form's KeyDown handler see Enter and Escape before the focused control does.
        KeyPreview = True

        ' Must be loaded before ActGrelhaCampos runs, because that method assigns dtMoedas to the
        ' Moeda column.
        dtMoedas = oDados.ListaMoedas

        ' The returned table must have Codigo, Nome and Moeda columns, since ActGrelhaCampos looks
        ' up each column by name.
        TabAux = oDados.LerFornecedorbyNumero(-22)

        ' Activar as Grelhas -----------------------------------------------------------------
        ActGrelha(Grid, True, True, True)
        ActGrelhaCampos(Grid, TabAux)

    End Sub

    ''' <summary>
    ''' Applies the grid's look and sets its add, remove and edit permissions from the three flags.
    ''' The load handler passes True for all three, so rows can be added, deleted and edited.
    ''' </summary>
    Public Sub ActGrelha(ByVal Grelha As GridGroupingControl, ByVal bPodeAdicionar As Boolean, ByVal bPodeApagar As Boolean, ByVal bPodeEditar As Boolean)
        With Grelha
            .GridVisualStyles = GridVisualStyles.Office2016Colorful

            ' Activar a facilidade de selecção de toda a grelha
            .EnableAutoSize = True
            .Table.DefaultRecordRowHeight = 20
            .Table.DefaultColumnHeaderRowHeight = 20
            .AllowedOptimizations = EngineOptimizations.DisableCounters

            ' Poder ordenar as colunas.
            .TableOptions.AllowSortColumns = True
            .TableOptions.ListBoxSelectionColorOptions = GridListBoxSelectionColorOptions.ApplySelectionColor

            ' Não deixar adicionar linhas à grelha e apagar as que lá estão presentes
            .TableDescriptor.AllowEdit = bPodeEditar
            .TableDescriptor.AllowNew = bPodeAdicionar
            .TableDescriptor.AllowRemove = bPodeApagar

            ' Não queremos que apareça o "Drop area group by here".
            .TopLevelGroupOptions.ShowCaption = False
            .BorderStyle = BorderStyle.None
        End With

    End Sub

    ''' <summary>
    ''' Binds the table first, because the column descriptors configured below only exist once a
    ''' data source with those column names is set.
    ''' </summary>
    Public Sub ActGrelhaCampos(ByVal Grelha As GridGroupingControl, ByVal dt As DataTable)

        With Grelha
            .DataSource = dt
            .TableOptions.AllowSelection = GridSelectionFlags.Row Or GridSelectionFlags.AlphaBlend
            .TableModel.Options.AlphaBlendSelectionColor = Color.Violet

            ' Não queremos que apareça o "Drop area group by here".
            .TopLevelGroupOptions.ShowCaption = False

            .TableDescriptor.Columns("Codigo").Width = 100
            .TableDescriptor.Columns("Codigo").HeaderText = "Fornecedor"
            .TableDescriptor.Columns("Codigo").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Codigo").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle

            .TableDescriptor.Columns("Nome").Width = 390
            .TableDescriptor.Columns("Nome").HeaderText = "Nome Fornecedor"
            .TableDescriptor.Columns("Nome").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Nome").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            ' The name is filled in by validation, and the Enter-navigation loop skips this column
            ' because it is read-only.
            .TableDescriptor.Columns("Nome").ReadOnly = True

            .TableDescriptor.Columns("Moeda").Width = 100
            .TableDescriptor.Columns("Moeda").HeaderText = "Moeda"
            .TableDescriptor.Columns("Moeda").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Moeda").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            ' Turns the currency cell into a dropdown over dtMoedas, and the value stored in the
            ' record comes from its "Código" column.
            .TableDescriptor.Columns("Moeda").Appearance.AnyRecordFieldCell.CellType = GridCellTypeName.GridListControl
            .TableDescriptor.Columns("Moeda").Appearance.AnyRecordFieldCell.DataSource = dtMoedas
            .TableDescriptor.Columns("Moeda").Appearance.AnyRecordFieldCell.ValueMember = "Código"
            ' Typing is allowed, so a value outside the list can be entered; the validating
            ' handler rejects it.
            .TableDescriptor.Columns("Moeda").Appearance.AnyRecordFieldCell.DropDownStyle = GridDropDownStyle.Editable Or GridDropDownStyle.AutoComplete

        End With

    End Sub

    ''' <summary>
    ''' Turns Enter into Tab and Escape into Shift+Tab for moving focus between controls.
    ''' Suppressing the key stops the control from also acting on it.
    ''' </summary>
    Private Sub FrmPedeFornec_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyData = Keys.Enter Then
            e.SuppressKeyPress = True
            SendKeys.Send("{TAB}")
        End If
        If e.KeyData = Keys.Escape Then
            e.SuppressKeyPress = True
            SendKeys.Send("+{TAB}")
        End If
    End Sub
    ''' <summary>
    ''' Moves to the next cell on Enter, or on Tab in the last column, then opens that cell for
    ''' editing.
    ''' </summary>
    Private Sub Grid_TableControlCurrentCellKeyDown(sender As Object, e As GridTableControlKeyEventArgs) Handles Grid.TableControlCurrentCellKeyDown

        Dim ptCurrentCell As GridCurrentCell = Grid.TableControl.CurrentCell
        Dim iColAtual As Integer

        ' Skips a single move after a rejected validation, so the user stays on the cell that
        ' needs correcting.
        If IgnoraKeyDown Then
            IgnoraKeyDown = False
            Exit Sub
        End If

        If e.Inner.KeyCode = Keys.Enter Or
            (ptCurrentCell.ColIndex = Grid.TableDescriptor.GetLastColumnIndex And e.Inner.KeyCode = Keys.Tab) Then

            iColAtual = ptCurrentCell.ColIndex
            ' With 3 visible columns, Enter at column 3 gives 3 + 1 > 3, so the cursor wraps to
            ' column 1 of the next row. At column 1 it goes to column 2.
            If iColAtual + 1 > Grid.TableDescriptor.VisibleColumns.Count Then
                ptCurrentCell.MoveTo(ptCurrentCell.RowIndex + 1, 1)
            Else
                ptCurrentCell.MoveTo(ptCurrentCell.RowIndex, ptCurrentCell.ColIndex + 1)
            End If

            ' Read-only cells such as Nome are stepped over with the same wrap rule. From the code
            ' column, Enter therefore lands on Moeda.
            While Grid.TableControl.GetTableViewStyleInfo(ptCurrentCell.RowIndex, ptCurrentCell.ColIndex).ReadOnly = True
                If ptCurrentCell.ColIndex >= Grid.TableDescriptor.VisibleColumns.Count Then
                    ptCurrentCell.MoveTo(ptCurrentCell.RowIndex + 1, 1)
                Else
                    ptCurrentCell.MoveTo(ptCurrentCell.RowIndex, ptCurrentCell.ColIndex + 1)
                End If
            End While

            ptCurrentCell.BeginEdit()

        End If
    End Sub

    Private Sub Grid_TableControlCurrentCellKeyUp(sender As Object, e As GridTableControlKeyEventArgs) Handles Grid.TableControlCurrentCellKeyUp
        Dim iKey As Keys = Keys.KeyCode

        Dim iCol As Int16
        Dim oLista As cl_Listas = New cl_Listas
        Dim sRet As String = ""

        ' Only column index 1 has a list, so in any other column sRet stays empty and nothing
        ' happens.
        If e.Inner.KeyCode = Keys.L AndAlso e.Inner.Control Then   '' Tecla CTRL + L chama as listas
            iCol = e.TableControl.CurrentCell.ColIndex
            Select Case iCol
                Case Is = 1
                    sRet = oLista.ListaFornecedores
            End Select
            If sRet > "" Then
                Dim ptCurrentCell As GridCurrentCell = Grid.TableControl.CurrentCell
                Dim mGridCellScrollInfo As Syncfusion.Windows.Forms.Grid.Grouping.GridTableCellStyleInfo = e.TableControl.GetTableViewStyleInfo(ptCurrentCell.RowIndex, ptCurrentCell.ColIndex)
                ' The chosen code is written into the cell's edit text, not the record, so it
                ' still passes through validation like typed input.
                If Not mGridCellScrollInfo.TableCellIdentity.Column Is Nothing Then
                    Select Case mGridCellScrollInfo.TableCellIdentity.Column.Name
                        Case Is = "Codigo"
                            ptCurrentCell.Renderer.ControlText = sRet
                    End Select
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Returning without cancelling accepts the edit, which is what happens when there is no
    ''' current record or no column.
    ''' </summary>
    Private Sub Grid_TableControlCurrentCellValidating(sender As Object, e As GridTableControlCancelEventArgs) Handles Grid.TableControlCurrentCellValidating

        Dim ptCurrentCell As GridCurrentCell = Grid.TableControl.CurrentCell
        Dim mGridCellScrollInfo As Syncfusion.Windows.Forms.Grid.Grouping.GridTableCellStyleInfo = e.TableControl.GetTableViewStyleInfo(ptCurrentCell.RowIndex, ptCurrentCell.ColIndex)
        Dim oRec As Record = Grid.Table.CurrentRecord
        Dim TabAux As DataTable

        If IsNothing(oRec) Then
            Exit Sub
        End If

        If IsNothing(mGridCellScrollInfo.TableCellIdentity.Column) Then
            Exit Sub
        End If

        Select Case mGridCellScrollInfo.TableCellIdentity.Column.Name
            Case Is = "Codigo"
                ' An empty cell skips the lookup and is accepted as it is.
                If ptCurrentCell.Renderer.ControlText > "" Then
                    TabAux = oDados.LerFornecedor(ptCurrentCell.Renderer.ControlText.ToString)
                    If TabAux.Rows.Count > 0 Then
                        ' A changed code overwrites both the name and the currency with the
                        ' supplier's data. An unchanged code only fills a missing name, which
                        ' keeps any currency the user picked.
                        If TransformaEmString(oRec.GetValue("Codigo")) <> ptCurrentCell.Renderer.ControlText Then
                            oRec.SetValue("Nome", TabAux.Rows(0)("Nome"))
                            oRec.SetValue("Moeda", TabAux.Rows(0)("Moeda"))
                        Else
                            If TransformaEmString(oRec.GetValue("Nome")) = "" Then
                                oRec.SetValue("Nome", TabAux.Rows(0)("Nome"))
                            End If
                        End If
                    Else
                        ' Setting the flag, cancelling and clearing the text keeps the focus on
                        ' this cell with an empty value and stops the next key-down from moving
                        ' on.
                        IgnoraKeyDown = True
                        e.Inner.Cancel = True
                        MsgBox("O Fornecedor indicado não existe!", MsgBoxStyle.Information, "Projetos STEP")
                        ptCurrentCell.Renderer.ControlText = ""
                    End If
                End If
            Case Is = "Moeda"           ' Verificar se é uma moeda válida
                If ptCurrentCell.Renderer.ControlText > "" Then
                    TabAux = oDados.LerMoeda(ptCurrentCell.Renderer.ControlText.ToString)    ' Descobrir o nome da moeda        
                    ' A currency that is found needs no further action, so only the not-found
                    ' branch does anything.
                    If TabAux.Rows.Count > 0 Then
                    Else
                        IgnoraKeyDown = True
                        e.Inner.Cancel = True
                        MsgBox("A Moeda indicada não existe!", MsgBoxStyle.Information, "Projetos STEP")
                        ptCurrentCell.Renderer.ControlText = ""
                    End If
                End If
        End Select

    End Sub

    Private Sub Bt_sair_Click(sender As Object, e As EventArgs) Handles Bt_sair.Click
        Close()
    End Sub

    Private Sub FrmPedeFornec_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        e.Cancel = False
    End Sub

    ''' <summary>
    ''' Collects every row with a non-null code. For example, rows A/EUR, an empty row and B/USD
    ''' give inFornec "A/B" and inMoedas "EUR/USD".
    ''' </summary>
    Private Sub Bt_Validar_Click(sender As Object, e As EventArgs) Handles Bt_Validar.Click

        Dim iReg, iMaxReg As Int16
        Dim oRec As Record
        Dim Sair As Boolean = False

        iMaxReg = Grid.Table.Records.Count - 1
        For iReg = 0 To iMaxReg

            oRec = Grid.Table.Records.Item(iReg)

            If Not IsDBNull(oRec.GetValue("Codigo")) Then
                Sair = True
                inFornec = inFornec & oRec.GetValue("Codigo") & "/"
                inMoedas = inMoedas & oRec.GetValue("Moeda") & "/"
            End If

        Next
        ' The trailing "/" is only stripped when something was appended. Otherwise the fields keep
        ' their prior values and inSelForn is left unchanged, although the form closes either way.
        If Sair Then
            inFornec = Mid(inFornec, 1, Len(inFornec) - 1)
            inMoedas = Mid(inMoedas, 1, Len(inMoedas) - 1)
            inSelForn = True
        End If
        Close()

    End Sub
End Class
