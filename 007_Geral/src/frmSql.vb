Option Explicit On
''' <summary>
''' SQL settings dialog: server, user, password and database. The caller gives the current values
''' in sServidor/sUser/sPassword/sBaseDados and reads the controls afterwards. Saida is 0 after
''' Confirmar and -1 after Cancelar or closing the window. The lists open with the visible servers
''' and with the databases of the server named, read through evbeVia's MsSql.
''' </summary>
Public Class frmSql

    Public Property sServidor As String = String.Empty
    Public Property sUser As String = String.Empty
    Public Property sPassword As String = String.Empty
    Public Property sBaseDados As String = String.Empty
    Public Property Saida As Integer = -1

    Private Sub frmSql_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Saida = -1
        cb_Servidor.Text = sServidor
        campo_username.Text = sUser
        campo_password.Text = sPassword
        cb_BaseDeDados.Text = sBaseDados
    End Sub

    Private Sub bt_Confirmar_Click(sender As Object, e As EventArgs) Handles bt_Confirmar.Click
        Saida = 0
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub bt_Cancelar_Click(sender As Object, e As EventArgs) Handles bt_Cancelar.Click
        Saida = -1
        Me.Close()
    End Sub

    Private Sub cb_Servidor_DropDown(sender As Object, e As EventArgs) Handles cb_Servidor.DropDown
        If cb_Servidor.Items.Count > 0 Then Exit Sub
        Try
            Dim oSql As New evbeVia.MsSql
            Dim lServidores As List(Of String) = oSql.VisibleServers()
            ' The last item is MsSql's "Procurar servidores ..." prompt, not a server.
            lServidores.RemoveAt(lServidores.Count - 1)
            cb_Servidor.Items.AddRange(lServidores.ToArray)
        Catch ex As Exception
            MsgBox(ex.Message.ToString, MsgBoxStyle.Exclamation, "Servidores")
        End Try
    End Sub

    Private Sub cb_BaseDeDados_DropDown(sender As Object, e As EventArgs) Handles cb_BaseDeDados.DropDown
        Try
            Dim oSql As New evbeVia.MsSql With {.Server = cb_Servidor.Text, .UserName = campo_username.Text, .Password = campo_password.Text}
            Dim lBases As List(Of String) = oSql.DataBases()
            ' The last item is MsSql's "Procurar bases de dados ..." prompt, not a database.
            lBases.RemoveAt(lBases.Count - 1)
            cb_BaseDeDados.Items.Clear()
            cb_BaseDeDados.Items.AddRange(lBases.ToArray)
        Catch ex As Exception
            MsgBox(ex.Message.ToString, MsgBoxStyle.Exclamation, "Bases de dados")
        End Try
    End Sub

End Class
