Imports evbeVia
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>The sample company databases (stubs/SqlServer/Sample) read through 011_evbeVia's MsSql.</summary>
Public Class AmostraTests

    <Fact>
    Public Sub MsSql_ListaEValidaAsBasesDeAmostra()
        Using servidor As New SqlStandIn(bAmostra:=True)
            Dim ms As New MsSql With {.Server = servidor.Servidor, .UserName = SqlStandIn.Utilizador, .Password = SqlStandIn.Password}

            Dim bases = ms.DataBases()

            Assert.Contains("DEMO", bases)
            Assert.Contains("DEMOHIST", bases)
            Assert.Contains("DEMONOVA", bases)
            Assert.True(ms.IsSageNextValidDataBase("demo", "DEMO"))
            Assert.False(ms.IsSageNextValidDataBase("DEMO", "OUTRA"))
        End Using
    End Sub

    <Fact>
    Public Sub HelpDb_LeAsLinhasDaAmostra()
        Using servidor As New SqlStandIn(bAmostra:=True)
            HelpDb.DbServer = servidor.Servidor
            HelpDb.DbDataBase = "DEMO"
            HelpDb.DbUserId = SqlStandIn.Utilizador
            HelpDb.DbPassword = SqlStandIn.Password

            Assert.True(HelpDb.DocGcCabGenericGet("TpDoc = 'FT' AND Serie = 'A'", "").Rows.Count >= 3)
            Assert.Equal(1, HelpDb.TpDocGenericGet("Codigo = 'ENF'", "").Rows.Count)
            Assert.Equal("Porca M6", HelpDb.ArtigosGenericQuery("Codigo = 'A002'", "").Rows(0)("Nome"))
            Assert.Equal(3, HelpDb.ClientesGenericQuery("", "Codigo").Rows.Count)
        End Using
    End Sub

End Class
