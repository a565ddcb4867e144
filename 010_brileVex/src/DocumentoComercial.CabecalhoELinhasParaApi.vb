' Copies a commercial document between a connector-side object (VelvovoDocComercial) and a
' late-bound API document held as Object. Header fields go both ways; lines and their lots go only
' towards the API. The header copy fills oDoc.Cab, replaces null or non-positive inputs, calls
' oDoc.Validar, then sets Origem on both sides from the certification and external-numbering
' flags. The line copy adds each line through DocNxtLinLinearAdd and then attaches its lots and
' serial numbers using the same line number. Each function returns a Result that starts as success
' and becomes an error carrying the exception message, plus the inner exception message when there
' is one.
Option Explicit On
Option Strict Off
Imports evbeVia
Imports evbeVia.Constantes
Imports evbeVia.MSDynamicsUtils

Partial Public Class DocumentoComercial

#Region "Campos Privados"

#End Region

#Region "Metodos Privados"

    ''' <summary>
    ''' Option Strict Off lets the late-bound oDoc.Cab members be used here, so a member the API
    ''' object lacks fails only at run time and is reported through the Catch as an error Result.
    ''' </summary>
    Private Function CabecalhoFromVelvovoToApi(oDoc As Object, isidoc As VelvovoDocComercial) As Result
        Dim [oR] As Result = New Result(Result.EnumResultType.Sucesso, "")

        Try

            Dim cab = isidoc.Header

            oDoc.cab.TipoDocumento = cab.TipoDocumento

            oDoc.cab.Sector = cab.Sector
            oDoc.cab.Serie = cab.Serie

            oDoc.cab.Data = cab.Data
            oDoc.cab.NossoNoDocumento = cab.NossoNoDocumento

            oDoc.Cab.CodigoPostalDescarga = cab.CodigoPostalDescarga
            oDoc.Cab.MoradaDescarga = cab.MoradaDescarga
            oDoc.Cab.LocalDescarga = cab.LocalDescarga
            oDoc.Cab.PaisDescarga = cab.PaisDescarga

            oDoc.Cab.Observacoes = cab.Observacoes

            oDoc.Cab.OndeCobrar = cab.OndeCobrar
            oDoc.Cab.OndeEntregarDoc = cab.OndeEntregarDoc
            oDoc.Cab.OndeEnviarDoc = cab.OndeEnviarDoc

            oDoc.cab.TipoTerceiro = cab.TipoTerceiro
            oDoc.cab.Moeda = cab.Moeda
            ' A non-positive exchange rate becomes 1, so 0 and -2.5 are both sent as 1, while 1.08
            ' is kept.
            oDoc.Cab.Cambio = IIf(cab.Cambio <= 0, 1, cab.Cambio)

            oDoc.cab.RegimeIva = cab.RegimeIva
            oDoc.cab.Terceiro = cab.Terceiro
            oDoc.cab.VossoNoDocumento = cab.VossoNoDocumento

            oDoc.cab.DescontoCabecalho = cab.DescontoCabecalho

            oDoc.cab.Vendedor = cab.Vendedor
            oDoc.cab.NumeroContribuinte = cab.NumeroContribuinte
            oDoc.Cab.DataCarga = cab.DataCarga
            oDoc.Cab.HoraCarga = cab.HoraCarga
            oDoc.Cab.IvaIncluido = cab.IVAIncluido
            oDoc.Cab.Matricula = cab.Matricula
            oDoc.Cab.MatriculaReboque = cab.MatriculaReboque

            oDoc.Cab.MeioDeTransporte = cab.MeioDeTransporte
            oDoc.Cab.ModoExpedicao = cab.ModoExpedicao
            oDoc.Cab.TipoPreco = cab.TipoPreco
            oDoc.Cab.Processo = cab.Processo

            ' A Nothing or empty code is sent as 0; any other value is assigned unchanged.
            If IsNothing(cab.DOCREFNUMBERCODE_ORIGINAL) Then
                oDoc.cab.DocRefNumberCodeOriginal = 0
            ElseIf cab.DOCREFNUMBERCODE_ORIGINAL = "" Then
                oDoc.cab.DocRefNumberCodeOriginal = 0
            Else
                oDoc.cab.DocRefNumberCodeOriginal = cab.DOCREFNUMBERCODE_ORIGINAL
            End If

            ' A Nothing value in these optional text fields is sent as an empty string; an empty
            ' string already passes through unchanged.
            oDoc.cab.DocRefNumberOriginal = IIf(IsNothing(cab.DOCREFNUMBER_ORIGINAL), "", cab.DOCREFNUMBER_ORIGINAL)

            oDoc.cab.FEGLNEmpresa = IIf(IsNothing(cab.FEGLNEMPRESA), "", cab.FEGLNEMPRESA)
            oDoc.cab.FEIdDepTerceiro = IIf(IsNothing(cab.FEIDDEPTERCEIRO), "", cab.FEIDDEPTERCEIRO)
            oDoc.cab.FETpDocOutro = IIf(IsNothing(cab.FETPDOCOUTRO), "", cab.FETPDOCOUTRO)

            oDoc.cab.DtPrestacao = IIf(IsNothing(cab.DTPRESTACAO), "", cab.DTPRESTACAO)

            ' This Origem value is provisional and is replaced by the classification below, which
            ' runs after Validar.
            oDoc.origem = cab.Origem

            ' Validar is called only after every header field has been assigned, and before the
            ' certification and credit-note checks read oDoc.
            Dim iRes As Integer = oDoc.Validar
            cab = Nothing

            ' A certified document with external numbering gets Finalizado; a certified one
            ' without it gets Preparacao; any other document gets NaoAplicavel. The same value is
            ' written to isidoc.Header so that CabecalhoFromApiToVelvovo copies back a matching
            ' Origem.
            If oDoc.IsDocumentoCertificacao Then
                If isidoc.Header.NumeracaoExterna Then
                    oDoc.Origem = BaseXGCOApi.NextOrigemDocumento.Finalizado
                    isidoc.Header.Origem = BaseXGCOApi.NextOrigemDocumento.Finalizado
                Else
                    oDoc.origem = BaseXGCOApi.NextOrigemDocumento.Preparacao
                    isidoc.Header.Origem = BaseXGCOApi.NextOrigemDocumento.Preparacao
                End If
            Else
                oDoc.Origem = BaseXGCOApi.NextOrigemDocumento.NaoAplicavel
                isidoc.Header.Origem = BaseXGCOApi.NextOrigemDocumento.NaoAplicavel
            End If

            If oDoc.IsNotaCredito Then
                ' Credit notes get a placeholder text in place of a missing reference or reason;
                ' only Nothing triggers this, so an empty string is passed through.
                oDoc.Cab.Reference = IIf(IsNothing(isidoc.header.DocReference), "Deve indicar a referencia à fatura rectificada.", isidoc.header.DocReference)
                oDoc.Cab.Reason = IIf(IsNothing(isidoc.header.Reason), "Indicar o motivo de crédito.", isidoc.header.Reason)
            End If

        Catch ex As Exception
            ' The method name is prefixed to the message, and an inner exception message, if
            ' present, is appended on a new line.
            [oR].Tipo = Result.EnumResultType.Erro
            [oR].Mensagem = "DocumentoComercial::CabecalhoFromVelvovoToApi Erro: " & ex.Message

            If Not IsNothing(ex.InnerException) Then
                [oR].Mensagem = [oR].Mensagem & vbNewLine & ex.InnerException.Message
            End If

        End Try

        Return [oR]

    End Function

    ''' <summary>
    ''' The reverse of CabecalhoFromVelvovoToApi: copies the API document's header back onto the
    ''' connector header.
    ''' </summary>
    Private Function CabecalhoFromApiToVelvovo(oDoc As Object, isidoc As VelvovoDocComercial) As Result
        Dim [oR] As Result = New Result(Result.EnumResultType.Sucesso, "")

        Try

            With isidoc.Header
                .TipoDocumento = oDoc.Cab.TipoDocumento
                .Sector = oDoc.Cab.Sector
                .Serie = oDoc.Cab.Serie
                .Data = oDoc.Cab.Data
                .NossoNoDocumento = oDoc.Cab.NossoNoDocumento
                ' Ano is read back from the API even though the outbound copy never sets it, so
                ' the connector header receives the year the API holds.
                .Ano = oDoc.Cab.Ano
                .CodigoPostalDescarga = oDoc.Cab.CodigoPostalDescarga
                .MoradaDescarga = oDoc.Cab.MoradaDescarga
                .LocalDescarga = oDoc.Cab.LocalDescarga
                .PaisDescarga = oDoc.Cab.PaisDescarga
                .Observacoes = oDoc.Cab.Observacoes
                .OndeCobrar = oDoc.Cab.OndeCobrar
                .OndeEntregarDoc = oDoc.Cab.OndeEntregarDoc
                .OndeEnviarDoc = oDoc.Cab.OndeEnviarDoc
                .TipoTerceiro = oDoc.Cab.TipoTerceiro
                .Moeda = oDoc.Cab.Moeda
                ' The rate is copied back as the API holds it, so a non-positive input that went
                ' out as 1 returns as 1.
                .Cambio = oDoc.Cab.Cambio
                .RegimeIva = oDoc.Cab.RegimeIva
                .Terceiro = oDoc.Cab.Terceiro
                .VossoNoDocumento = oDoc.Cab.VossoNoDocumento
                .DescontoCabecalho = oDoc.Cab.DescontoCabecalho
                .Vendedor = oDoc.Cab.Vendedor
                .NumeroContribuinte = oDoc.Cab.NumeroContribuinte
                .DataCarga = oDoc.Cab.DataCarga
                .HoraCarga = oDoc.Cab.HoraCarga
                .IVAIncluido = oDoc.Cab.IvaIncluido
                .Matricula = oDoc.Cab.Matricula
                .MatriculaReboque = oDoc.Cab.MatriculaReboque
                .MeioDeTransporte = oDoc.Cab.MeioDeTransporte
                .ModoExpedicao = oDoc.Cab.ModoExpedicao
                .TipoPreco = oDoc.Cab.TipoPreco
                .Processo = oDoc.Cab.Processo
                ' Origem comes from the document object itself, which carries the value set during
                ' the outbound classification.
                .Origem = oDoc.Origem
            End With

        Catch ex As Exception
            [oR].Tipo = Result.EnumResultType.Erro
            [oR].Mensagem = "DocumentoComercial::CabecalhoFromApiToVelvovo Erro: " & ex.Message
            If Not IsNothing(ex.InnerException) Then
                [oR].Mensagem = [oR].Mensagem & vbNewLine & ex.InnerException.Message
            End If
        End Try

        Return [oR]

    End Function

    ''' <summary>
    ''' Walks isidoc.Lines in order and stops at the first line whose add, lot or serial step does
    ''' not succeed, returning that Result.
    ''' </summary>
    Private Function LinhasFromVelvovoToApi(oDoc As Object, isidoc As VelvovoDocComercial) As Result

        Dim [oR] As New Result(Result.EnumResultType.Sucesso, "")
        Dim il As VelvovoDocComLine = Nothing
        Dim iLinha As Long = 0
        ' Passed to DocNxtLinLinearAdd and then to the lot and serial helpers, so all three refer
        ' to the same API line.
        Dim iNumLinDocCom As Integer

        Try

            For Each il In isidoc.Lines

                ' A line with zero quantity is skipped unless UseQuantidadeZero is set; for
                ' example, Quantidade 0 with the flag False adds nothing, while Quantidade 0 with
                ' the flag True is added.
                If il.Quantidade <> 0 Or il.UseQuantidadeZero Then
                    [oR] = DocNxtLinLinearAdd(isidoc.Header.TipoMovimento, oDoc, il, iNumLinDocCom)

                    ' Lots are attached only if the line was added, and serial numbers only if the
                    ' lots step also succeeded.
                    If [oR].Tipo = Result.EnumResultType.Sucesso Then
                        [oR] = LotesLinhaFromVelvovoToApi(oDoc, isidoc, il, iNumLinDocCom)
                    End If

                    If [oR].Tipo = Result.EnumResultType.Sucesso Then
                        [oR] = NumerosSerieLinhaFromIsiToApi(oDoc, isidoc, il, iNumLinDocCom)
                    End If

                    ' A line that failed is not hidden by the lines after it.
                    If [oR].Tipo <> Result.EnumResultType.Sucesso Then Exit For
                End If

            Next

        Catch ex As Exception
            [oR].Tipo = Result.EnumResultType.Erro
            [oR].Mensagem = "DocumentoComercial::LinhasFromVelvovoToApi Erro: " & ex.Message

            If Not IsNothing(ex.InnerException) Then
                [oR].Mensagem = [oR].Mensagem & vbNewLine & ex.InnerException.Message
            End If

        End Try

        Return [oR]

    End Function

    ''' <summary>
    ''' Adds to oDoc every lot whose Linha equals ln.Linha, tagging each one with the API line
    ''' number iNumLinDocCom.
    ''' </summary>
    Private Function LotesLinhaFromVelvovoToApi(oDoc As Object, isidoc As VelvovoDocComercial, ln As VelvovoDocComLine, iNumLinDocCom As Integer) As Result
        Dim [oR] As New Result(Result.EnumResultType.Sucesso, String.Empty)
        Dim oLinLot As Object = Nothing
        Dim id As Integer = 0

        Try

            ' When no lot matches the line, the loop does nothing and the success Result is
            ' returned.
            Dim lst = isidoc.Lotes.Where(Function(x) x.Linha = ln.Linha).ToList

            For Each lote As VelvovoLoteLinha In lst
                ' A fresh API lot object is allocated for each lot. If allocation returns Nothing,
                ' the Result takes mXGCOApi.Estado and the loop moves on to the next lot, so a
                ' later failed allocation replaces an earlier state.
                oLinLot = mXGCOApi.DocComercialLinhaLotesAlocar

                If Not IsNothing(oLinLot) Then
                    oLinLot.campos.CodigoLote = lote.CodigoLote
                    oLinLot.campos.Artigo = lote.Artigo
                    oLinLot.campos.Armazem = lote.Armazem
                    oLinLot.campos.VossoLote = lote.VossoLote
                    oLinLot.campos.DataEntrada = lote.DataEntrada
                    oLinLot.campos.Fornecedor = lote.Fornecedor
                    oLinLot.campos.DataValidade = lote.DataValidade
                    oLinLot.QuantidadeMovimentada = lote.QuantidadeMovimentada
                    oLinLot.NumeroLinhaDocComercial = iNumLinDocCom

                    id = oDoc.AdicionaLote(oLinLot)

                    ' The object is released and cleared right after it is added, so the Finally
                    ' block only releases an object left over by an exception raised while it was
                    ' being filled.
                    mXGCOApi.GenericReleaseApiObject(oLinLot)
                    oLinLot = Nothing
                Else
                    [oR] = mXGCOApi.Estado
                End If
            Next

        Catch ex As Exception
            [oR].Tipo = Result.EnumResultType.Erro
            [oR].Mensagem = "DocumentoComercial::LotesLinhaFromVelvovoToApi Erro: " & ex.Message

            If Not IsNothing(ex.InnerException) Then
                [oR].Mensagem = [oR].Mensagem & vbNewLine & ex.InnerException.Message
            End If

        Finally
            If Not IsNothing(oLinLot) Then mXGCOApi.GenericReleaseApiObject(oLinLot)
        End Try

        Return [oR]

    End Function

#End Region

End Class
