' Turns a supplier transport guide into two commercial documents through the evbeVia/brileVex API:
' a consumption document listing the components of each article and a production-entry document
' listing the composed articles. The constructor reads an INI file into the shared HelpDb
' connection settings and into instance fields. ExecutePut and ExecuteDelete each start the API
' through ApiInicializar and always call ApiFinalizar in their Finally block. A registry table
' reached through HelpDb.DocsCriados* links the source guide to the documents created for it.
' ExecutePut reads that registry to redo earlier output, and ExecuteDelete reads it to remove that
' output.
Imports evbeVia
Imports evbeVia.IniFile
Imports evbeVia.Encriptacao

Imports brileVex

Public Class GuiaTransporteFornecedor
    Private mFichConfig As String = String.Empty
    ''' <summary>
    ''' Created once by ApiInicializar on first use and kept for the object's lifetime; every later
    ''' call only runs Inicializar again on the same instance.
    ''' </summary>
    Private mApiXGCO As BaseXGCOApi
    Private mDocCom As DocumentoComercial = Nothing
    Private mApiEmpresa As String = String.Empty
    Private mApiUser As String = String.Empty
    Private mApiPass As String = String.Empty
    Private mApiPercursoApp As String = String.Empty
    Private mApiPercursoLog As String = String.Empty

    ''' <summary>
    ''' Warehouse given to production lines whose article matches the sublimated marker; other lines
    ''' use the guide's TERCEIRO code.
    ''' </summary>
    Private mArmazemCentral As String = String.Empty
    ''' <summary>
    ''' Held upper-cased and trimmed so ArtigoSublimado can compare it against an upper-cased
    ''' article name.
    ''' </summary>
    Private mCpLivreSublimados As String = String.Empty
    ''' <summary>
    ''' These three fields and the three EntProd fields below stay empty unless their INI value has
    ''' at least three comma-separated parts; ExecutePut refuses to run while any of the six is
    ''' empty.
    ''' </summary>
    Private mConsumoDocTipo As String = String.Empty
    Private mConsumoDocSerie As String = String.Empty
    Private mConsumoDocSetor As String = String.Empty
    Private mEntProdDocTipo As String = String.Empty
    Private mEntProdDocSerie As String = String.Empty
    Private mEntProdDocSetor As String = String.Empty

    ''' <summary>
    ''' Built last in the constructor, from a connection string made from the HelpDb values set
    ''' above.
    ''' </summary>
    Private mLog As evbeVia.Logger = Nothing

    ''' <summary>
    ''' Reads every setting once, so INI changes after construction are not seen by this instance.
    ''' HelpDb is shared state, so a second instance built from another file changes the database
    ''' target for every instance.
    ''' </summary>
    Public Sub New(ByVal FichConfiguracao As String)
        mFichConfig = FichConfiguracao
        Dim oEnc As New Encriptacao
        Dim iniFile As New evbeVia.IniFile(mFichConfig)
        Dim dbServer As String = iniFile.Read("Servidor", "Ligação")
        Dim dbBase As String = iniFile.Read("Empresa", "Ligação")
        Dim dbUser As String = iniFile.Read("Username", "Ligação")
        Dim dbPass As String = iniFile.Read("PassWord", "Ligação")
        ' The database password is stored encrypted in the INI file and decrypted here before
        ' HelpDb can use it.
        HelpDb.DbServer = dbServer
        HelpDb.DbDataBase = dbBase
        HelpDb.DbUserId = dbUser
        HelpDb.DbPassword = oEnc.Desencripta(dbPass)

        mApiEmpresa = iniFile.Read("Empresa", "Api Next")
        mApiUser = iniFile.Read("Login", "Api Next")
        mApiPass = iniFile.Read("password", "Api Next")
        ' Decryption runs only when the key was read; a Nothing password is passed on unchanged to
        ' the API.
        If Not IsNothing(mApiPass) Then mApiPass = oEnc.Desencripta(mApiPass)
        mApiPercursoApp = iniFile.Read("PercWindows", "Api Next")
        mApiPercursoLog = iniFile.Read("perclog", "Api Next")

        mCpLivreSublimados = iniFile.Read("CpLivreSublimados", "Guias Transporte Fornecedor")
        If Not IsNothing(mCpLivreSublimados) Then mCpLivreSublimados = mCpLivreSublimados.ToUpper.Trim
        mArmazemCentral = iniFile.Read("ArmazemCentral", "Guias Transporte Fornecedor")
        Dim docConsumo As String = iniFile.Read("Consumos", "Guias Transporte Fornecedor")
        Dim docEntProd As String = iniFile.Read("EntProducao", "Guias Transporte Fornecedor")
        ' The value is split on commas and empty entries are dropped, so "A,,B,C" yields A, B and
        ' C. Parts after the third are ignored. With fewer than three parts, all three fields keep
        ' their empty default.
        If Not IsNothing(docConsumo) Then
            If docConsumo.Trim.Length > 0 Then
                Dim partes() As String = docConsumo.Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
                If partes.Length >= 3 Then
                    mConsumoDocTipo = partes(0).Trim
                    mConsumoDocSerie = partes(1).Trim
                    mConsumoDocSetor = partes(2).Trim
                End If
            End If
        End If
        If Not IsNothing(docEntProd) Then
            If docEntProd.Trim.Length > 0 Then
                Dim partes() As String = docEntProd.Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
                If partes.Length >= 3 Then
                    mEntProdDocTipo = partes(0).Trim
                    mEntProdDocSerie = partes(1).Trim
                    mEntProdDocSetor = partes(2).Trim
                End If
            End If
        End If

        ' Must follow the HelpDb assignments, because DbBuildConnectionString reads them.
        mLog = New evbeVia.Logger(HelpDb.DbBuildConnectionString, "GUIASTRANSFORN", "SAGE")
    End Sub

    ''' <summary>
    ''' Removes every document registered as created from the given source document, plus its
    ''' registry row, and reports each removal in ResMensagem. With no registered documents, it
    ''' returns an error and never starts the API.
    ''' </summary>
    Public Function ExecuteDelete(ByRef pIn As SdkInGuiaTransporteFornecedor) As SdkOutGuiaTransporteFornecedor
        Dim ret As New SdkOutGuiaTransporteFornecedor
        Dim strWhere As String = String.Empty
        Try
            ' Verificar os documentos criados para o documento de origem
            Dim dtDocsCriados As DataTable = HelpDb.DocsCriadosGetByDocOrig(pIn.TipoDoc, pIn.Serie, pIn.NumDoc, pIn.Ano)
            ' The API is started only when there is something to delete; ApiFinalizar in Finally
            ' copes with an API that was never created.
            If dtDocsCriados.Rows.Count > 0 Then

                ' Inicializar a API
                Dim res01 As evbeVia.Result = ApiInicializar()
                If res01.Tipo = Result.EnumResultType.error Then
                    ret.Result.ResTipo = SdkResult.EnumResultType.error
                    ret.Result.ResMensagem = "Surgiram problemas na inicialização da API Sage 100C." & vbNewLine &
                        res01.Mensagem
                    Return ret
                End If

                mDocCom = New DocumentoComercial(mApiXGCO)
                Dim res02 As evbeVia.Result = Nothing
                ' Eliminar todos documentos criados
                For Each rowDoc As DataRow In dtDocsCriados.Rows
                    ' Deletion goes row by row. A row's registry entry is removed only after its
                    ' document was deleted, so a failure leaves that row and all later rows
                    ' registered for a later retry.
                    res02 = mDocCom.Delete(
                        HelpDb.NotNull(Of String)(rowDoc.Item("DTDOC"), String.Empty).Trim,
                        HelpDb.NotNull(Of Long)(rowDoc.Item("DTNUM"), 0),
                        HelpDb.NotNull(Of String)(rowDoc.Item("DTSERIE"), String.Empty).Trim,
                        HelpDb.NotNull(Of Long)(rowDoc.Item("DTANO"), 0))
                    If res02.Tipo = Result.EnumResultType.error Then
                        Dim docCriado As String = String.Format("{0}-{1}-{2}-{3}",
                                                                HelpDb.NotNull(Of String)(rowDoc.Item("DTDOC"), String.Empty).Trim,
                                                                HelpDb.NotNull(Of String)(rowDoc.Item("DTSERIE"), String.Empty).Trim,
                                                                HelpDb.NotNull(Of Long)(rowDoc.Item("DTNUM"), 0),
                                                                HelpDb.NotNull(Of Long)(rowDoc.Item("DTANO"), 0))
                        ret.Result.ResMensagem = ret.Result.ResMensagem & vbNewLine &
                            "Não foi possível eliminar o documento " & docCriado & "." &
                            vbNewLine &
                            res02.Mensagem
                        ret.Result.ResTipo = SdkResult.EnumResultType.error
                        ' Stops at the first failure; documents already deleted stay deleted, and
                        ' their codes are already in the message.
                        Exit For
                    End If
                    ' Each successful deletion adds one line such as "T-S-12-2024." to the message
                    ' that is later prefixed with the summary header.
                    ret.Result.ResMensagem = ret.Result.ResMensagem &
                        String.Format("{0}-{1}-{2}-{3}.",
                                      HelpDb.NotNull(Of String)(rowDoc.Item("DTDOC"), String.Empty).Trim,
                                      HelpDb.NotNull(Of String)(rowDoc.Item("DTSERIE"), String.Empty).Trim,
                                      HelpDb.NotNull(Of Long)(rowDoc.Item("DTNUM"), 0),
                                      HelpDb.NotNull(Of Long)(rowDoc.Item("DTANO"), 0)) & vbNewLine
                    ' apagar da tabela de registo de documentos criados
                    HelpDb.DocsCriadosDeleteById(HelpDb.NotNull(Of Long)(rowDoc.Item("ID"), 0))
                Next
                ' res02 holds the result of the last attempted deletion, so the header is added
                ' only when the loop ran to the end without an error.
                If res02.Tipo = Result.EnumResultType.success Then
                    ret.Result.ResMensagem = "Foram removidos os documentos :" & vbNewLine &
                        ret.Result.ResMensagem
                End If
            Else
                ret.Result.ResTipo = SdkResult.EnumResultType.error
                ret.Result.ResMensagem = "Não foram encontrados documentos criados para o documento " &
                    String.Format("{0}-{1}-{2}-{3}.", pIn.TipoDoc, pIn.Serie, pIn.NumDoc, pIn.Ano)
            End If
        Catch ex As Exception
            Dim msgErro As String = ex.Message & vbNewLine
            If Not IsNothing(ex.InnerException) Then
                msgErro &= ex.InnerException.Message
            End If
            ret.Result.ResTipo = SdkResult.EnumResultType.error
            ret.Result.ResMensagem = msgErro
        Finally
            ' Runs on every path, including early returns and exceptions, so the API session is
            ' always ended.
            ApiFinalizar()
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Builds and inserts the consumption and production-entry documents for one source guide. It
    ''' first deletes any documents registered for that guide, so calling it again replaces the
    ''' earlier output. Data problems found in the lines are collected and reported together before
    ''' anything is inserted.
    ''' </summary>
    Public Function ExecutePut(ByRef pIn As SdkInGuiaTransporteFornecedor) As SdkOutGuiaTransporteFornecedor
        Dim ret As New SdkOutGuiaTransporteFornecedor
        Dim strWhere As String = String.Empty
        Dim lstErrosDados As New List(Of String)
        ' The configured document types are checked before any database read or API start, so a
        ' bad INI file fails fast.
        Try
            ' validar se foi possível extrair os documentos de configuração
            If mEntProdDocTipo.Length = 0 Or
                mEntProdDocSerie.Length = 0 Or
                mEntProdDocSetor.Length = 0 Then
                ret.Result.ResTipo = SdkResult.EnumResultType.error
                ret.Result.ResMensagem = "O tipo de documento para as entradas de produção não está bem definido."
                Return ret
            End If
            If mConsumoDocTipo.Length = 0 Or
                mConsumoDocSerie.Length = 0 Or
                mConsumoDocSetor.Length = 0 Then
                ret.Result.ResTipo = SdkResult.EnumResultType.error
                ret.Result.ResMensagem = "O tipo de documento para os consumos não está bem definido."
                Return ret
            End If

            ' Ler cabeçalho
            strWhere = String.Format("TPDOC='{0}' AND SERIE='{1}' AND NNUMDOC={2} AND ANO={3}", TextoSql(pIn.TipoDoc), TextoSql(pIn.Serie), pIn.NumDoc, pIn.Ano)
            Dim dtDocGcCab As DataTable = HelpDb.DocGcCabGenericGet(strWhere, "")
            ' Ler linhas
            strWhere = String.Format("TPDOCUM='{0}' AND SERIE='{1}' AND NNUMDOC={2} AND ANO={3}", TextoSql(pIn.TipoDoc), TextoSql(pIn.Serie), pIn.NumDoc, pIn.Ano)
            Dim dtDocGcLin As DataTable = HelpDb.DocGcLinGenericGet(strWhere, "")

            ' Both a header and at least one line are required; only the first header row is used
            ' afterwards.
            If dtDocGcCab.Rows.Count = 0 Or dtDocGcLin.Rows.Count = 0 Then
                ret.Result.ResTipo = SdkResult.EnumResultType.error
                ret.Result.ResMensagem = "Surgiram problemas na leitura do documento " &
                    String.Format("{0}-{1}-{2}-{3}.", pIn.TipoDoc, pIn.Serie, pIn.NumDoc, pIn.Ano)
                Return ret
            End If
            Dim drDocGcCab As DataRow = dtDocGcCab.Rows(0)

            ' Inicializar a API
            Dim res01 As evbeVia.Result = ApiInicializar()
            If res01.Tipo = Result.EnumResultType.error Then
                ret.Result.ResTipo = SdkResult.EnumResultType.error
                ret.Result.ResMensagem = "Surgiram problemas na inicialização da API Sage 100C." & vbNewLine &
                    res01.Mensagem
                Return ret
            End If
            mDocCom = New DocumentoComercial(mApiXGCO)
            ' Attaches the logger under the "GUITRANS" tag so that inserts and deletes by mDocCom
            ' are logged.
            mDocCom.DefineSysLog(mLog, "GUITRANS", True)

            ' Verificar se já foram criados documentos de Consumo e Entradas de Produção
            Dim dtDocsCriados As DataTable = HelpDb.DocsCriadosGetByDocOrig(pIn.TipoDoc, pIn.Serie, pIn.NumDoc, pIn.Ano)
            ' Both documents start with the same two comment lines: the source key with today's
            ' date, then a blank line.
            Dim isiDocCons As New IsiDocComercial
            Dim isiDocProd As New IsiDocComercial
            Dim diaHora As String = String.Format("{0}-{1}-{2}-{3}", pIn.TipoDoc, pIn.Serie, pIn.NumDoc, pIn.Ano) & " em " & Format(Now, "dd-MM-yyyy")
            DocInsereLinhaComentario(isiDocCons, diaHora)
            DocInsereLinhaComentario(isiDocCons, "")
            DocInsereLinhaComentario(isiDocProd, diaHora)
            DocInsereLinhaComentario(isiDocProd, "")

            ' Previous documents are removed before the new ones are built, so any return after
            ' this block leaves the source with no registered documents until a later run
            ' succeeds.
            If dtDocsCriados.Rows.Count > 0 Then

                Dim res02 As evbeVia.Result = Nothing
                ' Eliminar todos documentos criados
                For Each rowDoc As DataRow In dtDocsCriados.Rows
                    res02 = mDocCom.Delete(
                        HelpDb.NotNull(Of String)(rowDoc.Item("DTDOC"), String.Empty).Trim,
                        HelpDb.NotNull(Of Long)(rowDoc.Item("DTNUM"), 0),
                        HelpDb.NotNull(Of String)(rowDoc.Item("DTSERIE"), String.Empty).Trim,
                        HelpDb.NotNull(Of Long)(rowDoc.Item("DTANO"), 0))
                    If res02.Tipo = Result.EnumResultType.error Then
                        Dim docCriado As String = String.Format("{0}-{1}-{2}-{3}",
                                                                HelpDb.NotNull(Of String)(rowDoc.Item("DTDOC"), String.Empty).Trim,
                                                                HelpDb.NotNull(Of String)(rowDoc.Item("DTSERIE"), String.Empty).Trim,
                                                                HelpDb.NotNull(Of Long)(rowDoc.Item("DTNUM"), 0),
                                                                HelpDb.NotNull(Of Long)(rowDoc.Item("DTANO"), 0))
                        ret.Result.ResMensagem = ret.Result.ResMensagem & vbNewLine &
                            "Não foi possível eliminar o documento " & docCriado & "." &
                            vbNewLine &
                            res02.Mensagem
                        ' ResTipo is not set at this point; the check after the loop sees res02 as
                        ' an error and marks the result before returning.
                        Exit For
                    End If
                    ret.Result.ResMensagem = ret.Result.ResMensagem &
                        String.Format("{0}-{1}-{2}-{3}.",
                                      HelpDb.NotNull(Of String)(rowDoc.Item("DTDOC"), String.Empty).Trim,
                                      HelpDb.NotNull(Of String)(rowDoc.Item("DTSERIE"), String.Empty).Trim,
                                      HelpDb.NotNull(Of Long)(rowDoc.Item("DTNUM"), 0),
                                      HelpDb.NotNull(Of Long)(rowDoc.Item("DTANO"), 0)) & vbNewLine
                    ' apagar da tabela de registo de documentos criados
                    HelpDb.DocsCriadosDeleteById(HelpDb.NotNull(Of Long)(rowDoc.Item("ID"), 0))
                Next
                If res02.Tipo = Result.EnumResultType.success Then
                    ret.Result.ResMensagem = "Foram removidos os documentos :" & vbNewLine &
                        ret.Result.ResMensagem
                Else
                    ret.Result.ResTipo = SdkResult.EnumResultType.error
                    Return ret
                End If

            End If


            ' Documentos vão ser criados. Fazer leituras com vista à extração de dados

            ' criar documento de consumo
            For Each rowArtDoc As DataRow In dtDocGcLin.Rows
                ' A line with no article code is treated as a comment and copied as a comment line
                ' into both documents.
                Dim artigoCod As String = HelpDb.NotNull(Of String)(rowArtDoc.Item("ARTIGO"), String.Empty).Trim
                If artigoCod.Length = 0 Then
                    ' é uma linha de comentário
                    Dim texto As String = HelpDb.NotNull(Of String)(rowArtDoc.Item("DESCR"), String.Empty).Trim
                    DocInsereLinhaComentario(isiDocCons, texto)
                    DocInsereLinhaComentario(isiDocProd, texto)
                Else
                    ' é uma linha de artigo
                    Dim dtArtigo As DataTable = HelpDb.ArtigosComLivresGenericGet("A.CODIGO='" & TextoSql(artigoCod) & "'", "")
                    ' A missing article is recorded and processing continues, so one run reports
                    ' every unreadable article.
                    If dtArtigo.Rows.Count = 0 Then
                        lstErrosDados.Add("Surgiram problemas na leitura do artigo <" & artigoCod & ">.")
                    Else
                        Dim drArtigo As DataRow = dtArtigo.Rows(0)

                        ' Sum of component quantity times unit cost over all components, which is
                        ' the cost of one unit of the composed article.
                        Dim valTotalComponentes As Double = 0F
                        Dim dtComponente As DataTable = HelpDb.ComponentesGenericGet("ARTIGO='" & TextoSql(artigoCod) & "'", "")
                        ' Articles with component rows add one consumption line per component;
                        ' articles without them add nothing to either document.
                        If dtComponente.Rows.Count > 0 Then
                            ' tem componenetes. é desdobrável
                            DocInsereLinhaComentario(isiDocCons, "")
                            DocInsereLinhaComentario(isiDocCons, "Componentes de " & artigoCod)
                            ' incluir os componentes como linhas no documento de consumo
                            For Each rowComp As DataRow In dtComponente.Rows
                                Dim article As New IsiDocComLine
                                ' The component's article code is read from the FACTOR column of
                                ' the component row.
                                Dim artigoComp As String = HelpDb.NotNull(Of String)(rowComp.Item("FACTOR"), String.Empty).Trim
                                Dim dtArtigoComp As DataTable = HelpDb.ArtigosComLivresGenericGet("A.CODIGO='" & TextoSql(artigoComp) & "'", "")
                                If dtArtigoComp.Rows.Count = 0 Then
                                    lstErrosDados.Add("Surgiram problemas na leitura do artigo componente <" & artigoComp & "> do artigo <" & artigoCod & ">.")
                                Else
                                    Dim drArtigoComp As DataRow = dtArtigoComp.Rows(0)
                                    article.UseDefaultDescricao = True
                                    article.UseDefaultTaxaIva = True
                                    article.UseDefaultUnidade = True

                                    article.Artigo = artigoComp
                                    ' The guide quantity is multiplied by the component quantity
                                    ' per unit: 10 units of an article needing 2 of a component
                                    ' gives a consumption line of 20. A missing QUANTIDA counts as
                                    ' 1.
                                    article.Quantidade = HelpDb.NotNull(Of Double)(rowArtDoc.Item("QUANT"), 0) * HelpDb.NotNull(Of Double)(rowComp.Item("QUANTIDA"), 1)
                                    article.TipoDeLinha = 1
                                    article.Armazem = HelpDb.NotNull(Of String)(rowArtDoc.Item("ARMAZEM"), String.Empty).Trim
                                    ' calcular preço baseado na existencia e stock
                                    article.PrecoUnitario = PrecoCustoMedio(
                                        HelpDb.NotNull(Of Double)(rowComp.Item("VLREXIST"), 0),
                                        HelpDb.NotNull(Of Double)(rowComp.Item("STDISP"), 0))
                                    ' A negative existence value gives a negative average cost. It
                                    ' is recorded as an error, but the line is still added, and
                                    ' the run stops later at the lstErrosDados check.
                                    If article.PrecoUnitario < 0.0 Then
                                        ret.Result.ResTipo = SdkResult.EnumResultType.error
                                        ret.Result.ResMensagem = "O custo médio do artigo componente <" & artigoComp & "> do artigo composto <" & artigoCod & "> é negativo."
                                        ret.Result.ResMensagem &= vbNewLine & String.Format("Valor de existência {0} / Quantidade em stock {1} = Custo médio {2}.",
                                                                                            HelpDb.NotNull(Of Double)(rowComp.Item("VLREXIST"), 0),
                                                                                            HelpDb.NotNull(Of Double)(rowComp.Item("STDISP"), 0),
                                                                                            article.PrecoUnitario)
                                        lstErrosDados.Add(ret.Result.ResMensagem)
                                    End If
                                    isiDocCons.Lines.Add(article)
                                    ' Components costing 5.0 with quantity 2 and 3.0 with quantity
                                    ' 1 add up to 13.0, which becomes the production line's unit
                                    ' price.
                                    valTotalComponentes += HelpDb.NotNull(Of Double)(rowComp.Item("QUANTIDA"), 1) * article.PrecoUnitario
                                End If
                            Next
                        Else
                            ' não é desdobrável
                            Dim artComponente As Integer = HelpDb.NotNull(Of Integer)(drArtigo.Item("ARTOUDES"), 0)
                            ' An article with no component rows is an error only when ARTOUDES is
                            ' 0.
                            If artComponente = 0 Then
                                lstErrosDados.Add("O artigo <" & artigoCod & "> não tem componentes.")
                            End If
                        End If
                        ' incluir a linha do artigo desdobravel no documento de entrada de produção
                        If dtComponente.Rows.Count > 0 Then
                            ' The production line keeps the guide line's own description, unit,
                            ' factor and line type, and its price is the component cost total
                            ' worked out above.
                            Dim article As New IsiDocComLine
                            article.UseDefaultDescricao = False
                            article.UseDefaultTaxaIva = True
                            article.UseDefaultUnidade = False
                            article.Artigo = artigoCod
                            article.Quantidade = HelpDb.NotNull(Of Double)(rowArtDoc.Item("QUANT"), 0)
                            article.TipoDeLinha = HelpDb.NotNull(Of Integer)(rowArtDoc.Item("TPLINHA"), 0)
                            article.Descricao = HelpDb.NotNull(Of String)(rowArtDoc.Item("DESCR"), String.Empty).Trim
                            article.Unidade = HelpDb.NotNull(Of String)(rowArtDoc.Item("UNIDADE"), String.Empty).Trim
                            article.Factor = HelpDb.NotNull(Of Double)(rowArtDoc.Item("FACTOR"), 1)
                            article.PrecoUnitario = valTotalComponentes
                            ' Sublimated articles go to the configured central warehouse; all
                            ' others go to the warehouse named by the guide header's TERCEIRO
                            ' value.
                            If ArtigoSublimado(drArtigo) Then
                                article.Armazem = mArmazemCentral
                            Else
                                article.Armazem = HelpDb.NotNull(Of String)(drDocGcCab.Item("TERCEIRO"), String.Empty).Trim
                            End If
                            isiDocProd.Lines.Add(article)
                        End If
                    End If
                End If
            Next

            ' The final message is built only from the collected list, replacing any text set
            ' earlier in the loop.
            If lstErrosDados.Count > 0 Then
                ret.Result.ResTipo = SdkResult.EnumResultType.error
                ret.Result.ResMensagem = "Foram detetados os seguintes erros :" & vbNewLine & String.Join(vbNewLine, lstErrosDados)
                Return ret
            End If

            ' Comment lines use line type 4, so this counts only production lines whose source
            ' TPLINHA is 1. Without any, nothing is inserted.
            Dim linhaArtDesd As List(Of IsiDocComLine) = isiDocProd.Lines.Where(Function(x) x.TipoDeLinha = 1).ToList
            If linhaArtDesd.Count = 0 Then
                ret.Result.ResTipo = SdkResult.EnumResultType.error
                ret.Result.ResMensagem = "Não existem linhas de artigos para processar."
                Return ret
            End If
            ' Both headers take the document type, sector and series from the INI file, and
            ' observations and VAT-included flag from the guide header; Finaliza False leaves the
            ' documents open.
            isiDocCons.Header.TipoDocumento = mConsumoDocTipo
            isiDocCons.Header.Sector = mConsumoDocSetor
            isiDocCons.Header.Serie = mConsumoDocSerie
            isiDocCons.Header.Terceiro = mConsumoDocSetor
            isiDocCons.Header.TipoPreco = 6
            ' The new documents are dated with the run date, not with the guide's date.
            isiDocCons.Header.Data = Format(Now, "dd-MM-yyyy")
            isiDocCons.Header.Observacoes = HelpDb.NotNull(Of String)(drDocGcCab.Item("OBSERV"), String.Empty).Trim
            isiDocCons.Header.IVAIncluido = HelpDb.NotNull(Of Integer)(drDocGcCab.Item("IVAINC"), 0)
            isiDocCons.Header.Origem = BaseXGCOApi.NextOrigemDocumento._GCM_ORIGEM_COMPRAS
            isiDocCons.Header.Finaliza = False
            isiDocCons.Header.UseSimpleInsert = True
            isiDocCons.Header.GeraMovContabilistico = True

            isiDocProd.Header.TipoDocumento = mEntProdDocTipo
            isiDocProd.Header.Sector = mEntProdDocSetor
            isiDocProd.Header.Serie = mEntProdDocSerie
            isiDocProd.Header.Terceiro = mEntProdDocSetor
            isiDocProd.Header.TipoPreco = 5
            isiDocProd.Header.Data = Format(Now, "dd-MM-yyyy")
            isiDocProd.Header.Observacoes = HelpDb.NotNull(Of String)(drDocGcCab.Item("OBSERV"), String.Empty).Trim
            isiDocProd.Header.IVAIncluido = HelpDb.NotNull(Of Integer)(drDocGcCab.Item("IVAINC"), 0)
            isiDocProd.Header.Origem = BaseXGCOApi.NextOrigemDocumento._GCM_ORIGEM_COMPRAS
            isiDocProd.Header.Finaliza = False
            isiDocProd.Header.UseSimpleInsert = True
            isiDocProd.Header.GeraMovContabilistico = True

            Dim resultDoc As Result
            ' The consumption document is inserted first so it can be removed again if the
            ' production entry fails.
            resultDoc = mDocCom.InsertFromIsiDoc(isiDocCons, Nothing)
            If resultDoc.Tipo = Result.EnumResultType.error Then
                ret.Result.ResTipo = SdkResult.EnumResultType.error
                ret.Result.ResMensagem = resultDoc.Mensagem
                Return ret
            End If

            resultDoc = mDocCom.InsertFromIsiDoc(isiDocProd, Nothing)
            If resultDoc.Tipo = Result.EnumResultType.error Then
                ret.Result.ResTipo = SdkResult.EnumResultType.error
                ret.Result.ResMensagem = resultDoc.Mensagem
                ' Undoes the consumption document using the number and year that its header holds
                ' after the insert. A failed undo is only added to the error text.
                Dim resDelete As Result = mDocCom.Delete(
                    isiDocCons.Header.TipoDocumento,
                    isiDocCons.Header.NossoNoDocumento,
                    isiDocCons.Header.Serie,
                    isiDocCons.Header.Ano)
                If resDelete.Tipo = Result.EnumResultType.error Then
                    Dim msgBase As String = String.Format("{0}-{1}-{2}-{3}",
                        isiDocCons.Header.TipoDocumento,
                        isiDocCons.Header.Serie,
                        isiDocCons.Header.NossoNoDocumento,
                        isiDocCons.Header.Ano)
                    ret.Result.ResMensagem &= vbNewLine & "Não foi possível eliminar o documento de Consumo criado " & msgBase & "." &
                        vbNewLine &
                        resDelete.Mensagem
                End If
                Return ret
            End If
            Dim idReg As Long = 0
            ' Both documents are registered only after both inserts succeeded; these rows are what
            ' later ExecutePut and ExecuteDelete calls find.
            idReg = HelpDb.DocsCriadosInsert(
                pIn.TipoDoc, pIn.Serie, pIn.NumDoc, pIn.Ano,
                isiDocCons.Header.TipoDocumento,
                isiDocCons.Header.Serie,
                isiDocCons.Header.NossoNoDocumento,
                isiDocCons.Header.Ano)
            idReg = HelpDb.DocsCriadosInsert(
                pIn.TipoDoc, pIn.Serie, pIn.NumDoc, pIn.Ano,
                isiDocProd.Header.TipoDocumento,
                isiDocProd.Header.Serie,
                isiDocProd.Header.NossoNoDocumento,
                isiDocProd.Header.Ano)

            ret.Consumo.TipoDoc = isiDocCons.Header.TipoDocumento
            ret.Consumo.Serie = isiDocCons.Header.Serie
            ret.Consumo.NumDoc = isiDocCons.Header.NossoNoDocumento
            ret.Consumo.Ano = isiDocCons.Header.Ano
            ret.EntProducao.TipoDoc = isiDocProd.Header.TipoDocumento
            ret.EntProducao.Serie = isiDocProd.Header.Serie
            ret.EntProducao.NumDoc = isiDocProd.Header.NossoNoDocumento
            ret.EntProducao.Ano = isiDocProd.Header.Ano
            ret.Result.ResTipo = SdkResult.EnumResultType.success
            ret.Result.ResMensagem = "Foram criados os documentos :" & vbNewLine
            ret.Result.ResMensagem &=
                String.Format("Consumo {0}-{1}-{2}-{3}.",
                                      isiDocCons.Header.TipoDocumento,
                                      isiDocCons.Header.Serie,
                                      isiDocCons.Header.NossoNoDocumento,
                                      isiDocCons.Header.Ano) & vbNewLine
            ret.Result.ResMensagem &=
                String.Format("Entrada de Produção {0}-{1}-{2}-{3}.",
                                      isiDocProd.Header.TipoDocumento,
                                      isiDocProd.Header.Serie,
                                      isiDocProd.Header.NossoNoDocumento,
                                      isiDocProd.Header.Ano) & vbNewLine
        Catch ex As Exception
            ' Any exception, including one from a HelpDb read, becomes an error result holding the
            ' exception message and, if present, its inner exception's message.
            Dim msgErro As String = ex.Message & vbNewLine
            If Not IsNothing(ex.InnerException) Then
                msgErro &= ex.InnerException.Message
            End If
            ret.Result.ResTipo = SdkResult.EnumResultType.error
            ret.Result.ResMensagem = msgErro
        Finally
            ' Ends the API session on every exit path, including the early returns above.
            ApiFinalizar()
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Adds a line of type 4 with an empty article code and the given text as its description. An
    ''' empty text gives a blank separator line.
    ''' </summary>
    Private Sub DocInsereLinhaComentario(ByRef doc As IsiDocComercial, ByVal comentario As String)
        Dim article As New IsiDocComLine
        article.UseDefaultDescricao = False
        article.UseDefaultTaxaIva = False
        article.UseDefaultUnidade = False
        article.TipoDeLinha = 4
        article.Artigo = ""
        article.Descricao = comentario
        doc.Lines.Add(article)
    End Sub

    ''' <summary>
    ''' Average unit cost as existence value divided by stock quantity, for example 150 / 30 = 5.
    ''' When either input is zero the result is 0, which also avoids dividing by zero.
    ''' </summary>
    Private Function PrecoCustoMedio(ByVal valExistencia As Double, ByVal qntExistencia As Double) As Double
        Dim resultado As Double = 0F
        If valExistencia = 0 Or qntExistencia = 0 Then
            resultado = 0F
        Else
            resultado = valExistencia / qntExistencia
        End If
        Return resultado
    End Function

    ''' <summary>
    ''' Returns True when the article's upper-cased, trimmed NOME contains the configured marker;
    ''' with no marker configured, it always returns False.
    ''' </summary>
    Private Function ArtigoSublimado(ByVal drArt As DataRow) As Boolean
        Dim resultado As Boolean = False
        Dim descricao As String = HelpDb.NotNull(Of String)(drArt.Item("NOME"), String.Empty).Trim
        If Not String.IsNullOrEmpty(mCpLivreSublimados) AndAlso descricao.ToUpper.Contains(mCpLivreSublimados) Then
            resultado = True
        End If
        Return resultado
    End Function

    ''' <summary>
    ''' Doubles each single quote so a value can sit inside a quoted SQL literal: A'B becomes A''B.
    ''' </summary>
    Private Function TextoSql(ByVal valor As String) As String
        Return Replace(valor, "'", "''")
    End Function

    ''' <summary>
    ''' Starts an API session and returns the result of Inicializar. The API object and its version
    ''' are set up only on the first call; later calls start a new session on the same object.
    ''' </summary>
    Private Function ApiInicializar() As evbeVia.Result
        Dim ret As evbeVia.Result = Nothing
        If IsNothing(mApiXGCO) Then
            mApiXGCO = New BaseXGCOApi
            Dim CaminhoPercurso As String = mApiPercursoApp
            ' Makes sure the application path ends with a backslash, so "C:\App" becomes
            ' "C:\App\". Because the field itself is rewritten, later calls find it already
            ' normalized.
            mApiPercursoApp = IIf(CaminhoPercurso.EndsWith("\"), CaminhoPercurso, CaminhoPercurso & "\")

            mApiXGCO.VersaoGestaoEmpresarial = BaseXGCOApi.VersoesGestaoEmpresarial.GCP_2020_R2
        End If

        ' The same login and password are passed for both credential pairs that Inicializar
        ' expects.
        ret = mApiXGCO.Inicializar(mApiPercursoApp, mApiPercursoLog, mApiEmpresa, mApiUser, mApiPass, mApiUser, mApiPass)


        ' Copies the HelpDb connection settings into GcHlpDb after each start, so both helpers
        ' point at the same database.
        GcHlpDb.mDbServer = HelpDb.DbServer
        GcHlpDb.mDbDataBase = HelpDb.DbDataBase
        GcHlpDb.mDbUserId = HelpDb.DbUserId
        GcHlpDb.mDbPassword = HelpDb.DbPassword

        Return ret

    End Function

    ''' <summary>
    ''' Ends the API session when an API object exists. It always reports success, so callers cannot
    ''' tell whether Terminar ran.
    ''' </summary>
    Private Function ApiFinalizar() As evbeVia.Result
        Dim ret As New evbeVia.Result(Result.EnumResultType.success, "")
        If Not IsNothing(mApiXGCO) Then
            mApiXGCO.Terminar()
        End If
        Return ret
    End Function

End Class
