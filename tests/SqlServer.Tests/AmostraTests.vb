Imports evbeVia
Imports Xunit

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

End Class
