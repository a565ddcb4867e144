' Builds one line of a commercial document from a requested line (oLn) and appends it to oDoc
' through the mXGCOApi line allocator. The new line is filled with suggested values, then
' overridden by oLn fields whose UseDefault flags are off. When oLn points to an origin document
' line, that line's price, discount and VAT take over, and the quantity may be capped to what the
' origin holds. The remaining oLn.Quantidade, the moved quantity (dQntToMov) and the new line
' number (iNxtNumLin) go back to the caller by reference, so a caller can call again until the
' requested quantity is used up.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports evbeVia

Partial Public Class DocumentoComercial


    ''' <summary>
    ''' Returns success, or the API's state when no line could be allocated. oLn is changed as well:
    ''' its remaining Quantidade, its satisfied quantity and warehouse, and NumeroDaLinhaIns.
    ''' </summary>
    Private Function DocNxtLinArtAdd(ByVal TipoMovimento As String, _
                                 ByVal oDoc As Object, _
                                 ByVal tbLinsOrig As DataTable, _
                                 ByVal oLn As IsiDocComLine, _
                                 ByRef dQntToMov As Double, _
                                 ByRef iNxtNumLin As Integer) As Result

        'Objectos
        Dim result As New Result(Result.EnumResultType.Sucesso, "")
        ' dQntToMov = Qnt to att
        Dim oDocLin As Object

        ' A line type of -1 marks a line whose origin reference is not copied onto the new line
        ' and whose origin quantity is never checked; the line itself is still written as type 1.
        Dim bMode As Boolean
        bMode = oLn.TipoDeLinha = -1
        '================================
        oDocLin = mXGCOApi.DocComercialLinhaAlocar()
        '================================
        If Not IsNothing(oDocLin) Then
            oDocLin.TipoDeLinha = Math.Abs(oLn.TipoDeLinha)
            oDocLin.Artigo = oLn.Artigo
            ' Type 4 lines get only description, relation and ordering. They skip suggested
            ' values, prices and quantity unless the origin branch below sets them.
            If oLn.TipoDeLinha = 4 Then
                oDocLin.Descricao = oLn.Descricao
                oDocLin.LinhaRelacionada = oLn.LinhaRelacionada
                oDocLin.Ordenacao = oLn.LinhaDeContagem
            Else
                ' Fills the line with the program's defaults first, so each IIf below can fall
                ' back to them when its UseDefault flag is set.
                oDoc.SugereValoresLin(oDocLin, True, True, True, True, True, oLn.UseDefaultDesconto, True)     ' 02/05/2022 - UseDefaultDesconto
                oDocLin.Quantidade = oLn.Quantidade
                oDocLin.QuantidadeOrigem = oLn.Quantidade
                oDocLin.Armazem = oLn.Armazem
                If TipoMovimento.ToUpper <> "T" Then
                    ' Em transferencias nao se define PRCPreenchido, mas sim recorrendo a nossa funcao que lê do ficheiro de artigos !!!!
                    oDocLin.PrecoUnitario = IIf(oLn.UseDefaultPrecoUnitario, oDocLin.PrecoUnitario, oLn.PrecoUnitario)
                    ' Reads PrecoUnitario just assigned above, so both price fields end up equal.
                    oDocLin.PrecoUnitarioIntroduzido = IIf(oLn.UseDefaultPrecoUnitario, oDocLin.PrecoUnitario, oLn.PrecoUnitario)
                Else
                    ' Nas Transferencias sao os dados base.....
                    oDocLin.PrecoUnitarioIntroduzido = oDocLin.PrecoUnitario
                    ' Uses the warehouse's average cost as price: stock value divided by stock
                    ' quantity. For example, value 10 over quantity 4 gives 2.5. If either figure
                    ' is zero the price becomes 0; if no row exists the suggested price stays.
                    If oLn.UseDefaultPCMporArmazem Then
                        Dim dt As DataTable
                        ' Single quotes are doubled so article and warehouse codes containing
                        ' quotes stay inside the SQL literal.
                        dt = GcHlpDb.ArtigosArmazensGenericQuery("ARTIGO='" + Replace(oLn.Artigo, "'", "''") + "' AND ARMAZEM='" + Replace(oLn.Armazem, "'", "''") + "' ", "")
                        If dt.Rows.Count > 0 Then
                            Dim rw As DataRow = dt.Rows(0)
                            Dim prcMed As Decimal = New Decimal
                            Dim qeOrigem As Double = GcHlpDb.NotNull(rw("EXISTENC"), 0)
                            Dim vlOrigem As Double = GcHlpDb.NotNull(rw("VLREXIST"), 0)
                            If qeOrigem <> 0 Then
                                If vlOrigem <> 0 Then
                                    prcMed = vlOrigem / qeOrigem
                                End If
                            End If
                            oDocLin.PrecoUnitario = prcMed
                            oDocLin.PrecoUnitarioIntroduzido = prcMed
                        End If
                    End If
                End If

                oDocLin.Descricao = IIf(oLn.UseDefaultDescricao, oDocLin.Descricao, oLn.Descricao)
                oDocLin.Unidade = IIf(oLn.UseDefaultUnidade, oDocLin.Unidade, oLn.Unidade)

                ' Taxa de iva em funçao do campo TaxaIvaGCO do artigo
                oDocLin.TaxaIva = IIf(oLn.UseDefaultTaxaIva, oDocLin.TaxaIva, oLn.TaxaIva)
                ' The per-line VAT field mirrors the chosen rate.
                oDocLin.IvaLinhas = oDocLin.TaxaIva
                oDocLin.CCusto = oLn.CentroCusto

                ' With default discount on, the values from SugereValoresLin are kept.
                If Not oLn.UseDefaultDesconto Then      ' Pontuação 2021-11-15
                    oDocLin.Desconto = oLn.Desconto
                    oDocLin.TaxaDesconto = oLn.TaxaDesconto
                End If

                oDocLin.Factor = oLn.Factor
                oDocLin.MotivoIsencao = oLn.MotivoIsencao
                oDocLin.EcotaxaProcessada = oLn.EcotaxaProcessada
                oDocLin.LinhaRelacionada = oLn.LinhaRelacionada
                oDocLin.Ordenacao = oLn.LinhaDeContagem
                oDocLin.TaxaRetencao = oLn.TaxaRetencao
                ' An empty or missing stock date leaves the suggested date in place.
                If Not IsNothing(oLn.DataMovStock) Then
                    If oLn.DataMovStock.Length > 0 Then
                        oDocLin.DataMvStock = oLn.DataMovStock
                    End If
                End If
            End If

            ' A line counts as having an origin only when year, series and number are all set; the
            ' document type is not checked here.
            If oLn.OrAno <> 0 And oLn.OrSerie <> "" And oLn.OrNum <> 0 Then

                ' Transfers and -1 lines never carry the origin reference onto the new line. The
                ' origin row is still looked up below using oLn's values.
                If TipoMovimento.ToUpper = "T" Then
                    ' Transferencias
                    oDocLin.Orano = 0
                    oDocLin.Ordoc = ""
                    oDocLin.Orserie = ""
                    oDocLin.Ornum = 0
                    oDocLin.LinhaOriginal = 0
                Else
                    If bMode Then
                        oDocLin.Orano = 0
                        oDocLin.Ordoc = ""
                        oDocLin.Orserie = ""
                        oDocLin.Ornum = 0
                        oDocLin.LinhaOriginal = 0
                    Else
                        oDocLin.Orano = oLn.OrAno
                        oDocLin.Ordoc = oLn.OrDoc
                        oDocLin.Orserie = oLn.OrSerie
                        oDocLin.Ornum = oLn.OrNum
                        oDocLin.LinhaOriginal = oLn.OrLinha
                    End If
                End If

                Dim dQntOrigem As Double = 0.0
                ' Identifies exactly one origin line by type, number, series, year and line
                ' number.
                Dim cFilter As String = String.Format("[TPDOCUM]='{0}' AND [NNUMDOC]={1} AND [SERIE]='{2}' AND [ANO]={3} AND [NUMLINHA]={4}", _
                                                      Replace(oLn.OrDoc, "'", "''"), oLn.OrNum, Replace(oLn.OrSerie, "'", "''"), oLn.OrAno, oLn.OrLinha)
                Dim dt_gcDocLinhas As DataTable = GcHlpDb.DocGcLinGenericQuery(cFilter, "")
                If dt_gcDocLinhas.Rows.Count > 0 Then
                    Dim rw As DataRow = dt_gcDocLinhas.Rows(0)
                    ' Lines without an article take their description from the origin line.
                    If oLn.Artigo = "" Then
                        oDocLin.Descricao = rw("DESCR").ToString()
                    End If
                    If Not bMode Then
                        Double.TryParse(rw("QUANT").ToString(), dQntOrigem)
                        ' Caps the move at the origin quantity. For example, 10 asked against an
                        ' origin of 6 makes dQntToMov 6, lowers oLn.Quantidade by 6 and leaves 4
                        ' for the caller.
                        If dQntOrigem > 0 Then
                            oDocLin.Vendedor = rw("VENDEDOR").ToString()
                            If dQntOrigem = dQntToMov Then
                                oLn.Quantidade -= dQntToMov
                            Else
                                If dQntOrigem > dQntToMov Then
                                    oLn.Quantidade -= dQntToMov
                                Else
                                    If dQntOrigem = 0 Then
                                        ' Viemos da uma origem que pode ter unidades negativas .... segue-se a normal... devemos fazer regularizações....
                                        oLn.Quantidade -= dQntToMov
                                    Else ' passamos a qOrigem....
                                        dQntToMov = dQntOrigem
                                        oLn.Quantidade -= dQntToMov
                                    End If
                                End If
                            End If
                            ' Quantity, price, discount and VAT now come from the origin line and
                            ' override oLn. On transfers the price set earlier is kept.
                            oDocLin.Quantidade = dQntToMov
                            oDocLin.QuantidadeOrigem = dQntToMov
                            If TipoMovimento.ToUpper <> "T" Then
                                oDocLin.PrecoUnitario = GcHlpDb.NotNull(rw("PRUNIT"), 0)
                                oDocLin.PrecoUnitarioIntroduzido = GcHlpDb.NotNull(rw("PRUNIT"), 0)
                            End If
                            oDocLin.TaxaDesconto = GcHlpDb.NotNull(rw("TXDESC"), 0)
                            oDocLin.Desconto = GcHlpDb.NotNull(rw("DESCONTO"), "")
                            oDocLin.TaxaIva = GcHlpDb.NotNull(rw("IVA"), 0)
                            oDocLin.IvaLinhas = oDocLin.TaxaIva
                            ' Only the first call that satisfies oLn records the quantity and the
                            ' origin warehouse; later calls leave them as they are.
                            If oLn.QuantidadeSatisfeita = 0 Then
                                oLn.QuantidadeSatisfeita += dQntToMov
                                oLn.ArmazemSatisfacao = rw("ARMAZEM").ToString()
                            End If
                        Else
                            ' A zero, negative or unparsable origin quantity leaves the line at
                            ' oLn's quantity and only lowers the remainder.
                            oLn.Quantidade -= dQntToMov
                        End If
                    Else
                        ' For -1 lines the origin row supplies values, but the quantity is not
                        ' capped and oLn.Quantidade is not lowered in this branch.
                        oDocLin.Quantidade = dQntToMov
                        oDocLin.QuantidadeOrigem = dQntToMov
                        If TipoMovimento.ToUpper <> "T" Then
                            oDocLin.PrecoUnitario = GcHlpDb.NotNull(rw("PRUNIT"), 0)
                            oDocLin.PrecoUnitarioIntroduzido = GcHlpDb.NotNull(rw("PRUNIT"), 0)
                        End If
                        oDocLin.TaxaDesconto = GcHlpDb.NotNull(rw("TXDESC"), 0)
                        oDocLin.Desconto = GcHlpDb.NotNull(rw("DESCONTO"), "")
                        oDocLin.TaxaIva = GcHlpDb.NotNull(rw("IVA"), 0)
                        oDocLin.IvaLinhas = oDocLin.TaxaIva
                        If oLn.QuantidadeSatisfeita = 0 Then
                            oLn.QuantidadeSatisfeita += dQntToMov
                            oLn.ArmazemSatisfacao = rw("ARMAZEM").ToString()
                        End If
                    End If
                Else
                    ' When the origin is not a document line, the requisitions log table is tried
                    ' instead, but only to record the satisfied quantity and warehouse.
                    If GcHlpDb.TableExists("isi_LOG_Requisicoes_Lin") Then
                        cFilter = String.Format("[TPDOCUM]='{0}' AND [NNUMDOC]={1} AND [SERIE]='{2}' AND [ANO]={3} AND [NUMLINHA]={4}", _
                                                      Replace(oLn.OrDoc, "'", "''"), oLn.OrNum, Replace(oLn.OrSerie, "'", "''"), oLn.OrAno, oLn.OrLinha)
                        dt_gcDocLinhas = GcHlpDb.RequisicoesLinGenericQuery(cFilter, "")
                        If dt_gcDocLinhas.Rows.Count > 0 Then
                            Dim rw As DataRow = dt_gcDocLinhas.Rows(0)
                            If oLn.QuantidadeSatisfeita = 0 Then
                                oLn.QuantidadeSatisfeita += dQntToMov
                                oLn.ArmazemSatisfacao = rw("ARMAZEM").ToString()
                            End If
                        End If
                        oLn.Quantidade -= dQntToMov
                    Else
                        oLn.Quantidade -= dQntToMov
                    End If
                End If
            Else
                oLn.Quantidade -= dQntToMov
            End If

            ' The line number is only known after the line is added, so it is read back afterwards
            ' and stored on oLn for the caller.
            oDoc.AdicionaLinha(oDocLin)
            iNxtNumLin = oDocLin.NumeroDaLinha
            oLn.NumeroDaLinhaIns = iNxtNumLin

            ' Without a counting line, ordering follows the new line number. It is set after
            ' AdicionaLinha because that number does not exist before.
            If oLn.LinhaDeContagem = 0 Then oDocLin.Ordenacao = iNxtNumLin


            ' The allocated line object is handed back to the API once added; oDocLin should not
            ' be used after this.
            mXGCOApi.GenericReleaseApiObject(oDocLin)
        Else
            result = mXGCOApi.Estado()
        End If

        Return result

    End Function


End Class
