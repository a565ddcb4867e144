Imports System.Reflection
Imports System.Windows.Forms
Imports Syncfusion.Windows.Forms.Grid.Grouping
Imports Xunit

Public Class ParametrosTests

    ''' <summary>Deletes the account's row in the grid as the Delete key does.</summary>
    Private Shared Sub ApagarLinha(ByVal oGrelha As GridGroupingControl, ByVal sConta As String)
        ' The rows are reached through the inner DataGridView whose type is named RedeInterna.
        ' First throws if there is no such grid or no row with that account.
        Dim oRede As DataGridView = oGrelha.Controls.OfType(Of DataGridView).First(Function(d) d.GetType().Name = "RedeInterna")
        ' Rows not bound to a DataRowView, such as the new-row placeholder, are skipped before
        ' Conta is read.
        Dim oLinha As DataGridViewRow = oRede.Rows.Cast(Of DataGridViewRow).First(Function(r) TypeOf r.DataBoundItem Is DataRowView AndAlso CStr(CType(r.DataBoundItem, DataRowView)("Conta")) = sConta)
        ' A DataGridView only accepts a visible cell as CurrentCell, so the first visible cell of
        ' the row is used.
        oRede.CurrentCell = oLinha.Cells.Cast(Of DataGridViewCell).First(Function(c) c.Visible)
        ' OnKeyDown is protected on Control, so it is called by reflection with the Delete key,
        ' going through the same handler a key press would.
        GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(oRede, {New KeyEventArgs(Keys.Delete)})
    End Sub

    ''' <summary>
    ''' Confirmar saves the parameters and the account changes, Cancelar saves nothing typed, and
    ''' Anular deletes the parameters and every account.
    ''' </summary>
    <Fact>
    Public Sub Parametros_ConfirmarCancelarApagarContaEAnular()
        Using p As New Programa
            p.EscreverIni()
            p.Abrir()
            ' Account 9999 exists only to be deleted through the grid, and 1202 only to be
            ' changed.
            p.Executar("INSERT INTO isi_Imp_Contas (Conta,ModoPgt,Banco,Balcao,ContaBanco,SerieRec) VALUES ('9999','NUM','','','','A')")
            p.Executar("INSERT INTO isi_Imp_Contas (Conta,ModoPgt,Banco,Balcao,ContaBanco,SerieRec) VALUES ('1202','CHQ','0035','0002','PT1','A')")

            ' Confirmar: parameters row 1, a new account, a changed one and a deleted one.
            Programa.AoAbrir(Of FrmParametros)(Sub(f)
                                                   ' Field name and value pairs for parameters row 1.
                                                   Programa.Preencher(f, "Tb_Setor", "S01", "Tb_ArmMP", "A1", "Tb_ArtDef", "A001", "Tb_CliDef", "C001",
                                                                      "Tb_TpFt", "FT", "Tb_SeFt", "A", "Tb_TpRec", "REC", "Tb_SeRec", "A", "Tb_FornDef", "F001")
                                                   Dim oGrelha As GridGroupingControl = CType(Programa.Campo(f, "Grid"), GridGroupingControl)
                                                   ' The grid's DataTable is edited directly. A row is
                                                   ' added by column position (Conta, ModoPgt, Banco,
                                                   ' Balcao, ContaBanco, SerieRec), and the Banco of
                                                   ' 1202 changes from 0035 to 0036.
                                                   Dim dt As DataTable = CType(oGrelha.DataSource, DataTable)
                                                   dt.Rows.Add("1201", "TRF", "0033", "0001", "PT50000101", "A")
                                                   dt.Select("Conta='1202'")(0)("Banco") = "0036"
                                                   ApagarLinha(oGrelha, "9999")
                                                   ' No Close follows, and p.Menu returns only once the
                                                   ' window is gone, so the test relies on Bt_Conf
                                                   ' closing it.
                                                   Programa.Carregar(f, "Bt_Conf")
                                               End Sub)
            p.Menu("ParâmetrosToolStripMenuItem")
            Assert.Empty(Programa.Erros)
            ' A plain save raises no message box at all.
            Assert.Empty(p.Mensagens)
            Assert.Equal("C001", p.Valor("SELECT CliDef FROM isi_Imp_Parametros WHERE Numero=1"))
            Assert.Equal("F001", p.Valor("SELECT FornDef FROM isi_Imp_Parametros WHERE Numero=1"))
            Assert.Equal({"1201", "1202"}, p.Ler("SELECT Conta FROM isi_Imp_Contas ORDER BY Conta").Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))).ToArray())
            Assert.Equal("PT50000101", p.Valor("SELECT ContaBanco FROM isi_Imp_Contas WHERE Conta='1201'"))
            Assert.Equal("0036", p.Valor("SELECT Banco FROM isi_Imp_Contas WHERE Conta='1202'"))

            ' Cancelar: the screen shows what was saved and keeps nothing typed.
            Programa.AoAbrir(Of FrmParametros)(Sub(f)
                                                   ' S01 shows the saved value was loaded back into the
                                                   ' screen.
                                                   Assert.Equal("S01", Programa.Campo(f, "Tb_Setor").Text)
                                                   Programa.Preencher(f, "Tb_Setor", "S02")
                                                   Programa.Carregar(f, "bt_cancelar")
                                               End Sub)
            p.Menu("ParâmetrosToolStripMenuItem")
            Assert.Empty(Programa.Erros)
            Assert.Equal("S01", p.Valor("SELECT Setor FROM isi_Imp_Parametros WHERE Numero=1"))

            ' Anular, answered Yes: parameters and every account deleted.
            Programa.AoAbrir(Of FrmParametros)(Sub(f) Programa.Carregar(f, "bt_Anular"))
            p.Menu("ParâmetrosToolStripMenuItem")
            Assert.Empty(Programa.Erros)
            Assert.Contains(p.Mensagens, Function(s) s.Contains("anulação dos Parâmetros"))
            Assert.Equal(0, CInt(p.Valor("SELECT COUNT(*) FROM isi_Imp_Parametros")))
            Assert.Equal(0, CInt(p.Valor("SELECT COUNT(*) FROM isi_Imp_Contas")))
        End Using
    End Sub

End Class
