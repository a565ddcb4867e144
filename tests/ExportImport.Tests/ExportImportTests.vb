Imports System.Windows.Forms
Imports Export_Import
Imports NPOI.SS.UserModel
Imports Syncfusion.Windows.Forms.Grid.Grouping
Imports Xunit

''' <summary>
''' Drives the Export_Import screens end to end through Programa, which opens each form, clicks its
''' buttons and records the text of every message box. An export writes client C001's invoices to an
''' Excel sheet, and the import screens read such a sheet back as purchase documents. The import
''' tests depend on the export, because their input file is the one Exportar has just written in the
''' same Programa. Each test owns a fresh Programa, and its Dispose closes the screens and the
''' database, so no state carries from one test to the next. The helpers at the end fill the forms,
''' edit the sheet with NPOI and read back the grid's Existe column or the sheet's cells.
''' </summary>
Public Class ExportImportTests

    ''' <summary>
    ''' Expected first row of every export; it is compared ignoring case, so only the spelling and
    ''' the column order matter.
    ''' </summary>
    Private Shared ReadOnly aCabecalho As String() = {"Terceiro", "TpDoc", "NNumdoc", "Serie", "Ano", "TpLinha", "Artigo", "Descr", "Quant", "Prunit", "NUMLINHA", "Desconto", "TxDesc"}

    <Fact>
    Public Sub Exportar_DocumentosDoClienteNoPeriodo_XlsEXlsx()
        Using p As New Programa
            For Each sExtensao As String In {".xls", ".xlsx"}
                Dim sFicheiro As String = Exportar(p, sExtensao)

                ' Mensagens holds the text of each message box in the order it was shown, so Last
                ' is the final outcome of the click.
                Assert.Equal("Operação concluída!", p.Mensagens.Last())
                ' FT A/1 (two lines) is C001's only live invoice in the period; FT A/3 is cancelled.
                Dim aLinhas As String()() = LerExcel(sFicheiro)
                Assert.Equal(aCabecalho, aLinhas(0), StringComparer.OrdinalIgnoreCase)
                ' Rows are joined cell by cell with spaces, so the description's own space and the
                ' double space around the empty Desconto cell are part of the text. Numbers come
                ' back in invariant form, hence 0.5.
                Assert.Equal({"C001 FT 1 A 2026 1 A001 Parafuso M6x20 10 0.5 1  0", "C001 FT 1 A 2026 1 A002 Porca M6 20 0.2 2  0"},
                             aLinhas.Skip(1).Select(Function(l) String.Join(" ", l)).ToArray())
                ' .xls is the 97-2003 format, .xlsx the Open XML one (a zip).
                Dim aInicio As Byte() = IO.File.ReadAllBytes(sFicheiro).Take(2).ToArray()
                ' Comparing only the first two bytes is enough to tell the two file formats apart.
                Assert.Equal(If(sExtensao = ".xlsx", New Byte() {&H50, &H4B}, New Byte() {&HD0, &HCF}), aInicio)
            Next

            ' A document number past the Integer range is looked for as typed.
            Exportar(p, ".xlsx", "3000000000")
            ' 3000000000 is above Integer.MaxValue (2147483647), yet the run must end with the
            ' no-data message and not with an error box.
            Assert.Equal("Não existe informação para as condições solicitadas!", p.Mensagens.Last())
        End Using
    End Sub

    <Fact>
    Public Sub Importar_MarcaAnomaliasCriaComprasESegundaVezRecusa()
        Using p As New Programa
            Dim sFicheiro As String = Exportar(p, ".xls")
            ' Appends a copy of the first data line, renumbered as document 7 and with the unknown
            ' article X999, which gives the grid a third line.
            AcrescentarLinha(sFicheiro, 7, "X999")
            Dim f As FrmImportar = p.Abrir(Of FrmImportar)()

            Carregar(f, sFicheiro)
            ' 2 = ready; 0 = unknown article (red).
            Assert.Equal({2, 2, 0}, Existe(f))
            ' Programa answers every message box with Yes, so the anomaly question lets the
            ' generation go on.
            Programa.Carregar(f, "BtGerar")

            Assert.Equal("Existem anomalias nesta importação!" & vbCrLf & "Pretende continuar?", p.Mensagens(p.Mensagens.Count - 2))
            Assert.Equal("Foram gerados os seguintes documento:" & vbCrLf & "VFA/A/3" & vbCrLf, p.Mensagens.Last())
            ' NNumDoc > 2 keeps only the document just made; the source document is recorded in
            ' Processo (FT/1/A/2026) and in VNumDoc (A/1).
            Assert.Equal({"VFA A 3 1 F001 S01 FT/1/A/2026 A/1"},
                         Programa.Linhas(p.Ler("SELECT TpDoc, Serie, NNumDoc, TpTerc, Terceiro, Sector, Processo, VNumDoc FROM DocGcCab WHERE TpDoc='VFA' AND NNumDoc > 2")))
            ' Only the A001 and A002 lines reach the purchase, with the warehouse typed on the
            ' screen; the X999 line, marked 0, is left out.
            Assert.Equal({"A001 A1 10 0,5", "A002 A1 20 0,2"},
                         Programa.Linhas(p.Ler("SELECT Artigo, Armazem, Quant, PrUnit FROM DocGcLin WHERE TpDocum='VFA' AND NNumDoc=3 ORDER BY NumLinha")))
            ' One row links the source FT 2026 A 1 to the new VFA 2026 A 3; the second load of the
            ' same file is checked against it.
            Assert.Equal({"FT 2026 A 1 VFA 2026 A 3"}, Programa.Linhas(p.Ler("SELECT * FROM velvovo_DocsImportados")))

            ' After the run the file is cleared: Gerar alone is refused.
            Programa.Carregar(f, "BtGerar")
            Assert.Equal("Falta informação para proceder à importação!", p.Mensagens.Last())

            ' The same file again: the imported document is marked (1, orange) and not created again.
            Carregar(f, sFicheiro)
            Assert.Equal({1, 1, 0}, Existe(f))
            Programa.Carregar(f, "BtGerar")
            ' Still three VFA documents, so the lines marked 1 create nothing new.
            Assert.Equal({"3"}, Programa.Linhas(p.Ler("SELECT COUNT(*) FROM DocGcCab WHERE TpDoc='VFA'")))
            Assert.Single(Programa.Linhas(p.Ler("SELECT * FROM velvovo_DocsImportados")))
        End Using
    End Sub

    <Fact>
    Public Sub ImportarECT_CriaCompraComoAImportacao()
        Using p As New Programa
            Dim sFicheiro As String = Exportar(p, ".xlsx")
            Dim f As FrmImportar_ECT = p.Abrir(Of FrmImportar_ECT)()

            ' FrmImportar_ECT goes through the same Carregar and Existe helpers, which take it as
            ' an FrmImportar.
            Carregar(f, sFicheiro)
            ' Without an appended line the sheet has only the two FT A/1 lines, and both are
            ' ready.
            Assert.Equal({2, 2}, Existe(f))
            Programa.Carregar(f, "BtGerar")

            Assert.Equal("Foram gerados os seguintes documento:" & vbCrLf & "VFA/A/3" & vbCrLf, p.Mensagens.Last())
            Assert.Equal({"FT 2026 A 1 VFA 2026 A 3"}, Programa.Linhas(p.Ler("SELECT * FROM velvovo_DocsImportados")))
        End Using
    End Sub

    <Fact>
    Public Sub Listas_EscolhaPreencheCampo_CodigoDesconhecidoRecusado()
        Using p As New Programa
            Dim fe As FrmExportar = p.Abrir(Of FrmExportar)()
            ' "..." beside the client: the clients' list; the pick is checked and described.
            Dim lClientes As List(Of String) = Programa.EscolherNaLista("C002")
            Programa.Carregar(fe, "Bt_Lista_Cli")
            Programa.Tab(fe)
            Assert.Equal({"C001", "C002", "C003"}, lClientes)
            Assert.Equal("C002", Programa.Campo(fe, "Tb_Cli").Text)
            Assert.Equal("Comércio Norte, SA", Programa.Campo(fe, "Desc_Forn_1").Text)
            ' Ctrl+L in the type: the sales types only.
            Dim lTipos As List(Of String) = Programa.EscolherNaLista("NC")
            ' The KeyUp handler is called directly with Ctrl+L, as no real key press reaches the
            ' form.
            Programa.Chamar(fe, "Tb_TpDoc_KeyUp", Programa.Campo(fe, "Tb_TpDoc"), New KeyEventArgs(Keys.L Or Keys.Control))
            Assert.Equal({"FT", "NC", "SIC"}, lTipos)
            Assert.Equal("NC", Programa.Campo(fe, "Tb_TpDoc").Text)
            ' An unknown client is refused when the field is left.
            Assert.True(Validar(fe, "Tb_Cli", "C999"))
            Assert.Equal("O Cliente indicado não existe!", p.Mensagens.Last())

            Dim fi As FrmImportar = p.Abrir(Of FrmImportar)()
            ' The suppliers' list leaves out the inactive one (F004).
            Dim lFornecedores As List(Of String) = Programa.EscolherNaLista("F002")
            Programa.Chamar(fi, "Tb_Forn_KeyUp", Programa.Campo(fi, "Tb_Forn"), New KeyEventArgs(Keys.L Or Keys.Control))
            Programa.Tab(fi)
            Assert.Equal({"F001", "F002", "F003"}, lFornecedores)
            Assert.Equal("Oficina Sublimação, Lda", Programa.Campo(fi, "Desc_Forn_1").Text)
            Programa.EscolherNaLista("A2")
            Programa.Carregar(fi, "Bt_Arm")
            Assert.Equal("A2", Programa.Campo(fi, "Tb_Arm").Text)
            ' A sales type is not a purchase type, and an unknown sector is refused.
            Assert.True(Validar(fi, "Tb_TpDoc", "FT"))
            Assert.Equal("O Tipo de Documento indicado não existe!", p.Mensagens.Last())
            Assert.True(Validar(fi, "Tb_Setor", "S99"))
            Assert.Equal("O Setor indicado não existe!", p.Mensagens.Last())
            Assert.False(Validar(fi, "Tb_Setor", "S01"))
        End Using
    End Sub

#Region "Rotinas"

    ''' <summary>Exports C001's invoices of October to December 2026 through FrmExportar (series left blank).</summary>
    Private Shared Function Exportar(ByVal p As Programa, ByVal sExtensao As String, Optional ByVal sNoDoc As String = "") As String
        Dim sFicheiro As String = p.FicheiroTemp(sExtensao)
        Dim f As FrmExportar = p.Abrir(Of FrmExportar)()
        ' Preencher takes name/value pairs; Tb_NoDoc stays blank unless a number is given.
        Programa.Preencher(f, "Tb_Cli", "C001", "Tb_TpDoc", "FT", "Tb_Serie", "", "Tb_NoDoc", sNoDoc, "Tb_Folder", sFicheiro)
        CType(Programa.Campo(f, "dtp_PrData"), DateTimePicker).Value = New Date(2026, 10, 1)
        CType(Programa.Campo(f, "dtp_UltData"), DateTimePicker).Value = New Date(2026, 12, 31)
        Programa.Carregar(f, "BtGerar")
        Return sFicheiro
    End Function

    ''' <summary>Fills the import screen (supplier F001, VFA/A, warehouse A1, sector S01) and loads the file.</summary>
    Private Shared Sub Carregar(ByVal f As FrmImportar, ByVal sFicheiro As String)
        Programa.Preencher(f, "Tb_Forn", "F001", "Tb_TpDoc", "VFA", "Tb_Serie", "A", "Tb_Arm", "A1", "Tb_Setor", "S01")
        CType(Programa.Campo(f, "dtp_PrData"), DateTimePicker).Value = New Date(2026, 12, 15)
        Janelas.EscolherFicheiro(sFicheiro)
        Programa.Carregar(f, "Bt_Folder")
    End Sub

    ''' <summary>Types the code and leaves the field with the check armed (as Tab or Enter arm it); True when refused.</summary>
    Private Shared Function Validar(ByVal f As Form, ByVal sCampo As String, ByVal sCodigo As String) As Boolean
        Dim c As Control = Programa.Campo(f, sCampo)
        c.Text = sCodigo
        ' bValidar is looked up on the form's own type with NonPublic|Instance, so a private field
        ' declared only in a base class would not be found here.
        f.GetType().GetField("bValidar", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(f, True)
        Dim e As New System.ComponentModel.CancelEventArgs
        ' The handler is invoked directly with a fresh CancelEventArgs; its Cancel starts as False
        ' and is read back as the result.
        Programa.Chamar(f, sCampo & "_Validating", c, e)
        Return e.Cancel
    End Function

    ''' <summary>
    ''' One value per grid record, in record order, read from the Existe column: in these tests 2 is
    ''' ready, 1 already imported and 0 an anomaly.
    ''' </summary>
    Private Shared Function Existe(ByVal f As FrmImportar) As Integer()
        Dim g As GridGroupingControl = CType(Programa.Campo(f, "Grid"), GridGroupingControl)
        Return Enumerable.Range(0, g.Table.Records.Count).Select(Function(i) CInt(g.Table.Records(i).GetValue("Existe"))).ToArray()
    End Function

    ''' <summary>Adds a line of another source document (number, article) to the sheet.</summary>
    Private Shared Sub AcrescentarLinha(ByVal sFicheiro As String, ByVal iNumero As Integer, ByVal sArtigo As String)
        Dim wb As IWorkbook
        ' The read stream is closed before the file is reopened below with Create, which truncates
        ' it.
        Using fs As New IO.FileStream(sFicheiro, IO.FileMode.Open, IO.FileAccess.Read)
            wb = WorkbookFactory.Create(fs)
        End Using
        Dim sh As ISheet = wb.GetSheetAt(0)
        Dim rOrigem As IRow = sh.GetRow(1)
        Dim rNova As IRow = sh.CreateRow(sh.LastRowNum + 1)
        For Each c As ICell In rOrigem.Cells
            Dim n As ICell = rNova.CreateCell(c.ColumnIndex)
            ' Numbers stay numeric, so the copied line reads back like the exported ones; every
            ' other cell is copied as text.
            If c.CellType = CellType.Numeric Then n.SetCellValue(c.NumericCellValue) Else n.SetCellValue(c.StringCellValue)
        Next
        ' Column 2 is NNumdoc and column 6 is Artigo, following the header order.
        rNova.GetCell(2).SetCellValue(iNumero)
        rNova.GetCell(6).SetCellValue(sArtigo)
        Using fs As New IO.FileStream(sFicheiro, IO.FileMode.Create, IO.FileAccess.Write)
            wb.Write(fs)
        End Using
    End Sub

    ''' <summary>The first sheet's cells (numbers in invariant form).</summary>
    Private Shared Function LerExcel(ByVal sFicheiro As String) As String()()
        Using fs As New IO.FileStream(sFicheiro, IO.FileMode.Open, IO.FileAccess.Read)
            Dim sh As ISheet = WorkbookFactory.Create(fs).GetSheetAt(0)
            ' LastRowNum is zero-based, so adding 1 covers every row. Cells lists only the cells
            ' that exist, so a row's array can be shorter than the header.
            Return Enumerable.Range(0, sh.LastRowNum + 1).Select(
                Function(r) sh.GetRow(r).Cells.Select(
                    Function(c) If(c.CellType = CellType.Numeric, c.NumericCellValue.ToString(Globalization.CultureInfo.InvariantCulture), c.StringCellValue)).ToArray()).ToArray()
        End Using
    End Function

#End Region

End Class
