' Creates a new commercial document, or reloads an existing one and empties its lines, lots and
' serial numbers, from an IsiDocComercial through the mXGCOApi object. It then finalizes the
' document and, if requested, creates its accounting document. Header fields are copied only for
' new documents. Lines go in either one to one (simple mode) or with consecutive lines of the same
' article and warehouse merged into the last inserted line (classic mode). One Result flows
' through each stage, and each later stage runs only while it still reports Sucesso. The outcome
' and the numbering assigned at finalization are written back into the IsiDocComercial for the
' caller.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports Library = evbeVia
Imports brileVex.BaseXGCOApi


Partial Public Class DocumentoComercial

#Region "NEXT"

    ''' <summary>
    ''' Returns the overall Result and also fills isidoc.Header flags and isidoc.Res; oDocOriginal
    ''' is only handed on to DocNxtLinArtAdd for each line.
    ''' </summary>
    Public Function InsertFromIsiDoc(ByVal isidoc As IsiDocComercial, ByVal oDocOriginal As DataTable) As Library.Result

        Dim oResult As New Library.Result(Library.Result.EnumResultType.Sucesso)
        ' Kept apart from oResult so its message can still be appended to the returned message
        ' after the Try block, including when an exception was caught.
        Dim oResultAjustaTotal As New Library.Result(Library.Result.EnumResultType.Sucesso)
        Dim oDoc As Object = Nothing
        Dim oLin As Object = Nothing
        Dim oBE As Object = Nothing
        Dim isiDocLin As IsiDocComLine = Nothing
        Dim oPos As Long = 0
        Dim Processo As String = String.Empty
        ' Becomes True only on the allocation path and is passed to DocComercialFinalizar so it
        ' can tell a new document from a rewritten one.
        Dim isNewDoc As Boolean = False


        Try

            If Not IsNothing(mSysLog) Then mSysLog.WriteEntry(mSysLogId & " InsertFromIsiDoc Header INI", Library.Logger.LogEntryType.Analise, mSysLogWrite)

            ' A zero number, or numbering supplied from outside, means a fresh document is
            ' allocated; any other number reloads that existing document instead.
            If isidoc.Header.NossoNoDocumento = 0 Or isidoc.Header.NumeracaoExterna = True Then

                oDoc = mXGCOApi.DocComercialAlocar

                If IsNothing(oDoc) Then
                    ' When allocation yields Nothing, the API's Estado result replaces the success
                    ' value, so every later stage is skipped.
                    oResult = mXGCOApi.Estado
                End If

                If oResult.Tipo = Library.Result.EnumResultType.Sucesso Then

                    isNewDoc = True

                    With isidoc.Header

                        'SET CAB
                        oDoc.cab.TipoDocumento = .TipoDocumento
                        oDoc.cab.Sector = .Sector
                        oDoc.cab.Serie = .Serie
                        oDoc.cab.Data = .Data
                        oDoc.cab.NossoNoDocumento = .NossoNoDocumento
                        oDoc.Cab.CodigoPostalDescarga = .CodigoPostalDescarga
                        oDoc.Cab.MoradaDescarga = .MoradaDescarga
                        oDoc.Cab.LocalDescarga = .LocalDescarga
                        oDoc.Cab.PaisDescarga = .PaisDescarga
                        oDoc.Cab.Observacoes = .Observacoes
                        oDoc.Cab.OndeCobrar = .OndeCobrar
                        oDoc.Cab.OndeEntregarDoc = .OndeEntregarDoc
                        oDoc.Cab.OndeEnviarDoc = .OndeEnviarDoc
                        oDoc.cab.TipoTerceiro = .TipoTerceiro
                        oDoc.cab.Moeda = .Moeda
                        ' A zero or negative exchange rate is stored as 1, so a missing rate never
                        ' reaches the document.
                        oDoc.Cab.Cambio = IIf(.Cambio <= 0, 1, .Cambio)
                        oDoc.cab.RegimeIva = .RegimeIva
                        oDoc.cab.Terceiro = .Terceiro
                        oDoc.cab.VossoNoDocumento = .VossoNoDocumento
                        oDoc.cab.DescontoCabecalho = .DescontoCabecalho
                        oDoc.cab.Vendedor = .Vendedor
                        oDoc.cab.NumeroContribuinte = .NumeroContribuinte
                        oDoc.Cab.DataCarga = .DataCarga
                        oDoc.Cab.HoraCarga = .HoraCarga
                        oDoc.Cab.IvaIncluido = .IVAIncluido

                        oDoc.Cab.Matricula = .Matricula
                        oDoc.Cab.MatriculaReboque = .MatriculaReboque
                        oDoc.Cab.MeioDeTransporte = .MeioDeTransporte

                        oDoc.Cab.ModoExpedicao = .ModoExpedicao
                        oDoc.Cab.TipoPreco = .TipoPreco

                        oDoc.Cab.Processo = .Processo
                        ' Payment term and payment mode are set only when given, leaving whatever
                        ' the allocated document already holds otherwise.
                        If IsNothing(.PrazoPagamento) = False And .PrazoPagamento <> String.Empty Then
                            oDoc.Cab.PrazoDePagamento = .PrazoPagamento
                        End If

                        If IsNothing(.ModoDePagamento) = False And .ModoDePagamento <> String.Empty Then
                            oDoc.Cab.ModoDePagamento = .ModoDePagamento
                        End If

                        ' A missing or empty original reference code is stored as 0 rather than
                        ' being passed through.
                        If IsNothing(.DOCREFNUMBERCODE_ORIGINAL) Then
                            oDoc.cab.DocRefNumberCodeOriginal = 0
                        Else
                            If .DOCREFNUMBERCODE_ORIGINAL = "" Then
                                oDoc.cab.DocRefNumberCodeOriginal = 0
                            Else
                                oDoc.cab.DocRefNumberCodeOriginal = .DOCREFNUMBERCODE_ORIGINAL
                            End If
                        End If

                        ' Optional text fields that are Nothing are stored as empty strings.
                        oDoc.cab.DocRefNumberOriginal = IIf(IsNothing(.DOCREFNUMBER_ORIGINAL) = True, "", .DOCREFNUMBER_ORIGINAL)

                        oDoc.cab.FEGLNEmpresa = IIf(IsNothing(.FEGLNEMPRESA) = True, "", .FEGLNEMPRESA)
                        oDoc.cab.FEIdDepTerceiro = IIf(IsNothing(.FEIDDEPTERCEIRO) = True, "", .FEIDDEPTERCEIRO)
                        oDoc.cab.FETpDocOutro = IIf(IsNothing(.FETPDOCOUTRO) = True, "", .FETPDOCOUTRO)
                        oDoc.cab.DtPrestacao = IIf(IsNothing(.DTPRESTACAO) = True, "", .DTPRESTACAO)

                        oDoc.Origem = .Origem

                        ' Validar runs after the header is filled and before the certification
                        ' checks below read the document; its return value is not read again.
                        oPos = oDoc.Validar
                    End With

                    ' The Origem copied from the header is overwritten here. Certified documents
                    ' become Finalizado with external numbering or Preparacao without it, and all
                    ' others become NaoAplicavel. The header gets the same value because it is
                    ' later passed to DocComercialFinalizar.
                    If oDoc.IsDocumentoCertificacao Then

                        If isidoc.Header.NumeracaoExterna Then
                            oDoc.Origem = BaseXGCOApi.NextOrigemDocumento.Finalizado
                            isidoc.Header.Origem = BaseXGCOApi.NextOrigemDocumento.Finalizado
                        Else
                            oDoc.Origem = BaseXGCOApi.NextOrigemDocumento.Preparacao
                            isidoc.Header.Origem = BaseXGCOApi.NextOrigemDocumento.Preparacao
                        End If

                    Else
                        oDoc.Origem = BaseXGCOApi.NextOrigemDocumento.NaoAplicavel
                        isidoc.Header.Origem = BaseXGCOApi.NextOrigemDocumento.NaoAplicavel
                    End If

                    ' For credit notes a missing reference or reason is replaced by a fixed prompt
                    ' text instead of being left empty.
                    If oDoc.IsNotaCredito Then
                        oDoc.Cab.Reference = IIf(IsNothing(isidoc.Header.DocReference) = True, "Deve indicar a referencia à fatura rectificada.", isidoc.Header.DocReference)
                        oDoc.Cab.Reason = IIf(IsNothing(isidoc.Header.Reason) = True, "Indicar o motivo de crédito.", isidoc.Header.Reason)
                    Else
                        oDoc.Cab.Reference = isidoc.Header.DocReference
                        oDoc.Cab.Reason = isidoc.Header.Reason
                    End If

                End If

                If Not IsNothing(mSysLog) Then mSysLog.WriteEntry(mSysLogId & " InsertFromIsiDoc Header FIM", Library.Logger.LogEntryType.Analise, mSysLogWrite)

            Else

                ' The existing document is found by type, number, series and the year taken from
                ' Header.Data; a Data that CDate cannot convert throws and ends in the Catch
                ' block.
                oDoc = mXGCOApi.DocComercialLer(isidoc.Header.TipoDocumento, isidoc.Header.NossoNoDocumento, isidoc.Header.Serie, Year(CDate(isidoc.Header.Data)))

                If IsNothing(oDoc) Then
                    oResult = mXGCOApi.Estado
                Else

                ' Each pass removes the first item until none remain, so the lines can be rebuilt
                ' from isidoc.Lines; header fields are not reapplied on this path.
                While oDoc.Linhas.Count > 0
                    oDoc.Linhas.Remove(1)
                End While

                ' Lots are cleared only when the document exposes a lot collection; serial numbers
                ' are cleared unconditionally.
                If Not oDoc.Lotes Is Nothing Then
                    While oDoc.Lotes.Count > 0
                        oDoc.Lotes.Remove(1)
                    End While
                End If

                While oDoc.NumerosSerie.Count > 0
                    oDoc.NumerosSerie.Remove(1)
                End While
                End If

            End If

            If oResult.Tipo = Library.Result.EnumResultType.Sucesso Then

                Dim intNumeroLinha As Integer = 0
                Dim strLastCodeArt As String = String.Empty
                Dim strLastCodeArm As String = String.Empty
                Dim intNumeroLinhaUltima As Integer = 0
                Dim z As Integer = 0
                Dim intNumeroLinhaInserida As Integer = 0
                Dim dblQuantidade As Double

                ' Simple mode adds one document line per input line. Classic mode below merges
                ' consecutive lines for the same article and warehouse.
                If isidoc.Header.UseSimpleInsert Then

                    If Not IsNothing(mSysLog) Then mSysLog.WriteEntry(mSysLogId & " InsertFromIsiDoc Lines Simple INI", Library.Logger.LogEntryType.Analise, mSysLogWrite)

                    For Each isiDocLin In isidoc.Lines

                        ' Zero-quantity lines are skipped unless UseQuantidadeZero asks for them
                        ' to be kept.
                        If isiDocLin.Quantidade <> 0 Or isiDocLin.UseQuantidadeZero Then

                            dblQuantidade = isiDocLin.Quantidade
                            ' intNumeroLinhaInserida is the variable then handed to the lot and
                            ' serial helpers, so they work against the line number from this
                            ' insertion.
                            oResult = DocNxtLinArtAdd(isidoc.Header.TipoMovimento, oDoc, oDocOriginal, isiDocLin, dblQuantidade, intNumeroLinhaInserida)

                            If oResult.Tipo = Library.Result.EnumResultType.Sucesso Then
                                oResult = DocNxtLinLotesLinearAdd(isidoc, isiDocLin, oDoc, intNumeroLinhaInserida)
                            End If

                            If oResult.Tipo = Library.Result.EnumResultType.Sucesso Then
                                oResult = DocNxtLinNumSerieLinearAdd(isidoc, isiDocLin, oDoc, intNumeroLinhaInserida)
                            End If

                        End If

                        ' The loop stops at the first failing line, and that failure becomes the
                        ' method's result.
                        If oResult.Tipo <> Library.Result.EnumResultType.Sucesso Then Exit For
                    Next

                    If Not IsNothing(mSysLog) Then mSysLog.WriteEntry(mSysLogId & " InsertFromIsiDoc Lines Simple FIM", Library.Logger.LogEntryType.Analise, mSysLogWrite)

                Else

                    If Not IsNothing(mSysLog) Then mSysLog.WriteEntry(mSysLogId & " InsertFromIsiDoc Lines Classic", Library.Logger.LogEntryType.Analise, mSysLogWrite)

                    ' An index loop is used because z does not always advance: the same input line
                    ' may be visited again.
                    While z <= (isidoc.Lines.Count - 1)

                        isiDocLin = isidoc.Lines(z)

                        dblQuantidade = isiDocLin.Quantidade

                        ' Lines without an article are always added, whatever their quantity.
                        If isiDocLin.Artigo = "" Then
                            oResult = DocNxtLinArtAdd(isidoc.Header.TipoMovimento, oDoc, oDocOriginal, isiDocLin, dblQuantidade, intNumeroLinhaInserida)
                        Else

                            If isiDocLin.Quantidade <> 0 Or isiDocLin.UseQuantidadeZero Then

                                ' When the article and warehouse match the previous article line,
                                ' a line with a serial number or lot adds to the last inserted
                                ' line instead of creating a new one.
                                If strLastCodeArt = isiDocLin.Artigo And strLastCodeArm = isiDocLin.Armazem Then

                                    If isiDocLin.NumeroSerie <> "" Then

                                        DocNxtLinArtUpdate(oDoc, intNumeroLinhaInserida, dblQuantidade)
                                        oResult = DocNxtLinNumSerieAdd(oDoc, isiDocLin.NumeroSerie, intNumeroLinhaInserida, isiDocLin.Artigo, isiDocLin.Armazem)
                                        ' The quantity taken is subtracted from the input line.
                                        ' For example, Quantidade 3 with dblQuantidade 3 leaves 0,
                                        ' which lets z move on below.
                                        isiDocLin.Quantidade = isiDocLin.Quantidade - dblQuantidade

                                    ElseIf isiDocLin.NossoLote <> "" Then

                                        DocNxtLinArtUpdate(oDoc, intNumeroLinhaInserida, dblQuantidade)
                                        oResult = DocNxtLinLotesAdd(oDoc, isiDocLin.NossoLote, isiDocLin.VossoLote, isiDocLin.Artigo, isiDocLin.Armazem, intNumeroLinhaInserida, dblQuantidade, isiDocLin.DataValidadeLote, isidoc)
                                        isiDocLin.Quantidade = isiDocLin.Quantidade - dblQuantidade

                                    Else
                                        ' Same article and warehouse but neither serial nor lot: a
                                        ' separate document line is added.
                                        oResult = DocNxtLinArtAdd(isidoc.Header.TipoMovimento, oDoc, oDocOriginal, isiDocLin, dblQuantidade, intNumeroLinhaInserida)
                                    End If

                                Else

                                    ' A different article or warehouse starts a new document line,
                                    ' followed by its lot and then its serial number, each only if
                                    ' the previous step succeeded.
                                    oResult = DocNxtLinArtAdd(isidoc.Header.TipoMovimento, oDoc, oDocOriginal, isiDocLin, dblQuantidade, intNumeroLinhaInserida)
                                    If oResult.Tipo = Library.Result.EnumResultType.Sucesso Then
                                        oResult = DocNxtLinLotesAdd(oDoc, isiDocLin.NossoLote, isiDocLin.VossoLote, isiDocLin.Artigo, isiDocLin.Armazem, intNumeroLinhaInserida, dblQuantidade, isiDocLin.DataValidadeLote, isidoc)
                                    End If

                                    If oResult.Tipo = Library.Result.EnumResultType.Sucesso Then
                                        oResult = DocNxtLinNumSerieAdd(oDoc, isiDocLin.NumeroSerie, intNumeroLinhaInserida, isiDocLin.Artigo, isiDocLin.Armazem)
                                    End If
                                End If

                            End If

                            ' Every article line, whatever its quantity, becomes the reference for
                            ' merging with the next line.
                            strLastCodeArt = isiDocLin.Artigo
                            strLastCodeArm = isiDocLin.Armazem
                            intNumeroLinhaUltima = isiDocLin.NumeroDaLinha

                        End If

                        ' Records which document line this input line ended up in, so callers can
                        ' map input lines to inserted lines.
                        isiDocLin.NumeroDaLinhaIns = intNumeroLinhaInserida

                        ' z advances only once the line's Quantidade is zero or less; a line still
                        ' holding a positive quantity is processed again on the next pass.
                        If isiDocLin.Quantidade <= 0 Then
                            z = z + 1
                        End If
                        ' Any result type other than 0 ends the loop.
                        If oResult.Tipo <> 0 Then Exit While
                    End While

                End If

                If Not IsNothing(mSysLog) Then mSysLog.WriteEntry(mSysLogId & " InsertFromIsiDoc Ajustes", Library.Logger.LogEntryType.Analise, mSysLogWrite)

                ' The rebate is turned into extra header discount as a percentage of the validated
                ' total with VAT. For example, Abatimentos 10 on a total of 200 adds 10*100/200 =
                ' 5 to DescontoCabecalho.
                If isidoc.Header.Abatimentos > 0 Then
                    oPos = oDoc.Validar
                    oDoc.cab.DescontoCabecalho = oDoc.cab.DescontoCabecalho + ((isidoc.Header.Abatimentos * 100) / oDoc.TotalDocumentoComIVA)
                End If

                ' The type and message from the total adjustment replace the current result, so a
                ' failed adjustment blocks finalization.
                If isidoc.Header.SaftAjustaTotais AndAlso oResult.Tipo = Library.Result.EnumResultType.Sucesso Then
                    oResultAjustaTotal = DocNxtAjustaTotais(oDoc, isidoc)
                    oResult.Tipo = oResultAjustaTotal.Tipo
                    oResult.Mensagem = oResultAjustaTotal.Mensagem
                End If

                If Not IsNothing(mSysLog) Then
                    mSysLog.WriteEntry(mSysLogId & " InsertFromIsiDoc Finalizar", Library.Logger.LogEntryType.Analise, mSysLogWrite)
                    ' The logger is lent to the API only around finalization and is taken back
                    ' right after.
                    mXGCOApi.DefineSysLog(mSysLog, mSysLogId, mSysLogWrite)
                End If

                If oResult.Tipo = Library.Result.EnumResultType.Sucesso Then

                    ' Finalization receives the Origem decided above, whether the document is new,
                    ' and the caller's Finaliza flag.
                    oResult = mXGCOApi.DocComercialFinalizar(oDoc, isidoc.Header.Origem, isNewDoc, isidoc.Header.Finaliza)
                    ' Number, year and series are copied back even when finalization failed;
                    ' CriouDocumento is set only on success.
                    isidoc.Header.NossoNoDocumento = oDoc.cab.NossoNoDocumento
                    isidoc.Header.Ano = oDoc.cab.Ano
                    isidoc.Header.Serie = oDoc.cab.Serie

                    If oResult.Tipo = Library.Result.EnumResultType.Sucesso Then
                        isidoc.Header.CriouDocumento = True
                    End If

                End If

                If Not IsNothing(mSysLog) Then
                    mXGCOApi.DefineSysLog(Nothing, "", False)
                    mSysLog.WriteEntry(mSysLogId & " InsertFromIsiDoc Contabilistico", Library.Logger.LogEntryType.Analise, mSysLogWrite)
                End If

                ' The accounting document is created only after a successful finalization and when
                ' the header asks for it.
                If oResult.Tipo = Library.Result.EnumResultType.Sucesso Then

                    If isidoc.Header.GeraMovContabilistico Then
                        oResult = mXGCOApi.DocumentoContabilisticoCriar(oDoc)
                        If oResult.Tipo = Library.Result.EnumResultType.Sucesso Then
                            isidoc.Header.CriouDocContabilistico = True
                        End If
                    End If
                End If

                If Not IsNothing(mSysLog) Then
                    mXGCOApi.DefineSysLog(Nothing, "", False)
                    mSysLog.WriteEntry(mSysLogId & " InsertFromIsiDoc Contabilistico Fim,  Criou " & isidoc.Header.CriouDocContabilistico.ToString & " RES-> " & oResult.Mensagem, Library.Logger.LogEntryType.Analise, mSysLogWrite)
                End If

                If oResult.Tipo = Library.Result.EnumResultType.Sucesso Then
                    If isidoc.Header.Imprime Then

                    End If

                End If

            End If

            ' isidoc.Res mirrors the result only when no exception occurred; the Catch path
            ' updates only the returned Result.
            isidoc.Res.Tipo = oResult.Tipo
            isidoc.Res.Mensagem = oResult.Mensagem

        Catch ex As Exception

            ' Exceptions are turned into an Erro result whose message includes the inner
            ' exception's message when one exists.
            oResult.Tipo = Library.Result.EnumResultType.Erro
            oResult.Mensagem = "DocumentoComercial::InsertFromIsiDoc Erro: " & ex.Message

            If IsNothing(ex.InnerException) = False Then
                oResult.Mensagem = oResult.Mensagem & vbNewLine & ex.InnerException.Message
            End If

        Finally

            ' The API document is released in every case, whether the method succeeded, failed or
            ' threw.
            mXGCOApi.GenericReleaseApiObject(oDoc)
            mXGCOApi.GenericReleaseApiObject(oLin)

        End Try

        ' A non-empty adjustment message is appended to the returned message on every path,
        ' including after an exception.
        If oResultAjustaTotal.Mensagem.Length > 0 Then
            oResult.Mensagem = oResult.Mensagem & vbNewLine & oResultAjustaTotal.Mensagem
        End If

        ' Logs the final message on exit when a logger is set.
        If Not IsNothing(mSysLog) Then mSysLog.WriteEntry(mSysLogId & " InsertFromIsiDoc Saida " & oResult.Mensagem, Library.Logger.LogEntryType.Analise, mSysLogWrite)

        Return oResult

    End Function

#End Region


End Class
