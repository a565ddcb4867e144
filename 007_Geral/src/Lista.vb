Option Explicit On
''' <summary>
''' Pick list: Lista_Prepara shows a DataTable in Grelha (read only), the caller may then set the
''' column widths, and Lista_Mostra opens the window modally. The row is chosen with Escolher, a
''' double click or Enter; Lista_Mostra returns its record, or Nothing when the window is cancelled
''' or closed.
''' </summary>
Public Class Lista

    Private myRegisto As Syncfusion.Grouping.Record

    Public Property Titulo As String
        Get
            Return Me.Text
        End Get
        Set(ByVal value As String)
            Me.Text = value
        End Set
    End Property

    Public Property LarguraDaJanela As Integer
        Get
            Return Me.Width
        End Get
        Set(ByVal value As Integer)
            Me.Width = value
        End Set
    End Property

    Public Sub Lista_Prepara(ByVal dtTabela As DataTable)
        Grelha.DataSource = dtTabela
    End Sub

    Public Function Lista_Mostra() As Syncfusion.Grouping.Record
        myRegisto = Nothing
        Me.ShowDialog()
        Return myRegisto
    End Function

    Private Sub Escolher()
        myRegisto = Grelha.Table.CurrentRecord
        If myRegisto Is Nothing Then Exit Sub
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub bt_Escolher_Click(sender As Object, e As EventArgs) Handles bt_Escolher.Click
        Escolher()
    End Sub

    Private Sub bt_Cancelar_Click(sender As Object, e As EventArgs) Handles bt_Cancelar.Click
        myRegisto = Nothing
        Me.Close()
    End Sub

    Private Sub Grelha_TableControlCurrentCellControlDoubleClick(sender As Object, e As Syncfusion.Windows.Forms.Grid.Grouping.GridTableControlControlEventArgs) Handles Grelha.TableControlCurrentCellControlDoubleClick
        Escolher()
    End Sub

    Private Sub Grelha_TableControlCurrentCellKeyDown(sender As Object, e As Syncfusion.Windows.Forms.Grid.Grouping.GridTableControlKeyEventArgs) Handles Grelha.TableControlCurrentCellKeyDown
        If e.Inner.KeyCode = System.Windows.Forms.Keys.Enter Then
            e.Inner.Handled = True
            Escolher()
        End If
    End Sub

End Class
