Imports Xunit

Public Class ImportarSAFTTests

    ''' <summary>
    ''' The SAF-T sample is read from the folder the test assembly runs from, so it has to be copied
    ''' there next to the built tests.
    ''' </summary>
    Private Shared ReadOnly sSaft As String = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(ImportarSAFTTests).Assembly.Location), "SAFT.xml")

    <Fact>
    Public Sub EscolherFicheiro_FicaNoCampo()
        Using p As New Programa
            p.Abrir()
            ' Sets the path the window's file dialog will return, so it has to come before the
            ' handler that opens that dialog.
            Janelas.EscolherFicheiro(sSaft)
            p.Chamar("Bt_Fic_Ar_Click")
            Assert.Equal(sSaft, p.Texto("Tb_Fic_Ar"))
        End Using
    End Sub

    <Fact>
    Public Sub Importar_FaturasConsumoNotasEntradaSemStockNoLog()
        Using p As New Programa
            p.Abrir()
            ' Writing the path straight into Tb_Fic_Ar skips the dialog, since Bt_Conf_Click takes
            ' the file from that box.
            p.Principal.Controls.Find("Tb_Fic_Ar", True).First().Text = sSaft
            p.Chamar("Bt_Conf_Click")

            ' One CPR and one EST header are expected, from FT A/1 and NC A/1, with series A and
            ' sector S01 as written by Programa in the Consumo and Entrada settings "CPR,A,S01"
            ' and "EST,A,S01".
            Dim dt As DataTable = p.Ler("SELECT TpDoc, Serie, NNumDoc, TpTerc, Terceiro, Sector, Processo FROM DocGcCab WHERE TpDoc IN ('CPR','EST') ORDER BY TpDoc")
            Assert.Equal({"CPR A 1 3 S01 S01 FT A/1", "EST A 1 3 S01 S01 NC A/1"},
                         dt.Rows.Cast(Of DataRow).Select(Function(r) String.Join(" ", r.ItemArray)).ToArray())
            Dim lin As DataTable = p.Ler("SELECT Artigo, Armazem, Quant, PrUnit FROM DocGcLin WHERE TpDocum='CPR' ORDER BY NumLinha")
            ' The expected strings use a comma as decimal separator, since String.Join formats the
            ' decimal values with the thread's current culture.
            Assert.Equal({"A001 A1 2,5 0,3", "A002 A1 10 0,1"}, lin.Rows.Cast(Of DataRow).Select(Function(r) String.Join(" ", r.ItemArray)).ToArray())

            ' The log folder is the [Diversos] Log setting; Single fails unless exactly one
            ' Erros_*.txt file was written there.
            Dim sLog As String = IO.File.ReadAllText(IO.Directory.GetFiles(p.PastaLog, "Erros_*.txt").Single())
            Assert.Contains("Doc. FT A/2", sLog)
            Assert.Contains("A001   ( 60<100 )", sLog)
            ' An unknown article is logged on the line right after the header of its document.
            Assert.Contains("Doc. FT A/4" & vbNewLine & "X999 Artigo não existente.", sLog)
            Assert.DoesNotContain("FT A/3", sLog)
            Assert.Equal("NC A/1", p.Texto("Label4"))
            Assert.Equal("Importação concluída!", p.Mensagens.Last())
        End Using
    End Sub

    <Fact>
    Public Sub Importar_SemPastaDeLog_NaoImporta()
        Using p As New Programa
            Dim oIni As New Geral.ini With {.FicheiroIni = p.FicheiroIni}
            ' An empty Log setting is written before Abrir, so LerDadosIni reads it empty and the
            ' import stops with that one message and no header in DocGcCab.
            oIni.Escrever("Diversos", "Log", "")
            p.Abrir()
            p.Principal.Controls.Find("Tb_Fic_Ar", True).First().Text = sSaft
            p.Chamar("Bt_Conf_Click")
            Assert.Equal({"Falta definir a localização do ficheiro de Log!"}, p.Mensagens)
            Assert.Empty(p.Ler("SELECT * FROM DocGcCab WHERE TpDoc IN ('CPR','EST')").Rows)
        End Using
    End Sub

    <Fact>
    Public Sub Importar_SemFicheiro_Avisa()
        Using p As New Programa
            p.Abrir()
            ' With Tb_Fic_Ar left empty the handler warns, and that warning is the only message.
            p.Chamar("Bt_Conf_Click")
            Assert.Equal({"Falta selecionar o ficheiro XML!"}, p.Mensagens)
        End Using
    End Sub

    <Fact>
    Public Sub Importar_CulturaComPontoDecimal_QuantidadesEPrecosDoFicheiro()
        Using p As New Programa
            p.Abrir()
            p.Principal.Controls.Find("Tb_Fic_Ar", True).First().Text = sSaft
            Dim oCultura As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
            ' Under en-US, where the point is the decimal separator, the same quantities and
            ' prices must come out, so reading the file cannot depend on the thread's culture.
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-US")
            Try
                p.Chamar("Bt_Conf_Click")
            Finally
                ' The culture is restored before the rows are read back, so the comparison below
                ' formats the decimals as the other tests do.
                Threading.Thread.CurrentThread.CurrentCulture = oCultura
            End Try

            Dim lin As DataTable = p.Ler("SELECT Artigo, Quant, PrUnit FROM DocGcLin WHERE TpDocum='CPR' ORDER BY NumLinha")
            Assert.Equal({"A001 2,5 0,3", "A002 10 0,1"}, lin.Rows.Cast(Of DataRow).Select(Function(r) String.Join(" ", r.ItemArray)).ToArray())
        End Using
    End Sub

End Class
