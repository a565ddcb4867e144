' Builds the purchase-help grid. CarregaValores reads one row per article for the chosen filters
' and date range, then fills or recalculates each row's figures: reserved quantities, period
' movements, monthly average, suggested quantity rounded up to whole packs, and price, value and
' weight. After that it styles the grid through ActGrelha and binds the table through
' ActGrelhaCampos, in that order. DeterminaPreco and DeterminaPreco_VC share one price lookup
' order: the supplier-specific last price first, then the article's last purchase price, then
' zero. The methods share the data object oDados, the form's filter controls and sVersaoAPP, which
' decides which extra per-row lookups run.
Imports System
Imports Geral
Imports Syncfusion.XlsIO
Imports Syncfusion.GridHelperClasses.Windows
Imports Syncfusion.GridConverter.Windows
Imports Syncfusion.Windows.Forms.Grid.Grouping
Imports Syncfusion.Shared
Imports System.Data.SqlClient
Imports Syncfusion.Grouping
Imports Syncfusion.Windows.Forms


Partial Public Class FrmAjuda
    Inherits System.Windows.Forms.Form

    Public Sub CarregaValores()
        Dim sPrData, sUltData As String
        Dim dtMov As DataTable
        Dim dtRes As DataTable
        Dim qtEnc As Decimal
        Dim qtCalc As Decimal
        Dim dQuant, dQTControl As Decimal
        Dim tInicio As Decimal
        Dim cont As Long
        Dim sCampoLivre As String
        Dim VendasPrd, ComprasPrd As Decimal

        ' The dates are formatted with a fixed yyyy-MM-dd pattern, so the strings passed to the
        ' queries do not follow the machine's date format.
        sPrData = Format(dtp_PrData.Value, "yyyy-MM-dd")
        sUltData = Format(dtp_UltData.Value, "yyyy-MM-dd")

        ' An adjustment read as zero falls back to 1, so dQTControl is never zero.
        If RotinasBase.TransformaEmDecimal(Tb_Ajust.Text) = 0 Then
            dQTControl = 1
        Else
            dQTControl = RotinasBase.TransformaEmDecimal(Tb_Ajust.Text)
        End If

        ' The combo boxes are passed as raw selected indexes, so the query side depends on the
        ' order of their items.
        dtMov = oDados.LerValores_New(Tb_PrArtigo.Text, Tb_UltArtigo.Text, Tb_Fornecedor.Text, Tb_Grupo.Text, Tb_Fam.Text, Tb_SubFam.Text, Tb_Arm.Text, _
                                  sPrData, sUltData, sControlados, cb_Contr.SelectedIndex, Cb_Opcao.SelectedIndex, sVersaoAPP, sBDHistorica)

        If dtMov.Rows.Count > 0 Then

            Me.Label15.Text = "Nº Artigos: " & dtMov.Rows.Count

            ' These two Boolean columns are not returned by the query; every row gets a value for
            ' both in the loop below.
            dtMov.Columns.Add("Control", GetType(Boolean))
            dtMov.Columns.Add("GeraENF", GetType(Boolean))

            ' Gives the period length in months as days / 30, rounded to 2 decimals. For example,
            ' 1 Jan to 31 Mar is 89 days, which gives 2.97. A same-day range gives 0, and that
            ' forces Media to 0.
            tInicio = Math.Round(DateDiff(DateInterval.Day, dtp_PrData.Value, dtp_UltData.Value) / 30, 2)

            PB.Minimum = 0
            ' cont goes up once per row, so the bar ends exactly at Maximum.
            PB.Maximum = dtMov.Rows.Count
            PB.Visible = True

            For Each Registo As DataRow In dtMov.Rows
                'Média das Vendas/Consumos
                VendasPrd = Registo("VendasPeriodo")
                ' These start as the query's values; under version "D" both are replaced before
                ' the average is taken.
                ComprasPrd = Registo("ComprasPeriodo")

                If sVersaoAPP = "E" Then
                    ' Under version "E", ENC, ENCR and ENCS are overwritten with the Quant of the
                    ' first result row for each listed set of document types in this warehouse, or
                    ' 0 when there is no row.
                    dtRes = oDados.LerENC_Reservas(Registo.Item("Codigo"), Tb_Arm.Text, "'RES','ENM','EII','ETE'")
                    If dtRes.Rows.Count > 0 Then
                        Registo("ENC") = dtRes.Rows(0).Item("Quant")
                    Else
                        Registo("ENC") = 0
                    End If

                    dtRes = oDados.LerENC_Reservas(Registo.Item("Codigo"), Tb_Arm.Text, "'RCL'")
                    If dtRes.Rows.Count > 0 Then
                        Registo("ENCR") = dtRes.Rows(0).Item("Quant")
                    Else
                        Registo("ENCR") = 0
                    End If

                    dtRes = oDados.LerENC_Reservas(Registo.Item("Codigo"), Tb_Arm.Text, "'ESS'")
                    If dtRes.Rows.Count > 0 Then
                        Registo("ENCS") = dtRes.Rows(0).Item("Quant")
                    Else
                        Registo("ENCS") = 0
                    End If

                End If

                If sVersaoAPP = "D" Then

                    ' Under version "D", the article's Cl05 free field is passed to the movement
                    ' lookups alongside the code; when the article has no row, the code itself is
                    ' used.
                    dtRes = oDados.LerCampoLivreArtigo(Registo.Item("Codigo"))
                    If dtRes.Rows.Count > 0 Then
                        sCampoLivre = dtRes.Rows(0).Item("Cl05")
                    Else
                        sCampoLivre = Registo.Item("Codigo")
                    End If

                    ' The last argument selects the movement kind: 2 fills VendasPeriodo and 1
                    ' fills ComprasPeriodo. Only the first result row is read.
                    dtRes = oDados.LerMovPeriodo(Registo.Item("Codigo"), sCampoLivre, Tb_Arm.Text, sPrData, sUltData, sBDHistorica, 2)
                    VendasPrd = dtRes.Rows(0).Item("MovPeriodo")
                    Registo("VendasPeriodo") = VendasPrd

                    dtRes = oDados.LerMovPeriodo(Registo.Item("Codigo"), sCampoLivre, Tb_Arm.Text, sPrData, sUltData, sBDHistorica, 1)
                    ComprasPrd = dtRes.Rows(0).Item("MovPeriodo")
                    Registo("ComprasPeriodo") = ComprasPrd

                End If

                'Se existir movimentação de vendas calcular média
                If tInicio > 0 Then
                    ' Example: 300 sold over 2.97 months gives 101.01, which rounds to 101.
                    ' Math.Round sends exact .5 ties to the even number.
                    Registo("Media") = Math.Round(VendasPrd / tInicio, 0)
                Else
                    Registo("Media") = 0
                End If

                'Marca Controlados
                If Registo("ControlN") = -1 Then
                    Registo("Control") = True
                Else
                    Registo("Control") = False
                End If

                Registo("GeraENF") = False
                ' Available quantity is stock on hand plus the ENF quantity, and each option below
                ' compares against it.
                qtCalc = Registo("StkTotal") + Registo("ENF")

                ' Option 0 covers ENC. Option 1 reaches StkMin. Option 2 reaches StkMin after ENC
                ' is covered. Example for option 2: stock 10, ENF 5, ENC 8 and StkMin 20 give
                ' qtEnc 7 and QtdCalc 13. GeraENF is set only when a shortfall exists.
                Select Case Cb_Opcao.SelectedIndex
                    Case 0
                        If qtCalc >= Registo("ENC") Then
                            Registo("QtdCalc") = 0
                        Else
                            Registo("QtdCalc") = Registo("ENC") - qtCalc
                            Registo("GeraENF") = True
                        End If
                        'Estock Minimo
                    Case 1
                        If qtCalc >= Registo("StkMin") Then
                            Registo("QtdCalc") = 0
                        Else
                            Registo("QtdCalc") = Registo("StkMin") - qtCalc
                            Registo("GeraENF") = True
                        End If

                    Case 2
                        qtEnc = qtCalc - Registo("ENC")
                        If qtEnc >= Registo("StkMin") Then
                            Registo("QtdCalc") = 0
                        Else
                            Registo("QtdCalc") = Registo("StkMin") - qtEnc
                            Registo("GeraENF") = True
                        End If

                End Select

                'Para caixas inteiras 
                If Registo("QtdEmb") > 0 Then
                    ' Rounds up to whole packs: 13 with QtdEmb 6 gives Ceiling(2.17) = 3, so the
                    ' quantity becomes 18. A quantity of 0 stays 0. A QtdEmb of 0 or less skips
                    ' this step, which also avoids dividing by zero.
                    dQuant = Math.Ceiling((Registo("QtdCalc") / Registo("QtdEmb")))
                    Registo("QtdCalc") = dQuant * Registo("QtdEmb")
                End If

                ' QtdEnc starts as a copy of the calculated quantity and is the figure that gets
                ' priced below.
                Registo("QtdEnc") = Registo("QtdCalc")

                ' With Cb_ENF, only rows with a positive quantity are priced. With Cb_Stk, rows
                ' with a positive Media are priced even when QtdEnc is 0, which gives a value of
                ' 0.
                If Cb_ENF.Checked Then
                    If Registo("QtdEnc") > 0 Then

                        Registo("PrUnit") = DeterminaPreco(Registo("Fornecedor"), Registo("Codigo").ToString)
                        Registo("Valor") = Math.Round(Registo("PrUnit") * Registo("QtdEnc"), 2)
                        Registo("ValorEnc") = Math.Round(Registo("PrUnit") * Registo("QtdEnc"), 2)
                        ' Peso is overwritten in place, turning unit weight into total weight for
                        ' the ordered quantity.
                        Registo("Peso") = Math.Round(Registo("Peso") * Registo("QtdEnc"), 2)
                    End If

                ElseIf Cb_Stk.Checked Then
                    If Registo("Media") > 0 Then

                        Registo("PrUnit") = DeterminaPreco(Registo("Fornecedor"), Registo("Codigo").ToString)
                        Registo("Valor") = Math.Round(Registo("PrUnit") * Registo("QtdEnc"), 2)
                        Registo("ValorEnc") = Math.Round(Registo("PrUnit") * Registo("QtdEnc"), 2)
                        Registo("Peso") = Math.Round(Registo("Peso") * Registo("QtdEnc"), 2)
                    End If
                End If

                'Progress Bar
                cont += 1
                PB.Value = cont
            Next

            ' The grid is opened with adding, removing and editing all allowed.
            ActGrelha(True, True, True)
            ActGrelhaCampos(dtMov)

            Me.Grid.Visible = True

            'contar as linhas visíveis
            Me.Label15.Text = "Nº Artigos: " & Me.Grid.Table.FilteredRecords.Count.ToString
            Me.bt_Marcar.Visible = True
            ' Parameters are locked once results are shown; only the empty-result branch below
            ' enables them again.
            Me.Bt_Param.Enabled = False
            Me.Bt_Excel.Enabled = True
            Me.BtConf.Enabled = True

            Me.PB.Visible = False

        Else
            ' On an empty result, focus returns to the supplier filter and export and confirmation
            ' stay disabled.
            MsgBox("Não existe informação para as condições solicitadas!", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Ajuda à Compra")
            Me.Tb_Fornecedor.Select()
            Me.bt_Marcar.Visible = False
            Me.Bt_Param.Enabled = True
            Me.Bt_Excel.Enabled = False
            Me.BtConf.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Returns a discounted unit price. If a supplier is given and LerAjudaCompra finds a row, the
    ''' result is PrUltFor less the compound discount. Otherwise it is the article's UltPrCom, or 0
    ''' when the article is not found.
    ''' </summary>
    Public Function DeterminaPreco(ByVal sForn As String, ByVal sArt As String) As Decimal
        Dim dtMov As DataTable
        Dim Desconto As Decimal
        Dim dPrUnit As Decimal


        ' This string comparison is true for any non-empty supplier code; otherwise the supplier
        ' lookup is skipped entirely.
        If sForn > "" Then

            dtMov = oDados.LerAjudaCompra(sForn, sArt)
            If dtMov.Rows.Count > 0 Then
                'Achou
                Desconto = Math.Round(RotinasBase.CalcularDescontoComposto(dtMov.Rows(0).Item("Desconto"), DecimalSeparator), 4)
                dPrUnit = dtMov.Rows(0).Item("PrUltFor") * (1 - (Desconto / 100))
            Else
                'Puxa da ficha de artigos
                dtMov = oDados.LerArtigo(sArt)
                If dtMov.Rows.Count > 0 Then
                    dPrUnit = dtMov.Rows(0).Item("UltPrCom")
                Else
                    dPrUnit = 0
                End If
            End If
        Else

            dtMov = oDados.LerArtigo(sArt)
            If dtMov.Rows.Count > 0 Then
                dPrUnit = dtMov.Rows(0).Item("UltPrCom")
            Else
                dPrUnit = 0
            End If
        End If

        DeterminaPreco = dPrUnit

    End Function

    ''' <summary>
    ''' Uses the same lookup order as DeterminaPreco, but hands back the price and the discount
    ''' separately through ByRef arguments. Every fallback path sets the discount to 0.
    ''' </summary>
    Public Sub DeterminaPreco_VC(ByVal sForn As String, ByVal sArt As String, ByRef dDesconto As Decimal, ByRef dPrUnit As Decimal)
        Dim dtMov As DataTable

        If sForn > "" Then
            dtMov = oDados.LerAjudaCompra(sForn, sArt)
            If dtMov.Rows.Count > 0 Then
                'Achou
                dDesconto = Math.Round(RotinasBase.CalcularDescontoComposto(dtMov.Rows(0).Item("Desconto"), DecimalSeparator), 4)

                ' Unlike DeterminaPreco, the price is left undiscounted here; applying dDesconto
                ' is up to the caller.
                dPrUnit = dtMov.Rows(0).Item("PrUltFor")
            Else
                'Puxa da ficha de artigos
                dtMov = oDados.LerArtigo(sArt)
                If dtMov.Rows.Count > 0 Then
                    dPrUnit = dtMov.Rows(0).Item("UltPrCom")
                    dDesconto = 0
                Else
                    dPrUnit = 0
                    dDesconto = 0
                End If
            End If
        Else
            dtMov = oDados.LerArtigo(sArt)
            If dtMov.Rows.Count > 0 Then
                dPrUnit = dtMov.Rows(0).Item("UltPrCom")
                dDesconto = 0
            Else
                dPrUnit = 0
                dDesconto = 0
            End If
        End If

    End Sub

    Public Sub ActGrelha(ByVal bPodeAdicionar As Boolean, ByVal bPodeApagar As Boolean, ByVal bPodeEditar As Boolean)
        With Grid
            .GridVisualStyles = CType(12, Syncfusion.Windows.Forms.GridVisualStyles)
            .GridOfficeScrollBars = OfficeScrollBars.Metro

            .EnableAutoSize = True
            .Table.DefaultRecordRowHeight = 20
            .Table.DefaultColumnHeaderRowHeight = 20
            .AllowedOptimizations = Syncfusion.Grouping.EngineOptimizations.DisableCounters
            .TableOptions.AllowSortColumns = True
            .TableOptions.AllowDragColumns = False
            .TableOptions.ListBoxSelectionMode = System.Windows.Forms.SelectionMode.One
            .TableOptions.ListBoxSelectionColorOptions = GridListBoxSelectionColorOptions.ApplySelectionColor

            ' The editing permissions come straight from the arguments; CarregaValores passes True
            ' for all three.
            .TableDescriptor.AllowEdit = bPodeEditar
            .TableDescriptor.AllowNew = bPodeAdicionar
            .TableDescriptor.AllowRemove = bPodeApagar

            ' The top-level group caption is hidden, so the column headers are the first row
            ' shown.
            .TopLevelGroupOptions.ShowCaption = False
            .BorderStyle = System.Windows.Forms.BorderStyle.None
        End With
    End Sub


End Class
