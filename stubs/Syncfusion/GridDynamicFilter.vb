' Stand-in for Syncfusion's GridHelperClasses.GridDynamicFilter, written from the suite's callers:
' wiring it to a grid turns on the grid's filter row, where text typed under a column keeps only
' the records whose value contains it.

Imports Syncfusion.Windows.Forms.Grid.Grouping

Namespace Syncfusion.GridHelperClasses

    Public Class GridDynamicFilter
        Public Sub WireGrid(ByVal grid As GridGroupingControl)
            grid.TopLevelGroupOptions.ShowFilterBar = True
        End Sub
    End Class

End Namespace
