''' <summary>
''' Faz a parte do anfitrião (o programa ERP) perante o plug-in 012: cria SdkSolution, chama
''' AppDefineParameters com o ficheiro INI e depois uma operação. Escreve o resultado e sai com 0
''' (sucesso) ou 1 (erro).
''' Uso: Host012 ficheiro.ini Teste
'''      Host012 ficheiro.ini Operacao DocAntes|DocDepois
'''      Host012 ficheiro.ini Guia|Devolucao Put|Delete TipoDoc Serie NumDoc Ano
''' </summary>
Module Anfitriao

    Function Main(ByVal args() As String) As Integer

        ' Only two arguments are checked here; Operacao also reads args(2), and Guia and Devolucao
        ' read args(2) through args(6).
        If args.Length < 2 Then
            Console.WriteLine("Uso: Host012 ficheiro.ini Teste | Operacao DocAntes|DocDepois | Guia|Devolucao Put|Delete TipoDoc Serie NumDoc Ano")
            Return 1
        End If

        Dim oSolucao As New isiSage100CSdkWrapper.VELVANO.SdkSolution
        Dim oApp As New SdkInAplicacao
        ' A relative INI path is resolved against the current directory before it is passed on.
        oApp.FichConf = IO.Path.GetFullPath(args(0))
        oApp.EmpName = ""
        oApp.EmpSigla = ""
        oApp.UserLogin = Environment.UserName
        oApp.UserName = Environment.UserName
        Dim oRes As SdkResult = oSolucao.AppDefineParameters(oApp)
        ' When the parameters are refused, no operation runs and the exit code is 1.
        If oRes.ResTipo <> SdkResult.EnumResultType.success Then Return Mostra(oRes)

        ' ToUpper makes the operation name case-insensitive, so "guia" and "Guia" both match.
        Select Case args(1).ToUpper
            Case "TESTE"
                Return Mostra(oSolucao.Teste())

            Case "OPERACAO"
                Dim oOper As New SdkInAppOperacao
                ' Parsing ignores case, so "docdepois" gives DocDepois; a name outside
                ' EnumOperacao throws instead of returning an exit code.
                oOper.Operacao = [Enum].Parse(GetType(EnumOperacao), args(2), True)
                Return Mostra(oSolucao.AppOnOperacao(oOper))

            Case "GUIA"
                Dim oGuia As New SdkInGuiaTransporteFornecedor
                oGuia.Operacao = [Enum].Parse(GetType(EnumOperacao), args(2), True)
                oGuia.TipoDoc = args(3)
                oGuia.Serie = args(4)
                ' CLng throws on text that is not a number, so NumDoc and Ano must be numeric.
                oGuia.NumDoc = CLng(args(5))
                oGuia.Ano = CLng(args(6))
                Dim oOut As SdkOutGuiaTransporteFornecedor = oSolucao.AppOnGuiaTransporteFornecedor(oGuia)
                ' For TipoDoc "GT", Serie "A", NumDoc 12 and Ano 3, Chave prints "GT-A-12-3".
                Console.WriteLine("Consumo: " & Chave(oOut.Consumo))
                Console.WriteLine("EntProducao: " & Chave(oOut.EntProducao))
                Return Mostra(oOut.Result)

            Case "DEVOLUCAO"
                Dim oDev As New SdkInDevGuiaTransporteFornecedor
                oDev.Operacao = [Enum].Parse(GetType(EnumOperacao), args(2), True)
                oDev.TipoDoc = args(3)
                oDev.Serie = args(4)
                oDev.NumDoc = CLng(args(5))
                oDev.Ano = CLng(args(6))
                Dim oOut As SdkOutDevGuiaTransporteFornecedor = oSolucao.AppOnDevolucaoGuiaTransporteFornecedor(oDev)
                Console.WriteLine("Transf: " & Chave(oOut.Transf))
                Return Mostra(oOut.Result)

        End Select

        ' Reached only when args(1) matched none of the four names.
        Console.WriteLine("Operação desconhecida: " & args(1))
        Return 1

    End Function

    Private Function Chave(ByVal oDoc As SdkChaveDocumento) As String
        Return String.Format("{0}-{1}-{2}-{3}", oDoc.TipoDoc, oDoc.Serie, oDoc.NumDoc, oDoc.Ano)
    End Function

    Private Function Mostra(ByVal oRes As SdkResult) As Integer
        Console.WriteLine(oRes.ResTipo.ToString & ": " & oRes.ResMensagem)
        ' Success gives exit code 0, and every other result type gives 1.
        Return IIf(oRes.ResTipo = SdkResult.EnumResultType.success, 0, 1)
    End Function

End Module
