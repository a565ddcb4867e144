Imports Syncfusion.Windows.Forms.Grid
Imports Syncfusion.Windows.Forms.Grid.Grouping

''' <summary>
''' The parameters read on load, the grid layout of the standard and C results, the supplier order
''' through the ERP API, and the handlers of Parâmetros, Confirmar and the three decisions.
''' </summary>
Partial Public Class FrmAjuda
    Inherits System.Windows.Forms.Form

#Region "EVENTOS"

    Private Sub Bt_Param_Click(sender As Object, e As EventArgs) Handles Bt_Param.Click
        Dim frmP As New FrmParametros
        frmP.inVersao = sVersaoAPP
        frmP.ShowDialog()
        ' Saved parameters take effect at once, as on the next start.
        If frmP.inGrava Then
            LerParametros()
            Limpar()
        End If
        frmP = Nothing
    End Sub

    ''' <summary>
    ''' Confirmar: with the "Controlados" decision the Control flags go to the article free field;
    ''' otherwise the marked lines become supplier orders (edition C in two rounds).
    ''' </summary>
    Private Sub BtConf_Click(sender As Object, e As EventArgs) Handles BtConf.Click
        Try
            If Cb_Ctrl.Checked Then
                GravaControlados()
            ElseIf sVersaoAPP = "C" Then
                GravaEncomendas_Nova_VC()
            Else
                GravaEncomendas_Nova()
            End If
            Limpar()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Ajuda à Compra")
        End Try
    End Sub

    ' The three decisions exclude each other, as Limpar sets them from iDecidir.
    Private Sub Cb_Stk_Click(sender As Object, e As EventArgs) Handles Cb_Stk.Click
        Cb_Stk.Checked = True
        Cb_ENF.Checked = False
        Cb_Ctrl.Checked = False
    End Sub

    Private Sub Cb_ENF_Click(sender As Object, e As EventArgs) Handles Cb_ENF.Click
        Cb_Stk.Checked = False
        Cb_ENF.Checked = True
        Cb_Ctrl.Checked = False
    End Sub

    Private Sub Cb_Ctrl_Click(sender As Object, e As EventArgs) Handles Cb_Ctrl.Click
        Cb_Stk.Checked = False
        Cb_ENF.Checked = False
        Cb_Ctrl.Checked = True
    End Sub

#End Region

#Region "FUNCOES"

    ''' <summary>
    ''' Reads INI [Diversos], under the keys FrmParametros writes, into the form's fields. Datas is
    ''' the index of "1 Trimestre" to "4 Trimestres": the period starts that many quarters back.
    ''' </summary>
    Public Sub LerParametros()
        Dim Ficheiro As New Geral.ini
        Ficheiro.FicheiroIni = Variaveis.mySession.FicheiroIni
        sControlados = Ficheiro.Ler("Diversos", "Controlados", False)
        sTpdocENF = Ficheiro.Ler("Diversos", "DocENF", False)
        sSerieENF = Ficheiro.Ler("Diversos", "SerieENF", False)
        sSetorENF = Ficheiro.Ler("Diversos", "SetorENF", False)
        sArmazem = Ficheiro.Ler("Diversos", "Armazem", False)
        dDataInicial = DateAdd(DateInterval.Month, -3 * (RotinasBase.TransformaEmInteiro(Ficheiro.Ler("Diversos", "Datas", False)) + 1), Now)
        iDecidir = RotinasBase.TransformaEmInteiro(Ficheiro.Ler("Diversos", "Decisao", False))
        iOpcao = RotinasBase.TransformaEmInteiro(Ficheiro.Ler("Diversos", "Opcao", False))
        iControlo = RotinasBase.TransformaEmInteiro(Ficheiro.Ler("Diversos", "CamposControlados", False))
        sBDHistorica = Ficheiro.Ler("Diversos", "BDHistorico", False)
        Ficheiro = Nothing
    End Sub

    ''' <summary>
    ''' Creates one commercial document (here a supplier order) through the ERP API from the 1-based
    ''' line arrays. Its number and series come back in lNumeroFinal and sSerieFinal; when the API
    ''' refuses it, lNumeroFinal is 0, which the callers test, and the API's message is shown.
    ''' iModo 1 takes lDocExterno as the number; any other value lets the API number it.
    ''' </summary>
    Public Sub CriaDOC(ByVal sQual As String, ByVal iTpterc As Short, ByVal sTerc As String, ByVal sSetor As String, ByVal sProcesso As String, _
                       ByVal sTpDoc As String, ByVal sSerie As String, ByRef lNumeroFinal As Long, ByRef sSerieFinal As String, _
                       ByVal sArtigos() As String, ByVal sDescr() As String, ByVal dQtd() As Decimal, ByVal dPrUnit() As Decimal, ByVal sArm() As String, _
                       ByVal iTipoLinha() As Short, ByVal dDesconto() As Decimal, ByVal iModo As Integer, ByVal lDocExterno As Long, ByVal dDataDoc As Date)

        Dim myDoc As New brileVex.IsiDocComercial
        Dim myLinha As brileVex.IsiDocComLine
        Dim myResult As evbeVia.Result
        Dim i As Short

        lNumeroFinal = 0

        With myDoc.Header
            .TipoMovimento = sQual
            .TipoTerceiro = iTpterc
            .Terceiro = sTerc
            .DescontoCabecalho = 0
            .TipoDocumento = sTpDoc
            .Serie = sSerie
            .Sector = sSetor
            .Finaliza = False
            If iModo = 1 Then
                .NumeracaoExterna = True
                .NossoNoDocumento = lDocExterno
                .Origem = brileVex.BaseXGCOApi.NextOrigemDocumento.EXTERNA
            Else
                .NumeracaoExterna = False
                .NossoNoDocumento = 0
                .Origem = brileVex.BaseXGCOApi.NextOrigemDocumento.PREVISTA
            End If
            .TipoPreco = 0
            .IVAIncluido = 0
            .Data = dDataDoc.ToString("dd-MM-yyyy")
            .GeraMovContabilistico = False
            .Imprime = False
            .Observacoes = ""
            .Processo = sProcesso
            .VossoNoDocumento = ""
        End With

        For i = 1 To UBound(sArtigos)
            myLinha = New brileVex.IsiDocComLine
            myLinha.UseDefaultTaxaIva = True
            myLinha.Factor = 1
            myLinha.TipoDeLinha = iTipoLinha(i)
            myLinha.Artigo = sArtigos(i)
            myLinha.Descricao = sDescr(i)
            myLinha.Quantidade = dQtd(i)
            myLinha.PrecoUnitario = dPrUnit(i)
            myLinha.TaxaDesconto = dDesconto(i)
            myLinha.Armazem = sArm(i)
            myLinha.LinhaDeContagem = i
            myDoc.Lines.Add(myLinha)
        Next

        mDocCom = New brileVex.DocumentoComercial(mApiXGCO)
        myResult = mDocCom.InsertFromIsiDoc(myDoc, Nothing)
        If myResult.Tipo = CE_TipoResultado.TR_DadosObtidosSucesso Then
            lNumeroFinal = myDoc.Header.NossoNoDocumento
            sSerieFinal = myDoc.Header.Serie
        Else
            MsgBox(myResult.Mensagem.ToString, MsgBoxStyle.Critical, "Ajuda à Compra")
        End If

    End Sub

    ''' <summary>
    ''' Grid layout of the standard result (LerValores_New). The detail double-click reads the name
    ''' from the second visible column (the third in edition E), so VCodigo is shown only in E.
    ''' </summary>
    Sub ActGrelhaCampos(ByVal myDt As DataTable)
        ActGrelhaInicio(myDt)
        ColunaGrelha("Codigo", 100, "Artigo", "", True)
        ColunaGrelha("VCodigo", 100, "Ref. Fornec.", "", True)
        ColunaGrelha("Nome", 220, "Designação", "", True)
        ColunaGrelha("StkTotal", 70, "Stk Arm.", sFormatoQtd, True)
        ColunaGrelha("StDisp", 70, "Disponível", sFormatoQtd, True)
        ColunaGrelha("ENC", 65, "ENC", sFormatoQtd, True)
        ColunaGrelha("ENCR", 65, "ENCR", sFormatoQtd, True)
        ColunaGrelha("ENCS", 65, "ENCS", sFormatoQtd, True)
        ColunaGrelha("ENF", 65, "ENF", sFormatoQtd, True)
        ColunaGrelha("StkPrev", 70, "Stk Prev.", sFormatoQtd, True)
        ColunaGrelha("UltimaCompra", 75, "Ult. Compra", "dd-MM-yyyy", True)
        ColunaGrelha("UltimaVenda", 75, "Ult. Venda", "dd-MM-yyyy", True)
        ColunaGrelha("StkMin", 60, "Stk Min.", sFormatoQtd, True)
        ColunaGrelha("VendasPeriodo", 70, "Vnd Período", sFormatoQtd, True)
        ColunaGrelha("VendasAno", 70, "Vnd Ano", sFormatoQtd, True)
        ColunaGrelha("ComprasPeriodo", 70, "Cmp Período", sFormatoQtd, True)
        ColunaGrelha("ComprasAno", 70, "Cmp Ano", sFormatoQtd, True)
        ColunaGrelha("Media", 55, "Média", sFormatoQtd, True)
        ColunaGrelha("UltEncForn", 140, "Ult. ENF", "", True)
        ColunaGrelha("QtdEmb", 60, "Qtd Emb.", sFormatoQtd, True)
        ColunaGrelha("QtdCalc", 60, "Proposta", sFormatoQtd, True)
        ColunaGrelha("QtdEnc", 60, "Pedir", sFormatoQtd, False)
        ColunaGrelha("PrUnit", 70, "Preço", sFormatoQtd, False)
        ColunaGrelha("Valor", 80, "Valor", sFormatoQtd, True)
        ColunaGrelha("ValorEnc", 80, "Valor Enc.", sFormatoQtd, True)
        ColunaGrelha("Peso", 60, "Peso", sFormatoQtd, True)
        ColunaGrelha("NomeFornec", 150, "Nome Fornec.", "", True)
        With Grid.TableDescriptor.VisibleColumns
            If sVersaoAPP <> "E" Then .Remove("VCodigo")
            .Remove("Abrev")
            .Remove("Observ")
        End With
        ActGrelhaFim()
    End Sub

    ''' <summary>
    ''' Grid layout of the edition C result (LerValores_New_VC): the two wished quantities, the two
    ''' ordered quantities (rounded to packages), price and discount are editable.
    ''' </summary>
    Sub ActGrelhaCampos_VC(ByVal myDt As DataTable)
        ActGrelhaInicio(myDt)
        ColunaGrelha("Codigo", 100, "Artigo", "", True)
        ColunaGrelha("Nome", 220, "Designação", "", True)
        ColunaGrelha("QtdEnc_1", 60, "Qtd 1", sFormatoQtd, False)
        ColunaGrelha("QtdEnc_2", 60, "Qtd 2", sFormatoQtd, False)
        ColunaGrelha("StkTotal", 70, "Disponível", sFormatoQtd, True)
        ColunaGrelha("ENC", 65, "ENC", sFormatoQtd, True)
        ColunaGrelha("ENF", 65, "ENF", sFormatoQtd, True)
        ColunaGrelha("UltimaCompra", 75, "Ult. Compra", "dd-MM-yyyy", True)
        ColunaGrelha("UltimaVenda", 75, "Ult. Venda", "dd-MM-yyyy", True)
        ColunaGrelha("StkMin", 60, "Stk Min.", sFormatoQtd, True)
        ColunaGrelha("StkMax", 60, "Stk Max.", sFormatoQtd, True)
        ColunaGrelha("VendasPeriodo", 70, "Vnd Período", sFormatoQtd, True)
        ColunaGrelha("ComprasPeriodo", 70, "Cmp Período", sFormatoQtd, True)
        ColunaGrelha("VendasAno", 70, "Vnd Ano", sFormatoQtd, True)
        ColunaGrelha("ComprasAno", 70, "Cmp Ano", sFormatoQtd, True)
        ColunaGrelha("Media", 55, "Média", sFormatoQtd, True)
        ColunaGrelha("QtdEmb", 60, "Qtd Emb.", sFormatoQtd, True)
        ColunaGrelha("QtdCalc_1", 60, "Enc. 1", sFormatoQtd, False)
        ColunaGrelha("QtdCalc_2", 60, "Enc. 2", sFormatoQtd, False)
        ColunaGrelha("PrUnit", 70, "Preço", sFormatoQtd, False)
        ColunaGrelha("Desconto", 60, "Desconto", sFormatoQtd, False)
        ColunaGrelha("Valor_1", 80, "Valor 1", sFormatoQtd, True)
        ColunaGrelha("Valor_2", 80, "Valor 2", sFormatoQtd, True)
        ColunaGrelha("CLivre", 80, "C. Livre", "", True)
        ActGrelhaFim()
    End Sub

    Private Const sFormatoQtd As String = "### ### ##0.00;-### ### ##0.00;  "

    ''' <summary>
    ''' Binds the result as ActGrelhaCampos_VF does: selection, filter bar and filters cleared when
    ''' bLimpaFiltros asks for it.
    ''' </summary>
    Private Sub ActGrelhaInicio(ByVal myDt As DataTable)
        With Grid
            .DataSource = myDt
            .TableOptions.AllowSelection = GridSelectionFlags.Row Or GridSelectionFlags.AlphaBlend
            .TableModel.Options.AlphaBlendSelectionColor = Color.SlateGray
            .TopLevelGroupOptions.ShowCaption = False
            If bLimpaFiltros = True Then
                .TableDescriptor.RecordFilters.Clear()
            End If
            LigaFiltroGrelha()
            .TopLevelGroupOptions.ShowFilterBar = True
            For Each GridCols As GridColumnDescriptor In .TableDescriptor.Columns
                GridCols.AllowFilter = True
                GridCols.FilterRowOptions.AllowCustomFilter = False
            Next
            bLimpaFiltros = False
        End With
    End Sub

    ''' <summary>
    ''' One column: numbers (a format) to the right, text and dates to the left; dates without the
    ''' drop-down button.
    ''' </summary>
    Private Sub ColunaGrelha(ByVal sNome As String, ByVal iLargura As Integer, ByVal sTitulo As String, ByVal sFormato As String, ByVal bSoLeitura As Boolean)
        With Grid.TableDescriptor.Columns(sNome)
            .Width = iLargura
            .HeaderText = sTitulo
            .Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            If sFormato = sFormatoQtd Then
                .Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Right
            Else
                .Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            End If
            If sFormato > "" Then .Appearance.AnyRecordFieldCell.Format = sFormato
            If sFormato = "dd-MM-yyyy" Then .Appearance.AnyRecordFieldCell.ShowButtons = GridShowButtons.Hide
            .ReadOnly = bSoLeitura
        End With
    End Sub

    ''' <summary>
    ''' The columns both results share with ActGrelhaCampos_VF: ControlN hidden, Fornecedor picked
    ''' from the suppliers' list, the Control and GeraENF tick boxes; the count label follows the
    ''' filters.
    ''' </summary>
    Private Sub ActGrelhaFim()
        With Grid.TableDescriptor
            .VisibleColumns.Remove("ControlN")
            ColunaGrelha("Fornecedor", 90, "Fornec", "", False)
            .Columns("Fornecedor").Appearance.AnyRecordFieldCell.CellType = GridCellTypeName.GridListControl
            .Columns("Fornecedor").Appearance.AnyRecordFieldCell.DataSource = dtFornecGrelha
            .Columns("Fornecedor").Appearance.AnyRecordFieldCell.ValueMember = "Código"
            .Columns("Fornecedor").Appearance.AnyRecordFieldCell.DropDownStyle = GridDropDownStyle.Resizable
            ColunaGrelha("Control", 40, "Ctr", "", False)
            .Columns("Control").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Center
            .Columns("Control").Appearance.AnyRecordFieldCell.CellType = GridCellTypeName.CheckBox
            .Columns("Control").Appearance.AnyRecordFieldCell.ValueMember = "Control"
            ColunaGrelha("GeraENF", 40, "Gera", "", False)
            .Columns("GeraENF").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Center
            .Columns("GeraENF").Appearance.AnyRecordFieldCell.CellType = GridCellTypeName.CheckBox
            .Columns("GeraENF").Appearance.AnyRecordFieldCell.ValueMember = "GeraENF"
        End With
        RemoveHandler Grid.TableDescriptor.RecordFilters.Changed, AddressOf RecordFilters_Changed
        AddHandler Grid.TableDescriptor.RecordFilters.Changed, AddressOf RecordFilters_Changed
    End Sub

#End Region

End Class
