' Edits one parameters record, number 1, stored through Cl_Dados, along with the customer email
' settings kept in the session's INI file. Loading fills the text boxes from both sources and sets
' rsMode to NewRecord or UpdateRecord, depending on whether the record was found. Confirming uses
' that mode to either append a row to, or change the first row of, the DataTable read at load,
' then saves it and writes the email keys. LerParametros must therefore run before confirming.
' Enter and Escape move focus forward and back.
Imports System.ComponentModel

Public Class FrmParametros
    Private myQueroSair As Boolean = False
    ''' <summary>
    ''' The table returned for record 1 at load; confirm edits and saves this same instance.
    ''' </summary>
    Private myDt As DataTable
    Private oDados As Cl_Dados = New Cl_Dados
    ''' <summary>
    ''' Set only by LerParametros and by a new-row confirm; it decides whether confirm adds a row or
    ''' edits Rows(0).
    ''' </summary>
    Private rsMode As RsTipo

    Enum RsTipo
        None
        NewRecord
        UpdateRecord
    End Enum

    Private Sub FrmParametros_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Integer division centres the form in the working area, e.g. area height 1000 and form
        ' height 400 gives Top 300.
        Me.Top = My.Computer.Screen.WorkingArea.Height \ 2 - Me.Height \ 2
        Me.Left = My.Computer.Screen.WorkingArea.Width \ 2 - Me.Width \ 2
        Me.Icon = FrmMain.Icon
        Me.KeyPreview = True
        Call LerParametros()
    End Sub
    Private Sub FrmParametros_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        ' KeyPreview lets the form see keys first; suppressing them stops the focused control from
        ' also handling Enter or Escape.
        If e.KeyData = Keys.Enter Then
            e.SuppressKeyPress = True
            Call SendKeys.Send("{TAB}")
        End If
        If e.KeyData = Keys.Escape Then
            e.SuppressKeyPress = True
            Call SendKeys.Send("+{TAB}")
        End If
    End Sub
    ''' <summary>
    ''' Closing is never cancelled, whatever button or key closed the form.
    ''' </summary>
    Private Sub FrmParametros_Closing(sender As Object, e As CancelEventArgs) Handles MyBase.Closing
        myQueroSair = True
        e.Cancel = False
    End Sub

    Public Sub LerParametros()
        ' Only record 1 is read. The email fields are read from the INI file whether or not
        ' the record exists.
        Dim oINI As Geral.ini = New Geral.ini With {.FicheiroIni = Variaveis.mySession.FicheiroIni}
        Me.Tb_Para.Text = oINI.Ler("EMAIL_Clientes", "Para", False)
        Me.Tb_Assunto.Text = oINI.Ler("EMAIL_Clientes", "Assunto", False)
        Me.Tb_CC.Text = oINI.Ler("EMAIL_Clientes", "CC", False)
        Me.Tb_BCC.Text = oINI.Ler("EMAIL_Clientes", "BCC", False)
        Me.Tb_Remete.Text = oINI.Ler("EMAIL_Clientes", "Remetente", False)
        ' An empty result selects NewRecord, so confirm will add the row instead of indexing
        ' Rows(0).
        myDt = oDados.LerParametros(1)
        If myDt.Rows.Count > 0 Then
            Me.Tb_Setor.Text = myDt.Rows(0)("Setor").ToString
            Me.Tb_ArmMP.Text = myDt.Rows(0)("Arm").ToString
            Me.Tb_TpEnc.Text = myDt.Rows(0)("TpDocEnc").ToString
            Me.Tb_SeEnc.Text = myDt.Rows(0)("SerieEnc").ToString
            Me.Tb_TpOrc.Text = myDt.Rows(0)("TpDocOrc").ToString
            Me.Tb_SeOrc.Text = myDt.Rows(0)("SerieOrc").ToString
            Me.rsMode = RsTipo.UpdateRecord
        Else
            Me.rsMode = RsTipo.NewRecord
        End If
    End Sub
    Private Sub Bt_Conf_Click(sender As Object, e As EventArgs) Handles Bt_Conf.Click
        Dim bGravou As Boolean = False
        Try

            If Me.rsMode = RsTipo.NewRecord Then
                ' NewRow gives a row with myDt's columns; Numero is fixed at 1 to match the key
                ' passed to EscreverParametros.
                Dim myRow As DataRow = myDt.NewRow
                myRow("Numero") = 1
                myRow("Setor") = Me.Tb_Setor.Text.ToString
                myRow("Arm") = Me.Tb_ArmMP.Text.ToString
                myRow("TpDocEnc") = Me.Tb_TpEnc.Text.ToString
                myRow("SerieEnc") = Me.Tb_SeEnc.Text.ToString
                myRow("TpDocOrc") = Me.Tb_TpOrc.Text.ToString
                myRow("SerieOrc") = Me.Tb_SeOrc.Text.ToString
                myDt.Rows.Add(myRow)
                ' A save that fails keeps the form open; saving again then changes this row.
                Me.rsMode = RsTipo.UpdateRecord
            Else
                myDt.Rows(0)("Numero") = 1
                myDt.Rows(0)("Setor") = Me.Tb_Setor.Text.ToString
                myDt.Rows(0)("Arm") = Me.Tb_ArmMP.Text.ToString
                myDt.Rows(0)("TpDocEnc") = Me.Tb_TpEnc.Text.ToString
                myDt.Rows(0)("SerieEnc") = Me.Tb_SeEnc.Text.ToString
                myDt.Rows(0)("TpDocOrc") = Me.Tb_TpOrc.Text.ToString
                myDt.Rows(0)("SerieOrc") = Me.Tb_SeOrc.Text.ToString
            End If
            ' bGravou stays False if anything above throws, which keeps the form open.
            bGravou = oDados.EscreverParametros(myDt, 1)
        Catch ex As Exception
            MsgBox("Erro ao gravar os Parâmetros: " & ex.Message, MsgBoxStyle.Critical, "")
        End Try
        ' The INI keys are written whatever the database outcome, even after the error message.
        Dim oINI As Geral.ini = New Geral.ini With {.FicheiroIni = Variaveis.mySession.FicheiroIni}
        Call oINI.Escrever("EMAIL_Clientes", "Remetente", Me.Tb_Remete.Text, False)
        Call oINI.Escrever("EMAIL_Clientes", "Para", Me.Tb_Para.Text, False)
        Call oINI.Escrever("EMAIL_Clientes", "Assunto", Me.Tb_Assunto.Text, False)
        Call oINI.Escrever("EMAIL_Clientes", "CC", Me.Tb_CC.Text, False)
        Call oINI.Escrever("EMAIL_Clientes", "BCC", Me.Tb_BCC.Text, False)
        ' Only a successful database save closes the form.
        If bGravou Then
            Call bt_sair_Click(sender, e)
        End If
    End Sub
    Private Sub bt_cancelar_Click(sender As Object, e As EventArgs) Handles bt_cancelar.Click
        myQueroSair = True
        Me.Close()
    End Sub
    Private Sub bt_Anular_Click(sender As Object, e As EventArgs) Handles bt_Anular.Click
        Dim bApagou As Boolean = False
        If MsgBox("Confirma a anulação dos Parâmetros? ", MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, "") = MsgBoxResult.Yes Then
            ' The form closes only if the delete reports success; otherwise it stays open with the
            ' current values.
            bApagou = oDados.ApagarParametros(1)
            If bApagou Then
                Call bt_sair_Click(sender, e)
            End If
        End If
    End Sub
    Private Sub bt_sair_Click(sender As Object, e As EventArgs) Handles bt_sair.Click
        myQueroSair = True
        Me.Close()
    End Sub

    Private Sub Bt_EMail_Click(sender As Object, e As EventArgs) Handles Bt_EMail.Click
        ' ShowDialog blocks until the mail dialog closes, and the INI-backed boxes here are not
        ' reread afterwards.
        Dim oFrm As FrmConfigMail = New FrmConfigMail
        oFrm.ShowDialog()
        oFrm = Nothing
    End Sub

End Class
