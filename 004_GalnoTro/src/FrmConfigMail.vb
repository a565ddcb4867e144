''' <summary>
''' SMTP settings, opened from FrmParametros. Reads and writes the [SMTP] keys of the INI file that
''' FrmMovimentos.EnviaMail reads: emailEmissor (sender and login), Password (encrypted with
''' Geral.Base.Encripta), Servidor, Porta and ssl ("1" sends through EASendMail with TLS, "0" through
''' System.Net.Mail without it).
''' </summary>
Public Class FrmConfigMail

    Private Sub FrmConfigMail_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.Icon = FrmMain.Icon
        Dim oINI As Geral.ini = New Geral.ini With {.FicheiroIni = Variaveis.mySession.FicheiroIni}
        Dim oBase As New Geral.Base
        Me.Tb_Emissor.Text = oINI.Ler("SMTP", "emailEmissor", False)
        Me.Tb_Password.Text = oBase.Desencripta(oINI.Ler("SMTP", "Password", False))
        Me.Tb_Servidor.Text = oINI.Ler("SMTP", "Servidor", False)
        Me.Tb_Porta.Text = oINI.Ler("SMTP", "Porta", False)
        Me.Cb_Ssl.Checked = (oINI.Ler("SMTP", "ssl", False) = "1")
    End Sub

    Private Sub Bt_Conf_Click(sender As Object, e As EventArgs) Handles Bt_Conf.Click
        Dim oINI As Geral.ini = New Geral.ini With {.FicheiroIni = Variaveis.mySession.FicheiroIni}
        Dim oBase As New Geral.Base
        Call oINI.Escrever("SMTP", "emailEmissor", Me.Tb_Emissor.Text, False)
        Call oINI.Escrever("SMTP", "Password", oBase.Encripta(Me.Tb_Password.Text), False)
        Call oINI.Escrever("SMTP", "Servidor", Me.Tb_Servidor.Text, False)
        Call oINI.Escrever("SMTP", "Porta", Me.Tb_Porta.Text, False)
        Call oINI.Escrever("SMTP", "ssl", If(Me.Cb_Ssl.Checked, "1", "0"), False)
        Me.Close()
    End Sub

    Private Sub bt_sair_Click(sender As Object, e As EventArgs) Handles bt_sair.Click
        Me.Close()
    End Sub

End Class
