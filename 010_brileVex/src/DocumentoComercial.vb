' Converts between a VelvovoDocComercial model and the commercial-document objects of the
' BaseXGCOApi given to the constructor, to insert, read, delete or just compute a document. Insert
' and read each get an API object, map header and lines across with the conversion methods, and
' release that object in a Finally block. Outcomes travel as Result values whose Tipo is checked
' before each further step. Logger settings are stored separately through DefineSysLog.
Imports evbeVia

Partial Public Class DocumentoComercial
    ''' <summary>
    ''' Shared by every method and set only in the constructor; API objects it hands out are
    ''' returned to it through GenericReleaseApiObject.
    ''' </summary>
    Dim mXGCOApi As BaseXGCOApi
    Public Property CodArtAjustes As String

    Sub New(ByVal xApi As BaseXGCOApi)
        mXGCOApi = xApi
        CodArtAjustes = ""
    End Sub

    ''' <summary>
    ''' Steps run in a fixed order: allocate, header, lines, finalize, accounting document, optional
    ''' reload. Each is guarded by Tipo = Sucesso, so the first failing step's Result skips the rest
    ''' and becomes the returned value.
    ''' </summary>
    Function Sage100cInserir(ByVal isidoc As VelvovoDocComercial, ByVal opcoes As DocComInserirOpcoes) As Result
        ' Se for passado o parametro opcoes.Reload=True vamos fazer reload da informação depois de salvar o documento

        Dim res As New Result(Result.EnumResultType.Sucesso, String.Empty)
        Dim qr As Object = Nothing

        Try
            qr = mXGCOApi.DocComercialAlocar()
            ' If allocation gives Nothing, the API's own status becomes the result, so its message
            ' reaches the caller.
            If IsNothing(qr) Then res = mXGCOApi.Estado()

            If res.Tipo = Result.EnumResultType.Sucesso Then res = CabecalhoFromVelvovoToApi(qr, isidoc)
            If res.Tipo = Result.EnumResultType.Sucesso Then res = LinhasFromVelvovoToApi(qr, isidoc)

            If res.Tipo = Result.EnumResultType.Sucesso Then
                res = mXGCOApi.DocComercialFinalizar(qr, CInt(isidoc.Header.Origem), True, isidoc.Header.Finaliza)
                ' Number, year and series assigned on saving are read back from the object's
                ' header so the caller can locate the document.
                isidoc.Header.NossoNoDocumento = qr.cab.NossoNoDocumento
                isidoc.Header.Ano = qr.cab.Ano
                isidoc.Header.Serie = qr.cab.Serie
                If res.Tipo = Result.EnumResultType.Sucesso Then isidoc.Header.CriouDocumento = True
            End If

            If res.Tipo = Result.EnumResultType.Sucesso Then
                ' Runs only after a successful finalization. A failure here makes the call report
                ' failure even though CriouDocumento is already True.
                If isidoc.Header.GeraMovContabilistico Then
                    res = mXGCOApi.DocumentoContabilisticoCriar(qr)
                    If res.Tipo = Result.EnumResultType.Sucesso Then isidoc.Header.CriouDocContabilistico = True
                End If
            End If


            If res.Tipo = Result.EnumResultType.Sucesso Then
                ' Refreshes isidoc from the saved object: header, lines, lots and serial numbers.
                If opcoes.Reload Then
                    Dim xRes_Cab = CabecalhoFromApiToVelvovo(qr, isidoc)
                    Dim xRes_Linhas = LinhasFromApiToVelvovo(qr, isidoc)
                    Dim xRes_Lotes = LotesFromApiToVelvovo(qr, isidoc)
                    Dim xRes_NumerosSerie = NumerosSerieFromApiToVelvovo(qr, isidoc)

                End If
            End If

            ' Reached only when no exception occurs; after an exception, only the returned Result
            ' carries the error.
            isidoc.Res.Tipo = res.Tipo
            isidoc.Res.Mensagem = res.Mensagem

        Catch Ex As Exception
            res = New Result
            res.Tipo = Result.EnumResultType.Excepcao
            res.Mensagem = ("DocumentoComercial::Inserir Erro: " & Ex.Message)
            If Not IsNothing(Ex.InnerException) Then
                ' The inner exception's message is appended after a CR LF pair.
                res.Mensagem = (res.Mensagem & ("" & (Chr(13) & (Chr(10) & Ex.InnerException.Message))))
            End If
        Finally
            ' Runs on every path, including when allocation failed and qr is Nothing.
            mXGCOApi.GenericReleaseApiObject(qr)
        End Try
        Return res
    End Function

    ''' <summary>
    ''' Status is returned inside resDoc.Res rather than as a separate Result.
    ''' </summary>
    Function Sage100cLer(ByVal Tipodoc As String, ByVal NumDoc As Long, ByVal Serie As String, ByVal Ano As Integer) As VelvovoDocComercial
        Dim resDoc As New VelvovoDocComercial
        Dim qr As Object = Nothing

        Try
            resDoc.Res.Tipo = Result.EnumResultType.Sucesso
            resDoc.Res.Mensagem = ""

            qr = mXGCOApi.DocComercialLer(Tipodoc, NumDoc, Serie, Ano)

            If IsNothing(qr) Then
                Dim lRes As Result = mXGCOApi.Estado()
                resDoc.Res.Tipo = lRes.Tipo
                resDoc.Res.Mensagem = lRes.Mensagem
            Else
                Dim res_Cab = CabecalhoFromApiToVelvovo(qr, resDoc)
                Dim res_Linhas = LinhasFromApiToVelvovo(qr, resDoc)
                Dim res_Lotes = LotesFromApiToVelvovo(qr, resDoc)
                Dim res_NumerosSerie = NumerosSerieFromApiToVelvovo(qr, resDoc)
                ' All four conversions have already run; the first non-success in header, lines,
                ' lots, serial-numbers order is reported, and later ones are not.
                For Each r As Result In {res_Cab, res_Linhas, res_Lotes, res_NumerosSerie}
                    If r.Tipo <> Result.EnumResultType.Sucesso Then
                        resDoc.Res.Tipo = r.Tipo
                        resDoc.Res.Mensagem = r.Mensagem
                        Exit For
                    End If
                Next
            End If

        Catch ex As Exception
            resDoc.Res.Tipo = Result.EnumResultType.Excepcao
            resDoc.Res.Mensagem = "DocumentoComercial::Sage100cLer Erro: " & ex.Message
            If Not IsNothing(ex.InnerException) Then resDoc.Res.Mensagem += vbCrLf + ex.InnerException.Message
        Finally
            mXGCOApi.GenericReleaseApiObject(qr)
        End Try
        Return resDoc
    End Function

    Function Sage100cRemover(ByVal Tipodoc As String, ByVal NumDoc As Long, ByVal Serie As String, ByVal Ano As Integer) As Result
        Dim res As New Result(Result.EnumResultType.Sucesso, String.Empty)

        Try
            ' No API object is held here, so nothing needs releasing.
            res = mXGCOApi.DocComercialDelete(Tipodoc, NumDoc, Serie, Ano)
        Catch ex As Exception
            res.Tipo = Result.EnumResultType.Excepcao
            res.Mensagem = "DocumentoComercial::Sage100cRemover Erro: " & ex.Message
            If Not IsNothing(ex.InnerException) Then res.Mensagem += vbCrLf + ex.InnerException.Message
        End Try
        Return res
    End Function

    Private mSysLog As evbeVia.Logger = Nothing
    Private mSysLogId As String = String.Empty
    ''' <summary>
    ''' These three are replaced together by DefineSysLog.
    ''' </summary>
    Private mSysLogWrite As Boolean = False

    Sub DefineSysLog(ByVal lg As evbeVia.Logger, ByVal id As String, ByVal debug As Boolean)
        mSysLog = lg
        mSysLogId = id
        mSysLogWrite = debug
    End Sub

    ''' <summary>
    ''' Lines are built with DocNxtLinesBuild instead of LinhasFromVelvovoToApi, and the document is
    ''' never finalized.
    ''' </summary>
    Function CalculateFromVelvovoDoc(ByVal isidoc As VelvovoDocComercial) As Object

        ' Apenas para executar o calculo de valores de um documento e passar para uma instancia de documento
        Dim qr As Object = Nothing

        Try
            qr = mXGCOApi.DocComercialAlocar()
            Dim res As Result
            If IsNothing(qr) Then res = mXGCOApi.Estado()
            res = CabecalhoFromVelvovoToApi(qr, isidoc)
            If res.Tipo = Result.EnumResultType.Sucesso Then
                res = DocNxtLinesBuild(qr, isidoc)
            End If

        Catch ex As Exception

        End Try

        ' The object is returned without being released, so it passes to the caller; after an
        ' exception it is whatever qr held then.
        Return qr

    End Function

End Class
