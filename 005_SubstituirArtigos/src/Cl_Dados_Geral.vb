' Reads and writes the tables involved in replacing one item code with another: a work list of
' old/new code pairs, the item master and its side tables, stock per warehouse and lot, pending
' document lines, and document-store records. Read methods return the DataTable from
' DataTable_Get. Write methods do one of two things. Some hand a DataTable and an addressing
' SELECT to DataTable_Set. Others collect one statement per row into a list and run it with a
' single ExecutaSqlEmTransacao call, returning its Boolean. The Escreve* copy methods take rows
' read under the old code, for example by LerAjudaCmp, LerLivres, LerOperaFac or
' LerTabelaGenerica, and insert them again with the new code in the item column. The class keeps
' no fields, so each call depends only on its arguments and mySession.ConnectionString; the work
' list is addressed through its identity Id between LerArtigos_A_Substituir, GravaErro and
' GravaArtSubst_Final.
Imports Geral

''' <summary>
''' Database access for retiring item codes and moving their data to replacement codes. Each method
''' opens its own AcessoDados on the session connection string and builds its statement as text.
''' Values go in as literals: text through Aspas, numbers with the comma turned into a dot, and
''' dates as yyyyMMdd.
''' </summary>
Public Class Cl_Dados_Geral


    ''' <summary>
    ''' Returns every column of every Empresa row with no filter, so the number of rows is whatever
    ''' the table holds.
    ''' </summary>
    Public Function LerEmpresa() As DataTable
        Dim dt As DataTable
        Dim TmpSQl As String = String.Empty

        'Query
        TmpSQl = " Select  * "
        TmpSQl = TmpSQl & " From Empresa "


        Dim objSQL As New Geral.AcessoDados
        objSQL.ConectionString = mySession.ConnectionString.ToString
        dt = objSQL.DataTable_Get(TmpSQl)
        objSQL = Nothing
        Return dt

    End Function
    ''' <summary>
    ''' Lists sector codes and descriptions under the display headers 'Código' and 'Designação', so
    ''' a caller reading this table must use those aliased names, not Codigo or Descr; LerSetor
    ''' returns the full row for one of these codes.
    ''' </summary>
    Public Function ListaSetores() As DataTable
        Dim dt As DataTable
        Dim TmpSQl As String = String.Empty

        'Query
        TmpSQl = " Select  Codigo as 'Código',Descr as 'Designação'"
        TmpSQl = TmpSQl & " From Sectores "



        Dim objSQL As New Geral.AcessoDados
        objSQL.ConectionString = mySession.ConnectionString.ToString
        dt = objSQL.DataTable_Get(TmpSQl)
        objSQL = Nothing
        Return dt
    End Function

    ''' <summary>
    ''' Full Sectores row for an exact code match; a code that does not exist matches no row, so the
    ''' row count of the result is the existence test.
    ''' </summary>
    Public Function LerSetor(ByVal sCodigo As String) As DataTable
        Dim dt As New DataTable
        Dim TmpSQl As String = String.Empty

        'Query
        TmpSQl = "SELECT * "
        TmpSQl = TmpSQl & " From Sectores "
        TmpSQl = TmpSQl & " WHERE  (Codigo = '" & Aspas(sCodigo) & "')"

        Dim objSQL As New Geral.AcessoDados
        objSQL.ConectionString = mySession.ConnectionString.ToString
        dt = objSQL.DataTable_Get(TmpSQl)
        objSQL = Nothing
        Return dt
    End Function
    ''' <summary>
    ''' Returns the document type only if it also passes the same five-column filter as
    ''' ListaTpDocSai, so a code that exists in TpDoc but fails any of AREAG, TPOPER, ENTIDADE,
    ''' NATCONTA or TPFSTC gives no rows. The two filters have to change together, or a code picked
    ''' from the list could fail this check.
    ''' </summary>
    Public Function LerTpDocSai(ByVal sCodigo As String) As DataTable
        Dim dt As New DataTable
        Dim TmpSQl As String = String.Empty

        'Query
        TmpSQl = "SELECT * "
        TmpSQl = TmpSQl & " From TpDoc "
        TmpSQl = TmpSQl & " WHERE  (Codigo = '" & Aspas(sCodigo) & "') and (AREAG = 4) AND (TPOPER = 2) AND (ENTIDADE = 3) AND (NATCONTA = 6) AND (TPFSTC = 2)"

        Dim objSQL As New Geral.AcessoDados
        objSQL.ConectionString = mySession.ConnectionString.ToString
        dt = objSQL.DataTable_Get(TmpSQl)
        objSQL = Nothing
        Return dt
    End Function
''' <summary>
''' Counterpart of LerTpDocSai for the ListaTpDocEnt filter; the two pairs differ only in TPOPER,
''' NATCONTA and TPFSTC, which are 1, 5 and 1 here against 2, 6 and 2 there, with AREAG and ENTIDADE
''' the same.
''' </summary>
Public Function LerTpDocEnt(ByVal sCodigo As String) As DataTable
        Dim dt As New DataTable
        Dim TmpSQl As String = String.Empty

        'Query
        TmpSQl = "SELECT * "
        TmpSQl = TmpSQl & " From TpDoc "
        TmpSQl = TmpSQl & " WHERE  (Codigo = '" & Aspas(sCodigo) & "') and (AREAG = 4) AND (TPOPER = 1) AND (ENTIDADE = 3) AND (NATCONTA = 5) AND (TPFSTC = 1)"

        Dim objSQL As New Geral.AcessoDados
        objSQL.ConectionString = mySession.ConnectionString.ToString
        dt = objSQL.DataTable_Get(TmpSQl)
        objSQL = Nothing
        Return dt
    End Function
''' <summary>
''' Lists exactly the document types LerTpDocSai accepts, with display aliases; its WHERE must stay
''' identical to the one in LerTpDocSai.
''' </summary>
Public Function ListaTpDocSai() As DataTable
        Dim dt As DataTable
        Dim TmpSQl As String = String.Empty

        'Query
        TmpSQl = " Select  Codigo as 'Código',Descr as 'Designação'"
        TmpSQl = TmpSQl & " From TpDoc "
        TmpSQl = TmpSQl & " WHERE   (AREAG = 4) AND (TPOPER = 2) AND (ENTIDADE = 3) AND (NATCONTA = 6) AND (TPFSTC = 2)"


        Dim objSQL As New Geral.AcessoDados
        objSQL.ConectionString = mySession.ConnectionString.ToString
        dt = objSQL.DataTable_Get(TmpSQl)
        objSQL = Nothing
        Return dt
    End Function
    ''' <summary>
    ''' Lists exactly the document types LerTpDocEnt accepts; keep its WHERE in step with that
    ''' method.
    ''' </summary>
    Public Function ListaTpDocEnt() As DataTable
        Dim dt As DataTable
        Dim TmpSQl As String = String.Empty

        'Query
        TmpSQl = " Select  Codigo as 'Código',Descr as 'Designação'"
        TmpSQl = TmpSQl & " From TpDoc "
        TmpSQl = TmpSQl & " WHERE        (AREAG = 4) AND (TPOPER = 1) AND (ENTIDADE = 3) AND (NATCONTA = 5) AND (TPFSTC = 1)"


        Dim objSQL As New Geral.AcessoDados
        objSQL.ConectionString = mySession.ConnectionString.ToString
        dt = objSQL.DataTable_Get(TmpSQl)
        objSQL = Nothing
        Return dt
    End Function

    ''' <summary>
    ''' Lists the series of one document type under the headers 'Série' and 'Designação'; an empty
    ''' sTpDoc matches only series whose TipoDoc is the empty text.
    ''' </summary>
    Public Function ListaSeries(ByVal sTpDoc As String) As DataTable
        Dim dt As DataTable
        Dim TmpSQl As String = String.Empty

        'Query
        TmpSQl = " Select  Serie as 'Série',Descr as 'Designação'"
        TmpSQl = TmpSQl & " From NomSerie "
        TmpSQl = TmpSQl & " WHERE  TipoDoc='" & Aspas(sTpDoc) & "' "

        Dim objSQL As New Geral.AcessoDados
        objSQL.ConectionString = mySession.ConnectionString.ToString
        dt = objSQL.DataTable_Get(TmpSQl)
        objSQL = Nothing
        Return dt

    End Function

    ''' <summary>
    ''' Full NomSerie row for a series within a document type; both TipoDoc and Serie are matched,
    ''' so a series is found only under the type it is recorded for.
    ''' </summary>
    Public Function LerSerie(ByVal sTpDoc As String, ByVal sSerie As String) As DataTable
        Dim dt As New DataTable
        Dim TmpSQl As String = String.Empty

        'Query
        TmpSQl = "SELECT * "
        TmpSQl = TmpSQl & " From NomSerie "
        TmpSQl = TmpSQl & " WHERE  TipoDoc='" & Aspas(sTpDoc) & "' and Serie='" & Aspas(sSerie) & "' "

        Dim objSQL As New Geral.AcessoDados
        objSQL.ConectionString = mySession.ConnectionString.ToString
        dt = objSQL.DataTable_Get(TmpSQl)
        objSQL = Nothing
        Return dt
    End Function

    ''' <summary>
    ''' Work list of substitutions still to do: Feito=0 and no error text. GravaErro fills Erro and
    ''' GravaArtSubst_Final sets Feito=-1, so either call takes the row out of later reads. A row
    ''' whose Feito is NULL is not returned, because a comparison with NULL is not true.
    ''' </summary>
    Public Function LerArtigos_A_Substituir(ByVal sLike As String) As DataTable
        Dim dt As New DataTable
        Dim TmpSQl As String = String.Empty

        'Query
        TmpSQl = "SELECT * "
        TmpSQl = TmpSQl & " From isi_Subst_Art "
        TmpSQl = TmpSQl & " WHERE  Feito=0 and (Erro='' or Erro is null) "
        ' sLike goes into LIKE with quotes doubled but % and _ left as wildcards, so "AB%" selects
        ' old codes starting with AB and a code without wildcards acts as an exact match; an empty
        ' string skips the condition and returns every pending row.
        If sLike <> "" Then
            TmpSQl = TmpSQl & " And Codigo_A like '" & Aspas(sLike) & "'"
        End If

        Dim objSQL As New Geral.AcessoDados
        objSQL.ConectionString = mySession.ConnectionString.ToString
        dt = objSQL.DataTable_Get(TmpSQl)
        objSQL = Nothing
        Return dt
    End Function
    ''' <summary>
    ''' Full Artigos row for an exact code; no rows means the code does not exist.
    ''' </summary>
    Public Function LerArtigo(ByVal sCodigo As String) As DataTable
        Dim dt As New DataTable
        Dim TmpSQl As String = String.Empty

        'Query
        TmpSQl = "SELECT * "
        TmpSQl = TmpSQl & " From Artigos "
        TmpSQl = TmpSQl & " WHERE  Codigo='" & Aspas(sCodigo) & "' "

        Dim objSQL As New Geral.AcessoDados
        objSQL.ConectionString = mySession.ConnectionString.ToString
        dt = objSQL.DataTable_Get(TmpSQl)
        objSQL = Nothing
        Return dt
    End Function
    ''' <summary>
    ''' Marks a work row as failed by writing the message into Erro and stamping Data_Sub with this
    ''' machine's clock. LerArtigos_A_Substituir skips rows whose Erro is not empty, so a failed row
    ''' is not picked up again until Erro is cleared; calling this with an empty sErro leaves the
    ''' row eligible.
    ''' </summary>
    Public Function GravaErro(ByVal sErro As String, lId As Long) As Boolean
        Dim TmpStr As String = String.Empty
        Dim Retorno As Boolean = False
        Dim ListaQuerys As New List(Of String)
        TmpStr = " Update isi_Subst_Art"
        TmpStr = TmpStr & " Set Erro='" & Aspas(sErro) & "' , Data_Sub= '" & Format(Now, "yyyyMMdd HH:mm:ss") & "' "
        ' lId is appended as a bare number; it is the identity Id that CriaTabela_Subst_Art
        ' declares for the work table.
        TmpStr = TmpStr & " where Id=" & lId & " "
        ListaQuerys.Add(TmpStr)
        'Executa a query
        Dim objAcessoDados As New AcessoDados
        objAcessoDados.ConectionString = mySession.ConnectionString.ToString
        Retorno = objAcessoDados.ExecutaSqlEmTransacao(ListaQuerys)
        objAcessoDados = Nothing
        Return Retorno
    End Function

    ''' <summary>
    ''' Finds documents that still carry the item on a line with positive quantity, leaving out
    ''' headers whose NVIAS or convert is -1. The inner join gives one result row per matching line,
    ''' so a document holding the item on three lines comes back three times. The four
    ''' LerDocsPendentes* queries share this shape and differ only in the TPTERC, AREAG and NATCONTA
    ''' condition.
    ''' </summary>
    Public Function LerDocsPendentesCli(ByVal sCodigo As String) As DataTable
        Dim dt As New DataTable
        Dim TmpSQl As String = String.Empty

        'Query
        TmpSQl = " Select c.TpDoc,c.Ano,c.Serie,c.NNumdoc "
        TmpSQl = TmpSQl & " From DocgcCab As c "
        ' Lines are tied to headers by the four-part key: Tpdocum on the line against TpDoc on the
        ' header, plus Serie, Ano and NNumdoc. Leaving out any part would attach lines of other
        ' documents.
        TmpSQl = TmpSQl & " inner Join DocGcLin as l ON l.Tpdocum=c.TpDoc And l.Serie=c.Serie And l.Ano=c.Ano And l.NNumdoc=c.NNumdoc "
        TmpSQl = TmpSQl & " where c.NVIAS <> -1 "
        ' convert is bracketed because CONVERT is a reserved word in SQL Server.
        TmpSQl = TmpSQl & " And c.[convert]<>-1 And l.Quant>0 "
        ' TPTERC=2 with AREAG 2, or with AREAG 4 and NATCONTA 2. This is the only condition that
        ' separates this query from LerDocsPendentesCli_DINORC.
        TmpSQl = TmpSQl & " And c.TPTERC =2 And ( c.Areag=2 Or (c.areag=4 And c.Natconta=2) ) "
        TmpSQl = TmpSQl & " and l.Artigo='" & Aspas(sCodigo) & "' "

        Dim objSQL As New Geral.AcessoDados
        objSQL.ConectionString = mySession.ConnectionString.ToString
        dt = objSQL.DataTable_Get(TmpSQl)
        objSQL = Nothing
        Return dt

    End Function
    ''' <summary>
    ''' Same query as LerDocsPendentesCli with the header condition changed to AREAG 1 or 0, both
    ''' with NATCONTA 0. Those combinations never overlap with LerDocsPendentesCli, so running both
    ''' does not report the same header twice.
    ''' </summary>
    Public Function LerDocsPendentesCli_DINORC(ByVal sCodigo As String) As DataTable
        Dim dt As New DataTable
        Dim TmpSQl As String = String.Empty

        'Query
        TmpSQl = " Select c.TpDoc,c.Ano,c.Serie,c.NNumdoc "
        TmpSQl = TmpSQl & " From DocgcCab As c "
        TmpSQl = TmpSQl & " inner Join DocGcLin as l ON l.Tpdocum=c.TpDoc And l.Serie=c.Serie And l.Ano=c.Ano And l.NNumdoc=c.NNumdoc "
        TmpSQl = TmpSQl & " where c.NVIAS <> -1 "
        TmpSQl = TmpSQl & " And c.[convert]<>-1 And l.Quant>0 "
        TmpSQl = TmpSQl & " And c.TPTERC =2 And ((c.Areag=1 And c.Natconta=0)  or (c.areag=0 And c.Natconta=0)) "
        TmpSQl = TmpSQl & " and l.Artigo='" & Aspas(sCodigo) & "' "

        Dim objSQL As New Geral.AcessoDados
        objSQL.ConectionString = mySession.ConnectionString.ToString
        dt = objSQL.DataTable_Get(TmpSQl)
        objSQL = Nothing
        Return dt

    End Function
    ''' <summary>
    ''' Same shape with TPTERC=1, taking AREAG 2, or AREAG 1 with NATCONTA 0. TPTERC=1 keeps it
    ''' apart from both client queries.
    ''' </summary>
    Public Function LerDocsPendentesForn(ByVal sCodigo As String) As DataTable
        Dim dt As New DataTable
        Dim TmpSQl As String = String.Empty

        'Query
        TmpSQl = " Select c.TpDoc,c.Ano,c.Serie,c.NNumdoc "
        TmpSQl = TmpSQl & " From DocgcCab As c "
        TmpSQl = TmpSQl & " inner Join DocGcLin as l ON l.Tpdocum=c.TpDoc And l.Serie=c.Serie And l.Ano=c.Ano And l.NNumdoc=c.NNumdoc "
        TmpSQl = TmpSQl & " where c.NVIAS <> -1 "
        TmpSQl = TmpSQl & " And c.[convert]<>-1 And l.Quant>0 "
        TmpSQl = TmpSQl & " And c.TPTERC =1 and ((c.Areag=1 and c.Natconta=0) or c.Areag=2 ) "
        TmpSQl = TmpSQl & " and l.Artigo='" & Aspas(sCodigo) & "' "

        Dim objSQL As New Geral.AcessoDados
        objSQL.ConectionString = mySession.ConnectionString.ToString
        dt = objSQL.DataTable_Get(TmpSQl)
        objSQL = Nothing
        Return dt

    End Function

    ''' <summary>
    ''' TPTERC=1 with AREAG 4 and NATCONTA 2. Checked case by case, the conditions of the four
    ''' LerDocsPendentes* queries exclude each other, so a given header is reported by at most one
    ''' of them.
    ''' </summary>
    Public Function LerDocsPendentesGEF(ByVal sCodigo As String) As DataTable
        Dim dt As New DataTable
        Dim TmpSQl As String = String.Empty

        'Query
        TmpSQl = " Select c.TpDoc,c.Ano,c.Serie,c.NNumdoc "
        TmpSQl = TmpSQl & " From DocgcCab As c "
        TmpSQl = TmpSQl & " inner Join DocGcLin as l ON l.Tpdocum=c.TpDoc And l.Serie=c.Serie And l.Ano=c.Ano And l.NNumdoc=c.NNumdoc "
        TmpSQl = TmpSQl & " where c.NVIAS <> -1 "
        TmpSQl = TmpSQl & " And c.[convert]<>-1 And l.Quant>0 "
        TmpSQl = TmpSQl & " and c.TPTERC =1 and (c.AREAG = 4) AND c.NATCONTA = 2 "
        TmpSQl = TmpSQl & " and l.Artigo='" & Aspas(sCodigo) & "' "

        Dim objSQL As New Geral.AcessoDados
        objSQL.ConectionString = mySession.ConnectionString.ToString
        dt = objSQL.DataTable_Get(TmpSQl)
        objSQL = Nothing
        Return dt

    End Function

    ''' <summary>
    ''' Reads U_Ein_Pst lines of the item that still have pending quantity and are not cancelled
    ''' (LinAnu=0). AtualizaPendentesInternos updates rows chosen by the same conditions, so the
    ''' check and the move see the same set if nothing changes between the two calls.
    ''' </summary>
    Public Function LerDocsPendentesInternas(ByVal sCodigo As String) As DataTable
        Dim dt As New DataTable
        Dim TmpSQl As String = String.Empty

        'Query
        TmpSQl = " Select * "
        TmpSQl = TmpSQl & " From U_Ein_Pst  "
        TmpSQl = TmpSQl & " where "
        TmpSQl = TmpSQl & " QTPend>0 "
        TmpSQl = TmpSQl & " and Artigo='" & Aspas(sCodigo) & "' and LinAnu=0"

        Dim objSQL As New Geral.AcessoDados
        objSQL.ConectionString = mySession.ConnectionString.ToString
        dt = objSQL.DataTable_Get(TmpSQl)
        objSQL = Nothing
        Return dt

    End Function
    ''' <summary>
    ''' Returns one row whose NumeroAtual is the highest Numero now in Artigos, not the next free
    ''' number, so a caller has to add to it. On an empty table MAX gives NULL, which comes back as
    ''' DBNull and must be handled before any arithmetic.
    ''' </summary>
    Public Function ProximoNumeroArtigos() As DataTable
        Dim dt As New DataTable
        Dim TmpSQl As String = String.Empty

        'Query
        TmpSQl = "Select Max(Numero) as NumeroAtual from Artigos"

        Dim objSQL As New Geral.AcessoDados
        objSQL.ConectionString = mySession.ConnectionString.ToString
        dt = objSQL.DataTable_Get(TmpSQl)
        objSQL = Nothing
        Return dt

    End Function

    ''' <summary>
    ''' Passes dtIn to DataTable_Set with a SELECT for the Artigos rows of sCodigo as the target,
    ''' and returns that call's result. The N prefix makes the code a Unicode literal.
    ''' </summary>
    Public Function EscreverArtigo(ByVal dtIn As DataTable, ByVal sCodigo As String) As Boolean
        Dim TmpSql As String = ""
        Dim Retorno As Boolean = False

        TmpSql = "SELECT * "
        TmpSql = TmpSql & "From Artigos "
        TmpSql = TmpSql & " WHERE (Codigo = N'" & Aspas(sCodigo) & "')"


        Dim objSQL As New Geral.AcessoDados
        objSQL.ConectionString = mySession.ConnectionString.ToString
        Retorno = objSQL.DataTable_Set(dtIn, TmpSql)
        objSQL = Nothing
        Return Retorno

    End Function
    ''' <summary>
    ''' Same DataTable_Set pattern for AjudaCmp. The target is keyed by both item and supplier, so
    ''' it addresses one item–supplier pairing rather than all suppliers of the item.
    ''' </summary>
    Public Function EscreverGeral(ByVal dtIn As DataTable, ByVal sCodigo As String, sForn As String) As Boolean
        Dim TmpSql As String = ""
        Dim Retorno As Boolean = False

        TmpSql = "SELECT * "
        TmpSql = TmpSql & "From AjudaCmp "
        TmpSql = TmpSql & " WHERE (Artigo = N'" & Aspas(sCodigo) & "' and Forneced=N'" & Aspas(sForn) & "')"


        Dim objSQL As New Geral.AcessoDados
        objSQL.ConectionString = mySession.ConnectionString.ToString
        Retorno = objSQL.DataTable_Set(dtIn, TmpSql)
        Return Retorno

    End Function
    ''' <summary>
    ''' Copies purchase-help rows to sCodigo. Each row of dtIn becomes one INSERT: the item column
    ''' takes sCodigo and every other value comes from the row. dtIn must carry the AjudaCmp columns
    ''' as LerAjudaCmp returns them, because a DataRow lookup by a column name the table lacks
    ''' throws ArgumentException.
    ''' </summary>
    Public Function EscreveAjudaCompra(ByVal dtIn As DataTable, sCodigo As String) As Boolean
        Dim TmpSql As String = String.Empty
        Dim Retorno As Boolean = False
        Dim ListaQuerys As New List(Of String)

        'Query
        For Each Row As DataRow In dtIn.Rows
            ' Columns and VALUES are matched by position; there are 21 of each. A column added
            ' here needs its value inserted at the same place below.
            TmpSql = " INSERT INTO [dbo].[AJUDACMP] ([ARTIGO], [FORNECED],[REFART],[DATA],[PRULTFOR],[ENCULTCP],[DESCONTO],[QTD]"
            TmpSql = TmpSql & " ,[DOC],[MOEDA],[DATAPART] ,[PRPROX],[DESCPROX],[CUSTAD1],[CUSTAD2],[CUSTAD3],[CUSTAD4],[CUSTAD5]"
            TmpSql = TmpSql & " ,[PRAZOENT] ,[DESCR] ,[EANART])"
            TmpSql = TmpSql & " VALUES "

            TmpSql = TmpSql & " ('" & Aspas(sCodigo) & "', '" & Aspas(Row("Forneced")) & "','" & Aspas(Row("RefArt")) & "', "
            ' A DBNull date is written as an unquoted null so the column stays empty; any other
            ' value is formatted as a date literal.
            If IsDBNull(Row("Data")) Then
                TmpSql = TmpSql & " null ,"
            Else
                TmpSql = TmpSql & " '" & Format(Row("Data"), "yyyyMMdd") & "' ,"
            End If
            ' Replace works on the text form of the value, which follows the current culture: 12,5
            ' under a comma-decimal culture becomes '12.5', and under a dot culture the text is
            ' already '12.5' and passes unchanged. The result stays quoted and the server converts
            ' it to the column type.
            TmpSql = TmpSql & " '" & Replace(Row("PrUltFor"), ",", ".") & "' ,"
            TmpSql = TmpSql & " '" & Replace(Row("ENCULTCP"), ",", ".") & "' ,"
            TmpSql = TmpSql & " '" & Aspas(Row("DESCONTO")) & "' ,"
            TmpSql = TmpSql & " '" & Replace(Row("Qtd"), ",", ".") & "' ,"
            TmpSql = TmpSql & " '" & Aspas(Row("Doc")) & "' ,"
            TmpSql = TmpSql & " '" & Aspas(Row("Moeda")) & "' ,"
            If IsDBNull(Row("DATAPART")) Then
                TmpSql = TmpSql & " null ,"
            Else
                TmpSql = TmpSql & " '" & Format(Row("DATAPART"), "yyyyMMdd") & "' ,"
            End If
            ' PRPROX is the only value in this method that goes through ToString first, so a
            ' DBNull here turns into an empty quoted string.
            TmpSql = TmpSql & " '" & Replace(Row("PRPROX").ToString, ",", ".") & "' ,"
            TmpSql = TmpSql & " '" & Aspas(Row("DESCPROX")) & "' ,"
            TmpSql = TmpSql & " '" & Aspas(Row("CUSTAD1")) & "' ,"
            TmpSql = TmpSql & " '" & Aspas(Row("CUSTAD2")) & "' ,"
            TmpSql = TmpSql & " '" & Aspas(Row("CUSTAD3")) & "' ,"
            TmpSql = TmpSql & " '" & Aspas(Row("CUSTAD4")) & "' ,"
            TmpSql = TmpSql & " '" & Aspas(Row("CUSTAD5")) & "' ,"
            ' PRAZOENT is the only value in this statement written without quotes, so its text
            ' form is placed directly as a number.
            TmpSql = TmpSql & " " & Row("PRAZOENT") & " ,"
            TmpSql = TmpSql & " '" & Aspas(Row("Descr")) & "' ,"
            TmpSql = TmpSql & " '" & Aspas(Row("EANART")) & "' )"

            ' One statement per source row; an empty dtIn leaves the list empty.
            ListaQuerys.Add(TmpSql)
        Next

        'Executa a query
        Dim objAcessoDados As New AcessoDados
        objAcessoDados.ConectionString = mySession.ConnectionString.ToString
        ' The whole list goes to one ExecutaSqlEmTransacao call, whose Boolean is returned
        ' unchanged.
        Retorno = objAcessoDados.ExecutaSqlEmTransacao(ListaQuerys)
        objAcessoDados = Nothing
        Return Retorno
    End Function
    ''' <summary>
    ''' Copies sales-help rows to sCodigo. The source row's Cliente, RefArt and the other values are
    ''' kept, and the item column is replaced. Columns and values are positional, 11 of each.
    ''' </summary>
    Public Function EscreveAjudaVenda(ByVal dtIn As DataTable, sCodigo As String) As Boolean
        Dim TmpSql As String = String.Empty
        Dim Retorno As Boolean = False
        Dim ListaQuerys As New List(Of String)

        'Query
        For Each Row As DataRow In dtIn.Rows
            TmpSql = " INSERT INTO [dbo].[AJUDAVND] ([ARTIGO], [CLIENTE],[REFART],[EANART],[DESCR],[USA_DEFINICOES_ESPECIFICAS_FE],[FACTOR_QUANTIDADE],"
            TmpSql = TmpSql & " [ACCAO_QUANTIDADE],[FACTOR_PRECO],[ACCAO_PRECO] ,[UNIDADE])"
            TmpSql = TmpSql & " VALUES "

            TmpSql = TmpSql & " ('" & Aspas(sCodigo) & "', '" & Aspas(Row("Cliente")) & "','" & Aspas(Row("RefArt")) & "', "

            TmpSql = TmpSql & " '" & Aspas(Row("EaNart")) & "' ,"
            TmpSql = TmpSql & " '" & Aspas(Row("Descr")) & "' ,"
            TmpSql = TmpSql & " '" & Aspas(Row("USA_DEFINICOES_ESPECIFICAS_FE")) & "' ,"


            ' Factor_Quantidade and Factor_Preco are the values here that get the comma-to-dot
            ' step; the rest go through Aspas. DataRow column lookup falls back to a
            ' case-insensitive match, which is why spellings such as EaNart still find EANART.
            TmpSql = TmpSql & " '" & Replace(Row("Factor_Quantidade"), ",", ".") & "' ,"
            TmpSql = TmpSql & " '" & Aspas(Row("ACCAO_QUANTIDADE")) & "' ,"
            TmpSql = TmpSql & " '" & Replace(Row("Factor_Preco"), ",", ".") & "' ,"
            TmpSql = TmpSql & " '" & Aspas(Row("ACCAO_Preco")) & "' ,"
            TmpSql = TmpSql & " '" & Aspas(Row("UNIDADE")) & "' ) "


            ListaQuerys.Add(TmpSql)
        Next

        'Executa a query
        Dim objAcessoDados As New AcessoDados
        objAcessoDados.ConectionString = mySession.ConnectionString.ToString
        Retorno = objAcessoDados.ExecutaSqlEmTransacao(ListaQuerys)
        objAcessoDados = Nothing
        Return Retorno
    End Function
    ''' <summary>
    ''' CLArt rows for the item, matched on Codigo, which in this table holds the item code itself.
    ''' These are the rows EscreveLivres inserts and AtualizaCLART edits.
    ''' </summary>
    Public Function LerLivres(ByVal sCodigo As String) As DataTable
        Dim dt As New DataTable
        Dim TmpSQl As String = String.Empty

        'Query
        TmpSQl = "SELECT * "
        TmpSQl = TmpSQl & " From CLArt "
        TmpSQl = TmpSQl & " WHERE  Codigo='" & Aspas(sCodigo) & "' "

        Dim objSQL As New Geral.AcessoDados
        objSQL.ConectionString = mySession.ConnectionString.ToString
        dt = objSQL.DataTable_Get(TmpSQl)
        objSQL = Nothing
        Return dt
    End Function
    ''' <summary>
    ''' Generic reader for a table whose item column is Artigo, such as PRECOS, ARTIDIOM or
    ''' OPERAFAC. sTabela goes into FROM as given, without quoting, so it has to be a bare table
    ''' name.
    ''' </summary>
    Public Function LerTabelaGenerica(ByVal sCodigo As String, ByVal sTabela As String) As DataTable
        Dim dt As New DataTable
        Dim TmpSQl As String = String.Empty

        'Query
        TmpSQl = "SELECT * "
        TmpSQl = TmpSQl & " From " & sTabela & ""
        TmpSQl = TmpSQl & " WHERE  Artigo='" & Aspas(sCodigo) & "' "

        Dim objSQL As New Geral.AcessoDados
        objSQL.ConectionString = mySession.ConnectionString.ToString
        dt = objSQL.DataTable_Get(TmpSQl)
        objSQL = Nothing
        Return dt
    End Function
    Public Function EscrevePrecos(ByVal dtIn As DataTable, sCodigo As String) As Boolean
        Dim TmpSql As String = String.Empty
        Dim Retorno As Boolean = False
        Dim ListaQuerys As New List(Of String)

        'Query
        For Each Row As DataRow In dtIn.Rows
            TmpSql = " INSERT INTO [dbo].[PRECOS]([ARTIGO],[MOEDA],[LINPRC],[DATINIC],[PVP],[PVPIVA],[PERCCFIG],[PERCMMAR],[ARREDOND],[AJUSTAM] "
            TmpSql = TmpSql & " ,[BUTHIST],[DATACT],[BASECALC],[TPCUSTO],[TPMARGEM],[BCMOEDA],[BCLINHA],[BASECIVA])"
            TmpSql = TmpSql & " VALUES "

            TmpSql = TmpSql & " ('" & Aspas(sCodigo) & "', '" & Aspas(Row("Moeda")) & "','" & Aspas(Row("LINPRC")) & "', "
            If IsDBNull(Row("DATINIC")) Then
                TmpSql = TmpSql & " null ,"
            Else
                TmpSql = TmpSql & " '" & Format(Row("DATINIC"), "yyyyMMdd") & "' ,"
            End If
            TmpSql = TmpSql & " '" & Replace(Row("PVP"), ",", ".") & "' ,"
            TmpSql = TmpSql & " '" & Replace(Row("PVPIVA"), ",", ".") & "' ,"
            TmpSql = TmpSql & " '" & Replace(Row("PERCCFIG"), ",", ".") & "' ,"
            TmpSql = TmpSql & " '" & Replace(Row("PERCMMAR"), ",", ".") & "' ,"

            TmpSql = TmpSql & " '" & Aspas(Row("ARREDOND")) & "' ,"
            TmpSql = TmpSql & " '" & Aspas(Row("AJUSTAM")) & "' ,"
            TmpSql = TmpSql & " '" & Replace(Row("BUTHIST"), ",", ".") & "' ,"
            If IsDBNull(Row("DATACT")) Then
                TmpSql = TmpSql & " null ,"
            Else
                TmpSql = TmpSql & " '" & Format(Row("DATACT"), "yyyyMMdd") & "' ,"
            End If

            TmpSql = TmpSql & " '" & Aspas(Row("BASECALC")) & "' ,"
            TmpSql = TmpSql & " '" & Aspas(Row("TPCUSTO")) & "' ,"
            TmpSql = TmpSql & " '" & Aspas(Row("TPMARGEM")) & "' ,"
            TmpSql = TmpSql & " '" & Aspas(Row("BCMOEDA")) & "' ,"
            TmpSql = TmpSql & " '" & Aspas(Row("BCLINHA")) & "' ,"
            TmpSql = TmpSql & " '" & Replace(Row("BASECIVA"), ",", ".") & "' )"

            ListaQuerys.Add(TmpSql)
        Next

        'Executa a query
        Dim objAcessoDados As New AcessoDados
        objAcessoDados.ConectionString = mySession.ConnectionString.ToString
        Retorno = objAcessoDados.ExecutaSqlEmTransacao(ListaQuerys)
        objAcessoDados = Nothing
        Return Retorno

    End Function

    ''' <summary>
    ''' Copies one description per language to sCodigo, keeping Idioma and Descr from each source
    ''' row.
    ''' </summary>
    Public Function EscreveArtIdioma(ByVal dtIn As DataTable, sCodigo As String) As Boolean
        Dim TmpSql As String = String.Empty
        Dim Retorno As Boolean = False
        Dim ListaQuerys As New List(Of String)

        'Query
        For Each Row As DataRow In dtIn.Rows
            TmpSql = " INSERT INTO [dbo].[ARTIDIOM] ([ARTIGO] ,[IDIOMA] ,[DESCR]) VALUES "
            TmpSql = TmpSql & " ('" & Aspas(sCodigo) & "', '" & Aspas(Row("Idioma")) & "','" & Aspas(Row("Descr")) & "' ) "


            ListaQuerys.Add(TmpSql)
        Next

        'Executa a query
        Dim objAcessoDados As New AcessoDados
        objAcessoDados.ConectionString = mySession.ConnectionString.ToString
        Retorno = objAcessoDados.ExecutaSqlEmTransacao(ListaQuerys)
        objAcessoDados = Nothing
        Return Retorno
    End Function
    ''' <summary>
    ''' Copies ECOEXCEP rows, keeping group, family and sub-family and putting sCodigo in ARTIGO.
    ''' QTDEXCEP gets the comma-to-dot step, while ECOVALOR and NINCDECL go through Aspas as text.
    ''' </summary>
    Public Function EscreveEcoExCep(ByVal dtIn As DataTable, sCodigo As String) As Boolean
        Dim TmpSql As String = String.Empty
        Dim Retorno As Boolean = False
        Dim ListaQuerys As New List(Of String)

        'Query
        For Each Row As DataRow In dtIn.Rows
            TmpSql = " INSERT INTO [dbo].[ECOEXCEP] ([GRUPO] ,[FAMILIA] ,[SUBFAM],[ARTIGO],[ECOVALOR],[QTDEXCEP],[NINCDECL]) VALUES "
            TmpSql = TmpSql & " ('" & Aspas(Row("Grupo")) & "','" & Aspas(Row("Familia")) & "','" & Aspas(Row("SubFam")) & "','" & Aspas(sCodigo) & "', '" & Aspas(Row("ECOVALOR")) & "', '" & Replace(Row("QTDEXCEP"), ",", ".") & "','" & Aspas(Row("NINCDECL")) & "' ) "

            ListaQuerys.Add(TmpSql)
        Next

        'Executa a query
        Dim objAcessoDados As New AcessoDados
        objAcessoDados.ConectionString = mySession.ConnectionString.ToString
        Retorno = objAcessoDados.ExecutaSqlEmTransacao(ListaQuerys)
        objAcessoDados = Nothing
        Return Retorno

    End Function
    ''' <summary>
    ''' Copies EXCEPDES rows to sCodigo. There are 27 positional columns: five limit/percentage
    ''' pairs, end and start dates, client fields, and five bonus values.
    ''' </summary>
    Public Function EscreveExcepDes(ByVal dtIn As DataTable, sCodigo As String) As Boolean
        Dim TmpSql As String = String.Empty
        Dim Retorno As Boolean = False
        Dim ListaQuerys As New List(Of String)

        'Query
        For Each Row As DataRow In dtIn.Rows
            TmpSql = " INSERT INTO [dbo].[EXCEPDES] ([GRUPO] ,[FAMILIA] ,[SUBFAM],[ARTIGO],[TIPOCALC],[LIMITE1],[PERC1], "
            TmpSql = TmpSql & " [LIMITE2],[PERC2],[LIMITE3],[PERC3],[LIMITE4],[PERC4],[LIMITE5],[PERC5], "
            TmpSql = TmpSql & " [DTFIM],[DTINICIO],[GRPCLI],[CLIENTE],[DESCCAB],[DESCR],[ACTIVO],[BONUS1], "
            TmpSql = TmpSql & " [BONUS2],[BONUS3],[BONUS4],[BONUS5] "
            TmpSql = TmpSql & " ) VALUES "

            ' The LIMITEn values get the comma-to-dot step, while the PERCn values go through
            ' Aspas and keep their text form, so the two kinds are rendered differently.
            TmpSql = TmpSql & " ('" & Aspas(Row("Grupo")) & "','" & Aspas(Row("Familia")) & "','" & Aspas(Row("SubFam")) & "','" & Aspas(sCodigo) & "', '" & Aspas(Row("TipoCalc")) & "', '" & Replace(Row("LIMITE1"), ",", ".") & "','" & Aspas(Row("Perc1")) & "' ,   "
            TmpSql = TmpSql & " '" & Replace(Row("LIMITE2"), ",", ".") & "','" & Aspas(Row("Perc2")) & "' ,'" & Replace(Row("LIMITE3"), ",", ".") & "','" & Aspas(Row("Perc3")) & "' ,"
            TmpSql = TmpSql & " '" & Replace(Row("LIMITE4"), ",", ".") & "','" & Aspas(Row("Perc4")) & "' ,'" & Replace(Row("LIMITE5"), ",", ".") & "','" & Aspas(Row("Perc5")) & "' ,"
            ' DTFIM comes before DTINICIO in the column list, so the end date is written first;
            ' swapping these two blocks would swap the stored dates.
            If IsDBNull(Row("DTFIM")) Then
                TmpSql = TmpSql & " null ,"
            Else
                TmpSql = TmpSql & " '" & Format(Row("DTFIM"), "yyyyMMdd") & "' ,"
            End If
            If IsDBNull(Row("DTINICIO")) Then
                TmpSql = TmpSql & " null ,"
            Else
                TmpSql = TmpSql & " '" & Format(Row("DTINICIO"), "yyyyMMdd") & "' ,"
            End If

            ' Both BONUSn and LIMITEn go through Replace, so these ten numeric values are sent
            ' with a dot regardless of culture.
            TmpSql = TmpSql & " '" & Aspas(Row("GrpCli")) & "','" & Aspas(Row("Cliente")) & "','" & Aspas(Row("DescCab")) & "','" & Aspas(Row("Descr")) & "','" & Aspas(Row("Activo")) & "', "
            TmpSql = TmpSql & " '" & Replace(Row("Bonus1"), ",", ".") & "','" & Replace(Row("Bonus2"), ",", ".") & "','" & Replace(Row("Bonus3"), ",", ".") & "','" & Replace(Row("Bonus4"), ",", ".") & "','" & Replace(Row("Bonus5"), ",", ".") & "' "

            TmpSql = TmpSql & " )"

            ListaQuerys.Add(TmpSql)
        Next

        'Executa a query
        Dim objAcessoDados As New AcessoDados
        objAcessoDados.ConectionString = mySession.ConnectionString.ToString
        Retorno = objAcessoDados.ExecutaSqlEmTransacao(ListaQuerys)
        objAcessoDados = Nothing
        Return Retorno
    End Function
    ''' <summary>
    ''' Copies EXEPCOMI rows to sCodigo. There are 21 positional columns, and ARTIGO sits sixteenth,
    ''' after the five limit/rate pairs, which is where sCodigo appears in the values. All LimSup
    ''' and Taxa values get the comma-to-dot step.
    ''' </summary>
    Public Function EscreveExepComi(ByVal dtIn As DataTable, sCodigo As String) As Boolean
        Dim TmpSql As String = String.Empty
        Dim Retorno As Boolean = False
        Dim ListaQuerys As New List(Of String)

        'Query
        For Each Row As DataRow In dtIn.Rows
            TmpSql = " INSERT INTO [dbo].[EXEPCOMI] ([GRUPO] ,[FAMILIA] ,[SUBFAM],[GRPCLI],[CLIENTE],[LIMSUP1],[TAXA1], "
            TmpSql = TmpSql & " [LIMSUP2],[TAXA2],[LIMSUP3],[TAXA3],[LIMSUP4],[TAXA4],[LIMSUP5],[TAXA5],[ARTIGO],[DESCR],[ACTIVO], "
            TmpSql = TmpSql & " [DATAFIM],[DATAINI],[USAC] "
            TmpSql = TmpSql & " ) VALUES "

            TmpSql = TmpSql & " ('" & Aspas(Row("Grupo")) & "','" & Aspas(Row("Familia")) & "','" & Aspas(Row("SubFam")) & "', '" & Aspas(Row("GrpCli")) & "','" & Aspas(Row("Cliente")) & "', '" & Replace(Row("LimSup1"), ",", ".") & "','" & Replace(Row("Taxa1"), ",", ".") & "' ,   "
            TmpSql = TmpSql & " '" & Replace(Row("LimSup2"), ",", ".") & "','" & Replace(Row("Taxa2"), ",", ".") & "' ,'" & Replace(Row("LimSup3"), ",", ".") & "','" & Replace(Row("Taxa3"), ",", ".") & "' ,"
            TmpSql = TmpSql & " '" & Replace(Row("LimSup4"), ",", ".") & "','" & Replace(Row("Taxa4"), ",", ".") & "' ,'" & Replace(Row("LimSup5"), ",", ".") & "','" & Replace(Row("taxa5"), ",", ".") & "' ,"

            ' The position of sCodigo here must match ARTIGO in the column list above, between
            ' TAXA5 and DESCR.
            TmpSql = TmpSql & " '" & Aspas(sCodigo) & "','" & Aspas(Row("Descr")) & "','" & Aspas(Row("Activo")) & "', "
            If IsDBNull(Row("DATAFIM")) Then
                TmpSql = TmpSql & " null ,"
            Else
                TmpSql = TmpSql & " '" & Format(Row("DATAFIM"), "yyyyMMdd") & "' ,"
            End If
            If IsDBNull(Row("DATAINI")) Then
                TmpSql = TmpSql & " null ,"
            Else
                TmpSql = TmpSql & " '" & Format(Row("DATAINI"), "yyyyMMdd") & "' ,"
            End If

            TmpSql = TmpSql & " '" & Aspas(Row("USAC")) & "' "

            TmpSql = TmpSql & " ) "

            ListaQuerys.Add(TmpSql)
        Next

        'Executa a query
        Dim objAcessoDados As New AcessoDados
        objAcessoDados.ConectionString = mySession.ConnectionString.ToString
        Retorno = objAcessoDados.ExecutaSqlEmTransacao(ListaQuerys)
        objAcessoDados = Nothing
        Return Retorno
    End Function
    ''' <summary>
    ''' Copies EXCEPRSV rows. Here the sub-family column is SUBFAMIL, not the SUBFAM of the other
    ''' exception tables, so the source row has to carry SubFamil. DATAINI and DATAFIN each get the
    ''' DBNull check.
    ''' </summary>
    Public Function EscreveExepRsv(ByVal dtIn As DataTable, sCodigo As String) As Boolean
        Dim TmpSql As String = String.Empty
        Dim Retorno As Boolean = False
        Dim ListaQuerys As New List(Of String)

        'Query
        For Each Row As DataRow In dtIn.Rows
            TmpSql = " INSERT INTO [dbo].[EXCEPRSV] ([CLIENTE],[GRUPO] ,[FAMILIA] ,[SUBFAMIL],[ARTIGO], "
            TmpSql = TmpSql & " [DATAINI],[DATAFIN],[CLASSE] "
            TmpSql = TmpSql & " ) VALUES "

            TmpSql = TmpSql & " ('" & Aspas(Row("Cliente")) & "','" & Aspas(Row("Grupo")) & "','" & Aspas(Row("Familia")) & "','" & Aspas(Row("SubFamil")) & "','" & Aspas(sCodigo) & "', "
            If IsDBNull(Row("DATAINI")) Then
                TmpSql = TmpSql & " null ,"
            Else
                TmpSql = TmpSql & " '" & Format(Row("DATAINI"), "yyyyMMdd") & "' ,"
            End If
            If IsDBNull(Row("DATAFIN")) Then
                TmpSql = TmpSql & " null ,"
            Else
                TmpSql = TmpSql & " '" & Format(Row("DATAFIN"), "yyyyMMdd") & "' ,"
            End If
            TmpSql = TmpSql & " '" & Aspas(Row("Classe")) & "'  "


            TmpSql = TmpSql & " )"

            ListaQuerys.Add(TmpSql)
        Next

        'Executa a query
        Dim objAcessoDados As New AcessoDados
        objAcessoDados.ConectionString = mySession.ConnectionString.ToString
        Retorno = objAcessoDados.ExecutaSqlEmTransacao(ListaQuerys)
        objAcessoDados = Nothing
        Return Retorno
    End Function
    ''' <summary>
    ''' Copies EXCEPLOT rows to sCodigo. Every value, including Validade and Contador, goes through
    ''' Aspas as quoted text; none uses the comma-to-dot step.
    ''' </summary>
    Public Function EscreveExcepLot(ByVal dtIn As DataTable, sCodigo As String) As Boolean
        Dim TmpSql As String = String.Empty
        Dim Retorno As Boolean = False
        Dim ListaQuerys As New List(Of String)

        'Query
        For Each Row As DataRow In dtIn.Rows
            TmpSql = " INSERT INTO [dbo].[EXCEPLOT] ([GRUPO] ,[FAMILIA] ,[SUBFAM],[ARTIGO],[TIPOCTRL],[MODOCTRL],[VALIDADE],[MASCARA],[CONTADOR]) VALUES "
            TmpSql = TmpSql & " ('" & Aspas(Row("Grupo")) & "','" & Aspas(Row("Familia")) & "','" & Aspas(Row("SubFam")) & "','" & Aspas(sCodigo) & "', '" & Aspas(Row("TipoCtrl")) & "', '" & Aspas(Row("ModoCtrl")) & "','" & Aspas(Row("Validade")) & "','" & Aspas(Row("Mascara")) & "','" & Aspas(Row("Contador")) & "' ) "

            ListaQuerys.Add(TmpSql)
        Next

        'Executa a query
        Dim objAcessoDados As New AcessoDados
        objAcessoDados.ConectionString = mySession.ConnectionString.ToString
        Retorno = objAcessoDados.ExecutaSqlEmTransacao(ListaQuerys)
        objAcessoDados = Nothing
        Return Retorno
    End Function
    ''' <summary>
    ''' Copies ARTOPERA rows to sCodigo. Tempo and Antecede get the comma-to-dot step, while Seq,
    ''' Operacao and UniTempo go through Aspas.
    ''' </summary>
    Public Function EscreveArtOpera(ByVal dtIn As DataTable, sCodigo As String) As Boolean
        Dim TmpSql As String = String.Empty
        Dim Retorno As Boolean = False
        Dim ListaQuerys As New List(Of String)

        'Query
        For Each Row As DataRow In dtIn.Rows
            TmpSql = " INSERT INTO [dbo].[ARTOPERA] ([ARTIGO] ,[OPERACAO] ,[SEQ],[TEMPO],[UNITEMPO],[ANTECEDE]) VALUES "
            TmpSql = TmpSql & " ('" & Aspas(sCodigo) & "','" & Aspas(Row("Operacao")) & "','" & Aspas(Row("Seq")) & "','" & Replace(Row("Tempo"), ",", ".") & "', '" & Aspas(Row("UniTempo")) & "', '" & Replace(Row("Antecede"), ",", ".") & "'  ) "

            ListaQuerys.Add(TmpSql)
        Next

        'Executa a query
        Dim objAcessoDados As New AcessoDados
        objAcessoDados.ConectionString = mySession.ConnectionString.ToString
        Retorno = objAcessoDados.ExecutaSqlEmTransacao(ListaQuerys)
        objAcessoDados = Nothing
        Return Retorno
    End Function
    ''' <summary>
    ''' Copies OPERAFAC rows in which the item is ARTIGO: ARTIGO becomes sCodigo and FACTOR is kept
    ''' from the row. EscreveOperaFacFactor covers the opposite case.
    ''' </summary>
    Public Function EscreveOperaFac(ByVal dtIn As DataTable, sCodigo As String) As Boolean
        Dim TmpSql As String = String.Empty
        Dim Retorno As Boolean = False
        Dim ListaQuerys As New List(Of String)

        'Query
        For Each Row As DataRow In dtIn.Rows
            TmpSql = " INSERT INTO [dbo].[OPERAFAC] ([ARTIGO] ,[OPERACAO] ,[FACTOR],[QUANTIDA],[TIMPUTAC],[CUSTOTEO],[SEQ]) VALUES "
            TmpSql = TmpSql & " ('" & Aspas(sCodigo) & "','" & Aspas(Row("Operacao")) & "','" & Aspas(Row("Factor")) & "','" & Replace(Row("Quantida"), ",", ".") & "', '" & Aspas(Row("Timputac")) & "', '" & Replace(Row("CustoTeo"), ",", ".") & "', '" & Aspas(Row("Seq")) & "' ) "

            ListaQuerys.Add(TmpSql)
        Next

        'Executa a query
        Dim objAcessoDados As New AcessoDados
        objAcessoDados.ConectionString = mySession.ConnectionString.ToString
        Retorno = objAcessoDados.ExecutaSqlEmTransacao(ListaQuerys)
        objAcessoDados = Nothing
        Return Retorno
    End Function

    ''' <summary>
    ''' Reads OPERAFAC by its FACTOR column, returning the rows where the code appears as FACTOR.
    ''' LerTabelaGenerica on OPERAFAC instead finds the rows where it appears as ARTIGO.
    ''' </summary>
    Public Function LerOperaFac(ByVal sCodigo As String) As DataTable
        Dim dt As New DataTable
        Dim TmpSQl As String = String.Empty

        'Query
        TmpSQl = "SELECT * "
        TmpSQl = TmpSQl & " From OperaFac "
        TmpSQl = TmpSQl & " WHERE  Factor='" & Aspas(sCodigo) & "' "

        Dim objSQL As New Geral.AcessoDados
        objSQL.ConectionString = mySession.ConnectionString.ToString
        dt = objSQL.DataTable_Get(TmpSQl)
        objSQL = Nothing
        Return dt
    End Function
    ''' <summary>
    ''' Counterpart of EscreveOperaFac for rows from LerOperaFac: ARTIGO is kept from the row and
    ''' FACTOR becomes sCodigo.
    ''' </summary>
    Public Function EscreveOperaFacFactor(ByVal dtIn As DataTable, sCodigo As String) As Boolean
        Dim TmpSql As String = String.Empty
        Dim Retorno As Boolean = False
        Dim ListaQuerys As New List(Of String)

        'Query
        For Each Row As DataRow In dtIn.Rows
            TmpSql = " INSERT INTO [dbo].[OPERAFAC] ([ARTIGO] ,[OPERACAO] ,[FACTOR],[QUANTIDA],[TIMPUTAC],[CUSTOTEO],[SEQ]) VALUES "
            TmpSql = TmpSql & " ('" & Aspas(Row("Artigo")) & "','" & Aspas(Row("Operacao")) & "','" & Aspas(sCodigo) & "' ,'" & Replace(Row("Quantida"), ",", ".") & "', '" & Aspas(Row("Timputac")) & "', '" & Replace(Row("CustoTeo"), ",", ".") & "', '" & Aspas(Row("Seq")) & "' ) "

            ListaQuerys.Add(TmpSql)
        Next

        'Executa a query
        Dim objAcessoDados As New AcessoDados
        objAcessoDados.ConectionString = mySession.ConnectionString.ToString
        Retorno = objAcessoDados.ExecutaSqlEmTransacao(ListaQuerys)
        objAcessoDados = Nothing
        Return Retorno
    End Function

    ''' <summary>
    ''' Copies NSEREXEP rows to sCodigo; all three guarantee values go through Aspas as text.
    ''' </summary>
    Public Function EscreveNSerExep(ByVal dtIn As DataTable, sCodigo As String) As Boolean
        Dim TmpSql As String = String.Empty
        Dim Retorno As Boolean = False
        Dim ListaQuerys As New List(Of String)

        'Query
        For Each Row As DataRow In dtIn.Rows
            TmpSql = " INSERT INTO [dbo].[NSEREXEP] ([GRUPO] ,[FAMILIA] ,[SUBFAM],[ARTIGO],[GARANTIA],[GARAVEND],[GARAINST]) VALUES "
            TmpSql = TmpSql & " ('" & Aspas(Row("Grupo")) & "','" & Aspas(Row("Familia")) & "','" & Aspas(Row("SubFam")) & "','" & Aspas(sCodigo) & "', '" & Aspas(Row("Garantia")) & "', '" & Aspas(Row("GaraVend")) & "','" & Aspas(Row("GaraInst")) & "'  ) "

            ListaQuerys.Add(TmpSql)
        Next

        'Executa a query
        Dim objAcessoDados As New AcessoDados
        objAcessoDados.ConectionString = mySession.ConnectionString.ToString
        Retorno = objAcessoDados.ExecutaSqlEmTransacao(ListaQuerys)
        objAcessoDados = Nothing
        Return Retorno
    End Function
    ''' <summary>
    ''' Copies barcode rows. Each keeps its own Codigo and only ARTIGO changes to sCodigo, so the
    ''' same barcode exists under both items until ApagaCBarras removes the old item's rows.
    ''' </summary>
    Public Function EscreveCBarras(ByVal dtIn As DataTable, sCodigo As String) As Boolean
        Dim TmpSql As String = String.Empty
        Dim Retorno As Boolean = False
        Dim ListaQuerys As New List(Of String)

        'Query
        For Each Row As DataRow In dtIn.Rows
            TmpSql = " INSERT INTO [dbo].[CBARRAS] ([CODIGO] ,[ARTIGO] ,[IMPRIME],[QTD],[AGRUPA],[UNID],[TIPO]) VALUES "
            TmpSql = TmpSql & " ('" & Aspas(Row("Codigo")) & "','" & Aspas(sCodigo) & "','" & Aspas(Row("Imprime")) & "','" & Replace(Row("Qtd"), ",", ".") & "', '" & Aspas(Row("Agrupa")) & "', '" & Aspas(Row("Unid")) & "','" & Aspas(Row("Tipo")) & "'  ) "

            ListaQuerys.Add(TmpSql)
        Next

        'Executa a query
        Dim objAcessoDados As New AcessoDados
        objAcessoDados.ConectionString = mySession.ConnectionString.ToString
        Retorno = objAcessoDados.ExecutaSqlEmTransacao(ListaQuerys)
        objAcessoDados = Nothing
        Return Retorno
    End Function
    ''' <summary>
    ''' CLART is keyed by CODIGO, the item code itself, so the copy puts sCodigo there and carries
    ''' CL01 to CL10 across unchanged.
    ''' </summary>
    Public Function EscreveLivres(ByVal dtIn As DataTable, sCodigo As String) As Boolean
        Dim TmpSql As String = String.Empty
        Dim Retorno As Boolean = False
        Dim ListaQuerys As New List(Of String)

        'Query
        For Each Row As DataRow In dtIn.Rows
            TmpSql = " INSERT INTO [dbo].[CLART] ([CODIGO] ,[CL01] ,[CL02],[CL03],[CL04],[CL05],[CL06], [CL07],[CL08],[CL09],[CL10]) VALUES "
            TmpSql = TmpSql & " ('" & Aspas(sCodigo) & "','" & Aspas(Row("CL01")) & "', '" & Aspas(Row("CL02")) & "', '" & Aspas(Row("CL03")) & "','" & Aspas(Row("CL04")) & "','" & Aspas(Row("CL05")) & "','" & Aspas(Row("CL06")) & "','" & Aspas(Row("CL07")) & "' ,'" & Aspas(Row("CL08")) & "','" & Aspas(Row("CL09")) & "','" & Aspas(Row("CL10")) & "' ) "

            ListaQuerys.Add(TmpSql)
        Next

        'Executa a query
        Dim objAcessoDados As New AcessoDados
        objAcessoDados.ConectionString = mySession.ConnectionString.ToString
        Retorno = objAcessoDados.ExecutaSqlEmTransacao(ListaQuerys)
        objAcessoDados = Nothing
        Return Retorno

    End Function
    ''' <summary>
    ''' Clears stock state on an item: VLREXIST, STDISP, TotEncFo and TotEncCl become 0, and the
    ''' five date columns become NULL; other columns are untouched. Running this after
    ''' AtualizaArtigo on the same code zeroes the VLREXIST that AtualizaArtigo wrote.
    ''' </summary>
    Public Function LimparCamposArtigo(ByVal sCodigo As String) As Boolean
        Dim TmpStr As String = String.Empty
        Dim Retorno As Boolean = False
        Dim ListaQuerys As New List(Of String)
        TmpStr = "Update Artigos Set VLREXIST=0, STDISP=0,  DTENTR=Null, DTSAID=null, DTEXMIN=Null, DTULTCP=Null, DATARECONS_PCM=Null, "
        TmpStr = TmpStr & " TotEncFo=0, TotEncCl=0 "
        TmpStr = TmpStr & " Where Codigo='" & Aspas(sCodigo) & "' "
        ListaQuerys.Add(TmpStr)

        'Executa a query
        Dim objAcessoDados As New AcessoDados
        objAcessoDados.ConectionString = mySession.ConnectionString.ToString
        Retorno = objAcessoDados.ExecutaSqlEmTransacao(ListaQuerys)
        objAcessoDados = Nothing
        Return Retorno

    End Function
    ''' <summary>
    ''' Same as EscreverArtigo but for the table named in sTabela, matched on Codigo. The name is
    ''' placed in the statement as given.
    ''' </summary>
    Public Function EscreverUArtigos(ByVal dtIn As DataTable, ByVal sCodigo As String, ByVal sTabela As String) As Boolean
        Dim TmpSql As String = ""
        Dim Retorno As Boolean = False

        TmpSql = "SELECT * "
        TmpSql = TmpSql & "From " & sTabela & " "
        TmpSql = TmpSql & " WHERE (Codigo = N'" & Aspas(sCodigo) & "')"


        Dim objSQL As New Geral.AcessoDados
        objSQL.ConectionString = mySession.ConnectionString.ToString
        Retorno = objSQL.DataTable_Set(dtIn, TmpSql)
        objSQL = Nothing
        Return Retorno

    End Function

    ''' <summary>
    ''' Reader counterpart of EscreverUArtigos. It takes the table name the same way and matches
    ''' Codigo, where LerTabelaGenerica matches Artigo.
    ''' </summary>
    Public Function LerTabelaUArtigos(ByVal sCodigo As String, ByVal sTabela As String) As DataTable
        Dim dt As New DataTable
        Dim TmpSQl As String = String.Empty

        'Query
        TmpSQl = "SELECT * "
        TmpSQl = TmpSQl & " From " & sTabela & ""
        TmpSQl = TmpSQl & " WHERE  Codigo='" & Aspas(sCodigo) & "' "

        Dim objSQL As New Geral.AcessoDados
        objSQL.ConectionString = mySession.ConnectionString.ToString
        dt = objSQL.DataTable_Get(TmpSQl)
        objSQL = Nothing
        Return dt
    End Function

    ''' <summary>
    ''' Sets one CLART column to an empty string for one item. sPTID is the column name and goes
    ''' into the statement as given, so "CL03" produces Set CL03=''.
    ''' </summary>
    Public Function AtualizaCLART(ByVal sArt As String, sPTID As String) As Boolean
        Dim TmpStr As String = String.Empty
        Dim Retorno As Boolean = False
        Dim ListaQuerys As New List(Of String)
        TmpStr = " Update ClArt"
        TmpStr = TmpStr & " Set " & sPTID & "='' "
        TmpStr = TmpStr & " where Codigo='" & Aspas(sArt) & "' "
        ListaQuerys.Add(TmpStr)
        'Executa a query
        Dim objAcessoDados As New AcessoDados
        objAcessoDados.ConectionString = mySession.ConnectionString.ToString
        Retorno = objAcessoDados.ExecutaSqlEmTransacao(ListaQuerys)
        objAcessoDados = Nothing
        Return Retorno


    End Function

    ''' <summary>
    ''' Retires the old item by setting Inactivo=-1 and putting the new code in ArtSubst. When
    ''' dDataEntr falls on 2001-01-01, only those two columns change. Otherwise DtEntr takes
    ''' dDataEntr and DtSaid takes the server's getdate(). The check compares formatted dates, so
    ''' the time of day of dDataEntr plays no part.
    ''' </summary>
    Public Function AtualizaArtAntigo(ByVal sArt_A As String, sArt_N As String, dDataEntr As DateTime) As Boolean
        Dim TmpStr As String = String.Empty
        Dim Retorno As Boolean = False
        Dim ListaQuerys As New List(Of String)
        TmpStr = " Update Artigos"
        TmpStr = TmpStr & " Set Inactivo=-1, ArtSubst='" & Aspas(sArt_N) & "'"
        If Format(dDataEntr, "yyyy-MM-dd") = "2001-01-01" Then
        Else
            TmpStr = TmpStr & " , DtEntr='" & Format(dDataEntr, "yyyyMMdd") & "', DtSaid=getdate() "
        End If
        TmpStr = TmpStr & " where Codigo='" & Aspas(sArt_A) & "' "
        ListaQuerys.Add(TmpStr)
        'Executa a query
        Dim objAcessoDados As New AcessoDados
        objAcessoDados.ConectionString = mySession.ConnectionString.ToString
        Retorno = objAcessoDados.ExecutaSqlEmTransacao(ListaQuerys)
        objAcessoDados = Nothing
        Return Retorno

    End Function

    ''' <summary>
    ''' All purchase-help rows of the item, for every supplier; this is the row layout
    ''' EscreveAjudaCompra expects.
    ''' </summary>
    Public Function LerAjudaCmp(ByVal sArt_A As String) As DataTable
        Dim dt As New DataTable
        Dim TmpSQl As String = String.Empty

        'Query
        TmpSQl = "SELECT * "
        TmpSQl = TmpSQl & " From AjudaCmp "
        TmpSQl = TmpSQl & " WHERE  Artigo='" & Aspas(sArt_A) & "' "

        Dim objSQL As New Geral.AcessoDados
        objSQL.ConectionString = mySession.ConnectionString.ToString
        dt = objSQL.DataTable_Get(TmpSQl)
        objSQL = Nothing
        Return dt

    End Function
    ''' <summary>
    ''' All sales-help rows of the item, for every client; this is the row layout EscreveAjudaVenda
    ''' expects.
    ''' </summary>
    Public Function LerAjudaVenda(ByVal sArt_A As String) As DataTable
        Dim dt As New DataTable
        Dim TmpSQl As String = String.Empty

        'Query
        TmpSQl = "SELECT * "
        TmpSQl = TmpSQl & " From AjudaVnd "
        TmpSQl = TmpSQl & " WHERE  Artigo='" & Aspas(sArt_A) & "' "

        Dim objSQL As New Geral.AcessoDados
        objSQL.ConectionString = mySession.ConnectionString.ToString
        dt = objSQL.DataTable_Get(TmpSQl)
        objSQL = Nothing
        Return dt

    End Function
    ''' <summary>
    ''' Sets RefArt on the AjudaCmp rows of the given item and supplier; rows of other suppliers
    ''' keep their reference.
    ''' </summary>
    Public Function AtualizaRefAjCmp(ByVal sArt_A As String, sTerc As String, sRefArt As String) As Boolean
        Dim TmpStr As String = String.Empty
        Dim Retorno As Boolean = False
        Dim ListaQuerys As New List(Of String)
        TmpStr = " Update AjudaCmp"
        TmpStr = TmpStr & " Set RefArt='" & Aspas(sRefArt) & "' "
        TmpStr = TmpStr & " where Artigo='" & Aspas(sArt_A) & "' and Forneced ='" & Aspas(sTerc) & "' "
        ListaQuerys.Add(TmpStr)
        'Executa a query
        Dim objAcessoDados As New AcessoDados
        objAcessoDados.ConectionString = mySession.ConnectionString.ToString
        Retorno = objAcessoDados.ExecutaSqlEmTransacao(ListaQuerys)
        objAcessoDados = Nothing
        Return Retorno
    End Function
    ''' <summary>
    ''' Same as AtualizaRefAjCmp for AjudaVnd, keyed on Cliente instead of Forneced.
    ''' </summary>
    Public Function AtualizaRefAjVnd(ByVal sArt_A As String, sTerc As String, sRefArt As String) As Boolean
        Dim TmpStr As String = String.Empty
        Dim Retorno As Boolean = False
        Dim ListaQuerys As New List(Of String)
        TmpStr = " Update AjudaVnd"
        TmpStr = TmpStr & " Set RefArt='" & Aspas(sRefArt) & "' "
        TmpStr = TmpStr & " where Artigo='" & Aspas(sArt_A) & "' and Cliente ='" & Aspas(sTerc) & "' "
        ListaQuerys.Add(TmpStr)
        'Executa a query
        Dim objAcessoDados As New AcessoDados
        objAcessoDados.ConectionString = mySession.ConnectionString.ToString
        Retorno = objAcessoDados.ExecutaSqlEmTransacao(ListaQuerys)
        objAcessoDados = Nothing
        Return Retorno

    End Function
    ''' <summary>
    ''' Deletes every barcode row of the item. After EscreveCBarras has copied them, this leaves
    ''' each barcode only under the new item.
    ''' </summary>
    Public Function ApagaCBarras(ByVal sArt_A As String) As Boolean
        Dim TmpStr As String = String.Empty
        Dim Retorno As Boolean = False
        Dim ListaQuerys As New List(Of String)
        TmpStr = " Delete from  CBarras"
        TmpStr = TmpStr & " where Artigo='" & Aspas(sArt_A) & "' "
        ListaQuerys.Add(TmpStr)
        'Executa a query
        Dim objAcessoDados As New AcessoDados
        objAcessoDados.ConectionString = mySession.ConnectionString.ToString
        Retorno = objAcessoDados.ExecutaSqlEmTransacao(ListaQuerys)
        objAcessoDados = Nothing
        Return Retorno


    End Function
    ''' <summary>
    ''' Marks a work row as done: Feito=-1, Data_Sub stamped from this machine's clock, and Erro
    ''' cleared, which also removes an earlier failure message. Since Feito is no longer 0, the row
    ''' drops out of LerArtigos_A_Substituir.
    ''' </summary>
    Public Function GravaArtSubst_Final(lId As Long) As Boolean
        Dim TmpStr As String = String.Empty
        Dim Retorno As Boolean = False
        Dim ListaQuerys As New List(Of String)
        TmpStr = " Update isi_Subst_Art"
        TmpStr = TmpStr & " Set Feito=-1 , Data_Sub= '" & Format(Now, "yyyyMMdd HH:mm:ss") & "',Erro='' "
        TmpStr = TmpStr & " where Id=" & lId & " "
        ListaQuerys.Add(TmpStr)
        'Executa a query
        Dim objAcessoDados As New AcessoDados
        objAcessoDados.ConectionString = mySession.ConnectionString.ToString
        Retorno = objAcessoDados.ExecutaSqlEmTransacao(ListaQuerys)
        objAcessoDados = Nothing
        Return Retorno


    End Function

    ''' <summary>
    ''' Every ArtArm row of the item; LerArmazem narrows this to one warehouse.
    ''' </summary>
    Public Function LerArmazens(ByVal sArt_A As String) As DataTable
        Dim dt As New DataTable
        Dim TmpSQl As String = String.Empty

        'Query
        TmpSQl = "SELECT * "
        TmpSQl = TmpSQl & " From ArtArm "
        TmpSQl = TmpSQl & " WHERE  Artigo='" & Aspas(sArt_A) & "' "

        Dim objSQL As New Geral.AcessoDados
        objSQL.ConectionString = mySession.ConnectionString.ToString
        dt = objSQL.DataTable_Get(TmpSQl)
        objSQL = Nothing
        Return dt

    End Function
    ''' <summary>
    ''' Serial-number stock rows of the item, ordered by warehouse then serial number, so the rows
    ''' of one warehouse come back together.
    ''' </summary>
    Public Function LerExistNserie(ByVal sArt_A As String) As DataTable
        Dim dt As New DataTable
        Dim TmpSQl As String = String.Empty

        'Query
        TmpSQl = "SELECT * "
        TmpSQl = TmpSQl & " From NSerExis "
        TmpSQl = TmpSQl & " WHERE  Artigo='" & Aspas(sArt_A) & "' Order by Armazem,NumSer "

        Dim objSQL As New Geral.AcessoDados
        objSQL.ConectionString = mySession.ConnectionString.ToString
        dt = objSQL.DataTable_Get(TmpSQl)
        objSQL = Nothing
        Return dt

    End Function
    Public Function LerArmazem(ByVal sArt_A As String, ByVal sArma As String) As DataTable
        Dim dt As New DataTable
        Dim TmpSQl As String = String.Empty

        'Query
        TmpSQl = "SELECT * "
        TmpSQl = TmpSQl & " From ArtArm "
        TmpSQl = TmpSQl & " WHERE  Artigo='" & Aspas(sArt_A) & "' and Armazem='" & Aspas(sArma) & "' "

        Dim objSQL As New Geral.AcessoDados
        objSQL.ConectionString = mySession.ConnectionString.ToString
        dt = objSQL.DataTable_Get(TmpSQl)
        objSQL = Nothing
        Return dt

    End Function
    ''' <summary>
    ''' Lots not marked Esgotado. Qtd is computed as Qtdinici minus QTDSID, so 100 received and 30
    ''' issued gives 70, and DTAVALPR comes back under the name data. A lot with Esgotado=0 is
    ''' returned even when its computed Qtd is 0 or negative.
    ''' </summary>
    Public Function LerArtLot(ByVal sArt_A As String) As DataTable
        Dim dt As New DataTable
        Dim TmpSQl As String = String.Empty

        'Query
        TmpSQl = "SELECT Armazem,CodLote,VossLote,Qtdinici-QTDSID as Qtd,DTAVALPR  as data,Forneced,DtaEntra "
        TmpSQl = TmpSQl & " From ArtLot "
        TmpSQl = TmpSQl & " WHERE  Artigo='" & Aspas(sArt_A) & "' and Esgotado=0 Order by Armazem,CodLote "

        Dim objSQL As New Geral.AcessoDados
        objSQL.ConectionString = mySession.ConnectionString.ToString
        dt = objSQL.DataTable_Get(TmpSQl)
        objSQL = Nothing
        Return dt

    End Function
    ''' <summary>
    ''' Returns True when no base table named sTabela exists, and False when one does. Views do not
    ''' count, and TABLE_SCHEMA is not tested, so a table of that name in any schema satisfies it.
    ''' Any error while querying is passed to the caller. CriaTabela_Subst_Art is the creation step
    ''' to pair with this for isi_Subst_Art.
    ''' </summary>
    Public Function FaltaTabela(sTabela As String) As Boolean
        Dim TmpSql As String = String.Empty
        Dim dtTmp As DataTable
        Try
            TmpSql = "SELECT COUNT(TABLE_CATALOG) AS Contador "
            TmpSql = TmpSql & " FROM            INFORMATION_SCHEMA.TABLES "
            TmpSql = TmpSql & " WHERE        (TABLE_TYPE = 'BASE TABLE') AND (TABLE_NAME = '" & Aspas(sTabela) & "')"


            Dim objSQL As New Geral.AcessoDados
            objSQL.ConectionString = mySession.ConnectionString.ToString
            dtTmp = objSQL.DataTable_Get(TmpSql)
            ' COUNT returns one row even when nothing matches, so this branch is reached only if
            ' DataTable_Get itself gives back no rows.
            If dtTmp.Rows.Count = 0 Then
                Return True
            End If
            If dtTmp.Rows(0)("Contador") = 0 Then
                Return True
            End If
            Return False

        Catch ex As Exception
            ' Any exception is passed on to the caller.
            dtTmp = Nothing
            ' Throw without an argument keeps the original exception and its stack trace.
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Creates the work table read by LerArtigos_A_Substituir. Id is an identity counting from 1 by
    ''' 1 and is the key that GravaErro and GravaArtSubst_Final use. The old and new codes take up
    ''' to 15 characters and Erro up to 200. Feito has no default, so a row inserted without Feito=0
    ''' is never picked up.
    ''' </summary>
    Public Function CriaTabela_Subst_Art() As Boolean
        Dim TmpStr As String = String.Empty
        Dim Retorno As Boolean = False
        Dim ListaQuerys As New List(Of String)

        TmpStr = "CREATE TABLE [dbo].[isi_Subst_Art]( "
        ' vbTab is only whitespace inside the statement and changes nothing in the table
        ' definition.
        TmpStr = TmpStr & " [Id] [Int] IDENTITY(1, 1) Not NULL," & vbTab & "[Codigo_A] [nvarchar](15) NULL,    [Descr_A] [nvarchar](80) NULL,"
        TmpStr = TmpStr & " [Codigo_N] [nvarchar](15) NULL,     [Descr_N] [nvarchar](80) NULL,    [Feito] [smallint] NULL, "
        TmpStr = TmpStr & " [Data_Sub] [DateTime] NULL, "
        TmpStr = TmpStr & " [Erro] [nvarchar](200) NULL "
        TmpStr = TmpStr & " ) ON [PRIMARY] "
        ListaQuerys.Add(TmpStr)
        'Executa a query
        Dim objAcessoDados As New AcessoDados
        objAcessoDados.ConectionString = mySession.ConnectionString.ToString
        Retorno = objAcessoDados.ExecutaSqlEmTransacao(ListaQuerys)
        objAcessoDados = Nothing
        Return Retorno

    End Function
    ''' <summary>
    ''' DataTable_Set against the ArtArm row of one item in one warehouse; the N prefix is on the
    ''' item code only.
    ''' </summary>
    Public Function EscreverArtArm(ByVal dtIn As DataTable, ByVal sArt As String, sArma As String) As Boolean
        Dim TmpSql As String = ""
        Dim Retorno As Boolean = False

        TmpSql = "SELECT * "
        TmpSql = TmpSql & "From ArtArm "
        TmpSql = TmpSql & " WHERE (Artigo = N'" & Aspas(sArt) & "' and Armazem='" & Aspas(sArma) & "' )"

        Dim objSQL As New Geral.AcessoDados
        objSQL.ConectionString = mySession.ConnectionString.ToString
        Retorno = objSQL.DataTable_Set(dtIn, TmpSql)
        objSQL = Nothing
        Return Retorno

    End Function
    ''' <summary>
    ''' Overwrites the settings of one ArtArm row: location, the two zeroing values, minimum,
    ''' reorder and maximum stock, the two last prices, and additional costs. Each decimal is
    ''' rendered through Replace, so 7,25 under a comma culture becomes 7.25. The location is
    ''' escaped with Replace directly rather than through Aspas.
    ''' </summary>
    Public Function AtualizaArtArm(ByVal sArt As String, sArma As String, dExisteZero As Decimal, dVlrZero As Decimal, sLoc As String, dStcMin As Decimal, dStcRep As Decimal, dStcMax As Decimal, dPrCli As Decimal, dPrBruto As Decimal, dCustAD As Decimal) As Boolean
        Dim TmpStr As String = String.Empty
        Dim Retorno As Boolean = False
        Dim ListaQuerys As New List(Of String)

        TmpStr = " Update ArtArm"
        TmpStr = TmpStr & " Set Local='" & Replace(sLoc, "'", "''") & "' ,  "
        ' Each numeric literal here ends with a space inside the quotes, so the server converts
        ' text such as '7.25 ' to the column type.
        TmpStr = TmpStr & " EXISTENCIAZERAR= '" & Replace(dExisteZero, ",", ".") & " ',"
        TmpStr = TmpStr & " VLREXISTZERAR= '" & Replace(dVlrZero, ",", ".") & " ',"

        TmpStr = TmpStr & " STCMINAR='" & Replace(dStcMin, ",", ".") & " ',"
        TmpStr = TmpStr & " STCREPAR='" & Replace(dStcRep, ",", ".") & " ',"
        TmpStr = TmpStr & " STCMAXAR='" & Replace(dStcMax, ",", ".") & " ' ,"

        TmpStr = TmpStr & " UltPrCli='" & Replace(dPrCli, ",", ".") & " ' ,"
        TmpStr = TmpStr & " UltPrCBr='" & Replace(dPrBruto, ",", ".") & " ' , "
        TmpStr = TmpStr & " CustosAD='" & Replace(dCustAD, ",", ".") & " ' "
        TmpStr = TmpStr & " where Artigo='" & Aspas(sArt) & "' and Armazem='" & Aspas(sArma) & "' "
        ListaQuerys.Add(TmpStr)

        Dim objAcessoDados As New AcessoDados
        objAcessoDados.ConectionString = mySession.ConnectionString.ToString
        Retorno = objAcessoDados.ExecutaSqlEmTransacao(ListaQuerys)
        objAcessoDados = Nothing
        Return Retorno
    End Function

    ''' <summary>
    ''' Stamps the old item's warehouse row: DtEntr from dDtEntr and DtSaid from this machine's
    ''' date, with no time part. AtualizaArtAntigo, by contrast, takes the server's getdate().
    ''' </summary>
    Public Function AtualizaArtArm_Antigo(ByVal sArt As String, sArma As String, dDtEntr As DateTime) As Boolean
        Dim TmpStr As String = String.Empty
        Dim Retorno As Boolean = False
        Dim ListaQuerys As New List(Of String)

        TmpStr = " Update ArtArm"
        TmpStr = TmpStr & " Set "
        TmpStr = TmpStr & " DtEntr='" & Format(dDtEntr, "yyyyMMdd") & "' ,  "
        TmpStr = TmpStr & " DtSaid='" & Format(Now, "yyyyMMdd") & "'   "
        TmpStr = TmpStr & " where Artigo='" & Aspas(sArt) & "' and Armazem='" & Aspas(sArma) & "' "
        ListaQuerys.Add(TmpStr)

        Dim objAcessoDados As New AcessoDados
        objAcessoDados.ConectionString = mySession.ConnectionString.ToString
        Retorno = objAcessoDados.ExecutaSqlEmTransacao(ListaQuerys)
        objAcessoDados = Nothing
        Return Retorno
    End Function
    ''' <summary>
    ''' Updates one lot of the old item, found by item, warehouse, CodLote and VossLote. It sets the
    ''' entry date, sets the last-issue date to today, and writes the supplier and expiry date. When
    ''' dDataval is the DateTime default, NULL is written instead of a date.
    ''' </summary>
    Public Function AtualizaArtLote_Antigo(ByVal sArt As String, sArma As String, NLote As String, VLote As String, dDtEntr As DateTime, sForn As String, dDataval As DateTime) As Boolean
        Dim TmpStr As String = String.Empty
        Dim Retorno As Boolean = False
        Dim ListaQuerys As New List(Of String)

        TmpStr = " Update ArtLot"
        TmpStr = TmpStr & " Set "
        TmpStr = TmpStr & " DtaEntra='" & Format(dDtEntr, "yyyyMMdd") & "' ,  "
        TmpStr = TmpStr & " DtaUltS='" & Format(Now, "yyyyMMdd") & "' ,  "

        ' The formatted text equals "01-01-0001" only for the first day of year 1, which is the
        ' value a DateTime holds when never assigned.
        If Format(dDataval, "dd-MM-yyyy") = "01-01-0001" Then
            TmpStr = TmpStr & " DtaValPr=Null ,  "
        Else
            TmpStr = TmpStr & " DtaValPr='" & Format(dDataval, "yyyyMMdd") & "' ,  "
        End If

        TmpStr = TmpStr & " Forneced='" & Aspas(sForn) & "' "
        TmpStr = TmpStr & " where Artigo='" & Aspas(sArt) & "' and Armazem='" & Aspas(sArma) & "' and CodLote='" & Aspas(NLote) & "' and VossLote='" & Aspas(VLote) & "'  "
        ListaQuerys.Add(TmpStr)

        Dim objAcessoDados As New AcessoDados
        objAcessoDados.ConectionString = mySession.ConnectionString.ToString
        Retorno = objAcessoDados.ExecutaSqlEmTransacao(ListaQuerys)
        objAcessoDados = Nothing
        Return Retorno
    End Function

    ''' <summary>
    ''' Counterpart of AtualizaArtLote_Antigo for the lot under the new item. It changes only
    ''' Forneced and DtaValPr, uses the same NULL rule for the default date, and leaves entry and
    ''' issue dates alone.
    ''' </summary>
    Public Function AtualizaArtLote_Novo(ByVal sArt As String, sArma As String, NLote As String, VLote As String, dDtEntr As DateTime, sForn As String, dDataVal As DateTime) As Boolean
        Dim TmpStr As String = String.Empty
        Dim Retorno As Boolean = False
        Dim ListaQuerys As New List(Of String)

        TmpStr = " Update ArtLot"
        TmpStr = TmpStr & " Set "
        TmpStr = TmpStr & " Forneced='" & Aspas(sForn) & "' ,  "

        If Format(dDataVal, "dd-MM-yyyy") = "01-01-0001" Then
            TmpStr = TmpStr & " DtaValPr=Null   "
        Else
            TmpStr = TmpStr & " DtaValPr='" & Format(dDataVal, "yyyyMMdd") & "'   "
        End If

        TmpStr = TmpStr & " where Artigo='" & Aspas(sArt) & "' and Armazem='" & Aspas(sArma) & "' and CodLote='" & Aspas(NLote) & "' and VossLote='" & Aspas(VLote) & "'  "
        ListaQuerys.Add(TmpStr)

        Dim objAcessoDados As New AcessoDados
        objAcessoDados.ConectionString = mySession.ConnectionString.ToString
        Retorno = objAcessoDados.ExecutaSqlEmTransacao(ListaQuerys)
        objAcessoDados = Nothing
        Return Retorno
    End Function

    ''' <summary>
    ''' Document-store containers whose CorrelationId is 'Artigos'. AtualizaStoreItems and
    ''' AtualizaStoreItemsLog match sGuid against ContainerGuid, so the value they get has to name
    ''' such a container.
    ''' </summary>
    Public Function LerGUID_Artigos() As DataTable
        Dim dt As New DataTable
        Dim TmpSQl As String = String.Empty

        'Query
        TmpSQl = "SELECT * "
        TmpSQl = TmpSQl & " From CDOC_DocStoreContainers "
        TmpSQl = TmpSQl & " WHERE  CorrelationId='Artigos' "


        Dim objSQL As New Geral.AcessoDados
        objSQL.ConectionString = mySession.ConnectionString.ToString
        dt = objSQL.DataTable_Get(TmpSQl)
        objSQL = Nothing
        Return dt

    End Function
    ''' <summary>
    ''' Moves stored items from the old code to the new one within one container: CorrelationId
    ''' becomes sArt_N and CorrelationDescription becomes sNome_N. Both the container and the old
    ''' code must match, so rows with the same code in other containers are left as they are.
    ''' </summary>
    Public Function AtualizaStoreItems(ByVal sArt_A As String, sArt_N As String, sNome_N As String, sGuid As String) As Boolean
        Dim TmpStr As String = String.Empty
        Dim Retorno As Boolean = False
        Dim ListaQuerys As New List(Of String)

        TmpStr = " Update CDOC_DocStoreItems "
        TmpStr = TmpStr & " Set "
        TmpStr = TmpStr & " CorrelationId='" & Aspas(sArt_N) & "' ,  "
        TmpStr = TmpStr & " CorrelationDescription='" & Replace(sNome_N, "'", "''") & "'   "
        TmpStr = TmpStr & " where ContainerGuid='" & Aspas(sGuid) & "' and CorrelationId='" & Aspas(sArt_A) & "' "
        ListaQuerys.Add(TmpStr)

        Dim objAcessoDados As New AcessoDados
        objAcessoDados.ConectionString = mySession.ConnectionString.ToString
        Retorno = objAcessoDados.ExecutaSqlEmTransacao(ListaQuerys)
        objAcessoDados = Nothing
        Return Retorno
    End Function

    ''' <summary>
    ''' Applies the same change as AtualizaStoreItems to the log table; running both keeps item rows
    ''' and their log rows under the same code.
    ''' </summary>
    Public Function AtualizaStoreItemsLog(ByVal sArt_A As String, sArt_N As String, sNome_N As String, sGuid As String) As Boolean
        Dim TmpStr As String = String.Empty
        Dim Retorno As Boolean = False
        Dim ListaQuerys As New List(Of String)

        TmpStr = " Update CDOC_DocStoreItemsLog "
        TmpStr = TmpStr & " Set "
        TmpStr = TmpStr & " CorrelationId='" & Aspas(sArt_N) & "' ,  "
        TmpStr = TmpStr & " CorrelationDescription='" & Replace(sNome_N, "'", "''") & "'    "
        TmpStr = TmpStr & " where ContainerGuid='" & Aspas(sGuid) & "' and CorrelationId='" & Aspas(sArt_A) & "' "
        ListaQuerys.Add(TmpStr)

        Dim objAcessoDados As New AcessoDados
        objAcessoDados.ConectionString = mySession.ConnectionString.ToString
        Retorno = objAcessoDados.ExecutaSqlEmTransacao(ListaQuerys)
        objAcessoDados = Nothing
        Return Retorno
    End Function


    ''' <summary>
    ''' All lines of one document by its four-part key, in NumLinha order. NNumdoc and Ano are
    ''' appended as bare numbers.
    ''' </summary>
    Public Function LerDocGCLIN(ByVal sTp As String, sSerie As String, lNoDocFinalEPR As Long, iAno As Short) As DataTable
        Dim dt As New DataTable
        Dim TmpStr As String = String.Empty


        TmpStr = "SELECT * "
        TmpStr = TmpStr & " From DocGcLin "
        TmpStr = TmpStr & " WHERE  TpDocum='" & Aspas(sTp) & "' and Serie='" & Aspas(sSerie) & "' and NNumdoc=" & lNoDocFinalEPR & " and Ano=" & iAno & " "
        TmpStr = TmpStr & " Order by NumLinha "

        Dim objSQL As New Geral.AcessoDados
        objSQL.ConectionString = mySession.ConnectionString.ToString
        dt = objSQL.DataTable_Get(TmpStr)
        objSQL = Nothing
        Return dt


    End Function
    ''' <summary>
    ''' Updates one document line found by the four-part key plus NumLinha. VLMOVORI and VLMOVSTK
    ''' both take dValor, and PRUnit takes dNovoPr, so 150,5 under a comma culture is sent as 150.5
    ''' in each.
    ''' </summary>
    Public Function EscreveGCLIN(ByVal sTp As String, sSerie As String, lNoDocFinalEPR As Long, iAno As Short, ByVal iLinha As Short, dValor As Decimal, dNovoPr As Decimal) As Boolean
        Dim TmpStr As String = String.Empty
        Dim Retorno As Boolean = False
        Dim ListaQuerys As New List(Of String)

        TmpStr = " Update DocGcLin "
        TmpStr = TmpStr & " Set VLMOVORI='" & Replace(dValor, ",", ".") & " '  , VLMOVSTK= '" & Replace(dValor, ",", ".") & " ' , PRUnit= '" & Replace(dNovoPr, ",", ".") & " '"
        TmpStr = TmpStr & " WHERE  TpDocum='" & Aspas(sTp) & "' and Serie='" & Aspas(sSerie) & "' and NNumdoc=" & lNoDocFinalEPR & " and Ano=" & iAno & " and NumLinha=" & iLinha & " "
        ListaQuerys.Add(TmpStr)

        'Executa a query
        Dim objAcessoDados As New AcessoDados
        objAcessoDados.ConectionString = mySession.ConnectionString.ToString
        Retorno = objAcessoDados.ExecutaSqlEmTransacao(ListaQuerys)
        objAcessoDados = Nothing
        Return Retorno
    End Function
    ''' <summary>
    ''' Sets VLREXIST and ULTPCM on one warehouse row of the item.
    ''' </summary>
    Public Function AtualizaArmazem(dValor As Decimal, dUltPCM As Decimal, sArm As String, sArt As String) As Boolean
        Dim TmpStr As String = String.Empty
        Dim Retorno As Boolean = False
        Dim ListaQuerys As New List(Of String)

        TmpStr = " Update ArtArm "
        TmpStr = TmpStr & " Set VLREXIST='" & Replace(dValor, ",", ".") & " '  , ULTPCM= '" & Replace(dUltPCM, ",", ".") & " ' "
        TmpStr = TmpStr & " WHERE  Artigo='" & Aspas(sArt) & "' and Armazem='" & Aspas(sArm) & "' "
        ListaQuerys.Add(TmpStr)

        'Executa a query
        Dim objAcessoDados As New AcessoDados
        objAcessoDados.ConectionString = mySession.ConnectionString.ToString
        Retorno = objAcessoDados.ExecutaSqlEmTransacao(ListaQuerys)
        objAcessoDados = Nothing
        Return Retorno

    End Function
    ''' <summary>
    ''' Sets VLREXIST and ULTPMP on the item itself. A later LimparCamposArtigo on the same code
    ''' would zero VLREXIST again, so the order of the two calls matters.
    ''' </summary>
    Public Function AtualizaArtigo(dValorTotal As Decimal, dUltPMP As Decimal, sArt As String) As Boolean
        Dim TmpStr As String = String.Empty
        Dim Retorno As Boolean = False
        Dim ListaQuerys As New List(Of String)

        TmpStr = " Update Artigos "
        TmpStr = TmpStr & " Set VLREXIST='" & Replace(dValorTotal, ",", ".") & " '  , ULTPMP= '" & Replace(dUltPMP, ",", ".") & " ' "
        TmpStr = TmpStr & " WHERE  Codigo='" & Aspas(sArt) & "' "


        ListaQuerys.Add(TmpStr)

        'Executa a query
        Dim objAcessoDados As New AcessoDados
        objAcessoDados.ConectionString = mySession.ConnectionString.ToString
        Retorno = objAcessoDados.ExecutaSqlEmTransacao(ListaQuerys)
        objAcessoDados = Nothing
        Return Retorno

    End Function

    ''' <summary>
    ''' Full lot row for the same four-part key that AtualizaArtLote_Antigo and AtualizaArtLote_Novo
    ''' update by.
    ''' </summary>
    Public Function LerArtLot_Antigo(ByVal sArt As String, sArma As String, NLote As String, VLote As String) As DataTable
        Dim dt As New DataTable
        Dim TmpStr As String = String.Empty


        TmpStr = "SELECT * "
        TmpStr = TmpStr & " From ArtLot "
        TmpStr = TmpStr & " where Artigo='" & Aspas(sArt) & "' and Armazem='" & Aspas(sArma) & "' and CodLote='" & Aspas(NLote) & "' and VossLote='" & Aspas(VLote) & "'  "

        Dim objSQL As New Geral.AcessoDados
        objSQL.ConectionString = mySession.ConnectionString.ToString
        dt = objSQL.DataTable_Get(TmpStr)
        objSQL = Nothing
        Return dt
    End Function


    ''' <summary>
    ''' Moves pending, not-cancelled U_EIN_PST lines from the old code to the new one, using the
    ''' same conditions as LerDocsPendentesInternas. Lines with QTpend of 0 or less, or with LINANU
    ''' other than 0, keep the old code.
    ''' </summary>
    Public Function AtualizaPendentesInternos(ByVal sArt_A As String, sArt_N As String) As Boolean
        Dim TmpStr As String = String.Empty
        Dim Retorno As Boolean = False
        Dim ListaQuerys As New List(Of String)

        TmpStr = " UPDATE  U_EIN_PST" _
                & "   SET   Artigo = '" & Aspas(sArt_N) & "' " _
                & "  WHERE  Artigo = '" & Aspas(sArt_A) & "'" _
                & " and   QTpend > 0 " _
                & " and   LINANU = 0 "

        ListaQuerys.Add(TmpStr)
        'Executa a query

        Dim objAcessoDados As New AcessoDados
        objAcessoDados.ConectionString = mySession.ConnectionString.ToString
        Retorno = objAcessoDados.ExecutaSqlEmTransacao(ListaQuerys)
        objAcessoDados = Nothing
        Return Retorno


    End Function

    ''' <summary>
    ''' Doubles each single quote so the value fits inside a quoted literal, turning D'Agua into
    ''' D''Agua. Appending "" turns Nothing into an empty string. Any other object is turned to text
    ''' by VB's own conversion, so a number passed here keeps the current culture's decimal
    ''' separator.
    ''' </summary>
    Private Function Aspas(ByVal oValor As Object) As String
        Return Replace(oValor & "", "'", "''")
    End Function

End Class
