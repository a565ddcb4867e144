' Adds lines and their lots to a commercial document object `oDoc` through the platform API held
' in `mXGCOApi`. `DocNxtLinLinearAdd` allocates an API line and fills it from a
' `VelvovoDocComLine`. It then adds the line to `oDoc` and returns the line's number through
' `iNxtNumLin`. That number can be passed as `iNumLinDocCom` to the lot methods, which set it on
' each lot's `NumeroLinhaDocComercial`: `DocNxtLinLotesAdd` adds one lot from explicit values,
' while `DocNxtLinLotesLinearAdd` adds one lot per matching row of `isidoc.LotsNumSer`. Each API
' object allocated here is released through `GenericReleaseApiObject` once it has been added or an
' error has occurred.
Imports evbeVia
Imports System.Data
Imports System.Data.SqlClient

Partial Public Class DocumentoComercial

    Private Function DocNxtLinLinearAdd(ByVal TipoMovimento As String, _
                                        ByVal oDoc As Object, _
                                        ByVal oLn As VelvovoDocComLine, _
                                        ByRef iNxtNumLin As Integer) As Result
        Dim oRes As New Result
        Dim oNxtLin As Object = Nothing

        Try
            ' A Nothing result means the API could not allocate a line; its `Estado` is returned
            ' instead.
            oNxtLin = mXGCOApi.DocComercialLinhaAlocar

            If Not IsNothing(oNxtLin) Then
                oNxtLin.TipoDeLinha = oLn.TipoDeLinha
                oNxtLin.Artigo = oLn.Artigo

                ' For `TipoDeLinha` 4 only the description, related line and ordering are copied,
                ' and no defaults are suggested; every other type goes through `SugereValoresLin`
                ' first, so the defaults exist before the overrides below.
                If (oLn.TipoDeLinha = 4) Then
                    oNxtLin.Descricao = oLn.Descricao
                    oNxtLin.LinhaRelacionada = oLn.LinhaRelacionada
                    oNxtLin.Ordenacao = oLn.LinhaDeContagem
                Else
                    oDoc.SugereValoresLin(oNxtLin, True, True, True, True, True, True, True)

                    oNxtLin.Quantidade = oLn.Quantidade
                    oNxtLin.QuantidadeOrigem = oLn.Quantidade
                    oNxtLin.Armazem = oLn.Armazem


                    ' Each `UseDefault` flag keeps the value suggested by `SugereValoresLin`, and
                    ' otherwise the caller's value replaces it. `PrecoUnitarioIntroduzido`
                    ' resolves to the same price as `PrecoUnitario`.
                    oNxtLin.PrecoUnitario = IIf(oLn.UseDefaultPrecoUnitario, oNxtLin.PrecoUnitario, oLn.PrecoUnitario)
                    oNxtLin.PrecoUnitarioIntroduzido = IIf(oLn.UseDefaultPrecoUnitario, oNxtLin.PrecoUnitario, oLn.PrecoUnitario)
                    oNxtLin.Descricao = IIf(oLn.UseDefaultDescricao, oNxtLin.Descricao, oLn.Descricao)
                    oNxtLin.Unidade = IIf(oLn.UseDefaultUnidade, oNxtLin.Unidade, oLn.Unidade)
                    oNxtLin.TaxaIva = IIf(oLn.UseDefaultTaxaIva, oNxtLin.TaxaIva, oLn.TaxaIva)

                    ' Runs after `TaxaIva` is resolved, so `IvaLinhas` follows the caller's rate
                    ' when `UseDefaultTaxaIva` is false and the suggested rate otherwise.
                    oNxtLin.IvaLinhas = oNxtLin.TaxaIva

                    ' A single flag drives both `TaxaDesconto` and `Desconto`, so the rate and
                    ' amount are either both suggested or both taken from `oLn`.
                    oNxtLin.TaxaDesconto = IIf(oLn.UseDefaultDesconto, oNxtLin.TaxaDesconto, oLn.TaxaDesconto)
                    oNxtLin.Desconto = IIf(oLn.UseDefaultDesconto, oNxtLin.Desconto, oLn.Desconto)
                    oNxtLin.Factor = oLn.Factor
                    oNxtLin.MotivoIsencao = oLn.MotivoIsencao
                    oNxtLin.EcotaxaProcessada = oLn.EcotaxaProcessada
                    oNxtLin.LinhaRelacionada = oLn.LinhaRelacionada
                    oNxtLin.Ordenacao = oLn.LinhaDeContagem
                    oNxtLin.TaxaRetencao = oLn.TaxaRetencao
                End If


                ' Origin fields are copied only when year, series and number are all set; for
                ' example, `OrAno` 0 leaves the line with no origin even if `OrSerie` and `OrNum`
                ' are filled. `OrDoc` and `OrLinha` are not checked.
                If (oLn.OrAno <> 0 And oLn.OrSerie <> "" And oLn.OrNum <> 0) Then
                    oNxtLin.Orano = oLn.OrAno
                    oNxtLin.Ordoc = oLn.OrDoc
                    oNxtLin.Orserie = oLn.OrSerie
                    oNxtLin.Ornum = oLn.OrNum
                    oNxtLin.LinhaOriginal = oLn.OrLinha
                End If


                oDoc.AdicionaLinha(oNxtLin)

                ' The number is read only after the line has been added to `oDoc`.
                iNxtNumLin = oNxtLin.NumeroDaLinha

                mXGCOApi.GenericReleaseApiObject(oNxtLin)
                ' Clearing the reference stops the `Finally` block from releasing the same object
                ' a second time.
                oNxtLin = Nothing
            Else
                oRes = mXGCOApi.Estado
            End If
        Catch ex As Exception
            ' Any exception turns the result into an error whose message carries the method name,
            ' plus the inner exception's message when there is one.
            oRes.Tipo = Result.EnumResultType.Error
            oRes.Mensagem = "DocumentoComercial::DocNxtLinLinearAdd Erro: " & ex.Message
            If Not IsNothing(ex.InnerException) Then
                oRes.Mensagem = oRes.Mensagem & vbNewLine & ex.InnerException.Message
            End If
        Finally
            ' Releases the line only when an exception left it allocated.
            If Not IsNothing(oNxtLin) Then
                mXGCOApi.GenericReleaseApiObject(oNxtLin)
            End If
        End Try


        Return oRes
    End Function

    ''' <summary>
    ''' Adds one lot to line iNumLinDocCom. An empty sNossoLote adds nothing and returns success.
    ''' Exceptions reach the caller; the lot object is released on every path.
    ''' </summary>
    Private Function DocNxtLinLotesAdd(ByVal oDoc As Object, _
                                       ByVal sNossoLote As String, _
                                       ByVal sVossoLote As String, _
                                       ByVal sArtigo As String, _
                                       ByVal sArmazem As String, _
                                       ByVal iNumLinDocCom As Integer, _
                                       ByVal dQntToMov As Double, _
                                       ByVal sDataValidade As String, _
                                       ByVal isidoc As VelvovoDocComercial) As Result

        Dim oRes As New Result
        Dim oNxtLote As Object
        Dim iRet As Integer = 0

        If (sNossoLote <> "") Then

            oNxtLote = mXGCOApi.DocComercialLinhaLotesAlocar

            If Not IsNothing(oNxtLote) Then
                Try
                oNxtLote.campos.CodigoLote = sNossoLote
                oNxtLote.campos.Artigo = sArtigo
                ' An empty `sVossoLote` is stored as "VL", so the field is never left empty.
                If (sVossoLote = "") Then
                    oNxtLote.campos.VossoLote = "VL"
                Else
                    oNxtLote.campos.VossoLote = sVossoLote
                End If
                oNxtLote.campos.Armazem = sArmazem

                ' Only third-party types 1 and 3 set an entry date and supplier, and only when the
                ' header is not a stock exit; types 2 and 4 and any other value leave both unset.
                Select Case oDoc.cab.TipoTerceiro
                    Case 1
                        If (isidoc.Header.SaidaDeStock) Then

                        Else
                            oNxtLote.campos.DataEntrada = oDoc.cab.Data
                            oNxtLote.campos.Fornecedor = oDoc.cab.Terceiro
                        End If
                    Case 2
                    Case 3
                        If (isidoc.Header.SaidaDeStock) Then

                        Else
                            oNxtLote.campos.DataEntrada = oDoc.cab.Data
                            oNxtLote.campos.Fornecedor = oDoc.cab.Terceiro
                        End If
                    Case 4
                End Select

                ' Rearranges a year-first text, with the year in characters 1–4, month in 6–7 and
                ' day in 9–10, into day-month-year joined by hyphens; the input must follow that
                ' layout.
                If (sDataValidade <> "") Then oNxtLote.campos.DataValidade = Mid(sDataValidade, 9, 2) & "-" & Mid(sDataValidade, 6, 2) & "-" & Left(sDataValidade, 4)

                oNxtLote.QuantidadeMovimentada = dQntToMov
                oNxtLote.NumeroLinhaDocComercial = iNumLinDocCom

                ' The lot is tied to the document line by the number set just above.
                iRet = oDoc.AdicionaLote(oNxtLote)
                Finally
                ' Runs whether `AdicionaLote` succeeds or throws, so the lot is released before
                ' any exception reaches the caller.
                mXGCOApi.GenericReleaseApiObject(oNxtLote)
                End Try
            Else
                oRes = mXGCOApi.Estado
            End If
        End If

        Return oRes
    End Function

    Private Function DocNxtLinLotesLinearAdd( _
                          ByVal isidoc As VelvovoDocComercial, _
                          ByVal ln As VelvovoDocComLine, _
                          ByVal oDoc As Object, _
                          ByVal iNumLinDocCom As Integer) As Result
        Dim oRes As New Result
        Dim oNxtLote As Object
        Dim iRet As Integer = 0
        Dim sVossoLote As String = String.Empty
        Dim sDataValidade As String = String.Empty

        Try

            ' When no lot table is attached, nothing is added and success is returned.
            If Not IsNothing(isidoc.LotsNumSer) Then
                ' Picks the lot rows whose `Linha_Id` equals this line's `IdLinhaPicagem` and
                ' skips rows with an empty `NossoLote`; the id is concatenated into the filter
                ' text.
                Dim tRows() As DataRow = isidoc.LotsNumSer.Select("Linha_Id=" & ln.IdLinhaPicagem & " AND NossoLote<>''")
                For Each rLnLots As DataRow In tRows
                    oNxtLote = mXGCOApi.DocComercialLinhaLotesAlocar

                    If Not IsNothing(oNxtLote) Then
                        ' Null cells become "" or 0 through `GcHlpDb.NotNull`, so a row with a
                        ' null `Qtd` moves a quantity of 0.
                        oNxtLote.campos.CodigoLote = GcHlpDb.NotNull(rLnLots.Item("NossoLote"), "")
                        oNxtLote.campos.Artigo = ln.Artigo
                        sVossoLote = GcHlpDb.NotNull(rLnLots.Item("VossoLote"), "")
                        If (sVossoLote = "") Then
                            oNxtLote.campos.VossoLote = "VL"

                        Else
                            oNxtLote.campos.VossoLote = sVossoLote

                        End If
                        oNxtLote.campos.Armazem = ln.Armazem

                        ' Same third-party rules as in `DocNxtLinLotesAdd`: entry date and
                        ' supplier are set only for types 1 and 3 on documents that are not stock
                        ' exits.
                        Select Case oDoc.cab.TipoTerceiro
                            Case 1
                                If (isidoc.Header.SaidaDeStock) Then

                                Else
                                    oNxtLote.campos.DataEntrada = oDoc.cab.Data
                                    oNxtLote.campos.Fornecedor = oDoc.cab.Terceiro
                                End If
                            Case 2
                            Case 3
                                If (isidoc.Header.SaidaDeStock) Then

                                Else
                                    oNxtLote.campos.DataEntrada = oDoc.cab.Data
                                    oNxtLote.campos.Fornecedor = oDoc.cab.Terceiro
                                End If
                            Case 4
                        End Select

                        sDataValidade = GcHlpDb.NotNull(rLnLots.Item("DataValidade"), "")
                        ' Expects the same year-first layout as in `DocNxtLinLotesAdd`.
                        If (sDataValidade <> "") Then oNxtLote.campos.DataValidade = Mid(sDataValidade, 9, 2) & "-" & Mid(sDataValidade, 6, 2) & "-" & Left(sDataValidade, 4)

                        oNxtLote.QuantidadeMovimentada = GcHlpDb.NotNull(rLnLots.Item("Qtd"), 0)
                        oNxtLote.NumeroLinhaDocComercial = iNumLinDocCom

                        iRet = oDoc.AdicionaLote(oNxtLote)
                        mXGCOApi.GenericReleaseApiObject(oNxtLote)
                        ' Clearing the reference after each release leaves `Finally` to release
                        ' only a lot abandoned by an exception partway through a row.
                        oNxtLote = Nothing
                    Else
                        oRes = mXGCOApi.Estado
                        ' The loop stops at the first failed allocation; lots already added to
                        ' `oDoc` remain there.
                        Exit For
                    End If
                Next
            End If

        Catch ex As Exception
            ' Catches any failure inside the loop, so rows after the failing one are not
            ' processed.
            oRes.Tipo = Result.EnumResultType.Error
            oRes.Mensagem = "DocumentoComercial::DocNxtLinLotesLinearAdd Erro: " & ex.Message
            If Not IsNothing(ex.InnerException) Then
                oRes.Mensagem = oRes.Mensagem & vbNewLine & ex.InnerException.Message
            End If
        Finally
            If Not IsNothing(oNxtLote) Then
                mXGCOApi.GenericReleaseApiObject(oNxtLote)
            End If
        End Try

        Return oRes
    End Function


End Class
