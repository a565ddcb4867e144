' Two loaders build purchase proposals in the same way. Each reads a DataTable of articles from
' oDados, filtered by the form's article, supplier, group, family, subfamily and warehouse boxes.
' It then works through the rows: a monthly sales average, a proposed quantity chosen by Cb_Opcao,
' rounding up to pack multiples and optional pricing. The finished table goes to Grid, with the
' progress bar PB, Label15 and the buttons updated along the way. CarregaValores_VC uses the
' user's date range and fills QtdCalc_1, QtdCalc_2 and Valor columns, while CarregaValores_VF uses
' the current year to date and fills Proposta and QtdEnc. AtualizaExtensao separately writes
' family and article details onto each line of a document.
Option Strict Off
Option Explicit On

Imports Syncfusion.GroupingGridExcelConverter

Partial Public Class FrmAjuda
    Inherits System.Windows.Forms.Form

    Public Sub CarregaValores_VC()
        'Opção usada em todos os modos
        'Maior Prioridade à compra mas só calcula a compra se o Stk Atual + Enc. <Enc Minimo

        Dim oDt As DataTable
        Dim iCt As Long

        Dim dNrM As Decimal
        Dim dVdTotais As Decimal
        Dim dAjust As Decimal
        Dim dFails As Decimal

        Dim dQt As Decimal
        Dim dPr As Decimal
        Dim dDesc As Decimal

        Dim sActData As String
        Dim sUltData As String

        ' Both dates go to the data layer as yyyy-MM-dd text.
        sActData = Format(dtp_PrData.Value, "yyyy-MM-dd")
        sUltData = Format(dtp_UltData.Value, "yyyy-MM-dd")


        ' A zero adjustment entry falls back to 1.
        If RotinasBase.TransformaEmDecimal(Tb_Ajust.Text) = 0 Then
            dAjust = 1
        Else
            dAjust = RotinasBase.TransformaEmDecimal(Tb_Ajust.Text)
        End If

        ' Cb_Opcao's index is passed to the query and also picks the proposal formula in the loop
        ' below.
        oDt = oDados.LerValores_New_VC( _
                    Tb_PrArtigo.Text, Tb_UltArtigo.Text, Tb_Fornecedor.Text, Tb_Grupo.Text, Tb_Fam.Text, Tb_SubFam.Text, Tb_Arm.Text, _
                    sActData, sUltData, Me.sControlados, cb_Contr.SelectedIndex, Cb_Opcao.SelectedIndex, Me.sBDHistorica)

        If oDt.Rows.Count > 0 Then
            Label15.Text = "Nº Artigos: " & oDt.Rows.Count

            ' Added here so the loop can set both flags on every row.
            oDt.Columns.Add("Control", GetType(System.Boolean))
            oDt.Columns.Add("GeraENF", GetType(System.Boolean))

            'calcula periodo de tempo para o cálculo das médias
            dNrM = Math.Round(DateDiff(DateInterval.Day, dtp_PrData.Value, dtp_UltData.Value) / 30, 2)

            PB.Minimum = 0
            PB.Maximum = oDt.Rows.Count
            PB.Visible = True

            ' dNrM is the day span divided by 30, rounded to two decimals: 1 Jan to 31 Mar is 89
            ' days, giving 2.97, so VendasPeriodo 300 gives Media 101; a same-day range gives 0
            ' and every Media is 0.
            For Each dr As DataRow In oDt.Rows
                'Calculo da média
                If dNrM > 0 Then
                    dr("Media") = Math.Round(dr("VendasPeriodo") / dNrM, 0)
                Else
                    dr("Media") = 0
                End If

                'define proposta de stock negativo
                If dr("ControlN") = -1 Then
                    dr("Control") = True
                Else
                    dr("Control") = False
                End If

                ' GeraENF is set true only when a branch below proposes a quantity.
                dr("GeraENF") = False

                'Cálculo da Proposta de Compra
                dVdTotais = dr("StkTotal") + dr("ENF")

                ' Stock plus ENF is compared with a target: option 0 uses ENC and option 1 uses
                ' StkMin. For example, StkTotal 5, ENF 3 and ENC 10 give 8 < 10, so the proposal
                ' is 2. Any other index leaves the QtdCalc columns as read.
                Select Case Cb_Opcao.SelectedIndex
                    Case 0
                        'Entrar com o ENC MINIMO
                        If dVdTotais >= dr("ENC") Then
                            dr("QtdCalc_1") = 0
                            dr("QtdCalc_2") = 0
                        Else
                            dr("QtdCalc_1") = dr("ENC") - dVdTotais
                            dr("QtdCalc_2") = dr("ENC") - dVdTotais
                            dr("GeraENF") = True
                        End If
                    Case 1
                        'Entrar com o STOCK MINIMO
                        If dVdTotais >= dr("StkMin") Then
                            dr("QtdCalc_1") = 0
                            dr("QtdCalc_2") = 0
                        Else
                            dr("QtdCalc_1") = dr("StkMin") - dVdTotais
                            dr("QtdCalc_2") = dr("StkMin") - dVdTotais
                            dr("GeraENF") = True
                        End If
                    Case 2
                        ' Option 2 first subtracts ENC from stock plus ENF and compares the
                        ' remainder with StkMin: 12 − 4 = 8 against StkMin 10 proposes 2.
                        dFails = dVdTotais - dr("ENC")
                        'Entrar com o STOCK MINIMO
                        If dFails >= dr("StkMin") Then
                            dr("QtdCalc_1") = 0
                            dr("QtdCalc_2") = 0
                        Else
                            dr("QtdCalc_1") = dr("StkMin") - dFails
                            dr("QtdCalc_2") = dr("StkMin") - dFails
                            dr("GeraENF") = True
                        End If
                End Select

                ' The proposal is rounded up to whole packs, and QtdCalc_2 takes the rounded
                ' QtdCalc_1. For example, 7 with QtdEmb 6 gives Ceiling(1.17) = 2, so 12. A QtdEmb
                ' of zero or less leaves the quantity unrounded.
                If dr("QtdEmb") > 0 Then
                    dQt = Math.Ceiling(dr("QtdCalc_1") / dr("QtdEmb"))
                    dr("QtdCalc_1") = dQt * dr("QtdEmb")
                    dr("QtdCalc_2") = dQt * dr("QtdEmb")
                End If

                ' With Cb_ENF, only rows with a proposed quantity are priced; otherwise, with
                ' Cb_Stk, rows with a positive average are priced. Price and discount are taken
                ' from dPr and dDesc after the call.
                If Cb_ENF.Checked Then
                    If dr("QtdCalc_1") > 0 Then
                        DeterminaPreco_VC(dr("Fornecedor"), dr("Codigo").ToString, dDesc, dPr)
                        dr("PrUnit") = dPr
                        dr("Desconto") = dDesc
                        ' The value is unit price × quantity × (100 − discount) / 100, rounded to
                        ' two places: 2.50 × 12 × 0.90 = 27.00.
                        dr("Valor_1") = Math.Round(dr("PrUnit") * dr("QtdCalc_1") * ((100 - dDesc) / 100), 2)
                        dr("Valor_2") = Math.Round(dr("PrUnit") * dr("QtdCalc_2") * ((100 - dDesc) / 100), 2)
                    End If
                Else
                    If Cb_Stk.Checked Then
                        If dr("Media") > 0 Then
                            DeterminaPreco_VC(dr("Fornecedor"), dr("Codigo").ToString, dDesc, dPr)
                            dr("PrUnit") = dPr
                            dr("Desconto") = dDesc
                            dr("Valor_1") = Math.Round(dr("PrUnit") * dr("QtdCalc_1") * ((100 - dDesc) / 100), 2)
                            dr("Valor_2") = Math.Round(dr("PrUnit") * dr("QtdCalc_2") * ((100 - dDesc) / 100), 2)
                        End If
                    End If
                End If

                iCt = iCt + 1
                ' PB.Maximum equals the row count, so the last row fills the bar.
                PB.Value = iCt
            Next

            ' The table is bound only after every row is computed; the count is then re-read from
            ' the grid's filtered records, which can differ from the row count.
            ActGrelha(True, True, True)
            ActGrelhaCampos_VC(oDt)

            Grid.Visible = True
            Label15.Text = "Nº Artigos: " + Grid.Table.FilteredRecords.Count.ToString
            bt_Marcar.Visible = True
            Bt_Param.Enabled = False
            Bt_Excel.Enabled = True
            BtConf.Enabled = True
            PB.Visible = False
        Else
            ' With no rows, focus returns to the supplier box, grid actions are disabled and
            ' parameters can be changed again.
            MsgBox("Não existe informação para as condições solicitadas!", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Ajuda à Compra")
            Tb_Fornecedor.Select()
            bt_Marcar.Visible = False
            Bt_Param.Enabled = True
            Bt_Excel.Enabled = False
            BtConf.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' For each line of the document given by type, year, series and number, the line's article is
    ''' read, then its family by group and family. GravaExtensao writes the family description and
    ''' the article's Abrev and Observ onto that line. Lines whose article or family is not found
    ''' are skipped.
    ''' </summary>
    Public Sub AtualizaExtensao(ByVal sTp As String, ByVal iAno As Int16, ByVal sSerie As String, ByVal lNum As Long)
        Dim oDt As DataTable
        Dim oDt_1 As DataTable
        Dim oDt_2 As DataTable

        oDt = oDados.LerDocumento(sTp, iAno, sSerie, lNum)
        If oDt.Rows.Count > 0 Then
            For Each dr As DataRow In oDt.Rows
                oDt_1 = oDados.LerArtigo(dr("Artigo"))
                If oDt_1.Rows.Count > 0 Then
                    oDt_2 = oDados.LerFamilia(oDt_1.Rows(0)("Grupo"), oDt_1.Rows(0)("Familia"))
                    If oDt_2.Rows.Count > 0 Then
                        oDados.GravaExtensao(sTp, iAno, sSerie, lNum, dr("NumLinha"), oDt_2.Rows(0)("Descr"), oDt_1.Rows(0)("Abrev"), oDt_1.Rows(0)("Observ"))
                    End If
                End If
            Next
        End If
    End Sub

    Private Sub ExcelConverter_QueryExportCellRange(ByVal sender As System.Object, ByVal e As QueryExportCellRangeEventArgs)

    End Sub

    ''' <summary>
    ''' Follows CarregaValores_VC, but the window is fixed from 1 January of the current year to
    ''' now. The proposal goes to Proposta and QtdEnc, and only a unit price is looked up.
    ''' </summary>
    Public Sub CarregaValores_VF()
        'Opção usada em todos os modos
        'Maior Prioridade à compra mas só calcula a compra se o Stk Atual + Enc. <Enc Minimo

        Dim oDt As DataTable
        Dim iCt As Long

        Dim dNrM As Decimal
        Dim dVdTotais As Decimal
        Dim dAjust As Decimal
        Dim dFails As Decimal
        Dim dVendasAno As Decimal

        Dim dQt As Decimal
        Dim dPr As Decimal
        Dim dDesc As Decimal

        Dim sActData As String
        Dim sUltData As String

        ' Day and month are both 01, so the parse does not depend on day/month order.
        Dim dData As DateTime = "01-01-" & Year(Now)
        Dim dData2 As DateTime = Now


        sActData = Format(dData, "yyyy-MM-dd")
        sUltData = Format(dData2, "yyyy-MM-dd")

        If RotinasBase.TransformaEmDecimal(Tb_Ajust.Text) = 0 Then
            dAjust = 1
        Else
            dAjust = RotinasBase.TransformaEmDecimal(Tb_Ajust.Text)
        End If


        ' The current year and the Cb_SoEnc choice are passed in addition to the VC parameters.
        oDt = oDados.LerValores_New_VF( _
                    Tb_PrArtigo.Text, Tb_UltArtigo.Text, Tb_Fornecedor.Text, Tb_Grupo.Text, Tb_Fam.Text, Tb_SubFam.Text, Tb_Arm.Text, _
                    sActData, sUltData, Me.sControlados, cb_Contr.SelectedIndex, Cb_Opcao.SelectedIndex, Me.sBDHistorica, Year(Now), Cb_SoEnc.Checked)

        If oDt.Rows.Count > 0 Then
            Label15.Text = "Nº Artigos: " & oDt.Rows.Count

            oDt.Columns.Add("Control", GetType(System.Boolean))
            oDt.Columns.Add("GeraENF", GetType(System.Boolean))

            'calcula periodo de tempo para o cálculo das médias
            dNrM = Math.Round(DateDiff(DateInterval.Day, dData, dData2) / 30, 2)

            PB.Minimum = 0
            PB.Maximum = oDt.Rows.Count
            PB.Visible = True

            ' Media is VendasAno over the months elapsed this year: 1 Jan to 15 Mar is 73 days,
            ' giving 2.43, so 486 sales give 200; on 1 January dNrM is 0 and Media is 0.
            For Each dr As DataRow In oDt.Rows
                'calculo da Media
                dVendasAno = dr("VendasAno")
                If dNrM > 0 Then
                    dr("Media") = Math.Round(dVendasAno / dNrM, 0)
                Else
                    dr("Media") = 0
                End If

                'define proposta de stock negativo
                If dr("ControlN") = -1 Then
                    dr("Control") = True
                Else
                    dr("Control") = False
                End If

                dr("GeraENF") = False

                'Cálculo da Proposta de Compra
                dVdTotais = dr("Existenc") + dr("ENF")

                ' Targets are 0 ENC, 1 StkMin, 2 ENC plus StkMin, and 3 no proposal. For example,
                ' under option 2, Existenc 4 and ENF 2 against Enc 5 plus StkMin 3 propose 2.
                Select Case Cb_Opcao.SelectedIndex
                    Case 0
                        'Entrar com o ENC MINIMO
                        If dVdTotais >= dr("ENC") Then
                            dr("Proposta") = 0
                        Else
                            dr("Proposta") = dr("ENC") - dVdTotais
                            dr("GeraENF") = True
                        End If
                    Case 1
                        'Entrar com o STOCK MINIMO
                        If dVdTotais >= dr("StkMin") Then
                            dr("Proposta") = 0
                        Else
                            dr("Proposta") = dr("StkMin") - dVdTotais
                            dr("GeraENF") = True
                        End If
                    Case 2
                        'Entrar com o ENC MINIMO + STOCK MINIMO
                        If dVdTotais >= dr("Enc") + dr("StkMin") Then
                            dr("Proposta") = 0
                        Else
                            dr("Proposta") = (dr("Enc") + dr("StkMin")) - dVdTotais
                            dr("GeraENF") = True
                        End If
                    Case 3
                        dr("Proposta") = 0
                End Select

                'Qtd. ENC a entrar
                If dr("Proposta") > 0 Then
                    If dr("QtdMin") > 0 Then
                        dQt = Math.Ceiling(dr("Proposta") / dr("QtdMin"))
                        dr("QtdEnc") = dQt * dr("QtdMin")
                        dr("GeraENF") = True
                    Else
                        dr("QtdEnc") = dr("Proposta")
                        dr("GeraENF") = True
                    End If
                Else
                    dr("QtdEnc") = 0
                End If

                ' With Cb_ENF, only rows with an order quantity get a price; with Cb_Stk alone,
                ' every row does; with neither, PrUnit is left as read.
                If Cb_ENF.Checked Then
                    If dr("QtdEnc") > 0 Then
                        dr("PrUnit") = DeterminaPreco(dr("Fornecedor"), dr("Codigo").ToString)
                    End If
                Else
                    If Cb_Stk.Checked Then
                        dr("PrUnit") = DeterminaPreco(dr("Fornecedor"), dr("Codigo").ToString)
                    End If
                End If

                iCt = iCt + 1
                PB.Value = iCt
            Next

            ' Binding happens after the loop, as in the VC loader.
            ActGrelha(True, True, True)
            ActGrelhaCampos_VF(oDt)

            Grid.Visible = True
            Label15.Text = "Nº Artigos: " + Grid.Table.FilteredRecords.Count.ToString
            bt_Marcar.Visible = True
            Bt_Param.Enabled = False
            Bt_Excel.Enabled = True
            BtConf.Enabled = True
            PB.Visible = False
        Else
            ' The empty-result path matches the VC loader.
            MsgBox("Não existe informação para as condições solicitadas!", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Ajuda à Compra")
            Tb_Fornecedor.Select()
            bt_Marcar.Visible = False
            Bt_Param.Enabled = True
            Bt_Excel.Enabled = False
            BtConf.Enabled = False
        End If

    End Sub
End Class
