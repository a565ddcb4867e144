Imports Xunit

Public Class BaseTests

    <Fact>
    Public Sub VerificaNIF_DigitoDeControlo()
        Dim oBase As New Geral.Base
        ' A valid number passes. Changing only its last digit makes it fail, and an eight-digit
        ' string fails outright.
        Assert.True(oBase.VerificaNIF("501964843"))
        Assert.False(oBase.VerificaNIF("501964842"))
        Assert.False(oBase.VerificaNIF("50196484"))
    End Sub

    <Fact>
    Public Sub Licenca_RecusaSempre()
        Dim oLicenca As New Geral.Licenca With {.Aplicacao = Geral.Licenca.Aplicacoes.Ajuda_Compra, .VersaoApp = "1.0.0.0"}
        ' For this application and version the check is expected to refuse and leave a message
        ' that mentions the licence.
        Assert.False(oLicenca.VerificaLicenca())
        Assert.Contains("licença", oLicenca.Mensagem)
    End Sub

    <Fact>
    Public Sub Cristal_ExtraiMapaPreencheParametrosEImprime()
        Dim sMapa As String = FicheiroTemp(".rpt")
        Dim sImpresso As String = IO.Path.ChangeExtension(sMapa, ".prn")
        ' Two setting lines: the test expects ExtraiMapa to print a .prn beside the map, holding
        ' the server and user line and the Numero parameter filled in.
        IO.File.WriteAllLines(sMapa, {"Servidor=SRV1", "Parametro=Numero;Número do documento"})
        Try
            Dim lMensagens As New List(Of String)
            ' Registered before ExtraiMapa so that the single message box it raises is closed and
            ' its title kept, instead of blocking the test.
            FecharMensagem(lMensagens)
            Dim oCristal As New Geral.Cristal With {.NomeDoMapa = sMapa, .SqlServidor = "SRV1", .SqlUser = "sa", .SqlPassword = "x"}
            Assert.True(oCristal.ExtraiMapa())
            Assert.Single(lMensagens)
            Dim sTexto As String = IO.File.ReadAllText(sImpresso)
            Assert.Contains("Servidor=SRV1;Utilizador=sa", sTexto)
            Assert.Contains("Numero=123456789", sTexto)

            Assert.False(New Geral.Cristal With {.NomeDoMapa = sMapa & ".nao"}.ExtraiMapa())
        Finally
            IO.File.Delete(sMapa)
            IO.File.Delete(sImpresso)
        End Try
    End Sub

End Class
