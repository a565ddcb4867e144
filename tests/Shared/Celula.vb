' A user's edit of a grid cell (a Syncfusion grid grouping control, whose stand-in is a DataGridView), for
' the harnesses of programs with grids. Include it as a linked Compile item.

Imports System.Windows.Forms

Public Module Celula

    ''' <summary>
    ''' The cell made current, put in edit, the text typed into its editor (Nothing: its check box
    ''' ticked or unticked) and the edit ended as Enter ends it; False when the cell stays in edit.
    ''' </summary>
    Public Function Editar(ByVal g As Control, ByVal iLinha As Integer, ByVal sColuna As String, ByVal sTexto As String) As Boolean
        Dim dgv As DataGridView = g.Controls.OfType(Of DataGridView).First(Function(x) x.Dock = DockStyle.Fill)
        dgv.CurrentCell = dgv.Rows(iLinha).Cells(sColuna)
        dgv.BeginEdit(True)
        If sTexto Is Nothing Then
            Dim c As IDataGridViewEditingCell = CType(dgv.CurrentCell, IDataGridViewEditingCell)
            c.EditingCellFormattedValue = Not CBool(c.EditingCellFormattedValue)
            c.EditingCellValueChanged = True
        Else
            dgv.EditingControl.Text = sTexto
        End If
        Return dgv.EndEdit()
    End Function

End Module
