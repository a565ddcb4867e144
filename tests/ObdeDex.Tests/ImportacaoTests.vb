Imports Xunit

Public Class ImportacaoTests

    ''' <summary>A ';' text file with one line per array of fields.</summary>
    Private Shared Function Ficheiro(ByVal p As Programa, ByVal sNome As String, ParamArray ByVal aLinhas()() As String) As String
        ' The file keeps the given name in the data folder, so two calls with the same name in one
        ' test would overwrite each other.
        Dim sFicheiro As String = IO.Path.Combine(p.Sql.PastaDados, sNome)
        ' Each array becomes one line, with fields joined by ';' and no quoting, so no field may
        ' contain ';'. WriteAllLines with a sequence writes UTF-8 without a byte order mark, which
        ' carries accented text such as "Fábrica".
        IO.File.WriteAllLines(sFicheiro, aLinhas.Select(Function(a) String.Join(";", a)))
        Return sFicheiro
    End Function

    ''' <summary>Opens Integrar › Vendas (or Compras) with these four files and confirms.</summary>
    Private Shared Sub Integrar(ByVal p As Programa, ByVal sMenu As String, ByVal sTerc As String, ByVal sArt As String, ByVal sCab As String, ByVal sLin As String)
        ' This is registered before p.Menu, which opens the window modally. The Vendas and Compras
        ' menu items both lead to this same FrmImportarVendas type.
        Programa.AoAbrir(Of FrmImportarVendas)(Sub(f)
                                                   ' Preencher takes name and value pairs. An empty
                                                   ' string leaves that file box blank, as the tests do
                                                   ' when no client or article file is given.
                                                   Programa.Preencher(f, "Tb_Fic_Cl", sTerc, "Tb_Fic_Ar", sArt, "Tb_Fic_VnC", sCab, "Tb_Fic_VnL", sLin)
                                                   Programa.Carregar(f, "Bt_Conf")
                                                   f.Close()
                                               End Sub)
        p.Menu(sMenu)
        ' Checking Erros here makes every caller fail on an exception thrown inside the window
        ' before its own asserts run.
        Assert.Empty(Programa.Erros)
    End Sub

    ''' <summary>
    ''' A new client and a new article come from their files, and two sales documents are posted: an
    ''' FT for the new client and an NC for the existing client C001. Headers and lines all reach
    ''' Estado 9.
    ''' </summary>
    <Fact>
    Public Sub Vendas_ClienteEArtigoNovosDocumentosPelaApiEstado9()
        Using p As New Programa
            p.EscreverIni()
            p.Abrir()
            p.GravarParametros()
            ' Traced values: code 00000C010 is stored as C010, and tax number PT509999990 as
            ' 509999990. The second address block, starting at index 8, becomes Moradas code '01'.
            ' The apostrophe in the name must reach the database intact.
            Dim sCli = Ficheiro(p, "cli.txt", {"00000C010", "PT509999990", "O'Neil & Filhos", "Joana", "Rua Nova, 1", "Lisboa", "1000-200", "",
                                               "Rua Entrega, 2", "Lisboa", "1000-201", "", "", "", "210000010", "", "novo@cliente.pt"})
            ' Index 6 is the barcode asserted in CBarras against article B010.
            Dim sArt = Ficheiro(p, "art.txt", {"P", "B010", "Tinta D'Ouro", "G01", "", "", "5609999000010"})
            ' There are two headers: the first names the new client 00000C010, and the second
            ' names the existing client C001.
            Dim sCab = Ficheiro(p, "cab.txt", {"01100000101", "", "", "05-12-2026", "00000C010", "", "", "", "V1", "", "AA-00-00"},
                                              {"01200000102", "", "", "06-12-2026", "C001", "", "", "", "V1", "", ""})
            ' Line prices are text with a comma decimal separator. The second document, whose line
            ' has quantity -1, is the one asserted as an NC.
            Dim sLin = Ficheiro(p, "lin.txt", {"01100000101", "1", "B010", "Tinta D'Ouro", "2", "UN", "10,5", "", "10", "", "", "", "", ""},
                                              {"01200000102", "1", "A001", "Parafuso M6x20", "-1", "UN", "0,3", "", "", "", "", "", "", ""})
            Integrar(p, "VendasToolStripMenuItem1", sCli, sArt, sCab, sLin)

            Assert.Contains("Operação terminada!", p.Mensagens)
            Assert.Equal("O'Neil & Filhos", p.Valor("SELECT Nome FROM Clientes WHERE Codigo='C010'"))
            Assert.Equal("509999990", p.Valor("SELECT NContrib FROM Clientes WHERE Codigo='C010'"))
            Assert.Equal("Rua Entrega, 2", p.Valor("SELECT Morada FROM Moradas WHERE TpTerc=2 AND Terceiro='C010' AND CdMorada='01'"))
            Assert.Equal("Tinta D'Ouro", p.Valor("SELECT Nome FROM Artigos WHERE Codigo='B010'"))
            Assert.Equal("B010", p.Valor("SELECT Artigo FROM CBarras WHERE Codigo='5609999000010'"))
            ' Ordering by TpDocExterno makes row 0 the FT and row 1 the NC.
            Dim dtCab As DataTable = p.Ler("SELECT TpDocExterno, Terceiro, Estado, TpDocERP, NoDocERP FROM isi_Imp_DocCab ORDER BY TpDocExterno")
            Assert.Equal(2, dtCab.Rows.Count)
            Assert.All(dtCab.Rows.Cast(Of DataRow), Sub(r) Assert.Equal(9, CInt(r("Estado"))))
            Assert.Equal("FT", dtCab.Rows(0)("TpDocERP"))
            Assert.Equal("C010", p.Valor("SELECT Terceiro FROM DocGcCab WHERE TpDoc='FT' AND NNumDoc=@p0", dtCab.Rows(0)("NoDocERP")))
            Assert.Equal("C001", p.Valor("SELECT Terceiro FROM DocGcCab WHERE TpDoc='NC' AND NNumDoc=@p0", dtCab.Rows(1)("NoDocERP")))
            ' MIN over all lines equals 9 only if every line reached Estado 9.
            Assert.Equal(9, CInt(p.Valor("SELECT MIN(Estado) FROM isi_Imp_DocLin")))
        End Using
    End Sub

    ''' <summary>
    ''' A line whose article ZZ99 does not exist stays at Estado 1, while the other lines of the
    ''' same document are posted.
    ''' </summary>
    <Fact>
    Public Sub Vendas_LinhaComArtigoInexistenteContinuarLancaAsOutras()
        Using p As New Programa
            p.EscreverIni()
            p.Abrir()
            p.GravarParametros()
            Dim sCab = Ficheiro(p, "cab.txt", {"01100000101", "", "", "05-12-2026", "C001", "", "", "", "V1", "", ""})
            Dim sLin = Ficheiro(p, "lin.txt", {"01100000101", "1", "A001", "Parafuso M6x20", "2", "UN", "0,3", "", "", "", "", "", "", ""},
                                              {"01100000101", "2", "ZZ99", "Não existe", "1", "UN", "5", "", "", "", "", "", "", ""},
                                              {"01100000101", "3", "A002", "Porca M6", "3", "UN", "0,1", "", "", "", "", "", "", ""})
            ' Empty client and article file names mean only the header and line files are given.
            Integrar(p, "VendasToolStripMenuItem1", "", "", sCab, sLin)

            Assert.Contains("Operação terminada!", p.Mensagens)
            Assert.Equal(1, CInt(p.Valor("SELECT Estado FROM isi_Imp_DocLin WHERE Artigo='ZZ99'")))
            ' Posted headers are joined to their ERP lines. Ordering by NumLinha must give A001
            ' then A002, with nothing for ZZ99.
            Dim dtLin As DataTable = p.Ler("SELECT l.Artigo FROM DocGcLin l JOIN isi_Imp_DocCab c ON l.NNumDoc=c.NoDocERP AND l.TpDocum=c.TpDocERP AND l.Ano=c.AnoERP WHERE c.Estado=9 ORDER BY l.NumLinha")
            Assert.Equal({"A001", "A002"}, dtLin.Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))))
        End Using
    End Sub

    ''' <summary>
    ''' A header line with one field more than the 11 the other sales tests use is reported as
    ''' inconsistent, and nothing is imported.
    ''' </summary>
    <Fact>
    Public Sub Vendas_FicheiroComCamposAMaisERecusado()
        Using p As New Programa
            p.EscreverIni()
            p.Abrir()
            p.GravarParametros()
            Dim sCab = Ficheiro(p, "cab.txt", {"01100000101", "", "", "05-12-2026", "C001", "", "", "", "V1", "", "", "a mais"})
            Dim sLin = Ficheiro(p, "lin.txt", {"01100000101", "1", "A001", "Parafuso", "2", "UN", "0,3", "", "", "", "", "", "", ""})
            Integrar(p, "VendasToolStripMenuItem1", "", "", sCab, sLin)

            ' The expected text has two spaces between the record number and "está", and the match
            ' depends on them.
            Assert.Contains(p.Mensagens, Function(s) s.Contains("Registo: 1  está inconsistente"))
            Assert.Contains("Deve corrigir as inconsistências!", p.Mensagens)
            ' An empty isi_Imp_DocCab shows that the inconsistent file stopped the import before
            ' anything was stored.
            Assert.Equal(0, CInt(p.Valor("SELECT COUNT(*) FROM isi_Imp_DocCab")))
        End Using
    End Sub

    ''' <summary>
    ''' A purchase invoice for the new supplier F010 with the new article B020 is posted as VFA, the
    ''' purchase invoice type in parameters row 1.
    ''' </summary>
    <Fact>
    Public Sub Compras_FornecedorNovoFaturaPelaApiEstado9()
        Using p As New Programa
            p.EscreverIni()
            p.Abrir()
            p.GravarParametros()
            ' Supplier code 0000F010 is stored as F010, the same way the sales client code was
            ' shortened.
            Dim sForn = Ficheiro(p, "forn.txt", {"0000F010", "PT508888880", "Fornecedor Novo, SA", "Rui", "Rua da Fábrica, 3", "Porto", "4100-200", "",
                                                 "", "", "", "", "", "", "220000010", "", "compras@novo.pt"})
            Dim sArt = Ficheiro(p, "art.txt", {"P", "B020", "Artigo Compra", "G01", "", "", ""})
            ' Purchase headers have 13 fields, with the date at index 1 and the supplier at index
            ' 2, a different layout from the sales headers.
            Dim sCab = Ficheiro(p, "cab.txt", {"0000000201", "07-12-2026", "0000F010", "", "", "", "", "", "", "", "", "", ""})
            ' Purchase lines carry the supplier as a 15th field, and the line log is queried by it
            ' below.
            Dim sLin = Ficheiro(p, "lin.txt", {"0000000201", "1", "B020", "Artigo Compra", "5", "UN", "2,5", "", "", "", "", "", "", "", "F010"})
            Integrar(p, "ComprasToolStripMenuItem", sForn, sArt, sCab, sLin)

            Assert.Contains("Operação terminada!", p.Mensagens)
            Assert.Equal("Fornecedor Novo, SA", p.Valor("SELECT Nome FROM Fornec WHERE Codigo='F010'"))
            Assert.Equal("Artigo Compra", p.Valor("SELECT Nome FROM Artigos WHERE Codigo='B020'"))
            ' TpTerc=1 selects supplier rows, the same value the purchase row inserted in LogTests
            ' uses.
            Dim dtCab As DataTable = p.Ler("SELECT Terceiro, Estado, TpDocERP, NoDocERP FROM isi_Imp_DocCab WHERE TpTerc=1")
            Assert.Equal(1, dtCab.Rows.Count)
            Assert.Equal(9, CInt(dtCab.Rows(0)("Estado")))
            Assert.Equal("VFA", dtCab.Rows(0)("TpDocERP"))
            Assert.Equal("F010", p.Valor("SELECT Terceiro FROM DocGcCab WHERE TpDoc='VFA' AND NNumDoc=@p0", dtCab.Rows(0)("NoDocERP")))
            Assert.Equal(9, CInt(p.Valor("SELECT Estado FROM isi_Imp_DocLin WHERE TpTerc=1 AND Terceiro='F010'")))
        End Using
    End Sub

End Class
