Imports System.Data.SqlClient
Imports System.IO
Imports Xunit
Imports isiSage100CSdkWrapper.VELVANO

''' <summary>
''' O servidor SQL (stand-in) com a empresa de exemplo DEMO e o ficheiro INI que o anfitrião dá ao
''' plug-in: [Ligação], [Api Next] e [Guias Transporte Fornecedor]. A API do ERP (stand-in) lê o servidor
''' de ERPAPI_*.
''' </summary>
Public Class Ambiente
    Implements IDisposable

    ''' <summary>
    ''' One Ambiente is shared by every test in SdkSolutionTests through IClassFixture, so changes a
    ''' test makes to the DEMO data are seen by the tests after it; tests that change stock or
    ''' registrations undo them in Finally.
    ''' </summary>
    Public ReadOnly Servidor As New SqlStandIn(True)
    ''' <summary>
    ''' The GUID in "N" format gives 32 hex digits with no hyphens, so each fixture gets its own
    ''' folder and INI; the same folder is also given as PercWindows and perclog.
    ''' </summary>
    Public ReadOnly Pasta As String = Path.Combine(Path.GetTempPath(), "sdk012-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly FichConf As String = Path.Combine(Pasta, "Sage100C.ini")

    Public Sub New()
        ' These variables are process-wide and are set before Solucao creates any SdkSolution;
        ' Dispose does not clear them.
        Environment.SetEnvironmentVariable("ERPAPI_SERVER", Servidor.Servidor)
        Environment.SetEnvironmentVariable("ERPAPI_USER", SqlStandIn.Utilizador)
        Environment.SetEnvironmentVariable("ERPAPI_PASSWORD", SqlStandIn.Password)
        Directory.CreateDirectory(Pasta)
        ' As passwords ficam encriptadas como as grava o Geral (cada carácter avança 13).
        Dim sPass As String = String.Concat(SqlStandIn.Password.Select(Function(c) Chr(Asc(c) + 13)))
        ' Tests rewrite this file through ComConfiguracao by exact text replacement, so the
        ' strings "EntProducao=EPR" and "CpLivreSublimados=Sublimado" must stay written exactly
        ' like this or those tests stop changing anything. The password shift turns each character
        ' into the one 13 codes later, so "ab" would be written as "no".
        File.WriteAllLines(FichConf, {
            "[Ligação]", "Servidor=" & Servidor.Servidor, "Empresa=DEMO", "Username=" & SqlStandIn.Utilizador, "PassWord=" & sPass,
            "[Api Next]", "Empresa=DEMO", "Login=admin", "password=" & sPass, "PercWindows=" & Pasta, "perclog=" & Pasta,
            "[Guias Transporte Fornecedor]", "CpLivreSublimados=Sublimado", "ArmazemCentral=A1",
            "Consumos=CPR,A,S02", "EntProducao=EPR,A,S02", "Transferencia=TRF,A,S01"})
    End Sub

    ''' <summary>
    ''' SdkSolution como o anfitrião a deixa: criada e com os parâmetros definidos.
    ''' </summary>
    Public Function Solucao() As SdkSolution
        ' Each call builds a fresh solution, so a test that changes the INI must call Solucao
        ' inside its action for the changed file to be the one handed to AppDefineParameters.
        Dim oSolucao As New SdkSolution
        Dim oRes As SdkResult = oSolucao.AppDefineParameters(New SdkInAplicacao With {.FichConf = FichConf, .EmpSigla = "DEMO", .UserLogin = "admin"})
        ' A failed AppDefineParameters fails the calling test here, before it reaches its own
        ' asserts.
        Assert.Equal(SdkResult.EnumResultType.success, oRes.ResTipo)
        Return oSolucao
    End Function

    Public Function Consulta(ByVal sSql As String, ByVal ParamArray valores() As Object) As DataTable
        Return Servidor.Ler("DEMO", sSql, valores)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The server is disposed first; a failure to delete the temp folder is swallowed so
        ' cleanup never fails the run.
        Servidor.Dispose()
        Try
            Directory.Delete(Pasta, True)
        Catch ex As Exception
        End Try
    End Sub

End Class

''' <summary>
''' xUnit runs the tests of one class one after another, so rewriting the shared INI in
''' ComConfiguracao does not race with another test of this class.
''' </summary>
Public Class SdkSolutionTests
    Implements IClassFixture(Of Ambiente)

    Private ReadOnly mAmb As Ambiente

    Public Sub New(ByVal amb As Ambiente)
        mAmb = amb
    End Sub

#Region " Auxiliares "

    Private Shared Function Guia(ByVal oOper As EnumOperacao, ByVal lNum As Long) As SdkInGuiaTransporteFornecedor
        ' Every guide is GTF, series A, year 2026; only the number varies, with 99 used where
        ' nothing is registered and 1 for the Put tests.
        Return New SdkInGuiaTransporteFornecedor With {.Operacao = oOper, .TipoDoc = "GTF", .Serie = "A", .NumDoc = lNum, .Ano = 2026}
    End Function

    Private Shared Function Devolucao(ByVal oOper As EnumOperacao) As SdkInDevGuiaTransporteFornecedor
        ' The devolution is always number 1, which is why the tests look it up with
        ' Registados("DGF", 1).
        Return New SdkInDevGuiaTransporteFornecedor With {.Operacao = oOper, .TipoDoc = "DGF", .Serie = "A", .NumDoc = 1, .Ano = 2026}
    End Function

    ''' <summary>
    ''' Linhas de artigo do documento: "artigo armazém quantidade preço" por ordem de linha.
    ''' </summary>
    Private Function Linhas(ByVal oDoc As SdkChaveDocumento) As String()
        ' Artigo<>'' leaves out lines with no article; note that document lines are keyed by
        ' TpDocum while headers use TpDoc.
        Dim dt As DataTable = mAmb.Consulta("SELECT Artigo, Armazem, Quant, PrUnit FROM DocGcLin WHERE TpDocum=@p0 AND Serie=@p1 AND NNumDoc=@p2 AND Ano=@p3 AND Artigo<>'' ORDER BY NumLinha",
                                            oDoc.TipoDoc, oDoc.Serie, oDoc.NumDoc, oDoc.Ano)
        ' Quant as Double prints 8 rather than 8.0, PrUnit is rounded to 4 places, and the
        ' invariant culture keeps a dot separator on any machine, so a price of 0.30000001 becomes
        ' "0.3" and not "0,3".
        Return dt.Rows.Cast(Of DataRow).Select(Function(r) String.Format(Globalization.CultureInfo.InvariantCulture, "{0} {1} {2} {3}", r("Artigo"), r("Armazem"), CDbl(r("Quant")), Math.Round(CDbl(r("PrUnit")), 4))).ToArray
    End Function

    Private Function Existe(ByVal oDoc As SdkChaveDocumento) As Boolean
        ' True only when exactly one header matches the four key fields.
        Return mAmb.Consulta("SELECT TpDoc FROM DocGcCab WHERE TpDoc=@p0 AND Serie=@p1 AND NNumDoc=@p2 AND Ano=@p3",
                             oDoc.TipoDoc, oDoc.Serie, oDoc.NumDoc, oDoc.Ano).Rows.Count = 1
    End Function

    Private Function Registados(ByVal sTpDoc As String, ByVal lNum As Long) As String()
        ' Each row becomes "DTDOC-DTNUM", sorted by DTDOC so CPR comes before EPR; only the origin
        ' type and number are filtered, not series or year.
        Return mAmb.Consulta("SELECT DTDOC, DTNUM FROM isi_DOCSCRIADOS WHERE ORDOC=@p0 AND ORNUM=@p1 ORDER BY DTDOC", sTpDoc, lNum) _
            .Rows.Cast(Of DataRow).Select(Function(r) r("DTDOC").ToString & "-" & r("DTNUM").ToString).ToArray
    End Function

    ''' <summary>
    ''' Corre acao com um texto do ficheiro de configuração trocado, e repõe o ficheiro no fim.
    ''' </summary>
    Private Sub ComConfiguracao(ByVal sDe As String, ByVal sPara As String, ByVal acao As Action)
        Dim sIni As String = File.ReadAllText(mAmb.FichConf)
        ' Replace changes every occurrence, and if sDe is not in the file the action runs with the
        ' file unchanged.
        File.WriteAllText(mAmb.FichConf, sIni.Replace(sDe, sPara))
        Try
            acao()
        Finally
            ' The original text is written back even when an assert inside the action fails, so
            ' later tests read the INI as the fixture wrote it.
            File.WriteAllText(mAmb.FichConf, sIni)
        End Try
    End Sub

#End Region

    <Fact>
    Public Sub Teste_RespondeSemBaseDeDados()
        ' Teste is called on a solution that never had AppDefineParameters, so it needs no INI or
        ' database.
        Dim oRes As SdkResult = New SdkSolution().Teste()
        Assert.Equal(SdkResult.EnumResultType.success, oRes.ResTipo)
        Assert.Equal("O teste Correu bem!", oRes.ResMensagem)
    End Sub

    <Fact>
    Public Sub AppOnOperacao_DocAntesDevolveSucesso()
        ' DocAntes succeeds here but is rejected for a guide, as the next-but-one test shows.
        Dim oRes As SdkResult = mAmb.Solucao().AppOnOperacao(New SdkInAppOperacao With {.Operacao = EnumOperacao.DocAntes})
        Assert.Equal(SdkResult.EnumResultType.success, oRes.ResTipo)
    End Sub

    <Fact>
    Public Sub AppDefineParameters_GuiaSemDocumentosCriadosNaoApaga()
        ' Lê a ligação do INI dado em AppDefineParameters e não encontra nada registado para a guia.
        Dim oOut As SdkOutGuiaTransporteFornecedor = mAmb.Solucao().AppOnGuiaTransporteFornecedor(Guia(EnumOperacao.Delete, 99))
        Assert.Equal(SdkResult.EnumResultType.error, oOut.Result.ResTipo)
        ' The document is named TipoDoc-Serie-NumDoc-Ano in the message.
        Assert.Equal("Não foram encontrados documentos criados para o documento GTF-A-99-2026.", oOut.Result.ResMensagem)
    End Sub

    <Fact>
    Public Sub Guia_OperacaoNaoSuportadaDevolveErro()
        Dim oOut As SdkOutGuiaTransporteFornecedor = mAmb.Solucao().AppOnGuiaTransporteFornecedor(Guia(EnumOperacao.DocAntes, 1))
        Assert.Equal(SdkResult.EnumResultType.error, oOut.Result.ResTipo)
        Assert.Equal("A operação indicada não é suportada.", oOut.Result.ResMensagem)
    End Sub

    <Fact>
    Public Sub Guia_PutCriaConsumoEEntradaDeProducao_PutSubstitui_DeleteRemove()
        Dim oSolucao As SdkSolution = mAmb.Solucao()

        Dim oOut As SdkOutGuiaTransporteFornecedor = oSolucao.AppOnGuiaTransporteFornecedor(Guia(EnumOperacao.Put, 1))
        Assert.True(oOut.Result.ResTipo = SdkResult.EnumResultType.success, oOut.Result.ResMensagem)
        ' Componentes: quantidade da guia x quantidade do componente, ao custo médio VLREXIST/STDISP.
        Assert.Equal({"A001 A1 8 0.3", "A002 A1 8 0.1", "A007 A1 3 1"}, Linhas(oOut.Consumo))
        ' Compostos ao custo dos componentes: o sublimado entra no armazém central, o outro no do fornecedor.
        Assert.Equal({"A005 F002 2 1.6", "A006 A1 3 1"}, Linhas(oOut.EntProducao))
        ' Both created documents are registered against GTF 1, in DTDOC order.
        Assert.Equal({"CPR-" & oOut.Consumo.NumDoc, "EPR-" & oOut.EntProducao.NumDoc}, Registados("GTF", 1))

        ' A second Put on the same guide removes the documents registered by the first one before
        ' creating new ones.
        Dim oOut2 As SdkOutGuiaTransporteFornecedor = oSolucao.AppOnGuiaTransporteFornecedor(Guia(EnumOperacao.Put, 1))
        Assert.True(oOut2.Result.ResTipo = SdkResult.EnumResultType.success, oOut2.Result.ResMensagem)
        ' Os anteriores foram apagados: só há um consumo e uma entrada de produção.
        Assert.Equal(2, mAmb.Consulta("SELECT TpDoc FROM DocGcCab WHERE TpDoc IN ('CPR','EPR')").Rows.Count)
        Assert.Equal({"CPR-" & oOut2.Consumo.NumDoc, "EPR-" & oOut2.EntProducao.NumDoc}, Registados("GTF", 1))

        ' Delete removes both documents and their registrations; the message lists what was
        ' removed.
        Dim oDel As SdkOutGuiaTransporteFornecedor = oSolucao.AppOnGuiaTransporteFornecedor(Guia(EnumOperacao.Delete, 1))
        Assert.True(oDel.Result.ResTipo = SdkResult.EnumResultType.success, oDel.Result.ResMensagem)
        Assert.StartsWith("Foram removidos os documentos :", oDel.Result.ResMensagem)
        Assert.False(Existe(oOut2.Consumo))
        Assert.False(Existe(oOut2.EntProducao))
        Assert.Empty(Registados("GTF", 1))
    End Sub

    <Fact>
    Public Sub Devolucao_PutCriaTransferencia_DeleteRemove()
        Dim oSolucao As SdkSolution = mAmb.Solucao()

        Dim oOut As SdkOutDevGuiaTransporteFornecedor = oSolucao.AppOnDevolucaoGuiaTransporteFornecedor(Devolucao(EnumOperacao.Put))
        Assert.True(oOut.Result.ResTipo = SdkResult.EnumResultType.success, oOut.Result.ResMensagem)
        ' The transfer uses the type set in Transferencia in the INI.
        Assert.Equal("TRF", oOut.Transf.TipoDoc)
        ' Sai do armazém do fornecedor ao preço da linha da devolução.
        Assert.Equal({"A005 F002 1 2"}, Linhas(oOut.Transf))
        Assert.Equal({"TRF-" & oOut.Transf.NumDoc}, Registados("DGF", 1))

        Dim oDel As SdkOutDevGuiaTransporteFornecedor = oSolucao.AppOnDevolucaoGuiaTransporteFornecedor(Devolucao(EnumOperacao.Delete))
        Assert.True(oDel.Result.ResTipo = SdkResult.EnumResultType.success, oDel.Result.ResMensagem)
        Assert.False(Existe(oOut.Transf))
        Assert.Empty(Registados("DGF", 1))
    End Sub

    <Fact>
    Public Sub Devolucao_PutSemStockNoArmazemDoFornecedorNaoCriaDocumento()
        ' With no stock in F002 the transfer must be refused before any document or registration
        ' is written.
        mAmb.Consulta("UPDATE ArtArm SET Existenc=0 WHERE Artigo='A005' AND Armazem='F002'")
        Try
            Dim oOut As SdkOutDevGuiaTransporteFornecedor = mAmb.Solucao().AppOnDevolucaoGuiaTransporteFornecedor(Devolucao(EnumOperacao.Put))
            Assert.Equal(SdkResult.EnumResultType.error, oOut.Result.ResTipo)
            Assert.Equal("A quantidade em stock do artigo <A005> no armazém do fornecedor <F002> é inferior à quantidade a transferir.", oOut.Result.ResMensagem)
            Assert.Empty(Registados("DGF", 1))
        Finally
            ' Stock is put back to 3 even if an assert fails, so the shared DEMO data is as the
            ' other devolution tests expect.
            mAmb.Consulta("UPDATE ArtArm SET Existenc=3 WHERE Artigo='A005' AND Armazem='F002'")
        End Try
    End Sub

    <Fact>
    Public Sub Guia_PutComEntradaInexistente_AnulaConsumoEDizPorque()
        ' EPX makes the entry type one the ERP does not have; the consumption created first must
        ' not survive, and the check covers every CPR in the table.
        ComConfiguracao("EntProducao=EPR", "EntProducao=EPX",
            Sub()
                Dim oOut As SdkOutGuiaTransporteFornecedor = mAmb.Solucao().AppOnGuiaTransporteFornecedor(Guia(EnumOperacao.Put, 1))
                Assert.Equal(SdkResult.EnumResultType.error, oOut.Result.ResTipo)
                Assert.Contains("EPX", oOut.Result.ResMensagem)
                Assert.Equal(0, mAmb.Consulta("SELECT TpDoc FROM DocGcCab WHERE TpDoc='CPR'").Rows.Count)
            End Sub)
    End Sub

    <Fact>
    Public Sub Guia_PutSemTextoDeSublimadosCriaDocumentos()
        ' Replacing with an empty string removes the key entirely, while the devolution test below
        ' keeps the key with an empty value.
        ComConfiguracao("CpLivreSublimados=Sublimado", "",
            Sub()
                Dim oSolucao As SdkSolution = mAmb.Solucao()
                Dim oOut As SdkOutGuiaTransporteFornecedor = oSolucao.AppOnGuiaTransporteFornecedor(Guia(EnumOperacao.Put, 1))
                Assert.True(oOut.Result.ResTipo = SdkResult.EnumResultType.success, oOut.Result.ResMensagem)
                ' Sem texto nenhum artigo é sublimado: os dois compostos entram no armazém do fornecedor.
                Assert.Equal({"A005 F002 2 1.6", "A006 F002 3 1"}, Linhas(oOut.EntProducao))
                ' The guide is deleted at the end so its documents and registrations do not leak
                ' into later tests.
                Assert.Equal(SdkResult.EnumResultType.success, oSolucao.AppOnGuiaTransporteFornecedor(Guia(EnumOperacao.Delete, 1)).Result.ResTipo)
            End Sub)
    End Sub

    <Fact>
    Public Sub Devolucao_PutComTextoDeSublimadosVazioCriaTransferencia()
        ComConfiguracao("CpLivreSublimados=Sublimado", "CpLivreSublimados=",
            Sub()
                Dim oSolucao As SdkSolution = mAmb.Solucao()
                Dim oOut As SdkOutDevGuiaTransporteFornecedor = oSolucao.AppOnDevolucaoGuiaTransporteFornecedor(Devolucao(EnumOperacao.Put))
                Assert.True(oOut.Result.ResTipo = SdkResult.EnumResultType.success, oOut.Result.ResMensagem)
                Assert.Equal({"A005 F002 1 2"}, Linhas(oOut.Transf))
                ' Deleting here keeps DGF 1 free of registrations for the other devolution tests.
                Assert.Equal(SdkResult.EnumResultType.success, oSolucao.AppOnDevolucaoGuiaTransporteFornecedor(Devolucao(EnumOperacao.Delete)).Result.ResTipo)
            End Sub)
    End Sub

    <Fact>
    Public Sub Guia_PutComDocumentoAnteriorQueNaoSeApagaNaoCriaNovos()
        Dim oSolucao As SdkSolution = mAmb.Solucao()
        oSolucao.AppOnGuiaTransporteFornecedor(Guia(EnumOperacao.Delete, 99))
        ' A registration for CPR-A-999-2026 is added by hand; Put first tries to delete what is
        ' registered and must stop with an error when it cannot, creating nothing new.
        mAmb.Consulta("INSERT INTO isi_DOCSCRIADOS (ORDOC, ORSERIE, ORNUM, ORANO, DTDOC, DTSERIE, DTNUM, DTANO) VALUES ('GTF', 'A', 1, 2026, 'CPR', 'A', 999, 2026)")
        Try
            Dim oOut As SdkOutGuiaTransporteFornecedor = oSolucao.AppOnGuiaTransporteFornecedor(Guia(EnumOperacao.Put, 1))
            Assert.Equal(SdkResult.EnumResultType.error, oOut.Result.ResTipo)
            Assert.Contains("Não foi possível eliminar o documento CPR-A-999-2026.", oOut.Result.ResMensagem)
            ' The hand-made registration is still the only one for GTF 1.
            Assert.Equal({"CPR-999"}, Registados("GTF", 1))
        Finally
            ' The failed Put leaves the registration in place, so it is removed here for the
            ' following tests.
            mAmb.Consulta("DELETE FROM isi_DOCSCRIADOS WHERE ORDOC='GTF' AND ORNUM=1")
        End Try
    End Sub

End Class
