''' <summary>
''' Main window, run by sellaTo.Program after a good login. Its menu opens the forms that nothing
''' else opens: the two kinds of request in FrmMovimentos (inTipo 0 internal, 1 order), the four
''' approval/generation lists in FrmListaPedidos (iTipo/iOp), the parameters and the users. Its Icon
''' is the one the other forms take from its default instance, so the constructor does nothing else.
''' Closing it ends the API session that the login opened.
''' </summary>
Public Class FrmMain

#Region "Menu"

    Private Sub Mn_PedInternos_Click(sender As Object, e As EventArgs) Handles Mn_PedInternos.Click
        AbrirPedidos(0)
    End Sub

    Private Sub Mn_PedEncomendas_Click(sender As Object, e As EventArgs) Handles Mn_PedEncomendas.Click
        AbrirPedidos(1)
    End Sub

    Private Sub Mn_AprovPedInternos_Click(sender As Object, e As EventArgs) Handles Mn_AprovPedInternos.Click
        AbrirLista(0, 0)
    End Sub

    Private Sub Mn_GerarOrcamentos_Click(sender As Object, e As EventArgs) Handles Mn_GerarOrcamentos.Click
        AbrirLista(0, 1)
    End Sub

    Private Sub Mn_AprovPedEncomendas_Click(sender As Object, e As EventArgs) Handles Mn_AprovPedEncomendas.Click
        AbrirLista(1, 0)
    End Sub

    Private Sub Mn_GerarEncomendas_Click(sender As Object, e As EventArgs) Handles Mn_GerarEncomendas.Click
        AbrirLista(1, 1)
    End Sub

    Private Sub Mn_Parametros_Click(sender As Object, e As EventArgs) Handles Mn_Parametros.Click
        Dim oFrm As New FrmParametros
        oFrm.ShowDialog()
        oFrm = Nothing
    End Sub

    Private Sub Mn_Utilizadores_Click(sender As Object, e As EventArgs) Handles Mn_Utilizadores.Click
        Dim oFrm As New FrmUtilizadores
        oFrm.ShowDialog()
        oFrm = Nothing
    End Sub

    Private Sub Mn_Sair_Click(sender As Object, e As EventArgs) Handles Mn_Sair.Click
        Me.Close()
    End Sub

#End Region

    Private Sub AbrirPedidos(ByVal iTipo As Short)
        Dim oFrm As New FrmMovimentos With {.inTipo = iTipo}
        oFrm.ShowDialog()
        oFrm = Nothing
    End Sub

    Private Sub AbrirLista(ByVal iTipo As Short, ByVal iOp As Short)
        Dim oFrm As New FrmListaPedidos With {.iTipo = iTipo, .iOp = iOp}
        oFrm.ShowDialog()
        oFrm = Nothing
    End Sub

    Private Sub FrmMain_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' The login leaves the API session open; it ends with the program.
        If Not IsNothing(mApiXGCO) Then
            mApiXGCO.Terminar()
        End If
    End Sub

End Class
