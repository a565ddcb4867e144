' Adds serial-number entries to the lines of a commercial document object, reconciles its
' tax-inclusive total with the header gross total, and wraps loading, releasing and deleting
' documents through mXGCOApi. Each serial entry goes through the same cycle: allocate an object
' from mXGCOApi, fill in the line number, article, warehouse and serial, add it to the document,
' then release it in a Finally block. A failed allocation is reported through mXGCOApi.Estado, and
' exceptions become Result values of type Exception rather than being rethrown. Objects returned
' by Load are meant to be handed to Release once the caller is done with them.
Imports System.Xml.Serialization
Imports evbeVia
Imports System.Data.OleDb

Partial Public Class DocumentoComercial

    Private Function DocNxtLinNumSerieAdd(ByVal oDoc As Object, ByVal sNumSerie As String, _
                                 ByVal iNumLinDocCom As Integer, _
                                 ByVal sArtigo As String, ByVal sArmazem As String) As Result
        Dim res As New Result(Result.EnumResultType.Ok, "")
        Dim iLD As Integer


        ' An empty serial means there is nothing to record, so the Ok result is returned without
        ' allocating anything.
        If sNumSerie = "" Then
            Return res
        End If

        Dim oNumSerie As Object = mXGCOApi.DocComercialLinhaNumSeriesAlocar()

        If Not (IsNothing(oNumSerie)) Then
            Try
            oNumSerie.NumeroLinhaDocComercial = iNumLinDocCom
            oNumSerie.campos.Artigo = sArtigo
            oNumSerie.campos.Armazem = sArmazem
            oNumSerie.campos.Noserie = sNumSerie
            oNumSerie.TipoDeLinha = 1


            iLD = oDoc.AdicionaNumeroSerie(oNumSerie)
            Finally
            ' Each allocated serial object is released once it has been added, or when adding it fails.
            mXGCOApi.GenericReleaseApiObject(oNumSerie)
            End Try
        Else
            ' When allocation yields Nothing, the API's own status replaces the Ok result.
            res = mXGCOApi.Estado()

        End If

        Return res



    End Function

    Private Function DocNxtLinNumSerieLinearAdd(ByVal isidoc As VelvovoDocComercial, ByVal ln As VelvovoDocComLine, _
                                                ByVal oDoc As Object, _
                                                ByVal iNumLinDocCom As Integer) As Result
        Dim res As New Result(Result.EnumResultType.Ok, "")

        Try
            ' A null LotsNumSer table leaves the result Ok with no serials added.
            If Not IsNothing(isidoc.LotsNumSer) Then
                Dim oNumSerie As Object
                Dim iLD As Integer

                ' Keeps only rows for this picking line that carry a non-empty serial, so blank
                ' serials are never added; for example, IdLinhaPicagem 7 gives "Linha_Id=7 AND
                ' NumeroSerie<>''".
                Dim sConds As String = "Linha_Id=" & ln.IdLinhaPicagem & " AND NumeroSerie<>''"
                Dim rowsLineByLineNumSerie() As DataRow = isidoc.LotsNumSer.Select(sConds)

                For Each l As DataRow In rowsLineByLineNumSerie
                    oNumSerie = mXGCOApi.DocComercialLinhaNumSeriesAlocar()

                    If Not (IsNothing(oNumSerie)) Then
                        Try
                        oNumSerie.NumeroLinhaDocComercial = iNumLinDocCom
                        oNumSerie.campos.Artigo = ln.Artigo
                        oNumSerie.campos.Armazem = ln.Armazem
                        oNumSerie.campos.Noserie = GcHlpDb.NotNull(l("NumeroSerie"), "")
                        oNumSerie.TipoDeLinha = 1

                        iLD = oDoc.AdicionaNumeroSerie(oNumSerie)
                        Finally
                        mXGCOApi.GenericReleaseApiObject(oNumSerie)
                        End Try
                    Else
                        res = mXGCOApi.Estado()
                        ' The first failed allocation stops the loop, so serials already added
                        ' stay on the document and the remaining rows are skipped.
                        Exit For
                    End If
                Next

            End If
        Catch ex As Exception
            ' Exceptions from the Select filter or the API calls are folded into the result along
            ' with any inner message, so callers must inspect Tipo.
            res.Tipo = Result.EnumResultType.Exception
            res.Mensagem = "DocumentoComercial::DocNxtLinNumSerieLinearAdd Erro: " & ex.Message()
            If Not IsNothing(ex.InnerException) Then
                res.Mensagem &= vbNewLine & ex.InnerException.Message()
            End If
        End Try

        Return res

    End Function

    Private Function DocNxtAjustaTotais(ByVal oDoc As Object, ByVal isidoc As VelvovoDocComercial) As Result
        Dim res As New Result(Result.EnumResultType.Ok, String.Empty)
        Dim iValidar As Long = 0
        Dim ajuste As Double

        Try
            ' The document is validated before its total is compared and again after each change,
            ' so every comparison reads the total that follows the latest Validar call.
            iValidar = oDoc.Validar
            If isidoc.Header.SaftDocTotGrossTotal <> oDoc.TotalDocumentoComIVA Then  ' (1.1.4.AR-06)
                ' Shortfall case: an adjustment line covers the gap; for example, a total of 98.50
                ' against a gross of 100.00 adds a line of 1.50.
                If oDoc.TotalDocumentoComIVA < isidoc.Header.SaftDocTotGrossTotal Then
                    ajuste = isidoc.Header.SaftDocTotGrossTotal - oDoc.TotalDocumentoComIVA
                    res = DocNxtLinAjusteAdd(oDoc, "Ajuste de valor", ajuste)
                End If
                If oDoc.TotalDocumentoComIVA > isidoc.Header.SaftDocTotGrossTotal Then
                    ajuste = oDoc.TotalDocumentoComIVA - isidoc.Header.SaftDocTotGrossTotal
                    ' Excess case: the header discount grows by the excess as a percentage of the
                    ' current total; for example, 102 against 100 adds 2*100/102, about 1.96
                    ' points. If that overshoots below the gross, the remaining gap is filled with
                    ' an adjustment line.
                    oDoc.cab.DescontoCabecalho += (ajuste * 100) / oDoc.TotalDocumentoComIVA
                    iValidar = oDoc.Validar

                    If oDoc.TotalDocumentoComIVA < isidoc.Header.SaftDocTotGrossTotal Then
                        ajuste = isidoc.Header.SaftDocTotGrossTotal - oDoc.TotalDocumentoComIVA
                        res = DocNxtLinAjusteAdd(oDoc, "Ajuste de valor", ajuste)
                    End If
                End If

                iValidar = oDoc.Validar
                ' Once totals differed, the message is overwritten with both totals for tracing,
                ' even when Tipo stays Ok, and this replaces any message from DocNxtLinAjusteAdd.
                res.Mensagem = "TotComIva Next " & oDoc.TotalDocumentoComIVA.ToString() & " TotComIva Saft " & isidoc.Header.SaftDocTotGrossTotal.ToString()
            End If

        Catch ex As Exception
            res.Tipo = Result.EnumResultType.Exception
            res.Mensagem = "DocumentoComercial::DocNxtAjustaTotais Erro: " & ex.Message()
            If Not IsNothing(ex.InnerException) Then
                res.Mensagem &= vbNewLine & ex.InnerException.Message()
            End If
        End Try

        Return res
    End Function


    Function Load(ByVal Tipodoc As String, ByVal NumDoc As Int64, ByVal Serie As String, ByVal Ano As Integer, ByRef result As Result) As Object

        Dim res As New Result(Result.EnumResultType.Ok, String.Empty)
        Dim enc As Object = Nothing
        enc = mXGCOApi.DocComercialLer(Tipodoc, NumDoc, Serie, Ano)
        If IsNothing(enc) Then
            ' Only a Nothing document sets the ByRef result, to the API status; on success it is
            ' left untouched, so callers should test the returned object.
            result = mXGCOApi.Estado
        End If
        Return enc
    End Function

    ''' <summary>
    ''' Pairs with Load, giving the document object back to mXGCOApi once it is no longer used.
    ''' </summary>
    Sub Release(ByVal oDoc As Object)
        mXGCOApi.GenericReleaseApiObject(oDoc)
    End Sub

    Function Delete(ByVal Tipodoc As String, ByVal NumDoc As Int64, ByVal Serie As String, ByVal Ano As Integer) As Result
        Return mXGCOApi.DocComercialDelete(Tipodoc, NumDoc, Serie, Ano)
    End Function

    Function Exists(ByVal Tipodoc As String, ByVal NumDoc As Int64, ByVal Serie As String, ByVal Ano As Integer) As Result
        Dim res As New Result(Result.EnumResultType.Ok, String.Empty)
        Return res
    End Function


End Class
