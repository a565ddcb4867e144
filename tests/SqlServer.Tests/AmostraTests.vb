Imports evbeVia
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>The sample company database (stubs/SqlServer/Sample) read through 011_evbeVia's HelpDb.</summary>
Public Class AmostraTests

    ''' <summary>
    ''' HelpDb keeps its server, database and login in shared properties, so they are set first;
    ''' bAmostra makes the server build the DEMO sample, allowing up to 120 seconds to start.
    ''' </summary>
    <Fact>
    Public Sub HelpDb_LeAsLinhasDaAmostra()
        Using servidor As New SqlStandIn(bAmostra:=True)
            HelpDb.DbServer = servidor.Servidor
            HelpDb.DbDataBase = "DEMO"
            HelpDb.DbUserId = SqlStandIn.Utilizador
            HelpDb.DbPassword = SqlStandIn.Password

            ' The FT check wants at least three invoices, so added sample rows do not break it.
            Assert.True(HelpDb.DocGcCabGenericGet("TpDoc = 'FT' AND Serie = 'A'", "").Rows.Count >= 3)
            Assert.Equal(1, HelpDb.TpDocGenericGet("Codigo = 'ENF'", "").Rows.Count)
            Assert.Equal("Porca M6", HelpDb.ArtigosGenericQuery("Codigo = 'A002'", "").Rows(0)("Nome"))
            Assert.Equal(3, HelpDb.ClientesGenericQuery("", "Codigo").Rows.Count)
        End Using
    End Sub

End Class
