' Copies the serial numbers of one commercial-document line from the source document into the API
' document object. For each serial entry whose line ID matches, it allocates an API serial line,
' fills it, ties it to the given line number, adds it to the document and releases it; failures
' become an error Result.
Imports evbeVia
Imports evbeVia.XMLExtensions

Imports evbeVia.Enumeracoes

Partial Public Class DocumentoComercial

#Region "Números de série - automático e manual"

    ''' <summary>
    ''' Adiciona ao documento da API os números de série da linha
    ''' </summary>
    Private Function NumerosSerieLinhaFromIsiToApi(ByVal oDoc As Object, ByVal isidoc As IsiDocComercial, ByVal ln As IsiDocComLine, ByVal iNumLinDocCom As Integer) As Result

        Dim lisOriginais As List(Of IsiNumSerieLinha)

        ' Starts as success, so a line with no matching serials returns success.
        NumerosSerieLinhaFromIsiToApi = New Result(Result.EnumResultType.Sucesso, String.Empty)
        Dim oLin As Object = Nothing
        Dim pos As Integer = 0

        Try

            ' Matches on the line's unique ID, so only this line's serials are added.
            lisOriginais = (From lin As IsiNumSerieLinha In isidoc.NumerosSerie
                            Where lin.LineUniqueid = ln.UniqueID
                            ).ToList()

            For Each LinN As IsiNumSerieLinha In lisOriginais

                oLin = mXGCOApi.DocComercialLinhaNumSeriesAlocar()

                ' A failed allocation returns the API's state at once, and serials already added
                ' stay in the document.
                If Not IsNothing(oLin) Then

                    oLin.NumeroLinhaDocComercial = iNumLinDocCom

                    oLin.campos("Artigo") = LinN.Artigo
                    oLin.campos("Armazem") = LinN.Armazem
                    oLin.campos("Noserie") = LinN.NumSerie
                    oLin.TipoDeLinha = 1

                    pos = oDoc.AdicionaNumeroSerie(oLin)
                    ' GENERICO
                    mXGCOApi.GenericReleaseApiObject(oLin)
                    ' Cleared after release so Finally only releases an object left over from an
                    ' exception.
                    oLin = Nothing

                Else
                    ' Deu erro ao pedir o objeto
                    Return mXGCOApi.Estado()
                End If

            Next

        Catch ex As Exception
            NumerosSerieLinhaFromIsiToApi.Tipo = Result.EnumResultType.Erro
            NumerosSerieLinhaFromIsiToApi.Mensagem = "DocumentoComercial::NumerosSerieLinhaFromIsiToApi Erro: " & ex.Message
            If Not IsNothing(ex.InnerException) Then NumerosSerieLinhaFromIsiToApi.Mensagem = NumerosSerieLinhaFromIsiToApi.Mensagem & vbCrLf & ex.InnerException.Message

        Finally
            If Not IsNothing(oLin) Then
                mXGCOApi.GenericReleaseApiObject(oLin)
            End If
        End Try

    End Function

#End Region

End Class
