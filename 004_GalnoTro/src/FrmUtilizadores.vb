''' <summary>
''' Keeps user records through a form, with one DataTable, dtUtil, carrying the record from load to
''' save. Leaving the code box fires Tb_codigo_Validating, which loads the row through
''' Cl_Utilizadores.Ler and fills the fields; it switches rsMode to UpdateRecord when a row comes
''' back and to NewRecord when none does. Bt_Conf_Click then adds a new row or edits row 0 of that
''' same table and hands it to Escrever, so the code must be validated before saving. LimpaForm
''' resets the fields, the flag, the table and the mode after a save, a cancel or a delete. Enter
''' and Escape move focus forward and back.
''' </summary>
Public Class FrmUtilizadores
    ''' <summary>
    ''' When True, Tb_codigo_Validating lets focus leave without loading anything; LimpaForm puts it
    ''' back to False.
    ''' </summary>
    Private myQueroSair As Boolean = False
    ''' <summary>
    ''' Holds the table from the last Ler call; Bt_Conf_Click adds to it or edits its first row, and
    ''' LimpaForm sets it to Nothing.
    ''' </summary>
    Private dtUtil As DataTable
    Private DecimalSeparator As String = System.Windows.Forms.Application.CurrentCulture.NumberFormat.NumberDecimalSeparator
    Enum RsTipo
        NewRecord = 1
        UpdateRecord = 2
    End Enum
    ''' <summary>
    ''' Picks between adding a row and editing row 0 on save; set by Validating, by LimpaForm and
    ''' after a failed Escrever.
    ''' </summary>
    Private rsMode As RsTipo

    Private Sub frmUtilizadores_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Centres the form in the working area with integer division, e.g. a 1040-high area and a
        ' 400-high form give Top = 520 - 200 = 320.
        Me.Top = My.Computer.Screen.WorkingArea.Height \ 2 - Me.Height \ 2
        Me.Left = My.Computer.Screen.WorkingArea.Width \ 2 - Me.Width \ 2
        Icon = FrmMain.Icon
        Text = "Utilizadores"
        ' With KeyPreview on, the form's KeyDown sees keys before the focused control, so the
        ' Enter and Escape handling works in every field.
        MyBase.KeyPreview = True
        LimpaForm()
    End Sub

    Private Sub frmUtilizadores_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyData = Keys.Enter Then
            e.SuppressKeyPress = True
            ' Enter moves to the next control, and Escape below moves to the previous one; the key
            ' itself is suppressed so no control gets it.
            SendKeys.Send("{TAB}")
        End If
        If e.KeyData = Keys.Escape Then
            e.SuppressKeyPress = True
            SendKeys.Send("+{TAB}")
        End If
    End Sub

    Private Sub LimpaForm()
        Tb_codigo.Text = ""
        tb_nome.Text = ""
        tb_password.Text = ""
        ' The list order sets the stored level: index 0 is Operador, 1 is Gestor, 2 is
        ' Administrador, and Nivel holds that index.
        cb_Nivel.Items.Clear()
        cb_Nivel.Items.Add("Operador")
        cb_Nivel.Items.Add("Gestor")
        cb_Nivel.Items.Add("Administrador")
        cb_Nivel.SelectedIndex = 0
        Tb_Mail.Text = ""
        cb_PedInternos.Checked = False
        Cb_AprPedidos.Checked = False
        Cb_GeraOrc.Checked = False
        Cb_PedEncomenda.Checked = False
        Cb_AprEncomendas.Checked = False
        Cb_GerarEnc.Checked = False

        lb_Codigo.BorderStyle = BorderStyle.None
        lb_nome.BorderStyle = BorderStyle.None
        lb_nivel.BorderStyle = BorderStyle.None
        lb_password.BorderStyle = BorderStyle.None
        myQueroSair = False
        dtUtil = Nothing
        rsMode = RsTipo.NewRecord
    End Sub
    Private Sub Bt_lista_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_lista.Click
        Dim myList As New cl_Listas
        Dim myRet As String = myList.Utilizadores
        ' A string comparison, so any non-empty code returned by the list passes.
        If myRet > "" Then
            Tb_codigo.Text = myRet.ToString
            Tb_codigo.Select()
            ' Tabbing out of the code box raises its Validating event, which loads the chosen
            ' user's record.
            SendKeys.Send("{TAB}")
        Else
            Tb_codigo.Select()
        End If
        myList = Nothing
    End Sub

    Private Sub Tb_codigo_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Tb_codigo.Validating
        If myQueroSair Then
            e.Cancel = False
            Exit Sub
        End If
        ' An empty code loads nothing and keeps the previous table and mode.
        If Trim(Tb_codigo.Text) = "" Then
            e.Cancel = False
            Exit Sub
        End If
        Dim myClasse As New Cl_Utilizadores
        dtUtil = myClasse.Ler(Tb_codigo.Text)
        If dtUtil.Rows.Count > 0 Then
            rsMode = RsTipo.UpdateRecord
            tb_nome.Text = dtUtil.Rows(0).Item("Nome")
            ' The stored Nivel is used directly as a list index, so it must be 0, 1 or 2.
            cb_Nivel.SelectedIndex = dtUtil.Rows(0).Item("Nivel")
            Dim [Mybase] As New Geral.Base
            ' The stored password is passed through Desencripta before it is shown.
            tb_password.Text = [Mybase].Desencripta(dtUtil.Rows(0).Item("Password"))
            Tb_Mail.Text = dtUtil.Rows(0).Item("eMail")
            ' Any nonzero value in a flag column ticks its box, and save writes it back as 1 or 0.
            If dtUtil.Rows(0).Item("PedidoInterno") = 0 Then
                cb_PedInternos.Checked = False
            Else
                cb_PedInternos.Checked = True
            End If
            If dtUtil.Rows(0).Item("AprovarPedInterno") = 0 Then
                Cb_AprPedidos.Checked = False
            Else
                Cb_AprPedidos.Checked = True
            End If
            If dtUtil.Rows(0).Item("GerarOrcamento") = 0 Then
                Cb_GeraOrc.Checked = False
            Else
                Cb_GeraOrc.Checked = True
            End If
            If dtUtil.Rows(0).Item("PedidoEncomenda") = 0 Then
                Cb_PedEncomenda.Checked = False
            Else
                Cb_PedEncomenda.Checked = True
            End If
            If dtUtil.Rows(0).Item("AprovarPedEncomenda") = 0 Then
                Cb_AprEncomendas.Checked = False
            Else
                Cb_AprEncomendas.Checked = True
            End If
            If dtUtil.Rows(0).Item("GerarEncomenda") = 0 Then
                Cb_GerarEnc.Checked = False
            Else
                Cb_GerarEnc.Checked = True
            End If
        Else
            ' With no row found, the fields are blanked for a new user, while dtUtil keeps the
            ' empty table whose columns Bt_Conf_Click uses to build the row.
            rsMode = RsTipo.NewRecord
            tb_nome.Text = ""
            tb_password.Text = ""
            cb_Nivel.SelectedIndex = 0
            Tb_Mail.Text = ""
            cb_PedInternos.Checked = False
            Cb_AprPedidos.Checked = False
            Cb_GeraOrc.Checked = False
            Cb_PedEncomenda.Checked = False
            Cb_AprEncomendas.Checked = False
            Cb_GerarEnc.Checked = False
        End If

    End Sub

    Private Sub Bt_Conf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_Conf.Click
        Try
            If rsMode = RsTipo.NewRecord Then
                Dim newRow As DataRow
                ' NewRow takes its columns from the table Ler returned, so the column names below
                ' must match that table.
                newRow = dtUtil.NewRow
                newRow.Item("CodUtil") = Tb_codigo.Text.ToString
                newRow.Item("Nome") = tb_nome.Text.ToString
                newRow.Item("Password") = tb_password.Text.ToString
                ' Stores the selected index, the same value the load step turns back into a
                ' selection.
                newRow.Item("Nivel") = cb_Nivel.SelectedIndex
                newRow.Item("eMail") = Tb_Mail.Text.ToString
                If cb_PedInternos.Checked Then
                    newRow.Item("PedidoInterno") = 1
                Else
                    newRow.Item("PedidoInterno") = 0
                End If
                If Cb_AprPedidos.Checked Then
                    newRow.Item("AprovarPedInterno") = 1
                Else
                    newRow.Item("AprovarPedInterno") = 0
                End If
                If Cb_GeraOrc.Checked Then
                    newRow.Item("GerarOrcamento") = 1
                Else
                    newRow.Item("GerarOrcamento") = 0
                End If
                If Cb_PedEncomenda.Checked Then
                    newRow.Item("PedidoEncomenda") = 1
                Else
                    newRow.Item("PedidoEncomenda") = 0
                End If
                If Cb_AprEncomendas.Checked Then
                    newRow.Item("AprovarPedEncomenda") = 1
                Else
                    newRow.Item("AprovarPedEncomenda") = 0
                End If
                If Cb_GerarEnc.Checked Then
                    newRow.Item("GerarEncomenda") = 1
                Else
                    newRow.Item("GerarEncomenda") = 0
                End If
                dtUtil.Rows.Add(newRow)
            Else
                ' Row 0 is the row Ler returned for this code; CodUtil is left unchanged, so
                ' editing the code box after loading does not rename the user.
                dtUtil.Rows(0).Item("Nome") = tb_nome.Text.ToString
                dtUtil.Rows(0).Item("Password") = tb_password.Text.ToString
                dtUtil.Rows(0).Item("Nivel") = cb_Nivel.SelectedIndex
                dtUtil.Rows(0).Item("eMail") = Tb_Mail.Text.ToString

                If cb_PedInternos.Checked Then
                    dtUtil.Rows(0).Item("PedidoInterno") = 1
                Else
                    dtUtil.Rows(0).Item("PedidoInterno") = 0
                End If
                If Cb_AprPedidos.Checked Then
                    dtUtil.Rows(0).Item("AprovarPedInterno") = 1
                Else
                    dtUtil.Rows(0).Item("AprovarPedInterno") = 0
                End If
                If Cb_GeraOrc.Checked Then
                    dtUtil.Rows(0).Item("GerarOrcamento") = 1
                Else
                    dtUtil.Rows(0).Item("GerarOrcamento") = 0
                End If
                If Cb_PedEncomenda.Checked Then
                    dtUtil.Rows(0).Item("PedidoEncomenda") = 1
                Else
                    dtUtil.Rows(0).Item("PedidoEncomenda") = 0
                End If
                If Cb_AprEncomendas.Checked Then
                    dtUtil.Rows(0).Item("AprovarPedEncomenda") = 1
                Else
                    dtUtil.Rows(0).Item("AprovarPedEncomenda") = 0
                End If
                If Cb_GerarEnc.Checked Then
                    dtUtil.Rows(0).Item("GerarEncomenda") = 1
                Else
                    dtUtil.Rows(0).Item("GerarEncomenda") = 0
                End If
            End If
            Dim myCl As New Cl_Utilizadores
            ' Escrever gets the whole table and the code. A False result keeps the form as typed.
            If myCl.Escrever(dtUtil, Tb_codigo.Text) = False Then
                ' The form keeps what was typed; saving again rewrites the same row.
                rsMode = RsTipo.UpdateRecord
                Exit Sub
            End If
        Catch ex As Exception
            ' Any error while building or writing the row is shown and the form keeps its
            ' contents.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Projetos STEP")
            Exit Sub
        End Try
        ' Reached only after Escrever succeeds, so the form is cleared for the next user.
        LimpaForm()
        Tb_codigo.Select()
    End Sub

    Private Sub Bt_cancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_cancelar.Click
        ' LimpaForm resets the flag to False straight away and sets the mode back to NewRecord.
        myQueroSair = True
        LimpaForm()
        Tb_codigo.Select()
    End Sub

    Private Sub Bt_sair_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_sair.Click
        myQueroSair = True
        ' Close also raises Closing, which sets the same flag and never cancels the close.
        Me.Close()
    End Sub

    Private Sub frmUtilizadores_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        myQueroSair = True
        e.Cancel = False
    End Sub

    Private Sub Bt_Anular_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_Anular.Click
        Dim myResposta As Boolean = False
        ' DefaultButton2 makes No the default answer, so pressing Enter does not delete.
        Dim b As MsgBoxResult = MsgBox("Confirma a anulação do Utilizador? ", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Projetos STEP")
        If b = MsgBoxResult.Yes Then
            Dim myCl As New Cl_Utilizadores
            myResposta = myCl.Apagar(Tb_codigo.Text.ToString)
            ' The form is cleared only when Apagar reports success; otherwise the record stays on
            ' screen.
            If myResposta = True Then
                LimpaForm()
                Tb_codigo.Select()
            End If
        End If
    End Sub


End Class
