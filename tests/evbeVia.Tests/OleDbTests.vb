Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel
Imports NPOI.XSSF.UserModel
Imports Xunit

''' <summary>
''' evbeVia's OleDb calls (XclDataReader on Excel workbooks; MsSql and HelpDb over Provider=sqloledb),
''' run through the OleDb stand-in compiled into evbeVia.
''' </summary>
Public Class OleDbTests

#Region "Excel"

    ''' <summary>Writes a workbook with sheets "Minha Folha" (two rows) and "Artigos" (empty title row only).</summary>
    Private Shared Function CriarLivro(sExtensao As String) As String
        ' GUID names keep workbooks from different runs apart; the callers delete the file.
        Dim sFicheiro As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString() & sExtensao)
        ' The extension selects the binary .xls writer or the .xlsx writer.
        Dim oLivro As IWorkbook = If(sExtensao = ".xls", CType(New HSSFWorkbook(), IWorkbook), New XSSFWorkbook())
        Dim oFolha As ISheet = oLivro.CreateSheet("Minha Folha")
        ' The Obs column mixes the text x with the number 7, which the reader must return as text.
        Dim aLinhas As Object()() = {New Object() {"Artigo", "Qtd", "Obs"},
                                     New Object() {"A1", 2.0, "x"},
                                     New Object() {"B2", 5.5, 7.0}}
        For r As Integer = 0 To aLinhas.Length - 1
            Dim oLinha As IRow = oFolha.CreateRow(r)
            For c As Integer = 0 To aLinhas(r).Length - 1
                ' Doubles become numeric cells and everything else becomes text cells, so Qtd is
                ' numeric in both data rows.
                If TypeOf aLinhas(r)(c) Is Double Then
                    oLinha.CreateCell(c).SetCellValue(CDbl(aLinhas(r)(c)))
                Else
                    oLinha.CreateCell(c).SetCellValue(CStr(aLinhas(r)(c)))
                End If
            Next
        Next
        ' The second sheet holds only a title cell, so it reads as zero rows.
        oLivro.CreateSheet("Artigos").CreateRow(0).CreateCell(0).SetCellValue("Codigo")
        Using oFicheiro As New IO.FileStream(sFicheiro, IO.FileMode.Create)
            oLivro.Write(oFicheiro)
        End Using
        Return sFicheiro
    End Function

    <Theory>
    <InlineData(".xls")>
    <InlineData(".xlsx")>
    Public Sub Excel_ListaFolhasELeFolha(sExtensao As String)
        Dim sFicheiro As String = CriarLivro(sExtensao)
        Try
            Dim oLeitor As New evbeVia.XclDataReader With {.FileName = sFicheiro}
            ' Sheets are listed by name in workbook order.
            Assert.Equal({"Minha Folha", "Artigos"}, oLeitor.ReadDataTables().ToArray())

            Dim dt As DataTable = oLeitor.ReadDataFile("Minha Folha")
            Assert.Equal({"Artigo", "Qtd", "Obs"}, dt.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName).ToArray())
            ' The title row supplies the column names, which leaves two data rows.
            Assert.Equal(2, dt.Rows.Count)
            ' A numeric column stays numeric; a column mixing text and numbers is read as text (IMEX=1).
            Assert.Equal(5.5, dt.Rows(1)("Qtd"))
            Assert.Equal(GetType(String), dt.Columns("Obs").DataType)
            ' The numeric 7 in a text column comes back as the string 7, not 7.0.
            Assert.Equal("7", dt.Rows(1)("Obs"))

            Assert.Equal(0, oLeitor.ReadDataFile("Artigos").Rows.Count)
        Finally
            IO.File.Delete(sFicheiro)
        End Try
    End Sub

    <Fact>
    Public Sub NewReadExcel_SemFolhaLeAPrimeira()
        Dim sFicheiro As String = CriarLivro(".xlsx")
        Try
            Dim oLeitor As New evbeVia.XclDataReader With {.FileName = sFicheiro}
            ' An empty sheet name falls back to the first sheet.
            Dim dt As DataTable = oLeitor.NewReadExcel("")
            ' The table takes the OleDb form of the sheet name: quoted because of the space, with
            ' a trailing dollar sign.
            Assert.Equal("'Minha Folha$'", dt.TableName)
            Assert.Equal("B2", dt.Rows(1)("Artigo"))
        Finally
            IO.File.Delete(sFicheiro)
        End Try
    End Sub

    <Fact>
    Public Sub Excel_FolhaInexistenteFalha()
        Dim sFicheiro As String = CriarLivro(".xls")
        Try
            Dim oLeitor As New evbeVia.XclDataReader With {.FileName = sFicheiro}
            ' Any exception type is accepted, since only the failure itself matters.
            Assert.ThrowsAny(Of Exception)(Function() oLeitor.ReadDataFile("NaoExiste"))
        Finally
            IO.File.Delete(sFicheiro)
        End Try
    End Sub

#End Region

End Class

''' <summary>
''' evbeVia's Provider=sqloledb calls against the SQL Server stand-in, started once for these tests with
''' the sample databases: DEMO (its EMPRESA holds SIGLA 'DEMO') and DEMOHIST (its EMPRESA has no row).
''' </summary>
Public Class OleDbSqlTests
    Implements IClassFixture(Of OleDbSqlTests.Servidor)

    ''' <summary>
    ''' The fixture type. xUnit creates it once for the class and disposes it after the last test.
    ''' </summary>
    Public Class Servidor
        Implements IDisposable

        ''' <summary>
        ''' Started with the sample databases that the tests below query.
        ''' </summary>
        Public ReadOnly Sql As New SqlStandIn(bAmostra:=True)

        Public Sub Dispose() Implements IDisposable.Dispose
            Sql.Dispose()
        End Sub
    End Class

    Private ReadOnly mSql As SqlStandIn

    ''' <summary>
    ''' Receives the shared fixture, so every test uses the same server.
    ''' </summary>
    Public Sub New(oServidor As Servidor)
        mSql = oServidor.Sql
    End Sub

    ''' <summary>
    ''' The optional password lets a test build a client with a wrong password while keeping the
    ''' same server and user.
    ''' </summary>
    Private Function NovoMsSql(Optional sPassword As String = SqlStandIn.Password) As evbeVia.MsSql
        Return New evbeVia.MsSql With {.Server = mSql.Servidor, .UserName = SqlStandIn.Utilizador, .Password = sPassword}
    End Function

    <Fact>
    Public Sub MsSql_DataBases_ListaAsBasesEOPedido()
        Dim lBases As List(Of String) = NovoMsSql().DataBases()
        Assert.Contains("DEMO", lBases)
        Assert.Contains("DEMOHIST", lBases)
        ' After the database names, the list ends with a fixed prompt entry, so the last item is
        ' not a database.
        Assert.Equal("Procurar bases de dados ...", lBases.Last())
    End Sub

    <Fact>
    Public Sub MsSql_IsValidConnection_PasswordCertaEErrada()
        ' The right password gives success. A wrong one gives an error whose text is expected to
        ' contain sa.
        Assert.Equal(evbeVia.Result.EnumResultType.success, NovoMsSql().IsValidConnection().Tipo)

        Dim oErro As evbeVia.Result = NovoMsSql("errada").IsValidConnection()
        Assert.Equal(evbeVia.Result.EnumResultType.error, oErro.Tipo)
        Assert.Contains("sa", oErro.Mensagem)
    End Sub

    <Fact>
    Public Sub MsSql_IsSageNextValidDataBase_ProcuraASigla()
        Dim oMsSql As evbeVia.MsSql = NovoMsSql()
        ' The database name is matched without regard to case, and the sigla must match a row in
        ' EMPRESA.
        Assert.True(oMsSql.IsSageNextValidDataBase("demo", "DEMO"))
        Assert.False(oMsSql.IsSageNextValidDataBase("DEMO", "OUTRA"))
        ' An empty sigla only asks whether EMPRESA has rows; DEMOHIST's has none.
        Assert.True(oMsSql.IsSageNextValidDataBase("DEMO", ""))
        Assert.False(oMsSql.IsSageNextValidDataBase("DEMOHIST", ""))
    End Sub

    <Fact>
    Public Sub HelpDb_SqlIsValidConnection_PasswordCertaEErrada()
        ' The same check as MsSql.IsValidConnection, done through a shared function that takes the
        ' server, user and password directly.
        Assert.Equal(evbeVia.Result.EnumResultType.success, evbeVia.HelpDb.SqlIsValidConnection(mSql.Servidor, SqlStandIn.Utilizador, SqlStandIn.Password).Tipo)
        Assert.Equal(evbeVia.Result.EnumResultType.error, evbeVia.HelpDb.SqlIsValidConnection(mSql.Servidor, SqlStandIn.Utilizador, "errada").Tipo)
    End Sub

End Class
