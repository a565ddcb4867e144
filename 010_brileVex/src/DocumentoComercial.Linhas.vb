' Builds the lines of a late-bound commercial document from the lines of an IsiDocComercial and
' then validates it. DocNxtLinesBuild walks the source lines in order. A source line with a serial
' number or lot that follows a line with the same article and warehouse is folded into the
' previous document line with DocNxtLinArtUpdate, and otherwise a new line is added. Each helper
' that adds a line does the same steps in order: it allocates a line from mXGCOApi, lets the
' document fill in defaults with SugereValoresLin, overrides fields, adds the line with
' AdicionaLinha and releases it. Errors come back in a Result, and a failed allocation returns
' mXGCOApi.Estado().
Imports evbeVia
Imports brileVex.BaseXGCOApi

Partial Public Class DocumentoComercial

    ''' <summary>
    ''' Returns the first failing Result from a line helper, or a failure from Validar or from an
    ''' exception; otherwise it returns success.
    ''' </summary>
    Private Function DocNxtLinesBuild(oDoc As Object, isidoc As IsiDocComercial) As Result

        Dim oResult As New Result(Result.EnumResultType.Sucesso, String.Empty)
        Dim theLine As IsiDocComLine = Nothing
        Dim lErrNum As Long = 0

        Try

            Dim iLastOrigemDoc As Integer = 0
            Dim sLastArtigo As String = String.Empty
            Dim sLastArmazem As String = String.Empty
            Dim iLastOrigemLin As Integer = 0
            Dim i As Integer = 0
            Dim iNxtNumLin As Integer = 0
            Dim dQnt As Double = 0

            ' The index moves only once a line's remaining Quantidade is zero or below, so the
            ' same source line is handled again while quantity is left.
            While i <= isidoc.Lines.Count - 1

                theLine = isidoc.Lines.Item(i)
                dQnt = theLine.Quantidade

                ' A line with no article is added without checking its quantity.
                If theLine.Artigo = "" Then

                    oResult = Me.DocNxtLinArtAdd(isidoc.Header.TipoMovimento, oDoc, Nothing, theLine, dQnt, iNxtNumLin)

                ElseIf (theLine.Quantidade <> 0 Or theLine.UseQuantidadeZero) Then

                    ' These two fields are set only after a line with an article and a usable
                    ' quantity, so a line with no article does not break a run of the same article
                    ' and warehouse.
                    If (sLastArtigo = theLine.Artigo And sLastArmazem = theLine.Armazem) Then

                        ' The previous document line grows by dQnt. For example, a line of
                        ' quantity 1 with a serial number, after a line of 2 for the same article
                        ' and warehouse, turns that document line into 3.
                        If theLine.NumeroSerie <> "" Then

                            'NumSerie... 
                            '(para já não existem casos de rastreabilidade e lote ao mesmo tempo)
                            Me.DocNxtLinArtUpdate(oDoc, iNxtNumLin, dQnt)
                            oResult = Me.DocNxtLinNumSerieAdd(oDoc, theLine.NumeroSerie, iNxtNumLin, theLine.Artigo, theLine.Armazem)
                            ' dQnt is not passed to the serial call, so this always brings the
                            ' remaining quantity to 0 and the index advances.
                            theLine.Quantidade = theLine.Quantidade - dQnt

                        ElseIf theLine.NossoLote <> "" Then
                            'Lote
                            Me.DocNxtLinArtUpdate(oDoc, iNxtNumLin, dQnt)
                            oResult = Me.DocNxtLinLotesAdd(oDoc, theLine.NossoLote, theLine.VossoLote, theLine.Artigo, theLine.Armazem, iNxtNumLin, dQnt, theLine.DataValidadeLote, isidoc)
                            ' The remaining quantity drops by whatever dQnt holds after the lot
                            ' call.
                            theLine.Quantidade = theLine.Quantidade - dQnt

                        Else
                            oResult = Me.DocNxtLinArtAdd(isidoc.Header.TipoMovimento, oDoc, Nothing, theLine, dQnt, iNxtNumLin)
                        End If

                    Else

                        oResult = Me.DocNxtLinArtAdd(isidoc.Header.TipoMovimento, oDoc, Nothing, theLine, dQnt, iNxtNumLin)

                        'Adiciona os numero de serie ou lotes caso seja uma nova linha e se deva consumir linhas existentes

                        'numero de serie
                        If oResult.Tipo = Result.EnumResultType.Sucesso Then
                            ' Lots are added first and serial numbers only if that succeeds; each
                            ' step is skipped once a call has failed.
                            oResult = Me.DocNxtLinLotesAdd(oDoc, theLine.NossoLote, theLine.VossoLote, theLine.Artigo, theLine.Armazem, iNxtNumLin, dQnt, theLine.DataValidadeLote, isidoc)
                        End If

                        If oResult.Tipo = Result.EnumResultType.Sucesso Then
                            oResult = Me.DocNxtLinNumSerieAdd(oDoc, theLine.NumeroSerie, iNxtNumLin, theLine.Artigo, theLine.Armazem)
                        End If

                    End If

                    sLastArtigo = theLine.Artigo
                    sLastArmazem = theLine.Armazem
                    iLastOrigemLin = theLine.NumeroDaLinha
                End If

                ' Records the document line this source line went to. For a skipped zero-quantity
                ' line this is the last line number held, which is 0 before any line is added.
                theLine.NumeroDaLinhaIns = iNxtNumLin

                If theLine.Quantidade <= 0 Then i = i + 1

                ' Stops at the first failure, but the document is still validated below.
                If oResult.Tipo <> Result.EnumResultType.Sucesso Then Exit While
            End While

            oDoc.Origem = isidoc.Header.Origem

            ' A nonzero Validar code turns the result into a failure carrying the document's last
            ' message. If the code is zero, an earlier failure from the loop is kept.
            lErrNum = oDoc.Validar

            If lErrNum <> 0 Then
                oResult.Tipo = Result.EnumResultType.Falha
                oResult.Mensagem = "BaseXGCOApi::DocComercialFinalizar: " & oDoc.UltimaMensagem
            End If

        Catch ex As Exception
            oResult.Tipo = Result.EnumResultType.Falha
            oResult.Mensagem = "DocumentoComercial::DocNxtLinesBuild Erro: " & ex.Message
            If Not IsNothing(ex.InnerException) Then
                oResult.Mensagem = oResult.Mensagem & vbNewLine & ex.InnerException.Message
            End If
        End Try

        Return oResult

    End Function

    ''' <summary>
    ''' Adds an informative text line with no defaults suggested.
    ''' </summary>
    Private Function DocNxtLinCommentAdd(oDoc As Object, sTexto As String) As Result

        Dim oRes As New Result(Result.EnumResultType.Sucesso, "")
        Dim oDocLin As Object = mXGCOApi.DocComercialLinhaAlocar

        If Not IsNothing(oDocLin) Then

            oDoc.SugereValoresLin(oDocLin, False, False, False, False, False, False, False)

            oDocLin.TipoDeLinha = BaseXGCOApi.NextTiposLinha.Informativo
            oDocLin.Descricao = sTexto

            oDoc.AdicionaLinha(oDocLin)

            mXGCOApi.GenericReleaseApiObject(oDocLin)

        Else
            oRes = mXGCOApi.Estado()
        End If

        Return oRes

    End Function

    Private Function DocNxtLinAjusteAdd(oDoc As Object, sTexto As String, dAjuste As Double) As Result

        Dim oRes As New Result(Result.EnumResultType.Sucesso, "")
        Dim oDocLin As Object = mXGCOApi.DocComercialLinhaAlocar

        If Not IsNothing(oDocLin) Then

            ' With no adjustment article code, the adjustment is a free-text movement line of one
            ' unit at dAjuste with zero VAT, so dAjuste of -0.02 lowers the total by 0.02.
            If CodArtAjustes = "" Then

                oDoc.SugereValoresLin(oDocLin, False, False, False, False, False, False, False)

                oDocLin.TipoDeLinha = BaseXGCOApi.NextTiposLinha.Movimento
                oDocLin.Descricao = sTexto
                oDocLin.Quantidade = 1
                oDocLin.QuantidadeOrigem = 1

                oDocLin.PrecoUnitario = dAjuste
                oDocLin.PrecoUnitarioIntroduzido = dAjuste
                oDocLin.TaxaIva = 0

                oDoc.AdicionaLinha(oDocLin)

                mXGCOApi.GenericReleaseApiObject(oDocLin)

            Else

                ' The article is set before SugereValoresLin so its defaults are filled in.
                ' Quantity, price and VAT are then overridden, and the suggested description is
                ' kept.
                oDocLin.Artigo = CodArtAjustes

                oDoc.SugereValoresLin(oDocLin, True, True, True, True, True, True, True)

                oDocLin.TipoDeLinha = BaseXGCOApi.NextTiposLinha.Movimento
                oDocLin.Quantidade = 1
                oDocLin.QuantidadeOrigem = 1
                oDocLin.PrecoUnitario = dAjuste
                oDocLin.PrecoUnitarioIntroduzido = dAjuste
                oDocLin.TaxaIva = 0

                oDoc.AdicionaLinha(oDocLin)

                mXGCOApi.GenericReleaseApiObject(oDocLin)

            End If
        Else
            oRes = mXGCOApi.Estado()
        End If

        Return oRes

    End Function

    ''' <summary>
    ''' Adds the same amount to both the quantity and the origin quantity, so the two stay equal on
    ''' a merged line.
    ''' </summary>
    Private Sub DocNxtLinArtUpdate(oDoc As Object, iNumLinCom As Integer, dQntToMov As Double)

        With oDoc.Linhas(iNumLinCom)
            .Quantidade += dQntToMov
            .QuantidadeOrigem += dQntToMov

        End With

    End Sub

    Private Function DocNxtLinArtAddXX(oDoc As Object, oLn As IsiDocComLine, ByRef iNxtNumLin As Integer) As Result

        Dim oRes As New Result(Result.EnumResultType.Sucesso, "")
        Dim oDocLin As Object = mXGCOApi.DocComercialLinhaAlocar

        If Not IsNothing(oDocLin) Then

            ' Type and article go in before SugereValoresLin so the suggested values come from the
            ' article. Each UseDefault flag then either keeps the suggested value or takes the
            ' source value.
            oDocLin.TipoDeLinha = oLn.TipoDeLinha
            oDocLin.Artigo = oLn.Artigo

            oDoc.SugereValoresLin(oDocLin, True, True, True, True, True, True, True)

            oDocLin.Quantidade = oLn.Quantidade
            oDocLin.QuantidadeOrigem = oLn.Quantidade
            oDocLin.Armazem = oLn.Armazem
            oDocLin.PrecoUnitario = IIf(oLn.UseDefaultPrecoUnitario, oDocLin.PrecoUnitario, oLn.PrecoUnitario)
            ' In the default case this reads PrecoUnitario, which was just set, so the entered
            ' price always matches the unit price.
            oDocLin.PrecoUnitarioIntroduzido = IIf(oLn.UseDefaultPrecoUnitario, oDocLin.PrecoUnitario, oLn.PrecoUnitario)
            oDocLin.Descricao = IIf(oLn.UseDefaultDescricao, oDocLin.Descricao, oLn.Descricao)
            oDocLin.Unidade = IIf(oLn.UseDefaultUnidade, oDocLin.Unidade, oLn.Unidade)
            oDocLin.TaxaIva = IIf(oLn.UseDefaultTaxaIva, oDocLin.TaxaIva, oLn.TaxaIva)
            oDocLin.IvaLinhas = oDocLin.TaxaIva

            oDocLin.TaxaDesconto = IIf(oLn.UseDefaultDesconto, oDocLin.TaxaDesconto, oLn.TaxaDesconto)
            oDocLin.Desconto = oLn.Desconto
            oDocLin.Factor = oLn.Factor

            oDocLin.MotivoIsencao = oLn.MotivoIsencao

            oDocLin.Orano = oLn.OrAno
            oDocLin.Ordoc = oLn.OrDoc
            oDocLin.Orserie = oLn.OrSerie
            oDocLin.Ornum = oLn.OrNum
            oDocLin.LinhaOriginal = oLn.LinhaOriginal

            oDocLin.EcotaxaProcessada = oLn.EcotaxaProcessada

            oDoc.AdicionaLinha(oDocLin)

            ' Read after AdicionaLinha, so the caller gets the number the line carries once it is
            ' in the document.
            iNxtNumLin = oDocLin.NumeroDaLinha

            mXGCOApi.GenericReleaseApiObject(oDocLin)

        Else
            oRes = mXGCOApi.Estado()
        End If

        Return oRes

    End Function

End Class
