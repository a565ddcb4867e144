Imports Xunit

Public Class ListaTests

    Private Shared Function NovaLista() As Geral.Lista
        Dim dt As New DataTable
        dt.Columns.Add("Código")
        dt.Columns.Add("Nome")
        dt.Rows.Add("C001", "Cliente Um")
        dt.Rows.Add("C002", "Cliente Dois")
        dt.Rows.Add("C003", "Cliente Três")
        Dim oLista As New Geral.Lista With {.Titulo = "Lista de Clientes", .LarguraDaJanela = 610}
        oLista.Lista_Prepara(dt)
        ' Widths are set after Lista_Prepara, which fills the grid's column descriptors from the
        ' DataTable's columns.
        oLista.Grelha.TableDescriptor.Columns(0).Width = 150
        oLista.Grelha.TableDescriptor.Columns(1).Width = 400
        Return oLista
    End Function

    <Fact>
    Public Sub Lista_EscolheLinhaOuCancela()
        AoAbrir(Of Geral.Lista)(Sub(f)
                                    ' Grid row 2 is expected to hold the second record, C002. The
                                    ' action runs only once the window is shown and idle.
                                    f.Grelha.TableControl.CurrentCell.MoveTo(2, 1)
                                    Carregar(f, "bt_Escolher")
                                End Sub)
        ' Lista_Mostra returns only after the dialog closes, giving the chosen record.
        Dim oRegisto As Syncfusion.Grouping.Record = NovaLista().Lista_Mostra()
        Assert.Equal("C002", oRegisto.GetValue("Código").ToString)

        AoAbrir(Of Geral.Lista)(Sub(f)
                                    f.Grelha.TableControl.CurrentCell.MoveTo(3, 1)
                                    Carregar(f, "bt_Cancelar")
                                End Sub)
        ' Cancelling returns Nothing whichever row is current.
        Assert.Null(NovaLista().Lista_Mostra())
    End Sub

End Class
