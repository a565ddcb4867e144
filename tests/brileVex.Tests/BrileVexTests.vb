Imports System.Data.SqlClient
Imports Xunit
Imports brileVex
Imports evbeVia

''' <summary>
''' The SQL stand-in with the sample company DEMO, and one API session on it (the version 003 uses).
''' The ERP API stand-in reads its server from ERPAPI_*; GcHlpDb gets the same settings.
''' </summary>
Public Class SessaoErp
    Implements IDisposable

    ''' <summary>
    ''' Created in the constructor with the sample data flag set. Its Servidor name goes into both
    ''' the environment variables and GcHlpDb, so the API session and the helper queries reach the
    ''' same server.
    ''' </summary>
    Public ReadOnly Servidor As SqlStandIn
    Public ReadOnly Api As New BaseXGCOApi
    ''' <summary>
    ''' A new GUID folder for each fixture keeps log files from separate runs apart. Inicializar
    ''' receives this path as both of its first two arguments.
    ''' </summary>
    Public ReadOnly PastaLog As String = IO.Path.Combine(IO.Path.GetTempPath(), "brileVexLog" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Servidor = New SqlStandIn(True)
        ' These variables and the GcHlpDb settings must be set before Inicializar runs; otherwise
        ' the session would be set up without this server's address and credentials.
        Environment.SetEnvironmentVariable("ERPAPI_SERVER", Servidor.Servidor)
        Environment.SetEnvironmentVariable("ERPAPI_USER", SqlStandIn.Utilizador)
        Environment.SetEnvironmentVariable("ERPAPI_PASSWORD", SqlStandIn.Password)
        GcHlpDb.mDbServer = Servidor.Servidor
        GcHlpDb.mDbDataBase = "DEMO"
        GcHlpDb.mDbUserId = SqlStandIn.Utilizador
        GcHlpDb.mDbPassword = SqlStandIn.Password
        ' The folder must exist before Inicializar receives it.
        IO.Directory.CreateDirectory(PastaLog)
        ' The shared session uses version S2023. Tests that need another version build their own
        ' BaseXGCOApi, so the fixture's session is left alone.
        Api.VersaoGestaoEmpresarial = BaseXGCOApi.VersoesGestaoEmpresarial.S2023
        Dim r As Result = Api.Inicializar(PastaLog, PastaLog, "DEMO", "admin", "admin", "", "")
        ' Throwing here fails the fixture, so no test runs against a session that did not start.
        ' The message from Inicializar becomes the exception text.
        If r.Tipo <> Result.EnumResultType.Sucesso Then Throw New Exception(r.Mensagem)
    End Sub

    Public Function Consulta(ByVal sSql As String, ByVal ParamArray valores() As Object) As DataTable
        Return Servidor.Ler("DEMO", sSql, valores)
    End Function

    ''' <summary>
    ''' The API session is ended before the server is disposed, so Terminar runs while its server is
    ''' still up.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Api.Terminar()
        Servidor.Dispose()
    End Sub
End Class

Public Class BrileVexTests
    Implements IClassFixture(Of SessaoErp)

    Private ReadOnly mSessao As SessaoErp
    Private ReadOnly mDoc As DocumentoComercial

    Public Sub New(ByVal sessao As SessaoErp)
        mSessao = sessao
        ' xUnit builds a new test class instance for each test. Each test therefore gets its own
        ' DocumentoComercial, while all tests share the fixture's single API session.
        mDoc = New DocumentoComercial(sessao.Api)
    End Sub

#Region "Auxiliares"

    ''' <summary>
    ''' Builds a header with series A, sector S01 and euros fixed. The date is day-month-year text,
    ''' and the tests query by the year it yields. The caller chooses the document type, the
    ''' third-party type and the third-party code.
    ''' </summary>
    Private Shared Function NovoDoc(ByVal sTpDoc As String, ByVal iTpTerc As Integer, ByVal sTerceiro As String) As IsiDocComercial
        Dim d As New IsiDocComercial
        With d.Header
            .TipoDocumento = sTpDoc
            .Serie = "A"
            .Sector = "S01"
            .Data = "15-12-2026"
            .TipoTerceiro = iTpTerc
            .Terceiro = sTerceiro
            .Moeda = "EUR"
        End With
        Return d
    End Function

    ''' <summary>
    ''' Every line is type 1, in warehouse A1, at 23 percent VAT. For example, 2 x 10 gives 20 plus
    ''' 4.6 VAT, which is the 24.6 the accounting test expects.
    ''' </summary>
    Private Shared Function Linha(ByVal sArtigo As String, ByVal dQtd As Double, ByVal dPreco As Double) As IsiDocComLine
        Return New IsiDocComLine With {.TipoDeLinha = 1, .Artigo = sArtigo, .Armazem = "A1", .Quantidade = dQtd, .PrecoUnitario = dPreco, .TaxaIva = 23}
    End Function

    ''' <summary>
    ''' Reads the stored lines by the header key, so it only works after an insert has filled
    ''' NossoNoDocumento and Ano. Rows come back in line-number order.
    ''' </summary>
    Private Function LinhasNaBd(ByVal d As IsiDocComercial) As DataTable
        Return mSessao.Consulta("SELECT * FROM DocGcLin WHERE TpDocum=@p0 AND Serie=@p1 AND NNumDoc=@p2 AND Ano=@p3 ORDER BY NumLinha",
                                d.Header.TipoDocumento, d.Header.Serie, d.Header.NossoNoDocumento, d.Header.Ano)
    End Function

#End Region

    <Fact>
    Public Sub Sessao_InicializarEstadoTerminar()
        ' A separate session with version GCP, so ending it does not end the fixture's session.
        Dim api As New BaseXGCOApi With {.VersaoGestaoEmpresarial = BaseXGCOApi.VersoesGestaoEmpresarial.GCP}

        Dim r As Result = api.Inicializar(mSessao.PastaLog, mSessao.PastaLog, "DEMO", "admin", "admin", "", "")
        Assert.Equal(Result.EnumResultType.Sucesso, r.Tipo)
        Assert.Equal(Result.EnumResultType.Sucesso, api.Estado().Tipo)
        Assert.Equal("EUR", api.ParAplMoedaNacional)

        ' After the first Terminar, Estado still reports success. A second Terminar on the already
        ' ended session turns Estado into a warning.
        api.Terminar()
        Assert.Equal(Result.EnumResultType.Sucesso, api.Estado().Tipo)
        api.Terminar()
        Assert.Equal(Result.EnumResultType.Warning, api.Estado().Tipo)
    End Sub

    <Fact>
    Public Sub Sessao_SemUtilizador_DevolveErroDoDiagnostico()
        ' No user name is passed, so Inicializar must fail. Its message must carry both the
        ' specific diagnostic and the general start-failure text.
        Dim api As New BaseXGCOApi With {.VersaoGestaoEmpresarial = BaseXGCOApi.VersoesGestaoEmpresarial.VSAGE100c}

        Dim r As Result = api.Inicializar(mSessao.PastaLog, mSessao.PastaLog, "DEMO", "", "", "", "")

        Assert.Equal(Result.EnumResultType.Erro, r.Tipo)
        Assert.Contains("Utilizador não indicado.", r.Mensagem)
        Assert.Contains("Não foi possivel iniciar a API", r.Mensagem)
    End Sub

    <Fact>
    Public Sub InsertFromIsiDoc_DocumentoSimples_LerEApagar()
        Dim d As IsiDocComercial = NovoDoc("FT", 2, "C001")
        Dim lin As IsiDocComLine = Linha("A001", 10, 0.5)
        ' With the default description, the stored line takes the article's own description, which
        ' is checked below.
        lin.UseDefaultDescricao = True
        d.Lines.Add(lin)
        ' The highest FT number before the insert. The new document must get the next one, so with
        ' 7 stored the insert yields 8.
        Dim iUltimo As Integer = mSessao.Consulta("SELECT MAX(NNumDoc) FROM DocGcCab WHERE TpDoc='FT' AND Serie='A' AND Ano=2026").Rows(0)(0)

        ' On success the header gains NossoNoDocumento and Ano, which all the following queries
        ' use.
        Dim r As Result = mDoc.InsertFromIsiDoc(d, Nothing)

        Assert.True(r.Tipo = Result.EnumResultType.Sucesso, r.Mensagem)
        Assert.Equal(iUltimo + 1, d.Header.NossoNoDocumento)
        Assert.Equal(2026, d.Header.Ano)
        Assert.Equal("C001", mSessao.Consulta("SELECT Terceiro FROM DocGcCab WHERE TpDoc='FT' AND Serie='A' AND NNumDoc=@p0 AND Ano=2026", d.Header.NossoNoDocumento).Rows(0)(0))
        Dim dt As DataTable = LinhasNaBd(d)
        Assert.Equal(1, dt.Rows.Count)
        Assert.Equal("Parafuso M6x20", dt.Rows(0)("Descr"))
        Assert.Equal(10.0, dt.Rows(0)("Quant"))

        ' The API returns a late-bound object, so Linhas is resolved at run time. The object must
        ' be handed back through GenericReleaseApiObject once it has been read.
        Dim oLido As Object = mSessao.Api.DocComercialLer("FT", d.Header.NossoNoDocumento, "A", 2026)
        Assert.NotNull(oLido)
        Assert.Equal(1, oLido.Linhas.Count)
        mSessao.Api.GenericReleaseApiObject(oLido)

        r = mDoc.Delete("FT", d.Header.NossoNoDocumento, "A", 2026)
        Assert.True(r.Tipo = Result.EnumResultType.Sucesso, r.Mensagem)
        Assert.Equal(0, LinhasNaBd(d).Rows.Count)

        ' Deleting the same key a second time is an error, not a silent success, and the message
        ' says the document does not exist.
        r = mDoc.Delete("FT", d.Header.NossoNoDocumento, "A", 2026)
        Assert.Equal(Result.EnumResultType.Erro, r.Tipo)
        Assert.Contains("não existe", r.Mensagem)
    End Sub

    <Fact>
    Public Sub InsertFromIsiDoc_ArtigoInexistente_NaoGravaNada()
        Dim d As IsiDocComercial = NovoDoc("FT", 2, "C001")
        d.Lines.Add(Linha("XPTO", 1, 1))
        ' Counts all headers before the call, so the final assertion proves that not even a header
        ' was written when a line fails.
        Dim iCabs As Integer = mSessao.Consulta("SELECT COUNT(*) FROM DocGcCab").Rows(0)(0)

        Dim r As Result = mDoc.InsertFromIsiDoc(d, Nothing)

        Assert.Equal(Result.EnumResultType.Erro, r.Tipo)
        Assert.Contains("o artigo XPTO não existe", r.Mensagem)
        Assert.False(d.Header.CriouDocumento)
        Assert.Equal(iCabs, mSessao.Consulta("SELECT COUNT(*) FROM DocGcCab").Rows(0)(0))
    End Sub

    <Fact>
    Public Sub InsertFromIsiDoc_ReabrirDocumentoInexistente_DevolveOErroDaLeitura()
        Dim d As IsiDocComercial = NovoDoc("FT", 2, "C001")
        ' A preset number makes the insert look for that existing document instead of numbering a
        ' new one. With no document 999, the read error is returned. The date here is written year
        ' first, and the message still shows the right year.
        d.Header.NossoNoDocumento = 999
        d.Header.Data = "2026-12-15"
        d.Lines.Add(Linha("A001", 1, 1))

        Dim r As Result = mDoc.InsertFromIsiDoc(d, Nothing)

        Assert.Equal(Result.EnumResultType.Erro, r.Tipo)
        Assert.Contains("FT A/999/2026 não existe", r.Mensagem)
    End Sub

    <Fact>
    Public Sub InsertFromIsiDoc_EntradaComLoteENumeroSerie()
        ' Third-party type 1 with F001, unlike the type 2 sales tests. One line carries our lot
        ' and the supplier's lot; the other carries a serial number.
        Dim d As IsiDocComercial = NovoDoc("VGR", 1, "F001")
        Dim lLote As IsiDocComLine = Linha("A003", 5, 9.5)
        lLote.NossoLote = "L2026-09"
        lLote.VossoLote = "FL-9001"
        d.Lines.Add(lLote)
        Dim lSerie As IsiDocComLine = Linha("A004", 1, 60)
        lSerie.NumeroSerie = "SN9001"
        d.Lines.Add(lSerie)

        Dim r As Result = mDoc.InsertFromIsiDoc(d, Nothing)

        Assert.True(r.Tipo = Result.EnumResultType.Sucesso, r.Mensagem)
        Assert.Equal(2, LinhasNaBd(d).Rows.Count)
        ' Exactly one lot movement is expected, for the lot line, with its quantity of 5. The
        ' serial line must leave one NSerExis row.
        Dim dtLote As DataTable = mSessao.Consulta("SELECT * FROM LoteMovs WHERE TpDocum='VGR' AND Serie='A' AND NNumDoc=@p0 AND Ano=2026", d.Header.NossoNoDocumento)
        Assert.Equal(1, dtLote.Rows.Count)
        Assert.Equal("L2026-09", dtLote.Rows(0)("CodLot"))
        Assert.Equal(5.0, dtLote.Rows(0)("Quant"))
        Assert.Equal(1, mSessao.Consulta("SELECT * FROM NSerExis WHERE Artigo='A004' AND NumSer='SN9001'").Rows.Count)
    End Sub

    <Fact>
    Public Sub InsertFromIsiDoc_LinhaComOrigem_TomaQuantidadeEPrecoDaOrigem()
        ' The sample order ENC A/1/2026, line 1: 15 x A001 at 0.5.
        Dim d As IsiDocComercial = NovoDoc("GR", 2, "C001")
        ' Quantity 20 and price 9 are given on purpose. The assertions expect the stored line to
        ' hold the origin's 15 and 0.5 instead.
        Dim lin As IsiDocComLine = Linha("A001", 20, 9)
        lin.OrDoc = "ENC"
        lin.OrSerie = "A"
        lin.OrNum = 1
        lin.OrAno = 2026
        lin.OrLinha = 1
        d.Lines.Add(lin)

        Dim r As Result = mDoc.InsertFromIsiDoc(d, Nothing)

        Assert.True(r.Tipo = Result.EnumResultType.Sucesso, r.Mensagem)
        Dim dt As DataTable = LinhasNaBd(d)
        Assert.Equal(2, dt.Rows.Count)
        Assert.Equal(15.0, dt.Rows(0)("Quant"))
        Assert.Equal(0.5, dt.Rows(0)("PrUnit"))
        Assert.Equal("ENC", dt.Rows(0)("OrDoc"))
        Assert.Equal(1, CInt(dt.Rows(0)("OrLin")))
    End Sub

    <Fact>
    Public Sub InsertFromIsiDoc_GeraMovContabilistico()
        Dim d As IsiDocComercial = NovoDoc("FT", 2, "C002")
        ' Asks the insert to create the accounting entry as well; success is reported through
        ' CriouDocContabilistico.
        d.Header.GeraMovContabilistico = True
        d.Lines.Add(Linha("A001", 2, 10))

        Dim r As Result = mDoc.InsertFromIsiDoc(d, Nothing)

        Assert.True(r.Tipo = Result.EnumResultType.Sucesso, r.Mensagem)
        Assert.True(d.Header.CriouDocContabilistico)
        Dim dt As DataTable = mSessao.Consulta("SELECT Valor FROM MovCTB WHERE TpDoc='FT' AND Serie='A' AND NumDoc=@p0 AND Ano=2026", d.Header.NossoNoDocumento)
        ' 2 x 10 plus 23 percent VAT gives 24.6, compared to two decimal places.
        Assert.Equal(24.6, CDbl(dt.Rows(0)("Valor")), 2)
    End Sub

    <Fact>
    Public Sub Sage100c_InserirLerRemover()
        Dim d As IsiDocComercial = NovoDoc("FT", 2, "C001")
        d.Header.Finaliza = True
        Dim lLote As IsiDocComLine = Linha("A003", 1, 15)
        ' The line number ties this line to the lot entry below, whose Linha is also 1. Serial
        ' numbers are tied through the line's UniqueID instead.
        lLote.Linha = 1
        d.Lines.Add(lLote)
        d.Lotes.Add(New IsiLoteLinha With {.Linha = 1, .Artigo = "A003", .Armazem = "A1", .CodigoLote = "L2026-01", .VossoLote = "FL-7781", .QuantidadeMovimentada = 1})
        Dim lSerie As IsiDocComLine = Linha("A004", 1, 89.9)
        lSerie.Linha = 2
        d.Lines.Add(lSerie)
        d.NumerosSerie.Add(New IsiNumSerieLinha With {.LineUniqueid = lSerie.UniqueID, .Artigo = "A004", .Armazem = "A1", .NumSerie = "SN0002"})

        ' With Reload set, d still holds exactly two lines afterwards, and its header reports that
        ' the document was created.
        Dim r As Result = mDoc.Sage100cInserir(d, New DocComInserirOpcoes With {.Reload = True})

        Assert.True(r.Tipo = Result.EnumResultType.Sucesso, r.Mensagem)
        Assert.True(d.Header.CriouDocumento)
        Assert.Equal(2, d.Lines.Count)
        ' After this sale, the test expects no NSerExis row to remain for SN0002.
        Assert.Equal(0, mSessao.Consulta("SELECT * FROM NSerExis WHERE Artigo='A004' AND NumSer='SN0002'").Rows.Count)

        ' Reads into a new object whose Res holds the outcome, so failures are checked there
        ' rather than caught as exceptions.
        Dim lido As IsiDocComercial = mDoc.Sage100cLer("FT", d.Header.NossoNoDocumento, "A", 2026)
        Assert.True(lido.Res.Tipo = Result.EnumResultType.Sucesso, lido.Res.Mensagem)
        Assert.Equal("C001", lido.Header.Terceiro)
        Assert.Equal(2, lido.Lines.Count)
        Assert.Equal("L2026-01", lido.Lotes.Single().CodigoLote)

        r = mDoc.Sage100cRemover("FT", d.Header.NossoNoDocumento, "A", 2026)
        Assert.True(r.Tipo = Result.EnumResultType.Sucesso, r.Mensagem)
        Assert.Equal(0, LinhasNaBd(d).Rows.Count)
    End Sub

    <Fact>
    Public Sub IsiDocFinanceiro_Inserir_LiquidaPendente()
        ' Built on the fixture's API. Inserir fills Ano and NumeroDocumento in the header.
        Dim rec As New IsiDocFinanceiro(mSessao.Api)
        With rec.Header
            .TipoDocumento = "REC"
            .Sector = "S01"
            .Serie = "A"
            .Data = "15-12-2026"
            .TipoTerceiro = 2
            .Terceiro = "C002"
            .ModoDePagamento = "TRF"
        End With
        ' Settles FT A/2 with 100 paid plus a 7.48 discount. Afterwards the test expects 40 to
        ' remain pending on that invoice.
        rec.Lines.Add(New IsiDocFinancLine With {.TipoDocumentoLiq = "FT", .SerieDoLiquidado = "A", .NumeroDocumentoLiq = 2, .AnoDoLiquidado = 2026, .ValorPago = 100, .ValorDesconto = 7.48})

        Dim r As Result = rec.Inserir()

        Assert.True(r.Tipo = Result.EnumResultType.Sucesso, r.Mensagem)
        Assert.Equal(2026, rec.Header.Ano)
        Assert.Equal(100.0, mSessao.Consulta("SELECT Valor FROM DocCcCab WHERE TpDoc='REC' AND Serie='A' AND NNumDoc=@p0 AND Ano=2026", rec.Header.NumeroDocumento).Rows(0)(0))
        Assert.Equal(1, mSessao.Consulta("SELECT * FROM DocCcLin WHERE TpDocum='REC' AND NNumDoc=@p0 AND TpDocLiq='FT' AND NNumDocLiq=2", rec.Header.NumeroDocumento).Rows.Count)
        Assert.Equal(40.0, CDbl(mSessao.Consulta("SELECT ValorPend FROM Pendente WHERE TpDoc='FT' AND Serie='A' AND NNumDoc=2 AND Ano=2026").Rows(0)(0)), 2)

        ' The same receipt object is reused with a number that does not exist, and the error names
        ' that document.
        rec.Lines(0).NumeroDocumentoLiq = 999
        r = rec.Inserir()
        Assert.Equal(Result.EnumResultType.Erro, r.Tipo)
        Assert.Contains("FT A/999/2026 não existe", r.Mensagem)
    End Sub

    <Fact>
    Public Sub GcHlpDb_ArtigoTemExistenciaSuficiente_NoConjuntoDosArmazens()
        ' A001: 60 em A1, 20 em A2.
        Assert.True(GcHlpDb.ArtigoTemExistenciaSuficiente("A001", 70, "A1;A2"))
        ' Warehouses are given separated by semicolons, and their stock counts together: 80 in
        ' total covers 70 but not 90.
        Assert.False(GcHlpDb.ArtigoTemExistenciaSuficiente("A001", 90, "A1;A2"))
    End Sub

    <Fact>
    Public Sub GcHlpDb_IconsPath_JuntoDaBiblioteca()
        ' The expected path is the folder of the assembly holding GcHlpDb, followed by Icons
        ' between backslashes, with a trailing separator.
        Assert.Equal(IO.Path.GetDirectoryName(GetType(GcHlpDb).Assembly.Location) + "\Icons\", GcHlpDb.IconsPath())
    End Sub

    <Fact>
    Public Sub GcHlpDb_ArtigoLoteMaisAntigo_PelaDataDeEntrada()
        ' Two lots of article L900 in A1, each with 5. L2 has the earlier entry date, so it must
        ' come first even though it is inserted second.
        mSessao.Consulta("INSERT INTO ArtLot VALUES ('L900', 'A1', 'L1', 'V1', 5, 0, 0, 'F001', '2026-10-01', NULL, NULL)")
        mSessao.Consulta("INSERT INTO ArtLot VALUES ('L900', 'A1', 'L2', 'V2', 5, 0, 0, 'F001', '2026-01-01', NULL, NULL)")
        ' The chosen lot code is read from the CODLOTE column of the first row returned.
        Assert.Equal("L2", GcHlpDb.ArtigoLoteMaisAntigo("L900", "A1", 5).Rows(0)("CODLOTE"))
    End Sub

    <Fact>
    Public Sub GcHlpDb_TerceirosInsereNovo_CampoNumericoNulo()
        ' Copies the C001 row under a new code with one numeric field set to null. The stored row
        ' must keep null rather than zero.
        Dim dr As DataRow = mSessao.Consulta("SELECT * FROM Clientes WHERE Codigo='C001'").Rows(0)
        dr("Codigo") = "C901"
        dr("TpCred") = DBNull.Value
        GcHlpDb.TerceirosInsereNovo(dr, True)
        Assert.True(IsDBNull(mSessao.Consulta("SELECT TpCred FROM Clientes WHERE Codigo='C901'").Rows(0)(0)))
    End Sub

    <Fact>
    Public Sub GcHlpDb_ArtigosInsereNovo_CopiaComDatas()
        ' Copies A001 under a new code. The date column must read back equal to the copied value.
        Dim dr As DataRow = mSessao.Consulta("SELECT * FROM Artigos WHERE Codigo='A001'").Rows(0)
        dr("Codigo") = "A901"
        GcHlpDb.ArtigosInsereNovo(dr)
        Assert.Equal(CDate(dr("DataRecons_PCM")), CDate(mSessao.Consulta("SELECT DataRecons_PCM FROM Artigos WHERE Codigo='A901'").Rows(0)(0)))
    End Sub

End Class
