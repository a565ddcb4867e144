Imports evbeVia
Partial Public Class DocumentoComercial
#Region "Lotes,NumerosSerie"


#Region "Lotes"

    ''' <summary>
    ''' Objectivo: Carrega a informação dos Lotes presente no Documento do Gco para o Objecto do ISI
    ''' </summary>
    ''' <param name="oDocApi">Object: Documento do Gco</param>
    ''' <param name="isiDoc">IsiDocComercial: Documento do Isi</param>
    ''' <returns>Result</returns>
    Private Function LotesFromApiToVelvovo(ByRef oDocApi As Object _
                                       , ByRef isiDoc As IsiDocComercial _
                                       ) As Result
        Dim oRet As New Result(Result.EnumResultType.Success, String.Empty)
        Dim i As Integer
        Dim o As IsiLoteLinha = Nothing
        ' oDocApi is late-bound, so a missing member only shows up at run time; it is then caught
        ' below and returned as an error Result.
        Try
            'remover todas as linhas existentes
            isiDoc.Lotes.Clear()
            'existem lotes
            If IsNothing(oDocApi.Lotes) = False Then
                ' The API collection is read with indexes 1 to Count, so it is treated as 1-based.
                ' A Count of 0 skips the loop and leaves isiDoc.Lotes empty.
                For i = 1 To oDocApi.Lotes.Count
                    o = New IsiLoteLinha
                    With o
                        .Armazem = oDocApi.Lotes(i).campos.Armazem
                        .Artigo = oDocApi.Lotes(i).campos.Artigo
                        .CodigoLote = oDocApi.Lotes(i).campos.CodigoLote
                        .DataEntrada = oDocApi.Lotes(i).campos.DataEntrada
                        .DataValidade = oDocApi.Lotes(i).campos.DataValidade
                        .Fornecedor = oDocApi.Lotes(i).campos.Fornecedor
                        ' The line number and quantity are read from the row itself, while the
                        ' other fields come from its campos.
                        .NumeroLinhaDocComercial = oDocApi.Lotes(i).NumeroLinhaDocComercial
                        .QuantidadeMovimentada = oDocApi.Lotes(i).QuantidadeMovimentada
                        .VossoLote = oDocApi.Lotes(i).campos.VossoLote
                    End With
                    'adiciona o lote a colecção
                    isiDoc.Lotes.Add(o)
                Next
            End If
        Catch ex As Exception
            ' Rows added before the failure stay in isiDoc.Lotes because the clear already ran, so
            ' callers must check Tipo rather than the collection.
            oRet.Tipo = Result.EnumResultType.Error
            oRet.Mensagem = "DocumentoComercial::LotesFromApiToIsi Erro: " & ex.Message
            If IsNothing(ex.InnerException) = False Then
                ' The inner exception's message goes on its own line after the outer one.
                oRet.Mensagem = oRet.Mensagem & vbNewLine & ex.InnerException.Message
            End If
        End Try

        Return oRet
    End Function

#End Region

#Region "NumerosSerie"

    ''' <summary>
    ''' Objectivo: Carrega a informação dos NumerosSerie presente no Documento do Gco para o Objecto do ISI
    ''' </summary>
    ''' <param name="oDocApi">Object: Documento do Gco</param>
    ''' <param name="isiDoc">IsiDocComercial: Documento do Isi</param>
    ''' <returns>Result</returns>
    Private Function NumerosSerieFromApiToVelvovo(ByRef oDocApi As Object _
                                              , ByRef isiDoc As IsiDocComercial _
                                              ) As Result
        Dim oRet As New Result(Result.EnumResultType.Success, String.Empty)
        Dim i As Integer
        Dim o As IsiNumSerieLinha = Nothing
        Try
            'remover todas as linhas existentes
            isiDoc.NumerosSerie.Clear()
            'existem números de série
            If IsNothing(oDocApi.NumerosSerie) = False Then
                ' This uses the same 1-based read as the batch rows, and no rows leaves
                ' NumerosSerie empty.
                For i = 1 To oDocApi.NumerosSerie.Count
                    o = New IsiNumSerieLinha
                    With o
                        .Armazem = oDocApi.NumerosSerie(i).campos.Armazem
                        .Artigo = oDocApi.NumerosSerie(i).campos.Artigo
                        ' The serial number is read from campos.Noserie.
                        .NumSerie = oDocApi.NumerosSerie(i).campos.Noserie
                        .NumeroLinhaDocComercial = oDocApi.NumerosSerie(i).NumeroLinhaDocComercial
                    End With
                    'adiciona o número de série a colecção
                    isiDoc.NumerosSerie.Add(o)
                Next
            End If
        Catch ex As Exception
            ' A partial NumerosSerie list may remain after an error.
            oRet.Tipo = Result.EnumResultType.Error
            oRet.Mensagem = "DocumentoComercial::NumerosSerieFromApiToIsi Erro: " & ex.Message
            If IsNothing(ex.InnerException) = False Then
                oRet.Mensagem = oRet.Mensagem & vbNewLine & ex.InnerException.Message
            End If
        End Try

        Return oRet
    End Function

#End Region


#End Region

End Class
