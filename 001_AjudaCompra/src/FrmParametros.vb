''' <summary>
''' Edits the "Diversos" section of the session's INI file through text boxes and combo boxes, and
''' tells the caller through inGrava whether it saved. Load fills the combo lists, hides some
''' controls when inVersao is "C", then reads the stored values with LerParametros. BtConf writes
''' every field back, sets bGravou and closes through Bt_sair_Click. Both exit paths turn bGravou
''' into inGrava, so the caller can read it after the form closes.
''' </summary>
Public Class FrmParametros
    Dim myQueroSair As Boolean = False
    ''' <summary>
    ''' Read by the caller after closing; True only when BtConf saved during this showing.
    ''' </summary>
    Public inGrava As Boolean
    ''' <summary>
    ''' Must be set before the form loads, because Load checks it to hide controls.
    ''' </summary>
    Public inVersao As String
    Dim bGravou As Boolean = False


    Private Sub FrmParametros_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Top = ((My.Computer.Screen.WorkingArea.Height) \ 2) - ((Me.Height) \ 2)
        Me.Left = ((My.Computer.Screen.WorkingArea.Width) \ 2) - ((Me.Width) \ 2)

        ' Lets the form's KeyDown see keys before the focused control handles them.
        KeyPreview = True
        ' Each combo stores its zero-based index, not its text, so reordering these Add calls
        ' changes the meaning of values already saved.
        cb_Contr.Items.Add("Só Controlados")
        cb_Contr.Items.Add("Não Controlados")
        cb_Contr.Items.Add("Todos")

        Cb_Opcao.Items.Add("Necessidades")
        Cb_Opcao.Items.Add("Stock Mínimo")
        Cb_Opcao.Items.Add("Ambos")
        Cb_Opcao.Items.Add("Livre")

        cb_Datas.Items.Add("1 Trimestre")
        cb_Datas.Items.Add("2 Trimestres")
        cb_Datas.Items.Add("3 Trimestres")
        cb_Datas.Items.Add("4 Trimestres")

        Cb_Decidir.Items.Add("Stock Mínimo")
        Cb_Decidir.Items.Add("Gera ENF")
        Cb_Decidir.Items.Add("Controlados")

        ' Hides the free-text field saved as "Controlados" and the controlled-items filter.
        If inVersao = "C" Then
            cb_Contr.Visible = False
            Label8.Visible = False
            Label3.Visible = False
            Tb_Livre.Visible = False
        End If

        ' Runs after the lists are filled, because SelectedIndex can only point at items that
        ' already exist.
        LerParametros()
    End Sub

    Private Sub FrmParametros_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Enter moves focus forward like Tab; suppressing the key stops the control from also
        ' handling Enter.
        If e.KeyData = Keys.Enter Then
            e.SuppressKeyPress = True
            SendKeys.Send("{TAB}")
        End If

        ' Escape moves focus back, as Shift+Tab.
        If e.KeyData = Keys.Escape Then
            e.SuppressKeyPress = True
            SendKeys.Send("+{TAB}")
        End If
    End Sub

    Public Sub LerParametros()
        Dim Ficheiro As New Geral.ini
        Ficheiro.FicheiroIni = Variaveis.mySession.FicheiroIni
        Tb_Livre.Text = Ficheiro.Ler("Diversos", "Controlados", False)
        Tb_Doc.Text = Ficheiro.Ler("Diversos", "DocENF", False)
        Tb_Serie.Text = Ficheiro.Ler("Diversos", "SerieENF", False)
        Tb_Setor.Text = Ficheiro.Ler("Diversos", "SetorENF", False)
        Tb_Arm.Text = Ficheiro.Ler("Diversos", "Armazem", False)
        ' A stored "2" under Datas selects "3 Trimestres".
        cb_Datas.SelectedIndex = RotinasBase.TransformaEmInteiro(Ficheiro.Ler("Diversos", "Datas", False))
        Cb_Decidir.SelectedIndex = RotinasBase.TransformaEmInteiro(Ficheiro.Ler("Diversos", "Decisao", False))
        Cb_Opcao.SelectedIndex = RotinasBase.TransformaEmInteiro(Ficheiro.Ler("Diversos", "Opcao", False))
        cb_Contr.SelectedIndex = RotinasBase.TransformaEmInteiro(Ficheiro.Ler("Diversos", "CamposControlados", False))

        Tb_BD.Text = Ficheiro.Ler("Diversos", "BDHistorico", False)

        Ficheiro = Nothing
    End Sub

    Private Sub Bt_sair_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_sair.Click
        If bGravou = True Then
            inGrava = True
        Else
            inGrava = False
        End If
        myQueroSair = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Also covers closing from the title bar; after Bt_sair_Click it sets the same values again.
    ''' </summary>
    Private Sub FrmParametros_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If bGravou = True Then
            inGrava = True
        Else
            inGrava = False
        End If
        myQueroSair = True
        e.Cancel = False
    End Sub

    Private Sub BtConf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtConf.Click
        Dim Ficheiro As New Geral.ini
        Ficheiro.FicheiroIni = Variaveis.mySession.FicheiroIni
        Ficheiro.Escrever("Diversos", "Controlados", Tb_Livre.Text, False)
        Ficheiro.Escrever("Diversos", "DocENF", Tb_Doc.Text, False)
        Ficheiro.Escrever("Diversos", "SerieENF", Tb_Serie.Text, False)
        Ficheiro.Escrever("Diversos", "SetorENF", Tb_Setor.Text, False)
        Ficheiro.Escrever("Diversos", "Armazem", Tb_Arm.Text, False)
        ' An empty selection is written as "-1".
        Ficheiro.Escrever("Diversos", "Datas", CStr(cb_Datas.SelectedIndex), False)
        Ficheiro.Escrever("Diversos", "Decisao", CStr(Cb_Decidir.SelectedIndex), False)
        Ficheiro.Escrever("Diversos", "Opcao", CStr(Cb_Opcao.SelectedIndex), False)
        Ficheiro.Escrever("Diversos", "CamposControlados", CStr(cb_Contr.SelectedIndex), False)
        Ficheiro.Escrever("Diversos", "BDHistorico", Tb_BD.Text, False)
        Ficheiro = Nothing

        ' Must be set before calling Bt_sair_Click so that it reports inGrava as True.
        bGravou = True
        Bt_sair_Click(sender, e)
    End Sub
End Class
