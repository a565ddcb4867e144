Imports Xunit

Public Class DocumentosIniciaisTests

    <Fact>
    Public Sub ConfigurarBdNova_SenhaErradaRecusada_SqlEApiGravados()
        ' With bBdNova:=False the INI has no SQLBDNOVA or APIBDNOVA section, so LigaBD, run by
        ' Abrir, reports both as missing, the SQL one first.
        Using p As New Programa(bBdNova:=False)
            p.Abrir()
            Assert.Equal({"Deve configrar a ligação ao SQL da BD NOVA!", "Deve configrar a API da BD NOVA!"}, p.Mensagens)

            ' The form is never shown, so handlers are run through Chamar by reflection with
            ' (Principal, EventArgs.Empty) instead of by clicking.
            p.Chamar("Bt_SQL_Click")
            p.Escrever("Tb_Servidor", p.Sql.Servidor)
            p.Escrever("Tb_Utilizador", SqlStandIn.Utilizador)
            ' A wrong password must be refused before anything is written, which the empty
            ' Servidor under SQLBDNOVA checks.
            p.Escrever("Tb_Senha", "errada")
            p.Escrever("Tb_Empresa", "DEMONOVA")
            p.Chamar("Bt_Conf_SQL_Click")
            Assert.Equal("Parâmetros errados!!", p.Mensagens.Last())
            Assert.Equal("", p.Ini("SQLBDNOVA", "Servidor"))

            p.Escrever("Tb_Senha", SqlStandIn.Password)
            p.Chamar("Bt_Conf_SQL_Click")
            Assert.Equal("Parâmetros gravados e teste de ligação à Empresa efetuado!", p.Mensagens.Last())
            Assert.Equal("DEMONOVA", p.Ini("SQLBDNOVA", "Empresa"))
            ' The password is kept encrypted with Geral.Base.Encripta, so it is compared after
            ' Desencripta.
            Assert.Equal(SqlStandIn.Password, New Geral.Base().Desencripta(p.Ini("SQLBDNOVA", "Password")))

            p.Chamar("Bt_API_Click")
            p.Escrever("tb_Percurso", p.Sql.PastaDados)
            p.Escrever("tb_Log", p.PastaLog)
            p.Escrever("Tb_ApiEmp", "DEMONOVA")
            p.Escrever("Tb_ApiUser", "admin")
            p.Escrever("tb_Password", "admin")
            p.Chamar("Bt_Conf_API_Click")
            Assert.Equal("DEMONOVA", p.Ini("APIBDNOVA", "Empresa"))
            Assert.Equal("admin", New Geral.Base().Desencripta(p.Ini("APIBDNOVA", "Password")))

            ' The next start finds both settings and says nothing.
            Dim iMensagens As Integer = p.Mensagens.Count
            ' Fechar disposes the form and ends the API session held in the program's Variaveis
            ' module, so the second Abrir starts as a new run of the program would.
            p.Fechar()
            p.Abrir()
            ' Only messages after the count taken before Fechar are compared, so those of the
            ' first start are left out.
            Assert.Equal(New String() {}, p.Mensagens.Skip(iMensagens).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub SaldosIniciais_ClientesComNumeroDeOrigem_FornecedoresNumerados_CreditoReposto()
        Using p As New Programa
            p.Abrir()
            ' Gerar ticks every check box named and then calls BtGerar_Click once, so both
            ' sections are generated in a single run.
            p.Gerar("Cb_PC", "Cb_PF")

            ' Programa.Ler joins the fields with spaces, so an empty field shows as a double
            ' space, as before the last field of the SIC rows.
            Assert.Equal({"SIC A 1 2026 2 C001 S01 FT/1/A/2026  1", "SIC A 2 2026 2 C002 S01 FT/2/A/2026  1",
                          "SIF A 1 2026 1 F001 S01 VFA/1/A/2026 FF 2026/155 0", "SIF A 2 2026 1 F001 S01 VFA/2/A/2026 FF 2026/201 0"},
                         p.Ler("DEMONOVA", "SELECT TpDoc, Serie, NNumDoc, Ano, TpTerc, Terceiro, Sector, Processo, VNumDoc, NVias FROM DocGcCab ORDER BY TpDoc, NNumDoc"))
            ' Decimals come out as 11,07 because String.Join formats numbers with the thread's
            ' pt-PT culture.
            Assert.Equal({"SIC 1 D001 Saldo Inicial 1 11,07", "SIC 2 D001 Saldo Inicial 1 147,48",
                          "SIF 1 D001 Saldo Inicial 1 295,2", "SIF 2 D001 Saldo Inicial 1 264,45"},
                         p.Ler("DEMONOVA", "SELECT TpDocum, NNumDoc, Artigo, Descr, Quant, PrUnit FROM DocGcLin ORDER BY TpDocum, NNumDoc"))
            Assert.Equal({"C001 1 0", "C002 2 0", "C003 0 -1"}, p.Ler("DEMONOVA", "SELECT Codigo, TpCred, Inactivo FROM Clientes ORDER BY Codigo"))
            Assert.Equal("Operação concluída!", p.Mensagens.Last())
        End Using
    End Sub

    <Fact>
    Public Sub InventarioInicial_UmDocumentoPorArmazem()
        Using p As New Programa
            p.Abrir()
            p.Gerar("Cb_Inv")

            ' Dates are formatted by the culture too, giving 31/12/2026 00:00:00 from the
            ' INVENTARIO Data key; there is one document for each of the three warehouses (A1, A2,
            ' F002) in the lines below.
            Assert.Equal({"INV A 1 31/12/2026 00:00:00 3 S01 S01", "INV A 2 31/12/2026 00:00:00 3 S01 S01", "INV A 3 31/12/2026 00:00:00 3 S01 S01"},
                         p.Ler("DEMONOVA", "SELECT TpDoc, Serie, NNumDoc, Data, TpTerc, Terceiro, Sector FROM DocGcCab ORDER BY NNumDoc"))
            Assert.Equal({"1 A1 A001 60 0,3", "1 A1 A002 150 0,1", "1 A1 A003 18 9,5", "1 A1 A004 2 60", "1 A1 A005 5 2", "1 A1 A006 4 2,5", "1 A1 A007 40 1",
                          "2 A2 A001 20 0,3", "2 A2 A002 25 0,1", "2 A2 A003 10 9,5",
                          "3 F002 A005 3 2"},
                         p.Ler("DEMONOVA", "SELECT NNumDoc, Armazem, Artigo, Quant, PrUnit FROM DocGcLin ORDER BY NNumDoc, NumLinha"))
        End Using
    End Sub

    <Fact>
    Public Sub DocumentosInternosEEncomendasAFornecedor()
        Using p As New Programa
            p.Abrir()
            p.Gerar("Cb_DI", "Cb_EF")

            Assert.Equal({"DIN A 1 25/11/2026 00:00:00 2 C002 S01 DIN/1/A/2026", "ENF A 1 05/12/2026 00:00:00 1 F001 S01 ENF/1/A/2026"},
                         p.Ler("DEMONOVA", "SELECT TpDoc, Serie, NNumDoc, Data, TpTerc, Terceiro, Sector, Processo FROM DocGcCab ORDER BY TpDoc"))
            Assert.Equal({"DIN 1 A007 Caneca Branca A1 5 1,5", "ENF 1 A001 Parafuso M6x20 A1 50 0,3"},
                         p.Ler("DEMONOVA", "SELECT TpDocum, NumLinha, Artigo, Descr, Armazem, Quant, PrUnit FROM DocGcLin ORDER BY TpDocum"))
        End Using
    End Sub

    <Fact>
    Public Sub SeccaoSemParametros_ParaAli_AsAnterioresFicam()
        Using p As New Programa
            Dim oIni As New Geral.ini With {.FicheiroIni = p.FicheiroIni}
            ' An empty TiposDocs under DOCENF replaces the value the constructor wrote, and Abrir
            ' comes after it so that LigaBD reads the changed file.
            oIni.Escrever("DOCENF", "TiposDocs", "")
            p.Abrir()
            p.Gerar("Cb_DI", "Cb_EF")

            ' Generation stops at the first section that lacks parameters, with one message, while
            ' the DIN document made before it stays in DEMONOVA.
            Assert.Equal({"Faltam parâmetros para gerar Encomendas a Fornecedor!"}, p.Mensagens)
            Assert.Equal({"DIN 1"}, p.Ler("DEMONOVA", "SELECT TpDoc, NNumDoc FROM DocGcCab"))
        End Using
    End Sub

    <Fact>
    Public Sub ListaTiposDeDocumentoDeOrigem()
        Using p As New Programa
            p.Abrir()
            ' Each button shows its list in a message box; Janelas answers it and keeps the text,
            ' so both lists reach Mensagens in the order they were called.
            p.Chamar("bt_DocCli_Click")
            p.Chamar("bt_DocForn_Click")

            Assert.Equal({"Documentos Cliente:" & vbCrLf & vbCrLf & "TpDoc" & vbTab & "Serie" & vbTab & "Ano" & vbCrLf & vbCrLf &
                          "FT" & vbTab & "A" & vbTab & "2026" & vbTab & vbCrLf & "NC" & vbTab & "A" & vbTab & "2026" & vbTab & vbCrLf,
                          "Documentos Fornecedor:" & vbCrLf & vbCrLf & "TpDoc" & vbTab & "Serie" & vbTab & "Ano" & vbCrLf & vbCrLf &
                          "VFA" & vbTab & "A" & vbTab & "2026" & vbTab & vbCrLf},
                         p.Mensagens)
        End Using
    End Sub

End Class
