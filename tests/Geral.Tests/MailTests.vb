Imports Xunit

' Every mail here goes with Autenticacao on: without it Mail sets SmtpClient.UseDefaultCredentials = True,
' which Mono's SmtpClient refuses (NotImplementedException), so that branch cannot send under Mono.
Public Class MailTests

    <Fact>
    Public Sub Mail_ConfigurarEEnviarComBccDoIni()
        Dim sFicheiro As String = FicheiroTemp(".isi")
        Using oSink As New SmtpSink
            Try
                ' Configurar is expected to show frmMailConfig and write to this file. Enviar then
                ' reads server, port, sender and Bcc from it.
                Dim oMail As New Geral.Mail With {.PercursoFicheiroConfiguracao = sFicheiro}
                AoAbrir(Of Geral.frmMailConfig)(Sub(f)
                                                    Preencher(f, "tb_Servidor", "127.0.0.1", "tb_Porta", oSink.Porta.ToString, "tb_De", "app@teste.pt",
                                                              "tb_Bcc", "arquivo@teste.pt", "tb_Utilizador", "app", "tb_Password", "segredo")
                                                    CType(Campo(f, "chk_Autenticacao"), Windows.Forms.CheckBox).Checked = True
                                                    Carregar(f, "bt_Confirmar")
                                                End Sub)
                oMail.Configurar()
                Dim oIni As New Geral.ini With {.FicheiroIni = sFicheiro}
                ' The checked box is saved as 1, the unchecked ssl as 0, and the password is
                ' stored encrypted.
                Assert.Equal({"1", "0", "app"}, {oIni.Ler("eMail", "Autenticacao"), oIni.Ler("eMail", "ssl"), oIni.Ler("eMail", "Utilizador")})
                Assert.Equal("segredo", New Geral.Base().Desencripta(oIni.Ler("eMail", "Password")))

                Assert.True(oMail.Enviar("cliente@teste.pt", "", "", "Proposta 12", "Segue a proposta.", False))
                Dim oMsg = oSink.Mensagens.Single
                Assert.Equal("app@teste.pt", oMsg.De)
                ' Envelope recipients: the To address first, then the Bcc from the file. The empty
                ' CC adds none.
                Assert.Equal({"cliente@teste.pt", "arquivo@teste.pt"}, oMsg.Para)
                Assert.Contains("Subject: Proposta 12", oMsg.Dados)
            Finally
                IO.File.Delete(sFicheiro)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub Mail_EnviarPComPropriedades()
        Using oSink As New SmtpSink
            Dim oMail As New Geral.Mail With {.Server = "127.0.0.1", .Porta = oSink.Porta, .Email_De = "app@teste.pt", .Email_bcc = "arquivo@teste.pt",
                                              .Autenticacao = True, .User = "app", .Password = "segredo"}
            ' Enviar_P uses the properties set on the object rather than a file. True as the last
            ' argument gives an HTML body.
            Assert.True(oMail.Enviar_P("a@teste.pt", "b@teste.pt", "", "Aviso", "<b>Texto</b>", True))
            Dim oMsg = oSink.Mensagens.Single
            ' The two given addresses come first, then the Bcc property, in the order the sink
            ' recorded the RCPT commands.
            Assert.Equal({"a@teste.pt", "b@teste.pt", "arquivo@teste.pt"}, oMsg.Para)
            Assert.Contains("text/html", oMsg.Dados)
        End Using
    End Sub

    <Fact>
    Public Sub Mail_ServidorAusenteDaFalsoComMensagem()
        Dim iPorta As Integer
        Using oSink As New SmtpSink
            iPorta = oSink.Porta
        End Using
        Dim lMensagens As New List(Of String)
        ' A failed send is expected to show exactly one message box. Closing it keeps the test
        ' from blocking.
        FecharMensagem(lMensagens)
        Dim oMail As New Geral.Mail With {.Server = "127.0.0.1", .Porta = iPorta, .Email_De = "app@teste.pt", .Autenticacao = True}
        Assert.False(oMail.Enviar_P("a@teste.pt", "", "", "Aviso", "Texto", False))
        Assert.Single(lMensagens)
    End Sub

    <Fact>
    Public Sub SmtpMail_SendMailVariosDestinatarios()
        Using oSink As New SmtpSink
            ' Para holds two addresses split by ;, and each is sent as its own RCPT before the
            ' Bcc.
            Dim oMsg As New evbeVia.MensagemMail With {.De = "app@teste.pt", .Para = "a@teste.pt;b@teste.pt", .CC = "", .Bcc = "c@teste.pt",
                                                      .Assunto = "Guia", .Mensagem = "Texto", .Anexos = ""}
            Dim oSrv As New evbeVia.ServidorSmtp With {.Nome = "127.0.0.1", .Port = oSink.Porta, .Utilizador = "u", .Password = "p"}
            Dim oRes As evbeVia.Result = New evbeVia.SmtpMail().SendMail(oMsg, oSrv)
            Assert.Equal(evbeVia.Result.EnumResultType.success, oRes.Tipo)
            Assert.Equal({"a@teste.pt", "b@teste.pt", "c@teste.pt"}, oSink.Mensagens.Single.Para)
        End Using
    End Sub

End Class
