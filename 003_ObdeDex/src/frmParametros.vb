' A settings form that edits one parameters record, stored under number 1, plus a grid of
' per-account payment settings. On load, LerParametros copies that record into the text boxes and
' sets rsMode, and LerContas resets the deletion list and binds the account table to the grid.
' Confirmar writes the parameters back with EscreverParametros, then builds one command list (COM)
' of account inserts, updates and deletes for GravaemTransacao. Deleted grid rows are remembered
' in RegistosAApagar between load and confirm. Anular deletes both parameters and accounts and
' closes the form only if both deletions report success.
Imports System.ComponentModel
Imports Syncfusion.Windows.Forms.Grid.Grouping
Imports Syncfusion.Grouping
Imports Syncfusion.Windows.Forms.Grid
Imports Syncfusion.GridHelperClasses

Public Class FrmParametros

    ''' <summary>
    ''' Chosen by LerParametros and read by Bt_Conf_Click to decide between adding a new parameters
    ''' row and overwriting row 0.
    ''' </summary>
    Public Enum RsTipo As Integer
        None = 0
        NewRecord = 1
        UpdateRecord = 2
    End Enum

    Private myQueroSair As Boolean = False

    ''' <summary>
    ''' Parameters table read in LerParametros and kept, so Bt_Conf_Click edits and saves the same
    ''' table object.
    ''' </summary>
    Private myDt As System.Data.DataTable
    ''' <summary>
    ''' Data-access object behind every read, delete and save on this form.
    ''' </summary>
    Private oDados As New Cl_Dados

    ''' <summary>
    ''' One-shot flag: when True, the next grid key-down is ignored and the flag is cleared.
    ''' </summary>
    Private IgnoraKeyDown As Boolean = False

    ''' <summary>
    ''' Keys of account rows deleted in the grid. Slot 0 is a placeholder that is never written, so
    ''' real keys start at index 1.
    ''' </summary>
    Private RegistosAApagar As String()

    Private rsMode As RsTipo

    Private Sub FrmParametros_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Centres the form in the screen's working area with integer division. For example, a
        ' working height of 1040 and a form height of 400 give Top = 520 - 200 = 320.
        Me.Top = My.Computer.Screen.WorkingArea.Height \ 2 - Me.Height \ 2
        Me.Left = My.Computer.Screen.WorkingArea.Width \ 2 - Me.Width \ 2
        Me.Icon = FrmMain.Icon
        ' Lets the form see Enter and Escape before the focused control does, so
        ' FrmParametros_KeyDown can turn them into focus moves.
        KeyPreview = True

        LerParametros()
        LerContas()
    End Sub

    Private Sub FrmParametros_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Enter moves focus to the next control like Tab. Suppressing the key keeps the focused
        ' control from also acting on it.
        If e.KeyData = Keys.Enter Then
            e.SuppressKeyPress = True
            SendKeys.Send("{TAB}")
        End If
        ' Escape moves focus back to the previous control (Shift+Tab) instead of its usual
        ' meaning.
        If e.KeyData = Keys.Escape Then
            e.SuppressKeyPress = True
            SendKeys.Send("+{TAB}")
        End If
    End Sub

    Private Sub FrmParametros_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        myQueroSair = True
        ' Never blocks closing, whichever button started it.
        e.Cancel = False
    End Sub

    Sub LerParametros()

        ' Key 1 is the same key used by EscreverParametros and ApagarParametros elsewhere in this
        ' form.
        myDt = oDados.LerParametros(1)

        ' Only row 0 is read. An empty table means nothing is saved yet, so Confirmar must add a
        ' row instead of updating one.
        If myDt.Rows.Count > 0 Then
            Tb_Setor.Text = myDt.Rows(0)("Setor").ToString
            Tb_ArmMP.Text = myDt.Rows(0)("Arm").ToString
            Tb_TpFt.Text = myDt.Rows(0)("TpDocFt").ToString
            Tb_SeFt.Text = myDt.Rows(0)("SeFt").ToString
            Tb_ArtDef.Text = myDt.Rows(0)("ArtDef").ToString
            Tb_CliDef.Text = myDt.Rows(0)("CliDef").ToString
            Tb_TpNC.Text = myDt.Rows(0)("TpDocNC").ToString
            Tb_SeNC.Text = myDt.Rows(0)("SeNC").ToString
            Tb_TpRec.Text = myDt.Rows(0)("TpDocRec").ToString
            Tb_SeRec.Text = myDt.Rows(0)("SeRec").ToString
            Tb_TpEPR.Text = myDt.Rows(0)("TpDocEPR").ToString
            Tb_SeEPR.Text = myDt.Rows(0)("SeEPR").ToString
            Tb_Cli.Text = myDt.Rows(0)("Path_Cli").ToString
            Tb_Art.Text = myDt.Rows(0)("Path_Art").ToString
            Tb_Cab.Text = myDt.Rows(0)("Path_Cab").ToString
            Tb_Lin.Text = myDt.Rows(0)("Path_Lin").ToString
            Tb_FornDef.Text = myDt.Rows(0)("FornDef").ToString
            Tb_TpFtForn.Text = myDt.Rows(0)("TpDocFtForn").ToString
            Tb_SeFtForn.Text = myDt.Rows(0)("SeFtForn").ToString
            Tb_TpNCForn.Text = myDt.Rows(0)("TpDocNCForn").ToString
            Tb_SeNCForn.Text = myDt.Rows(0)("SeNCForn").ToString
            Tb_Forn.Text = myDt.Rows(0)("Path_Forn").ToString
            Tb_Art_Forn.Text = myDt.Rows(0)("Path_Art_Forn").ToString
            Tb_Cab_Forn.Text = myDt.Rows(0)("Path_Cab_Forn").ToString
            Tb_Lin_Forn.Text = myDt.Rows(0)("Path_Lin_Forn").ToString
            Tb_TpDocInv.Text = myDt.Rows(0)("TpDocInv").ToString
            Tb_SeInv.Text = myDt.Rows(0)("SeInv").ToString
            rsMode = RsTipo.UpdateRecord
        Else
            rsMode = RsTipo.NewRecord
        End If
    End Sub

    Sub LerContas()

        Dim dt As System.Data.DataTable

        ' Starts the deletion list over with only the placeholder slot, so deletions from an
        ' earlier load are not replayed.
        ReDim RegistosAApagar(0)

        dt = oDados.LerContas

        ' The grid gets its style and add, delete and edit permissions before ActGrelhaCampos
        ' binds data and sets up columns.
        ActGrelha(Grid, True, True, True)

        ActGrelhaCampos(dt)
    End Sub

    Private Sub Bt_Conf_Click(sender As Object, e As EventArgs) Handles Bt_Conf.Click
        Try
            Dim myNL As Short
            Dim i As Short
            Dim WorkRecord As Record
            Dim dt As System.Data.DataTable
            Dim myUPD As Short
            Dim COM As List(Of String)
            Dim rTs As String
            Dim bAuto As Boolean

            ' UpdateRecord is set only when the table had a row, so row 0 exists in the Else
            ' branch.
            If rsMode = RsTipo.NewRecord Then
                Dim dr As DataRow
                dr = myDt.NewRow
                ' Numero is fixed at 1 to match the key passed to EscreverParametros below.
                dr("Numero") = 1
                dr("Setor") = Tb_Setor.Text.ToString
                dr("Arm") = Tb_ArmMP.Text.ToString
                dr("ArtDef") = Tb_ArtDef.Text.ToString
                dr("CliDef") = Tb_CliDef.Text.ToString
                dr("TpDocFt") = Tb_TpFt.Text.ToString
                dr("SeFt") = Tb_SeFt.Text.ToString
                dr("TpDocNC") = Tb_TpNC.Text.ToString
                dr("SeNC") = Tb_SeNC.Text.ToString
                dr("TpDocRec") = Tb_TpRec.Text.ToString
                dr("SeRec") = Tb_SeRec.Text.ToString
                dr("TpDocEPR") = Tb_TpEPR.Text.ToString
                dr("SeEPR") = Tb_SeEPR.Text.ToString
                dr("Path_Cli") = Tb_Cli.Text.ToString
                dr("Path_Art") = Tb_Art.Text.ToString
                dr("Path_Cab") = Tb_Cab.Text.ToString
                dr("Path_Lin") = Tb_Lin.Text.ToString
                dr("FornDef") = Tb_FornDef.Text
                dr("TpDocFtForn") = Tb_TpFtForn.Text
                dr("SeFtForn") = Tb_SeFtForn.Text
                dr("TpDocNCForn") = Tb_TpNCForn.Text
                dr("SeNCForn") = Tb_SeNCForn.Text
                dr("Path_Forn") = Tb_Forn.Text
                dr("Path_Art_Forn") = Tb_Art_Forn.Text
                dr("Path_Cab_Forn") = Tb_Cab_Forn.Text
                dr("Path_Lin_Forn") = Tb_Lin_Forn.Text
                dr("TpDocInv") = Tb_TpDocInv.Text.ToString
                dr("SeInv") = Tb_SeInv.Text.ToString
                ' Adding the row to myDt is what lets EscreverParametros see the new record.
                myDt.Rows.Add(dr)
            Else
                myDt.Rows(0)("Numero") = 1
                myDt.Rows(0)("Setor") = Tb_Setor.Text.ToString
                myDt.Rows(0)("Arm") = Tb_ArmMP.Text.ToString
                myDt.Rows(0)("ArtDef") = Tb_ArtDef.Text.ToString
                myDt.Rows(0)("CliDef") = Tb_CliDef.Text.ToString
                myDt.Rows(0)("TpDocFt") = Tb_TpFt.Text.ToString
                myDt.Rows(0)("SeFt") = Tb_SeFt.Text.ToString
                myDt.Rows(0)("TpDocNC") = Tb_TpNC.Text.ToString
                myDt.Rows(0)("SeNC") = Tb_SeNC.Text.ToString
                myDt.Rows(0)("TpDocRec") = Tb_TpRec.Text.ToString
                myDt.Rows(0)("SeRec") = Tb_SeRec.Text.ToString
                myDt.Rows(0)("TpDocEPR") = Tb_TpEPR.Text.ToString
                myDt.Rows(0)("SeEPR") = Tb_SeEPR.Text.ToString
                myDt.Rows(0)("Path_Cli") = Tb_Cli.Text.ToString
                myDt.Rows(0)("Path_Art") = Tb_Art.Text.ToString
                myDt.Rows(0)("Path_Cab") = Tb_Cab.Text.ToString
                myDt.Rows(0)("Path_Lin") = Tb_Lin.Text.ToString
                myDt.Rows(0)("FornDef") = Tb_FornDef.Text
                myDt.Rows(0)("TpDocFtForn") = Tb_TpFtForn.Text
                myDt.Rows(0)("SeFtForn") = Tb_SeFtForn.Text
                myDt.Rows(0)("TpDocNCForn") = Tb_TpNCForn.Text
                myDt.Rows(0)("SeNCForn") = Tb_SeNCForn.Text
                myDt.Rows(0)("Path_Forn") = Tb_Forn.Text
                myDt.Rows(0)("Path_Art_Forn") = Tb_Art_Forn.Text
                myDt.Rows(0)("Path_Cab_Forn") = Tb_Cab_Forn.Text
                myDt.Rows(0)("Path_Lin_Forn") = Tb_Lin_Forn.Text
                myDt.Rows(0)("TpDocInv") = Tb_TpDocInv.Text
                myDt.Rows(0)("SeInv") = Tb_SeInv.Text
            End If

            ' Parameters are saved by this separate call. They are not part of the COM list later
            ' handed to GravaemTransacao.
            oDados.EscreverParametros(myDt, 1)

            ' Collects the statements built by the Prepara* methods so they can all be run
            ' together by GravaemTransacao.
            COM = New List(Of String)

            ' With no records this is -1 and the loop does nothing. A count above 32767 cannot fit
            ' in Short, and the exception goes to the Catch below.
            myNL = CType(Grid.Table.Records.Count - 1, Short)
            For i = 0 To myNL
                WorkRecord = Grid.Table.Records(i)
                'Registo existe, grava
                If IsDBNull(WorkRecord.GetValue("Conta")) = False Then
                    ' Grid rows with a null Conta are skipped. For the others, the stored account
                    ' is read back to choose between an insert and an update keyed by Conta.
                    dt = oDados.LerConta(CStr(WorkRecord.GetValue("Conta")))

                    ' No stored row means a new account, so a full row is built and an insert is
                    ' queued. Otherwise the existing row's other fields are overwritten and an
                    ' update is queued.
                    If dt.Rows.Count = 0 Then
                        Dim dr As DataRow

                        dr = dt.NewRow
                        dr("Conta") = WorkRecord.GetValue("Conta").ToString
                        dr("ModoPgt") = WorkRecord.GetValue("ModoPgt").ToString
                        dr("Banco") = WorkRecord.GetValue("Banco").ToString
                        dr("Balcao") = WorkRecord.GetValue("Balcao").ToString
                        dr("ContaBanco") = WorkRecord.GetValue("ContaBanco").ToString
                        dr("SerieRec") = WorkRecord.GetValue("SerieRec").ToString
                        dt.Rows.Add(dr)
                        oDados.PreparaConta_Inserir(dt, COM)
                    Else
                        dt.Rows(0)("ModoPgt") = WorkRecord.GetValue("ModoPgt").ToString
                        dt.Rows(0)("Banco") = WorkRecord.GetValue("Banco").ToString
                        dt.Rows(0)("Balcao") = WorkRecord.GetValue("Balcao").ToString
                        dt.Rows(0)("ContaBanco") = WorkRecord.GetValue("ContaBanco").ToString
                        dt.Rows(0)("SerieRec") = WorkRecord.GetValue("SerieRec").ToString
                        oDados.PreparaConta_Update(dt, COM, CStr(WorkRecord.GetValue("Conta")))
                    End If
                End If
            Next

            ' UBound counts the placeholder slot. With no deletions it is 0 and nothing is queued.
            ' After two deletions the array has 3 slots, UBound is 2 and indices 1 to 2 are
            ' deleted.
            myUPD = CType(UBound(RegistosAApagar), Short)
            If myUPD > 0 Then
                For myNL = 1 To myUPD
                    oDados.PreparaApagarConta(RegistosAApagar(myNL), COM)
                Next
            End If


            bAuto = False

            'Iniciar Tansação
            If oDados.GravaemTransacao(COM) = True Then
            Else
                ' A False result is only reported. No exception is raised, so the form still
                ' closes after the message.
                rTs = "Erro na gravação!"
                MsgBox(rTs, MsgBoxStyle.Critical, "ObdeDex")
            End If
        Catch ex As Exception
            ' Any failure while building or saving is shown and the form stays open, so the user
            ' can try again.
            MsgBox(ex.Message, MsgBoxStyle.Critical, "ObdeDex")
            Exit Sub
        End Try

        ' Reached only when no exception was raised, because the Catch above reports it and leaves.
        ' Confirmar then closes the form.
        bt_sair_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Closes without writing anything, so edits in the text boxes and grid are dropped.
    ''' </summary>
    Private Sub bt_cancelar_Click(sender As Object, e As EventArgs) Handles bt_cancelar.Click
        myQueroSair = True
        Close()
    End Sub

    Private Sub bt_Anular_Click(sender As Object, e As EventArgs) Handles bt_Anular.Click
        Dim Msg As String
        Dim ret As Boolean = False

        Msg = "Confirma a anulação dos Parâmetros? "
        ' DefaultButton2 makes No the default, so pressing Enter declines the deletion.
        If MsgBox(Msg, MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "") = MsgBoxResult.Yes Then

            ' This result is combined with the next line. The form closes only when both
            ' ApagarParametros and ApagarContas succeed.
            ret = oDados.ApagarParametros(1)

            ' ApagarContas runs even when ApagarParametros returned False, because And evaluates
            ' both operands.
            ret = oDados.ApagarContas And ret

            If ret = True Then
                bt_sair_Click(sender, e)
            End If
        End If
    End Sub

    Private Sub bt_sair_Click(sender As Object, e As EventArgs) Handles bt_sair.Click
        myQueroSair = True
        Close()
    End Sub

    ''' <summary>
    ''' Applies the visual style and the add, remove and edit permissions to the given grouping
    ''' grid. LerContas calls it with all three allowed.
    ''' </summary>
    Sub ActGrelha(Grelha As GridGroupingControl, bPodeAdicionar As Boolean, bPodeApagar As Boolean, bPodeEditar As Boolean)

        With Grelha
            .GridVisualStyles = Syncfusion.Windows.Forms.GridVisualStyles.Office2016White
            .EnableAutoSize = True
            ' Record rows and the column header row are both set to 20 pixels high.
            .Table.DefaultRecordRowHeight = 20                  ' linha
            .Table.DefaultColumnHeaderRowHeight = 20            ' * Linha do header
            .AllowedOptimizations = Syncfusion.Grouping.EngineOptimizations.DisableCounters
            .TableOptions.AllowSortColumns = True
            .TableOptions.ListBoxSelectionColorOptions = Syncfusion.Windows.Forms.Grid.Grouping.GridListBoxSelectionColorOptions.ApplySelectionColor
            .TableDescriptor.AllowEdit = bPodeEditar                             ' Pode Editar
            .TableDescriptor.AllowNew = bPodeAdicionar                             ' Pode Adicionar Novo
            .TableDescriptor.AllowRemove = bPodeApagar                            ' Pode Apagar
            .TopLevelGroupOptions.ShowCaption = False                           ' Cabeçalho Topo
            .BorderStyle = BorderStyle.None

        End With

    End Sub

    ''' <summary>
    ''' Binds the table to the form's Grid, not to a parameter, then turns on the filter bar and
    ''' sets widths and captions. Column names here must match the table from LerContas and the
    ''' names Bt_Conf_Click reads back.
    ''' </summary>
    Sub ActGrelhaCampos(dt As DataTable)

        With Grid
            .DataSource = dt
            .TableOptions.AllowSelection = GridSelectionFlags.Row Or GridSelectionFlags.AlphaBlend
            .TableModel.Options.AlphaBlendSelectionColor = Color.Violet
            .TopLevelGroupOptions.ShowCaption = False                           ' Cabeçalho Topo

            ' The dynamic filter must be wired to the grid for the filter bar shown below to
            ' filter records.
            Dim myDFilter As New GridDynamicFilter
            myDFilter.WireGrid(Grid)
            .TopLevelGroupOptions.ShowFilterBar = True

            ' Every column allows filtering, but custom filter expressions are turned off.
            Dim colDesc As GridColumnDescriptorCollectionEnumerator = .TableDescriptor.Columns.GetEnumerator
            Do While colDesc.MoveNext
                Dim columnDescriptor As GridColumnDescriptor = colDesc.Current
                columnDescriptor.AllowFilter = True
                columnDescriptor.FilterRowOptions.AllowCustomFilter = False
            Loop

            .TableDescriptor.Columns("Conta").Width = 90
            .TableDescriptor.Columns("Conta").HeaderText = "Conta"
            .TableDescriptor.Columns("Conta").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Conta").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle

            .TableDescriptor.Columns("ModoPgt").Width = 50
            .TableDescriptor.Columns("ModoPgt").HeaderText = "Modo Pgt"
            .TableDescriptor.Columns("ModoPgt").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("ModoPgt").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle

            .TableDescriptor.Columns("Banco").Width = 50
            .TableDescriptor.Columns("Banco").HeaderText = "Banco"
            .TableDescriptor.Columns("Banco").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Banco").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle

            .TableDescriptor.Columns("Balcao").Width = 70
            .TableDescriptor.Columns("Balcao").HeaderText = "Balcão"
            .TableDescriptor.Columns("Balcao").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Balcao").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle

            .TableDescriptor.Columns("ContaBanco").Width = 200
            .TableDescriptor.Columns("ContaBanco").HeaderText = "Conta Bnc."
            .TableDescriptor.Columns("ContaBanco").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("ContaBanco").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle

            .TableDescriptor.Columns("SerieRec").Width = 100
            .TableDescriptor.Columns("SerieRec").HeaderText = "Série Rec."
            .TableDescriptor.Columns("SerieRec").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("SerieRec").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle

        End With
    End Sub

    ''' <summary>
    ''' Enter anywhere, or Tab in the last column, moves to the next editable cell and opens its
    ''' editor. Past the last visible column, it wraps to column 1 of the next row. For example,
    ''' with 6 visible columns, column 6 fails 6 + 1 &lt;= 6 and goes to the next row.
    ''' </summary>
    Private Sub Grid_TableControlCurrentCellKeyDown(sender As Object, e As GridTableControlKeyEventArgs) Handles Grid.TableControlCurrentCellKeyDown
        Dim cell As GridCurrentCell = Grid.TableControl.CurrentCell
        ' Consumes the one-shot flag so that only one key press is ignored.
        If IgnoraKeyDown Then
            IgnoraKeyDown = False
            Exit Sub
        End If

        If e.Inner.KeyCode = Keys.Return Or
            (cell.ColIndex = Grid.TableDescriptor.GetLastColumnIndex And e.Inner.KeyCode = Keys.Tab) Then
            If cell.ColIndex + 1 <= Grid.TableDescriptor.VisibleColumns.Count Then
                cell.MoveTo(cell.RowIndex, cell.ColIndex + 1)
            Else
                cell.MoveTo(cell.RowIndex + 1, 1)
            End If
            ' Keeps stepping forward, wrapping across rows the same way, while the landing cell is
            ' read-only, so editing never starts on a locked cell.
            Do While Grid.TableControl.GetTableViewStyleInfo(cell.RowIndex, cell.ColIndex).ReadOnly = True
                If cell.ColIndex < Grid.TableDescriptor.VisibleColumns.Count Then
                    cell.MoveTo(cell.RowIndex, cell.ColIndex + 1)
                Else
                    cell.MoveTo(cell.RowIndex + 1, 1)
                End If
            Loop
            cell.BeginEdit()
        End If
    End Sub

    ''' <summary>
    ''' Before a grid record is removed, its Conta key is appended so Confirmar can queue the
    ''' delete. The key comes from the grid's current record.
    ''' </summary>
    Private Sub Grid_RecordDeleting(sender As Object, e As RecordEventArgs) Handles Grid.RecordDeleting
        Dim WorkRecord As Record

        WorkRecord = Grid.Table.CurrentRecord
        Dim myUP As Short = CType(RegistosAApagar.Length, Short)

        ' The array grows by one slot on every deletion. For example, the first deletion after
        ' load resizes it from 1 slot to 2 and writes index 1.
        ReDim Preserve RegistosAApagar(myUP)
        ' A null or empty Conta leaves the new slot unset, since such a row has no stored account
        ' to delete.
        If Not IsDBNull(WorkRecord.GetValue("Conta")) AndAlso CStr(WorkRecord.GetValue("Conta")) <> "" Then
            RegistosAApagar(myUP) = CStr(WorkRecord.GetValue("Conta"))
        End If

    End Sub
End Class
