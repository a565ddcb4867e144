Imports System.Data.SqlClient
Imports evbeVia
Imports Xunit

''' <summary>One stand-in server with an empty company database for the whole class.</summary>
Public Class ServidorFixture
    Implements IDisposable

    ''' <summary>
    ''' xUnit creates the fixture once for the test class and shares it with every test in it, so
    ''' tables and rows a test adds remain for the tests that follow; the SqlStandIn constructor
    ''' returns only once the server accepts connections.
    ''' </summary>
    Public ReadOnly Servidor As New SqlStandIn()
    Public Const Base As String = "Empresa"

    Public Sub New()
        ' Runs on master, so the database exists before any test connects to it; it starts with no
        ' tables.
        Servidor.CriaBaseDados(Base)
    End Sub

    ''' <summary>
    ''' The connection string for Empresa with the fixed sa login, used by Executa, Escalar and each
    ''' Logger the tests build.
    ''' </summary>
    Public Function Cs() As String
        Return Servidor.ConnectionString(Base)
    End Function

    ''' <summary>
    ''' Opens a new connection for each call and takes no parameters, so the setup SQL is written as
    ''' literal text.
    ''' </summary>
    Public Sub Executa(sSql As String)
        Using c As New SqlConnection(Cs())
            c.Open()
            Using cmd As New SqlCommand(sSql, c)
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Returns the first column of the first row, as the COUNT(*) checks need it; callers convert
    ''' the Object with CInt.
    ''' </summary>
    Public Function Escalar(sSql As String) As Object
        Using c As New SqlConnection(Cs())
            c.Open()
            Using cmd As New SqlCommand(sSql, c)
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Stops the server process and deletes its data folder after the class's last test.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Servidor.Dispose()
    End Sub
End Class

''' <summary>011_evbeVia's own SQL (Logger, HelpDb) run through the SQL Server stand-in.</summary>
Public Class EvbeViaSqlTests
    Implements IClassFixture(Of ServidorFixture)

    Private ReadOnly f As ServidorFixture

    ''' <summary>
    ''' xUnit builds a new instance for each test, so HelpDb's shared settings point back at Empresa
    ''' every time, undoing the change HelpDb_BaseDadosInexistenteDaErro4060 makes to DbDataBase.
    ''' </summary>
    Public Sub New(fixture As ServidorFixture)
        f = fixture
        HelpDb.DbServer = f.Servidor.Servidor
        HelpDb.DbDataBase = ServidorFixture.Base
        HelpDb.DbUserId = SqlStandIn.Utilizador
        HelpDb.DbPassword = SqlStandIn.Password
    End Sub

#Region "Logger"

    <Fact>
    Public Sub Logger_EscreveLeEVerificaErros()
        Dim log As New Logger(f.Cs(), "TESTE_LER", "7")
        log.WriteEntry("Falhou o documento FT 1", Logger.LogEntryType.EntryError, 5)
        log.WriteEntry("Stock baixo", Logger.LogEntryType.EntryWarning)
        log.WriteEntry("Documento d'exemplo gravado")

        ' With -1 as the identifier any entry of the origin matches, so the last one written is
        ' returned.
        Dim ultima = log.ReadEntryLast("TESTE_LER", -1)
        ' The apostrophe is gone from the stored message.
        Assert.Equal("Documento dexemplo gravado", ultima.Message)
        Assert.Equal(CInt(Logger.LogEntryType.EntryInformation), ultima.Tipo)
        ' An entry written without an identifier is read back with 1.
        Assert.Equal(1L, ultima.Identificador)
        Assert.Equal(Date.Today, ultima.DataCriacao.Date)
        ' The lower-case origin still matches, and 5 selects the error written with that
        ' identifier.
        Dim erro = log.ReadEntryLast("teste_ler", 5)
        Assert.Equal("Falhou o documento FT 1", erro.Message)
        ' An origin with no entries gives an entry whose Id is -1, not Nothing.
        Assert.Equal(-1L, log.ReadEntryLast("OUTRA", -1).Id)
        ' The warning was written right after the error, so its Id is one more.
        Assert.Equal("Stock baixo", log.ReadEntryById(erro.Id + 1).Message)

        ' Only entries after the given Id are looked at: from 0 the error is found, and from the
        ' error's own Id only the warning and the information remain.
        Assert.True(log.ExistEntryErrors(0, "TESTE_LER"))
        Assert.False(log.ExistEntryErrors(erro.Id, "TESTE_LER"))

        ' A time later in the day still returns all three of today's entries, and the next day
        ' returns none; TipoDescr gives each type's Portuguese name, sorted here because no order
        ' is asserted.
        Dim dt = log.ReadEntrysByDate(Date.Today.AddHours(15), "TESTE_LER", -1)
        Assert.Equal(3, dt.Rows.Count)
        Assert.Equal({"Aviso", "Erro", "Informação"}, dt.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("TipoDescr"))).OrderBy(Function(x) x).ToArray())
        Assert.Equal(0, log.ReadEntrysByDate(Date.Today.AddDays(1), "TESTE_LER", -1).Rows.Count)
    End Sub

    <Fact>
    Public Sub Logger_MoveTudoParaHistorico()
        Dim log As New Logger(f.Cs(), "TESTE_MOVER", "7")
        log.WriteEntry("um", Logger.LogEntryType.EntryWarning)
        log.WriteEntry("dois", Logger.LogEntryType.EntryError)
        ' The history table keeps rows from earlier tests in this shared database, so the move is
        ' checked against this count.
        Dim antes = CInt(f.Escalar("SELECT COUNT(*) FROM isi_SysLogHist WHERE Origem = 'TESTE_MOVER'"))

        Dim r = log.MoveAllEntrysToHist()

        Assert.Equal(Result.EnumResultType.success, r.Tipo)
        ' After the move no entry is left for ReadEntryLast to find, even with an empty origin.
        Assert.Equal(-1L, log.ReadEntryLast("", -1).Id)
        Assert.Equal(antes + 2, CInt(f.Escalar("SELECT COUNT(*) FROM isi_SysLogHist WHERE Origem = 'TESTE_MOVER'")))
    End Sub

    <Fact>
    Public Sub Logger_NovoMoveEntradasAntigasParaHistorico()
        Dim log As New Logger(f.Cs(), "TESTE_ANTIGA", "7")
        ' Inserted directly with a date 40 days back, so its age alone makes it old.
        f.Executa("INSERT INTO isi_SysLog (DataCriacao, Tipo, Mensagem, Identificador, Origem) VALUES (DATEADD(day, -40, GETDATE()), 2, 'velha', 1, 'TESTE_ANTIGA')")
        log.WriteEntry("nova", Logger.LogEntryType.EntryWarning)

        ' A second Logger on the same origin; afterwards only the recent entry is left in
        ' isi_SysLog and the old one is in isi_SysLogHist.
        Dim log2 As New Logger(f.Cs(), "TESTE_ANTIGA", "7")

        Assert.Equal("nova", log2.ReadEntryLast("TESTE_ANTIGA", -1).Message)
        Assert.Equal(1, CInt(f.Escalar("SELECT COUNT(*) FROM isi_SysLog WHERE Origem = 'TESTE_ANTIGA'")))
        Assert.Equal(1, CInt(f.Escalar("SELECT COUNT(*) FROM isi_SysLogHist WHERE Mensagem = 'velha'")))
    End Sub

#End Region

#Region "HelpDb"

    <Fact>
    Public Sub HelpDb_ValidaLigacao()
        ' SqlConnectionValidate reports through a Result instead of throwing: success for a good
        ' login, error with the server's text for a wrong password, and its own Portuguese message
        ' for a missing database.
        Dim ok = HelpDb.SqlConnectionValidate(f.Servidor.Servidor, ServidorFixture.Base, SqlStandIn.Utilizador, SqlStandIn.Password)
        Assert.Equal(Result.EnumResultType.success, ok.Tipo)

        Dim senhaErrada = HelpDb.SqlConnectionValidate(f.Servidor.Servidor, ServidorFixture.Base, SqlStandIn.Utilizador, "errada")
        Assert.Equal(Result.EnumResultType.error, senhaErrada.Tipo)
        Assert.Contains("Login failed", senhaErrada.Mensagem)

        Dim semBase = HelpDb.SqlConnectionValidate(f.Servidor.Servidor, "NaoExiste", SqlStandIn.Utilizador, SqlStandIn.Password)
        Assert.Equal(Result.EnumResultType.error, semBase.Tipo)
        Assert.Equal("Base de dados <NaoExiste> não existe.", semBase.Mensagem)
    End Sub

    <Fact>
    Public Sub HelpDb_BaseDadosExiste()
        ' The lower-case name still finds Empresa; a wrong password makes SqlDataBaseExists throw,
        ' and 18456 is SQL Server's login-failed error.
        Assert.True(HelpDb.SqlDataBaseExists(f.Servidor.Servidor, SqlStandIn.Utilizador, SqlStandIn.Password, "empresa"))
        Assert.False(HelpDb.SqlDataBaseExists(f.Servidor.Servidor, SqlStandIn.Utilizador, SqlStandIn.Password, "NaoExiste"))
        Dim ex = Assert.Throws(Of SqlException)(Function() HelpDb.SqlDataBaseExists(f.Servidor.Servidor, SqlStandIn.Utilizador, "errada", "Empresa"))
        Assert.Equal(18456, ex.Number)
    End Sub

    <Fact>
    Public Sub HelpDb_FilaDeOperacoes()
        ' The queue table may already exist from an earlier run against this shared database, so
        ' it is created only when missing.
        If Not HelpDb.ServiceOperationExists() Then HelpDb.ServiceOperationCreate()
        Assert.True(HelpDb.ServiceOperationExists())
        Dim id1 = HelpDb.ServiceOperationsInsert(7, "IMPRIMIR FT 1", "posto1")
        Dim id2 = HelpDb.ServiceOperationsInsert(7, "IMPRIMIR FT 2", "posto1")
        ' Consecutive inserts give consecutive ids.
        Assert.Equal(id1 + 1, id2)

        ' Status 1 marks the first operation done; the apostrophes in its result text are dropped
        ' when stored, as the ComandoRes check shows.
        HelpDb.ServiceOperationUpdateStatus(id1, 1, "feito 'ok'")

        ' The first argument selects the operations inserted with 7 and the second their status,
        ' so with 0 only id2 is still pending.
        Dim pendentes = HelpDb.ServiceOperationGet(7, 0)
        Assert.Equal(1, pendentes.Rows.Count)
        Assert.Equal(id2, CInt(pendentes.Rows(0)("Id")))
        Dim feita = HelpDb.ServiceOperationGet(7, 1).Rows(0)
        Assert.Equal("feito ok", CStr(feita("ComandoRes")))
        ' The done row holds a DateTime in DataOpercao, not DBNull.
        Assert.IsType(Of DateTime)(feita("DataOpercao"))
    End Sub

    <Fact>
    Public Sub HelpDb_DocGcCabGenericGet()
        ' Created here because the fixture's database starts with no tables; the key is type,
        ' series, number and year.
        f.Executa("CREATE TABLE [dbo].[DOCGCCAB]([TPDOC] [nvarchar](3) NOT NULL, [SERIE] [nvarchar](10) NOT NULL, [NNUMDOC] [int] NOT NULL, [ANO] [smallint] NOT NULL, " &
                  "[DATA] [datetime] NULL, [TERCEIRO] [nvarchar](15) NULL, [TOTDOC] [money] NULL, CONSTRAINT [PK_DOCGCCAB] PRIMARY KEY CLUSTERED ([TPDOC] ASC, [SERIE] ASC, [NNUMDOC] ASC, [ANO] ASC)) ON [PRIMARY]")
        f.Executa("INSERT INTO DOCGCCAB (TPDOC, SERIE, NNUMDOC, ANO, DATA, TERCEIRO, TOTDOC) VALUES ('FT', 'A', 1, 2025, '2025-03-01', 'C1', 10.5); " &
                  "INSERT INTO DOCGCCAB (TPDOC, SERIE, NNUMDOC, ANO, DATA, TERCEIRO, TOTDOC) VALUES ('FT', 'A', 2, 2025, '2025-03-02 10:30:00', 'C2', 20); " &
                  "INSERT INTO DOCGCCAB (TPDOC, SERIE, NNUMDOC, ANO, DATA, TERCEIRO, TOTDOC) VALUES ('GR', 'A', 1, 2025, '2025-03-03', 'C1', 0)")

        ' The lower-case column and value in the filter still match, the GR document is left out,
        ' and the ordering puts number 2 first.
        Dim dt = HelpDb.DocGcCabGenericGet("tpdoc='ft' AND ANO=2025", "NNUMDOC DESC")

        Assert.Equal(2, dt.Rows.Count)
        Assert.Equal(2, CInt(dt.Rows(0)("NNUMDOC")))
        ' The time of day survives the read, money comes back as Decimal and smallint as Short.
        Assert.Equal(New DateTime(2025, 3, 2, 10, 30, 0), CDate(dt.Rows(0)("DATA")))
        Assert.Equal(20D, CDec(dt.Rows(0)("TOTDOC")))
        Assert.Equal(GetType(Short), dt.Columns("ANO").DataType)
    End Sub

    <Fact>
    Public Sub HelpDb_BaseDadosInexistenteDaErro4060()
        ' 4060 is SQL Server's cannot-open-database error; the next test's constructor restores
        ' DbDataBase.
        HelpDb.DbDataBase = "NaoExiste"
        Dim ex = Assert.Throws(Of SqlException)(Function() HelpDb.DocGcCabGenericGet("", ""))
        Assert.Equal(4060, ex.Number)
    End Sub

    <Fact>
    Public Sub HelpDb_Pick5DocDeleteAnulaTudoSeUmaTabelaFalha()
        ' Only two of the three tables Pick5DocDelete deletes from exist, so its third DELETE
        ' fails.
        f.Executa("CREATE TABLE velvovoPicking5_DocCab (Pic_Id nvarchar(50) NOT NULL PRIMARY KEY, Estado int NULL)")
        f.Executa("CREATE TABLE velvovoPicking5_DocLin (Pic_Id nvarchar(50) NOT NULL, Linha int NOT NULL)")
        f.Executa("INSERT INTO velvovoPicking5_DocCab (Pic_Id, Estado) VALUES ('P1', 0); INSERT INTO velvovoPicking5_DocLin (Pic_Id, Linha) VALUES ('P1', 1)")

        ' velvovoPicking5_DocLotesSerie is missing: the third DELETE fails and the transaction is rolled back
        Assert.Throws(Of SqlException)(Sub() HelpDb.Pick5DocDelete("P1"))
        ' Both rows are still there, so the DELETEs already run were undone with it.
        Assert.Equal(1, CInt(f.Escalar("SELECT COUNT(*) FROM velvovoPicking5_DocCab")))
        Assert.Equal(1, CInt(f.Escalar("SELECT COUNT(*) FROM velvovoPicking5_DocLin")))

        ' With the third table present the delete succeeds, and the lower-case p1 still matches
        ' P1.
        f.Executa("CREATE TABLE velvovoPicking5_DocLotesSerie (Pic_Id nvarchar(50) NOT NULL, Lote nvarchar(20) NULL)")
        HelpDb.Pick5DocDelete("p1")
        Assert.Equal(0, CInt(f.Escalar("SELECT COUNT(*) FROM velvovoPicking5_DocCab")))
        Assert.Equal(0, CInt(f.Escalar("SELECT COUNT(*) FROM velvovoPicking5_DocLin")))
    End Sub

#End Region

End Class
