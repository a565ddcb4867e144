' Builds a transfer document in the commercial management API from the lines of a source document,
' and deletes the documents it created. The constructor reads an INI file once. It pushes the
' database connection into the HelpDb settings and keeps the API credentials, the central
' warehouse, a name marker and the transfer document type, series and sector in fields. ExecutePut
' reads the source header and lines and deletes any documents previously created for the same
' source. It then builds a transfer from article lines whose stock in the third party's warehouse
' covers the quantity, inserts it and records the source-to-created link in a tracking table.
' ExecuteDelete walks that tracking table to delete the created documents and their rows. Both
' entry points share one API object, which ApiInicializar creates on first use and logs in again
' on every call, and ApiFinalizar terminates it in each Finally block.
Imports evbeVia

Imports brileVex

''' <summary>
''' Callers construct it with an INI path and then call ExecutePut or ExecuteDelete; each of these
''' opens and ends the API session itself, so no other call order is required.
''' </summary>
Public Class DevGuiaTransporteFornecedor


    ''' <summary>
    ''' Path of the INI file; it is read only in the constructor.
    ''' </summary>
    Private mFichConfig As String = String.Empty
    ''' <summary>
    ''' Created by ApiInicializar on first use and kept for the life of the instance; ApiFinalizar
    ''' terminates the session but leaves the object set, so the next call reuses it and logs in
    ''' again.
    ''' </summary>
    Private mApiXGCO As BaseXGCOApi
    ''' <summary>
    ''' Rebuilt over mApiXGCO after each successful initialisation, so it always wraps the current
    ''' API object.
    ''' </summary>
    Private mDocCom As DocumentoComercial = Nothing

    'Detalhes da ConfiguraçÃo Carregados do Ficheiro de Configuração do Alexandria
    Private mApiEmpresa As String = String.Empty
    Private mApiUser As String = String.Empty
    ''' <summary>
    ''' The password is held here already decrypted once the constructor has run.
    ''' </summary>
    Private mApiPass As String = String.Empty
    ''' <summary>
    ''' Application folder handed to the API; ApiInicializar appends a trailing backslash the first
    ''' time it creates the API object.
    ''' </summary>
    Private mApiPercursoApp As String = String.Empty
    Private mApiPercursoLog As String = String.Empty


    'Armazens
    Private mArmazemCentral As String = String.Empty

    'Campo Livre subblimados
    Private mCpLivreSublimados As String = String.Empty

    'Tipo Dodumento Transferência
    Private mTransfDocTipo As String = String.Empty
    ''' <summary>
    ''' Type, series and sector are parsed from one comma-separated setting; ExecutePut refuses to
    ''' run while any of the three is empty.
    ''' </summary>
    Private mTransfDocSerie As String = String.Empty
    Private mTransfDocSetor As String = String.Empty

    ''' <summary>
    ''' Reads the three INI sections in order: connection, API and transfer settings; missing
    ''' transfer settings leave the fields empty rather than failing here.
    ''' </summary>
    Public Sub New(ByVal FichConfiguracao As String)

        mFichConfig = FichConfiguracao

        Dim Encripta = New Encriptacao
        Dim oFicheiro = New IniFile(mFichConfig)
        Dim Servidor = oFicheiro.Read("Servidor", "Ligação")
        Dim Empresa = oFicheiro.Read("Empresa", "Ligação")
        Dim Username = oFicheiro.Read("Username", "Ligação")
        Dim PassWord = oFicheiro.Read("PassWord", "Ligação")
        ' These connection values are set through the HelpDb type name rather than per instance,
        ' so the last constructor to run decides where every later HelpDb query goes.
        HelpDb.DbServer = Servidor
        HelpDb.DbDataBase = Empresa
        HelpDb.DbUserId = Username
        ' Only the password is stored encrypted in the file and is decrypted before use.
        HelpDb.DbPassword = Encripta.Desencripta(PassWord)

        mApiEmpresa = oFicheiro.Read("Empresa", "Api Next")
        mApiUser = oFicheiro.Read("Login", "Api Next")
        mApiPass = oFicheiro.Read("password", "Api Next")
        ' Decryption is attempted only when a value was actually read.
        If Not IsNothing(mApiPass) Then mApiPass = Encripta.Desencripta(mApiPass)
        mApiPercursoApp = oFicheiro.Read("PercWindows", "Api Next")
        mApiPercursoLog = oFicheiro.Read("perclog", "Api Next")

        mCpLivreSublimados = oFicheiro.Read("CpLivreSublimados", "Guias Transporte Fornecedor")
        ' Stored upper-cased and trimmed because ArtigoSublimado compares it with the upper-cased
        ' article name; e.g. " sub " becomes "SUB" and matches a name "Camisola Sub".
        If Not IsNothing(mCpLivreSublimados) Then mCpLivreSublimados = mCpLivreSublimados.ToUpper().Trim

        ' Code placed as the third party of every transfer that ExecutePut creates.
        mArmazemCentral = oFicheiro.Read("ArmazemCentral", "Guias Transporte Fornecedor")

        Dim conf = oFicheiro.Read("Transferencia", "Guias Transporte Fornecedor")
        If Not IsNothing(conf) AndAlso conf.Trim.Length > 0 Then
            ' Expected order is type, series, sector, e.g. "TR, A, 1" gives "TR", "A" and "1";
            ' empty entries are dropped before counting, so "TR,,A" yields two items and leaves
            ' all three fields empty, while items past the third are ignored.
            Dim conf_items = conf.Split({","c}, StringSplitOptions.RemoveEmptyEntries)
            If conf_items.Length >= 3 Then
                mTransfDocTipo = conf_items(0).Trim
                mTransfDocSerie = conf_items(1).Trim
                mTransfDocSetor = conf_items(2).Trim
            End If
        End If

    End Sub

    ''' <summary>
    ''' Deletes each document recorded in the tracking table for the given source, in row order, and
    ''' removes a tracking row only after its document was deleted; the first failure stops the
    ''' loop, leaving that row and the later ones for another run.
    ''' </summary>
    Public Function ExecuteDelete(ByRef pIn As SdkInDevGuiaTransporteFornecedor) As SdkOutDevGuiaTransporteFornecedor

        'Preparação do OutPut
        Dim wOut As New SdkOutDevGuiaTransporteFornecedor

        Dim wHeadSql As String = String.Empty

        ' The Finally block runs ApiFinalizar on every exit, including the early Return after a
        ' failed initialisation and the path where no API call was made.
        Try
            'Check Doicumentos a Eliminar
            Dim dtDocsCriados As DataTable = HelpDb.DocsCriadosGetByDocOrig(pIn.TipoDoc, pIn.Serie, pIn.NumDoc, pIn.Ano)
            ' An empty tracking result is reported as an error, not as nothing to do.
            If dtDocsCriados.Rows.Count = 0 Then
                'não existem documentos para processar
                wOut.Result.ResTipo = SdkResult.EnumResultType.error
                wOut.Result.ResMensagem = "Não foram encontrados documentos criados para o documento " & String.Format("{0}-{1}-{2}-{3}.", pIn.TipoDoc, pIn.Serie, pIn.NumDoc, pIn.Ano)
            Else
                'Inicializar api para apagar os documentos identificados.
                Dim res As Result = ApiInicializar()
                If res.Tipo = Result.EnumResultType.erro Then
                    'Erro a inicializar o motor de vendas
                    wOut.Result.ResTipo = SdkResult.EnumResultType.error
                    wOut.Result.ResMensagem = "Surgiram problemas na inicialização da API Sage 100C." & vbNewLine & res.Mensagem
                    Return wOut
                End If
                mDocCom = New DocumentoComercial(mApiXGCO)

                Dim resCriDoc As Result = Nothing
                ' Each row carries the created document's type, number, series and year; null
                ' columns fall back to empty text or zero before the call.
                For Each dr As DataRow In dtDocsCriados.Rows
                    resCriDoc = mDocCom.Delete(HelpDb.NotNull(Of String)(dr("DTDOC"), String.Empty).Trim(),
                                               HelpDb.NotNull(Of Int64)(dr("DTNUM"), 0),
                                               HelpDb.NotNull(Of String)(dr("DTSERIE"), String.Empty).Trim(),
                                               HelpDb.NotNull(Of Int64)(dr("DTANO"), 0))
                    If resCriDoc.Tipo = Result.EnumResultType.erro Then
                        'Erro a eliminar o documento
                        Dim wDoc = String.Format("{0}-{1}-{2}-{3}", HelpDb.NotNull(Of String)(dr("DTDOC"), String.Empty).Trim(),
                                                 HelpDb.NotNull(Of String)(dr("DTSERIE"), String.Empty).Trim(),
                                                 HelpDb.NotNull(Of Int64)(dr("DTNUM"), 0),
                                                 HelpDb.NotNull(Of Int64)(dr("DTANO"), 0))
                        'sai do loop para poder emitir a mensagem de erro
                        wOut.Result.ResMensagem = wOut.Result.ResMensagem & vbNewLine & "Não foi possível eliminar o documento " & wDoc & "." & vbNewLine & resCriDoc.Mensagem
                        ' Deletions earlier in this loop are already done and their tracking rows
                        ' removed, so the message keeps the list gathered so far plus the failing
                        ' document.
                        wOut.Result.ResTipo = SdkResult.EnumResultType.error
                        Exit For
                    End If
                    ' Each success adds one "type-series-number-year." line to the message.
                    wOut.Result.ResMensagem = wOut.Result.ResMensagem & String.Format("{0}-{1}-{2}-{3}.", HelpDb.NotNull(Of String)(dr("DTDOC"), String.Empty).Trim(),
                                                                                       HelpDb.NotNull(Of String)(dr("DTSERIE"), String.Empty).Trim(),
                                                                                       HelpDb.NotNull(Of Int64)(dr("DTNUM"), 0),
                                                                                       HelpDb.NotNull(Of Int64)(dr("DTANO"), 0)) & vbNewLine

                    'apagar o documento_criado da tabela
                    HelpDb.DocsCriadosDeleteById(HelpDb.NotNull(Of Int64)(dr("ID"), 0))

                Next

                ' resCriDoc holds the result of the last Delete, which after Exit For is the
                ' error, so the heading is added only when every row was processed.
                If resCriDoc.Tipo = Result.EnumResultType.sucesso Then
                    wOut.Result.ResMensagem = "Foram removidos os documentos :" & vbNewLine & wOut.Result.ResMensagem
                End If

            End If
        Catch ex As Exception
            ' The result message carries the exception text plus one level of inner exception
            ' text.
            Dim errMsg = ex.Message & vbNewLine
            If Not IsNothing(ex.InnerException) Then errMsg = errMsg & ex.InnerException.Message
            wOut.Result.ResTipo = SdkResult.EnumResultType.error
            wOut.Result.ResMensagem = errMsg
        Finally
            ApiFinalizar()
        End Try

        Return wOut

    End Function


    ''' <summary>
    ''' Order of steps: check transfer settings, read the source, start the API, remove earlier
    ''' created documents, build and insert the transfer, then record it; any failed step returns an
    ''' error and nothing after it runs.
    ''' </summary>
    Public Function ExecutePut(ByRef pIn As SdkInDevGuiaTransporteFornecedor) As SdkOutDevGuiaTransporteFornecedor

        'Preparação do Output
        Dim wOut As New SdkOutDevGuiaTransporteFornecedor

        Dim wHeadSql As String = String.Empty

        ' Settings are checked before any database read or API call, so a bad configuration costs
        ' no session.
        Try
            'Validar Config Documento para Tansferencias
            If mTransfDocTipo.Length = 0 Or mTransfDocSerie.Length = 0 Or mTransfDocSetor.Length = 0 Then
                wOut.Result.ResTipo = SdkResult.EnumResultType.error
                wOut.Result.ResMensagem = "O tipo de documento para as transferencias não está bem definido."
                Return wOut
            End If


            'Check Documentos a Processar com base na Config
            '*******************************

            wHeadSql = String.Format("TPDOC='{0}' AND SERIE='{1}' AND NNUMDOC={2} AND ANO={3}", Replace(pIn.TipoDoc, "'", "''"), Replace(pIn.Serie, "'", "''"), pIn.NumDoc, pIn.Ano)
            ' The header filter uses TPDOC while the lines filter uses TPDOCUM; single quotes in
            ' type and series are doubled to stay inside the SQL literals, and the number and year
            ' are inserted as they are.
            Dim dtDocHeader As DataTable = HelpDb.DocGcCabGenericGet(wHeadSql, "")

            wHeadSql = String.Format("TPDOCUM='{0}' AND SERIE='{1}' AND NNUMDOC={2} AND ANO={3}", Replace(pIn.TipoDoc, "'", "''"), Replace(pIn.Serie, "'", "''"), pIn.NumDoc, pIn.Ano)
            Dim dtDocLines As DataTable = HelpDb.DocGcLinGenericGet(wHeadSql, "")

            ' Both a header and at least one line must exist; only the first header row is used
            ' afterwards, as drCabec.
            If dtDocHeader.Rows.Count = 0 Or dtDocLines.Rows.Count = 0 Then
                'Erro no documento de origem
                wOut.Result.ResTipo = SdkResult.EnumResultType.error
                wOut.Result.ResMensagem = "Surgiram problemas na leitura do documento " & String.Format("{0}-{1}-{2}-{3}.", pIn.TipoDoc, pIn.Serie, pIn.NumDoc, pIn.Ano)
                Return wOut
            End If

            'Recolher o Header
            Dim drCabec As DataRow = dtDocHeader.Rows(0)

            'Check Documentoes Criados anteriormente para eliminar e apagar da tabela.

            'inicializar a API do Maganus
            Dim res As Result = ApiInicializar()
            ' The API is started only after the source document has been read successfully.
            If res.Tipo = Result.EnumResultType.erro Then
                'Erro a inicializar o motor de vendas
                wOut.Result.ResTipo = SdkResult.EnumResultType.error
                wOut.Result.ResMensagem = "Surgiram problemas na inicialização da API Sage 100C." & vbNewLine & res.Mensagem
                Return wOut
            End If
            mDocCom = New DocumentoComercial(mApiXGCO)
            ' Running again for the same source first deletes the documents it created before, so
            ' a rerun replaces the earlier transfer instead of adding a second one.
            Dim dtDocsCriados As DataTable = HelpDb.DocsCriadosGetByDocOrig(pIn.TipoDoc, pIn.Serie, pIn.NumDoc, pIn.Ano)
            If dtDocsCriados.Rows.Count > 0 Then
                'Eliminar documentos para se poder criar novos

                Dim resCriDoc As Result = Nothing
                For Each dr As DataRow In dtDocsCriados.Rows
                    resCriDoc = mDocCom.Delete(HelpDb.NotNull(Of String)(dr("DTDOC"), String.Empty).Trim(),
                                               HelpDb.NotNull(Of Int64)(dr("DTNUM"), 0),
                                               HelpDb.NotNull(Of String)(dr("DTSERIE"), String.Empty).Trim(),
                                               HelpDb.NotNull(Of Int64)(dr("DTANO"), 0))
                    If resCriDoc.Tipo = Result.EnumResultType.erro Then
                        'Erro a eliminar o documento
                        Dim wDoc = String.Format("{0}-{1}-{2}-{3}", HelpDb.NotNull(Of String)(dr("DTDOC"), String.Empty).Trim(),
                                                 HelpDb.NotNull(Of String)(dr("DTSERIE"), String.Empty).Trim(),
                                                 HelpDb.NotNull(Of Int64)(dr("DTNUM"), 0),
                                                 HelpDb.NotNull(Of Int64)(dr("DTANO"), 0))
                        'sai do loop para poder emitir a mensagem de erro
                        wOut.Result.ResMensagem = wOut.Result.ResMensagem & vbNewLine & "Não foi possível eliminar o documento " & wDoc & "." & vbNewLine & resCriDoc.Mensagem
                        Exit For
                    End If
                    wOut.Result.ResMensagem = wOut.Result.ResMensagem & String.Format("{0}-{1}-{2}-{3}.", HelpDb.NotNull(Of String)(dr("DTDOC"), String.Empty).Trim(),
                                                                                       HelpDb.NotNull(Of String)(dr("DTSERIE"), String.Empty).Trim(),
                                                                                       HelpDb.NotNull(Of Int64)(dr("DTNUM"), 0),
                                                                                       HelpDb.NotNull(Of Int64)(dr("DTANO"), 0)) & vbNewLine

                    'apagar o documento_criado da tabela
                    HelpDb.DocsCriadosDeleteById(HelpDb.NotNull(Of Int64)(dr("ID"), 0))

                Next

                ' Unlike ExecuteDelete, a failed deletion ends the run with an error and no
                ' transfer is built; deletions made before the failure remain.
                If resCriDoc.Tipo = Result.EnumResultType.sucesso Then
                    wOut.Result.ResMensagem = "Foram removidos os documentos :" & vbNewLine & wOut.Result.ResMensagem
                Else
                    wOut.Result.ResTipo = SdkResult.EnumResultType.error
                    Return wOut
                End If

            End If

            'Criar o Documento de Transferencia

            'criar o isidoc de criação do documento
            Dim isidoc As New IsiDocComercial

            'Linha de Titulo do Documento(s) Original(is)
            '********************************************
            Dim LineComment As String = String.Format("{0}-{1}-{2}-{3}", pIn.TipoDoc, pIn.Serie, pIn.NumDoc, pIn.Ano) & " em " & Format(Now, "dd-MM-yyyy")
            ' The transfer opens with a comment naming the source document and today's date,
            ' followed by an empty comment line as a separator.
            DocInsereLinhaComentario(isidoc, LineComment)
            DocInsereLinhaComentario(isidoc, "")

            'Transferir os artigos com stock - todos os restantes artigos são deixados do artigo central
            '*******************************************************************************************
            For Each dr As DataRow In dtDocLines.Rows
                ' Lines with no article code are copied as comment lines using their description.
                Dim codArt As String = HelpDb.NotNull(Of String)(dr("ARTIGO"), String.Empty).Trim
                If codArt.Length = 0 Then
                    'é um comentário
                    LineComment = HelpDb.NotNull(Of String)(dr("DESCR"), String.Empty).Trim
                    DocInsereLinhaComentario(isidoc, LineComment)
                Else
                    'é um artigo - verificar se tem stock no armazem do fornecedor.
                    Dim qwArt As String = "A.CODIGO='" & codArt.Replace("'", "''") & "'"
                    ' Looks the article up by code; an unknown code aborts the whole run before
                    ' any document is created.
                    Dim dtArtigo As DataTable = HelpDb.ArtigosComLivresGenericGet(qwArt, "")
                    If dtArtigo.Rows.Count = 0 Then
                        'Erro no documento de origem
                        wOut.Result.ResTipo = SdkResult.EnumResultType.error
                        wOut.Result.ResMensagem = "Surgiram problemas na leitura do artigo <" & codArt & ">."
                        Return wOut
                    End If
                    ' Articles whose name contains the configured marker are left out of the
                    ' transfer entirely.
                    Dim drArtigo As DataRow = dtArtigo.Rows(0)
                    'Verificar se é um artigo sublimado
                    If ArtigoSublimado(drArtigo) = False Then
                        'Ver se o artigo tem stock no armazem do fornecedor
                        Dim wArmz = HelpDb.NotNull(Of String)(drCabec("TERCEIRO"), String.Empty).Trim 'o armazem do fornecedor é o seu código.
                        ' A source line with no warehouse is skipped; the line's own warehouse
                        ' only decides whether it is transferred, while stock is checked and taken
                        ' from the third party's warehouse wArmz.
                        Dim prodArmz = HelpDb.NotNull(Of String)(dr("ARMAZEM"), String.Empty).Trim
                        If prodArmz.Length > 0 Then
                            Dim qwArmz = "ARTIGO='" & codArt.Replace("'", "''") & "' AND ARMAZEM='" & wArmz.Replace("'", "''") & "'"
                            Dim dtArtArmz As DataTable = HelpDb.ArtigosArmazensGenericGet(qwArmz, "")
                            If dtArtArmz.Rows.Count = 0 Then
                                'Erro no documento de origem
                                wOut.Result.ResTipo = SdkResult.EnumResultType.error
                                wOut.Result.ResMensagem = "O artigo <" & codArt & "> não está associado ao armazém do fornecedor <" & wArmz & ">."
                                Return wOut
                            End If
                            Dim drArtArmz As DataRow = dtArtArmz.Rows(0)
                            ' A line of quantity 10 fails when EXISTENC in that warehouse is 8 and
                            ' passes at 10 or more; null values count as zero.
                            Dim ExistArmz = HelpDb.NotNull(Of Double)(drArtArmz("EXISTENC"), 0)
                            If ExistArmz < HelpDb.NotNull(Of Double)(dr("QUANT"), 0) Then
                                'Erro no documento de origem
                                wOut.Result.ResTipo = SdkResult.EnumResultType.error
                                wOut.Result.ResMensagem = "A quantidade em stock do artigo <" & codArt & "> no armazém do fornecedor <" & wArmz & "> é inferior à quantidade a transferir."
                                Return wOut
                            End If
                            'um artigo com stock no meu armazem e no armzem do fornecedor
                            '*************************************************************
                            'inserir no documento (transferencia) a linha de artigo do Fornecedor
                            Dim prodLine As New IsiDocComLine

                            ' Description, VAT rate and unit come from the article defaults, while
                            ' quantity and unit price are copied from the source line.
                            prodLine.UseDefaultDescricao = True
                            prodLine.UseDefaultTaxaIva = True
                            prodLine.UseDefaultUnidade = True

                            prodLine.Artigo = codArt
                            prodLine.Quantidade = HelpDb.NotNull(Of Double)(dr("QUANT"), 0)
                            prodLine.TipoDeLinha = BaseXGCOApi.NextTipoDeLinha.Produto
                            prodLine.Armazem = wArmz

                            prodLine.PrecoUnitario = HelpDb.NotNull(Of Double)(dr("PRUNIT"), 0)

                            'Adicionar a linha de artigo á coleção se o resultado for OK
                            isidoc.Lines.Add(prodLine)
                        Else
                            'nada a fazer
                        End If
                    End If
                End If
            Next

            'Verificar se foram inseridas linhas de produto
            '**********************************************
            Dim linProdutos As List(Of IsiDocComLine) = (From x In isidoc.Lines Where x.TipoDeLinha = BaseXGCOApi.NextTipoDeLinha.Produto).ToList
            ' Comment lines alone do not make a document; if every article was skipped the run
            ' ends with an error.
            If linProdutos.Count = 0 Then
                'Erro 
                wOut.Result.ResTipo = SdkResult.EnumResultType.error
                wOut.Result.ResMensagem = "Não existem linhas de artigos para processar."
                Return wOut
            End If

            'Header
            '******
            isidoc.Header.TipoDocumento = mTransfDocTipo
            ' Type, sector and series come from the parsed configuration, and the configured
            ' central warehouse is the third party.
            isidoc.Header.Sector = mTransfDocSetor
            isidoc.Header.Serie = mTransfDocSerie
            isidoc.Header.Terceiro = mArmazemCentral

            ' Prices are sale prices without VAT; the VAT-included flag is copied from the source
            ' header, where null gives 0.
            isidoc.Header.TipoPreco = BaseXGCOApi.TiposPreco.VendaNIva
            isidoc.Header.Data = Format(Now, "dd-MM-yyyy")
            isidoc.Header.Observacoes = HelpDb.NotNull(Of String)(drCabec("OBSERV"), String.Empty).Trim()
            isidoc.Header.IVAIncluido = HelpDb.NotNull(Of Integer)(drCabec("IVAINC"), 0)

            isidoc.Header.Origem = BaseXGCOApi.NextOrigemDocumento.UserInput
            isidoc.Header.Finaliza = False
            isidoc.Header.UseSimpleInsert = True

            isidoc.Header.GeraMovContabilistico = True


            ' Document number and year are not set before this call; they are read back from the
            ' header afterwards, once insertion has filled them.
            Dim InsereDocumento As Result = mDocCom.InsertFromIsiDoc(isidoc, Nothing)

            If InsereDocumento.Tipo = Result.EnumResultType.erro Then
                'Erro a criar documento de transferencia
                wOut.Result.ResTipo = SdkResult.EnumResultType.error
                wOut.Result.ResMensagem = InsereDocumento.Mensagem
                Return wOut
            End If

            'Gravar o Documento Criado
            Dim doc_id As Int64 = HelpDb.DocsCriadosInsert(pIn.TipoDoc, pIn.Serie, pIn.NumDoc, pIn.Ano,
                                                           isidoc.Header.TipoDocumento, isidoc.Header.Serie, isidoc.Header.NossoNoDocumento, isidoc.Header.Ano)

            ' The tracking row written just above links source and created document; it is what
            ' ExecuteDelete and the next ExecutePut for this source read.
            wOut.Transf.TipoDoc = isidoc.Header.TipoDocumento
            wOut.Transf.Serie = isidoc.Header.Serie
            wOut.Transf.NumDoc = isidoc.Header.NossoNoDocumento
            wOut.Transf.Ano = isidoc.Header.Ano

            'replicar o resultado da criação dos documentos
            'documento
            wOut.Result.ResTipo = SdkResult.EnumResultType.success
            ' Success replaces the message outright, so any list of documents removed earlier in
            ' this run is not kept.
            wOut.Result.ResMensagem = "Foi criado o documento :" & vbNewLine
            wOut.Result.ResMensagem = wOut.Result.ResMensagem & String.Format("{0}-{1}-{2}-{3}.", isidoc.Header.TipoDocumento,
                                                                               isidoc.Header.Serie,
                                                                               isidoc.Header.NossoNoDocumento,
                                                                               isidoc.Header.Ano) & vbNewLine

        Catch ex As Exception
            Dim errMsg = ex.Message & vbNewLine
            If Not IsNothing(ex.InnerException) Then errMsg = errMsg & ex.InnerException.Message
            wOut.Result.ResTipo = SdkResult.EnumResultType.error
            wOut.Result.ResMensagem = errMsg
        Finally
            ApiFinalizar()
        End Try

        Return wOut

    End Function

    ''' <summary>
    ''' Appends a comment line with defaults turned off, an empty article and the text in Descricao;
    ''' an empty string gives a blank separator line.
    ''' </summary>
    Private Sub DocInsereLinhaComentario(ByRef doc As IsiDocComercial, comentario As String)

        Dim cmntLine As New IsiDocComLine
        cmntLine.UseDefaultDescricao = False
        cmntLine.UseDefaultTaxaIva = False
        cmntLine.UseDefaultUnidade = False
        cmntLine.TipoDeLinha = BaseXGCOApi.NextTipoDeLinha.Comentario
        cmntLine.Artigo = ""
        cmntLine.Descricao = comentario
        doc.Lines.Add(cmntLine)

    End Sub

    ''' <summary>
    ''' Average cost as stock value over stock quantity, e.g. 150 over 30 gives 5; a zero in either
    ''' argument returns 0 instead of dividing.
    ''' </summary>
    Private Function PrecoCustoMedio(valExistencia As Double, qntExistencia As Double) As Double

        Dim val As Double = 0

        If valExistencia = 0 Or qntExistencia = 0 Then
            Return val    'preço de custo médio = 0
        End If

        val = valExistencia / qntExistencia

        Return val

    End Function

    ''' <summary>
    ''' True when the article's NOME, upper-cased, contains the upper-cased marker from the
    ''' configuration.
    ''' </summary>
    Private Function ArtigoSublimado(drArt As DataRow) As Boolean

        Dim result As Boolean = False

        'Validar se é um artigo de Impressão
        Dim prodName As String = HelpDb.NotNull(Of String)(drArt("NOME"), String.Empty).Trim()
        ' An empty or missing marker never matches, so with no marker configured no article counts
        ' as sublimated.
        If Not String.IsNullOrEmpty(mCpLivreSublimados) AndAlso prodName.ToUpper.Contains(mCpLivreSublimados) Then result = True

        Return result

    End Function


    ''' <summary>
    ''' Creates the API object on the first call only, but logs in on every call, and then hands the
    ''' HelpDb connection to GcHlpDb.
    ''' </summary>
    Private Function ApiInicializar() As Result

        Dim result As Result = Nothing

        ' The path adjustment and version setting below run once per instance, together with the
        ' object creation.
        If IsNothing(mApiXGCO) Then
            'Create New Api Object
            mApiXGCO = New BaseXGCOApi

            'ajustar o percurso da App
            Dim vWork As String = mApiPercursoApp
            ' E.g. "C:\App" becomes "C:\App\", while a path already ending in a backslash is kept.
            mApiPercursoApp = IIf(vWork.EndsWith("\"), vWork, vWork & "\")

            mApiXGCO.VersaoGestaoEmpresarial = BaseXGCOApi.VersoesGestaoEmpresarial.VersaoC
        End If

        'Login to Sage
        result = mApiXGCO.Inicializar(mApiPercursoApp, mApiPercursoLog, mApiEmpresa, mApiUser, mApiPass,
                                      mApiUser, mApiPass)

        'setting data for the transfer to order
        GcHlpDb.mDbServer = HelpDb.DbServer
        ' GcHlpDb receives the same server, database, user and decrypted password that the
        ' constructor gave HelpDb, so both helpers query the same database.
        GcHlpDb.mDbDataBase = HelpDb.DbDataBase
        GcHlpDb.mDbUserId = HelpDb.DbUserId
        GcHlpDb.mDbPassword = HelpDb.DbPassword

        Return result

    End Function

    ''' <summary>
    ''' Always returns success; it terminates the session when an API object exists and does nothing
    ''' otherwise.
    ''' </summary>
    Private Function ApiFinalizar() As Result

        Dim result As Result = New Result(Result.EnumResultType.sucesso, "")

        If Not IsNothing(mApiXGCO) Then
            mApiXGCO.Terminar()
        End If

        Return result

    End Function

End Class
