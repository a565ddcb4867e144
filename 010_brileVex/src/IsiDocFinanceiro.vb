Imports evbeVia

''' <summary>
''' A receipt for the ERP: its header, the documents it settles as lines, and Inserir, which builds
''' it through the API's financial document (DocFinanceiroAlocar) and its lines
''' (DocFinanceiroLinhaAlocar). On success the header holds the number, series and year given.
''' </summary>
Public Class IsiDocFinanceiro
    ''' <summary>
    ''' The API wrapper given to the constructor; every API object this class allocates is also
    ''' released through it.
    ''' </summary>
    Private mXGCOApi As BaseXGCOApi

    Public ReadOnly Property Header As New VelvovoDocFinancHeader
    Public ReadOnly Property Lines As New List(Of IsiDocFinancLine)

    Public Sub New(ByVal xApi As BaseXGCOApi)
        mXGCOApi = xApi
    End Sub

    ''' <summary>
    ''' The result starts as success and becomes an error only through the checks or the Catch
    ''' below, so a receipt with no lines still goes on to Validar and Inserir.
    ''' </summary>
    Public Function Inserir() As Result
        Dim res As New Result(Result.EnumResultType.Sucesso, String.Empty)
        Dim oDoc As Object = Nothing
        Dim oLin As Object = Nothing

        Try
            oDoc = mXGCOApi.DocFinanceiroAlocar()
            ' A Return here or at the line allocation below still runs the Finally block, so the
            ' document object is released on every path.
            If IsNothing(oDoc) Then Return mXGCOApi.Estado()

            With Header
                oDoc.Cab.TipoDocumento = .TipoDocumento
                oDoc.Cab.Sector = .Sector
                oDoc.Cab.Serie = .Serie
                oDoc.Cab.Data = .Data
                oDoc.Cab.TipoTerceiro = .TipoTerceiro
                oDoc.Cab.Terceiro = .Terceiro
                oDoc.Cab.ModoDePagamento = .ModoDePagamento
                oDoc.Cab.BancoEmpresa = .BancoEmpresa
                oDoc.Cab.AgenciaEmpresa = .AgenciaEmpresa
                oDoc.Cab.ContaBncEmpresa = .ContaBncEmpresa
                oDoc.Cab.NumeroDocumento = .NumeroDocumento
            End With

            ' One API line per settled document.
            For Each l As IsiDocFinancLine In Lines
                oLin = mXGCOApi.DocFinanceiroLinhaAlocar()
                ' When a line cannot be allocated, the lines already added stay in oDoc, and the
                ' receipt is neither validated nor inserted.
                If IsNothing(oLin) Then Return mXGCOApi.Estado()

                oLin.TipoDocumentoLiq = l.TipoDocumentoLiq
                oLin.NumeroDocumentoLiq = l.NumeroDocumentoLiq
                oLin.SerieDoLiquidado = l.SerieDoLiquidado
                oLin.AnoDoLiquidado = l.AnoDoLiquidado
                oLin.ValorPago = l.ValorPago
                oLin.ValorDesconto = l.ValorDesconto

                oDoc.AdicionaLinha(oLin)
                mXGCOApi.GenericReleaseApiObject(oLin)
                ' Clearing the reference keeps Finally from releasing the same line twice; Finally
                ' only releases a line left over when an exception hits between allocation and
                ' release.
                oLin = Nothing
            Next

            ' OrElse means Inserir runs only when Validar returned 0; a nonzero value from either
            ' one makes an error, and the header is then left unchanged.
            If oDoc.Validar() <> 0 OrElse oDoc.Inserir() <> 0 Then
                res.Tipo = Result.EnumResultType.Erro
                res.Mensagem = "IsiDocFinanceiro::Inserir Erro: " & oDoc.UltimaMensagem
            Else
                ' Copies back what the API assigned, so the caller reads the final number, series
                ' and year from Header.
                Header.NumeroDocumento = oDoc.Cab.NumeroDocumento
                Header.Serie = oDoc.Cab.Serie
                Header.Ano = oDoc.Cab.Ano
            End If

        Catch ex As Exception
            res.Tipo = Result.EnumResultType.Erro
            res.Mensagem = "IsiDocFinanceiro::Inserir Erro: " & ex.Message
            If Not IsNothing(ex.InnerException) Then res.Mensagem &= vbNewLine & ex.InnerException.Message
        Finally
            If Not IsNothing(oLin) Then mXGCOApi.GenericReleaseApiObject(oLin)
            mXGCOApi.GenericReleaseApiObject(oDoc)
        End Try

        Return res
    End Function

End Class
