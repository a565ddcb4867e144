' Edits the import settings kept in the session's INI file. On load the form centres itself,
' adapts its fields to inVersao, then LerParametros fills them from section Diversos. Confirming
' writes the same keys back and closes through the exit handler, so afterwards the caller reads
' inGrava to learn whether anything was saved.
Imports Geral

Public Class FrmParametros
    Dim myQueroSair As Boolean = False
    ''' <summary>
    ''' Set on every close from bGravou; the caller reads it once the form has closed.
    ''' </summary>
    Public inGrava As Boolean
    Public inVersao As String
    Dim bGravou As Boolean = False

    Private Sub FrmParametros_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Integer division centres the form, e.g. a 1000 high working area and a 300 high form
        ' give Top 350.
        Me.Top = My.Computer.Screen.WorkingArea.Height \ 2 - Me.Height \ 2
        Me.Left = My.Computer.Screen.WorkingArea.Width \ 2 - Me.Width \ 2

        ' Lets the form see Enter and Escape before the focused control, which KeyDown relies on.
        Me.KeyPreview = True

        ' Only "C" and "D" call Show on the article field; "E" relabels two fields and hides the
        ' example text.
        If inVersao = "C" Then
            Call Lb_Artigo.Show()
            Call Tb_Artigo.Show()
            Lb_Msg.Text = "Exemplo:  ENC,25;ENF,25"
        ElseIf inVersao = "D" Then
            Lb_Artigo.Text = "Descritor"
            Call Lb_Artigo.Show()
            Call Tb_Artigo.Show()
            Lb_Msg.Text = "Exemplo:  CCF,23;NCF,23"
        ElseIf inVersao = "E" Then
            Call Lb_Msg.Hide()
            Label11.Text = "Tipo Doc."
            Label4.Text = "Armazéns"
        Else
            Lb_Msg.Text = "Exemplo:  CCF,23;NCF,23"
        End If
        Call LerParametros()
    End Sub


    Private Sub FrmParametros_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Enter moves focus forward and Escape backward, with the key itself suppressed.
        If e.KeyData = Keys.Enter Then
            e.SuppressKeyPress = True
            SendKeys.Send("{TAB}")
        End If
        If e.KeyData = Keys.Escape Then
            e.SuppressKeyPress = True
            SendKeys.Send("+{TAB}")
        End If
    End Sub


    Public Sub LerParametros()
        Dim myFicheiro As New Geral.ini
        myFicheiro.FicheiroIni = mySession.FicheiroIni

        Tb_Doc.Text = myFicheiro.Ler("Diversos", "Documentos", False)
        Tb_Setor.Text = myFicheiro.Ler("Diversos", "Setor", False)
        Tb_Arm.Text = myFicheiro.Ler("Diversos", "Armazem", False)


        ' Tb_Artigo maps to a different key per version; other versions leave it untouched.
        If inVersao = "C" Then
            Tb_Artigo.Text = myFicheiro.Ler("Diversos", "ArtDef", False)
        ElseIf inVersao = "D" Then
            Tb_Artigo.Text = myFicheiro.Ler("Diversos", "Descritor", False)
        End If

        myFicheiro = Nothing

    End Sub

    Private Sub Bt_sair_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Bt_sair.Click
        If bGravou = True Then
            inGrava = True
        Else
            inGrava = False
        End If

        myQueroSair = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Runs on any close, including the title-bar button, so inGrava follows bGravou however the
    ''' form is shut; closing is never cancelled.
    ''' </summary>
    Private Sub FrmParametros_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        If bGravou = True Then
            inGrava = True
        Else
            inGrava = False
        End If

        myQueroSair = True
        e.Cancel = False
    End Sub

    Private Sub BtConf_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtConf.Click
        Dim myFicheiro As New Geral.ini
        myFicheiro.FicheiroIni = mySession.FicheiroIni

        myFicheiro.Escrever("Diversos", "Documentos", Tb_Doc.Text, False)
        myFicheiro.Escrever("Diversos", "Setor", Tb_Setor.Text, False)
        myFicheiro.Escrever("Diversos", "Armazem", Tb_Arm.Text, False)

        If inVersao = "C" Then
            myFicheiro.Escrever("Diversos", "ArtDef", Tb_Artigo.Text, False)
        ElseIf inVersao = "D" Then
            myFicheiro.Escrever("Diversos", "Descritor", Tb_Artigo.Text, False)
        End If
        myFicheiro = Nothing
        ' Must be set before the exit call below, which copies it into inGrava.
        bGravou = True

        Call Bt_sair_Click(sender, e)

    End Sub
End Class
