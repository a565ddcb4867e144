' Tests of the Syncfusion stand-in (stubs/Syncfusion): the grid grouping control on a DataTable
' in a form (records, current record, filter row) and XlsIO with the
' grid-to-Excel converter writing and reading .xlsx and .xls files.

Imports System.Windows.Forms
Imports Syncfusion.GridHelperClasses
Imports Syncfusion.Windows.Forms.Grid
Imports Syncfusion.Windows.Forms.Grid.Grouping
Imports Xunit

' Os formulários do Mono não se criam em dois fios ao mesmo tempo: os testes correm um a um.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class GrelhaTests

    Friend Shared Function Artigos() As DataTable
        Dim dt As New DataTable("Artigos")
        dt.Columns.Add("Codigo", GetType(String))
        dt.Columns.Add("Nome", GetType(String))
        dt.Columns.Add("Quant", GetType(Decimal))
        dt.Rows.Add("A1", "Parafuso", 10D)
        dt.Rows.Add("A2", "Porca", 5D)
        dt.Rows.Add("B1", "Anilha", 7.5D)
        Return dt
    End Function

    <Fact>
    Public Sub Grelha_RegistosRegistoAtualEFiltro()
        Using frm As New Form()
            Dim grid As New GridGroupingControl With {.Dock = DockStyle.Fill}
            frm.Controls.Add(grid)
            frm.Show()
            grid.DataSource = Artigos()
            Call New GridDynamicFilter().WireGrid(grid)
            grid.TableDescriptor.Columns("Nome").ReadOnly = True
            Application.DoEvents()

            Assert.Equal(3, grid.Table.Records.Count)
            Assert.Equal("A1", CStr(grid.Table.Records(0).GetValue("Codigo")))

            ' Linha 2, coluna 2 (Nome): o registo atual é o segundo.
            Dim cc As GridCurrentCell = grid.TableControl.CurrentCell
            Assert.True(cc.MoveTo(2, 2))
            Assert.Equal(2, cc.RowIndex)
            Assert.Equal(2, cc.ColIndex)
            Assert.Equal("A2", CStr(grid.Table.CurrentRecord.GetValue("Codigo")))
            Dim st As GridTableCellStyleInfo = grid.TableControl.GetTableViewStyleInfo(cc.RowIndex, cc.ColIndex)
            Assert.Equal("Nome", st.TableCellIdentity.Column.Name)
            Assert.True(st.ReadOnly)

            ' Escrever "a" na linha de filtro, por baixo de Codigo, deixa A1 e A2.
            Dim iAvisos As Integer = 0
            AddHandler grid.TableDescriptor.RecordFilters.Changed, Sub(s, e) iAvisos += 1
            Dim faixa As DataGridView = grid.Controls.OfType(Of DataGridView)().First(Function(d) d.Dock = DockStyle.Top)
            Assert.True(faixa.Visible)
            faixa.CurrentCell = faixa.Rows(0).Cells("Codigo")
            faixa.BeginEdit(True)
            faixa.EditingControl.Text = "a"
            Assert.Equal(2, grid.Table.FilteredRecords.Count)
            Assert.Equal("A2", CStr(grid.Table.FilteredRecords(1).GetValue("Codigo")))
            Assert.Equal(3, grid.Table.Records.Count)
            Assert.True(iAvisos > 0)

            grid.TableDescriptor.RecordFilters.Clear()
            Assert.Equal(3, grid.Table.FilteredRecords.Count)
        End Using
    End Sub

End Class
