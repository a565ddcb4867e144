''' <summary>
''' Provides the data-access layer for the import tables and the master tables they refer to. Each
''' public method concatenates its arguments into one SQL statement and creates a fresh
''' Geral.AcessoDados that takes its connection string from mySession at call time. It then returns
''' a DataTable, passes a caller-filled DataTable to DataTable_Set together with a SELECT scoped by
''' key, or runs the statement through ExecutaSql. Text arguments pass through TextoSql, while Short
''' and Int64 arguments are appended as bare digits. Account edits take a two-step path: the
''' Prepara* methods append statements to a caller-owned list, and GravaemTransacao hands that list
''' to ExecutaSqlEmTransacao.
''' </summary>
Public Class Cl_Dados

#Region "Leituras"
    ''' <summary>
    ''' Fetches every column of the article whose Codigo equals sCodigo; the result has no rows when
    ''' the code does not exist.
    ''' </summary>
    Public Function LerArtigo(ByVal sCodigo As String) As DataTable

        Dim dtRetorno As New DataTable
        Dim strSql As String = String.Empty

        strSql = "SELECT * "
        strSql += " From Artigos "
        ' Codigo is compared as a quoted literal, so a code containing an apostrophe such as O'K
        ' becomes 'O''K' after TextoSql and still matches exactly.
        strSql += " WHERE  Codigo='" & TextoSql(sCodigo) & "' "

        ' A new helper is created per call and holds no connection between methods, so each method
        ' stands alone and can be called in any order.
        Dim Dados As New Geral.AcessoDados

        ' The connection string is read from mySession each time, so a change to the session's
        ' connection takes effect on the next call.
        Dados.ConectionString = mySession.ConnectionString.ToString
        dtRetorno = Dados.DataTable_Get(strSql)

        ' Only the local reference is dropped here; nothing in this method disposes the helper.
        Dados = Nothing

        Return dtRetorno

    End Function
    ''' <summary>
    ''' Reads the client row for sCodigo from Clientes, in the same way LerArtigo reads articles.
    ''' </summary>
    Public Function LerCliente(ByVal sCodigo As String) As DataTable

        Dim dtRetorno As New DataTable
        Dim strSql As String = String.Empty

        strSql = "SELECT * "
        strSql += " From Clientes "
        strSql += " WHERE  Codigo='" & TextoSql(sCodigo) & "' "

        Dim Dados As New Geral.AcessoDados

        Dados.ConectionString = mySession.ConnectionString.ToString
        dtRetorno = Dados.DataTable_Get(strSql)

        Dados = Nothing

        Return dtRetorno

    End Function
    ''' <summary>
    ''' Reads the supplier row for sCodigo from the Fornec table.
    ''' </summary>
    Public Function LerFornecedor(ByVal sCodigo As String) As DataTable

        Dim dtRetorno As New DataTable
        Dim strSql As String = String.Empty

        strSql = "SELECT * "
        strSql += " From Fornec "
        strSql += " WHERE  Codigo='" & TextoSql(sCodigo) & "' "

        Dim Dados As New Geral.AcessoDados

        Dados.ConectionString = mySession.ConnectionString.ToString
        dtRetorno = Dados.DataTable_Get(strSql)

        Dados = Nothing

        Return dtRetorno

    End Function
    ''' <summary>
    ''' Returns a single row whose NumeroAtual column is the current highest Numero in Artigos; the
    ''' value is not incremented here.
    ''' </summary>
    Public Function ProximoNumeroArtigos() As DataTable

        Dim dtRetorno As New DataTable
        Dim strSql As String = String.Empty

        ' MAX over an empty table yields NULL, so a caller reading NumeroAtual gets DBNull when
        ' Artigos has no rows, and 41 when the highest existing number is 41.
        strSql = "Select Max(Numero) as NumeroAtual from Artigos"

        Dim Dados As New Geral.AcessoDados

        Dados.ConectionString = mySession.ConnectionString.ToString
        dtRetorno = Dados.DataTable_Get(strSql)

        Dados = Nothing

        Return dtRetorno

    End Function
    ''' <summary>
    ''' Same as ProximoNumeroArtigos but over Clientes: one row, NumeroAtual holding the maximum
    ''' Numero or DBNull when the table is empty.
    ''' </summary>
    Public Function ProximoNumeroClientes() As DataTable

        Dim dtRetorno As New DataTable
        Dim strSql As String = String.Empty

        strSql = "Select Max(Numero) as NumeroAtual from Clientes"

        Dim Dados As New Geral.AcessoDados

        Dados.ConectionString = mySession.ConnectionString.ToString
        dtRetorno = Dados.DataTable_Get(strSql)

        Dados = Nothing

        Return dtRetorno

    End Function
    ''' <summary>
    ''' Same maximum lookup over Fornec, returned unincremented in the NumeroAtual column.
    ''' </summary>
    Public Function ProximoNumeroFornec() As DataTable

        Dim dtRetorno As New DataTable
        Dim strSql As String = String.Empty

        strSql = "Select Max(Numero) as NumeroAtual from Fornec"

        Dim Dados As New Geral.AcessoDados

        Dados.ConectionString = mySession.ConnectionString.ToString
        dtRetorno = Dados.DataTable_Get(strSql)

        Dados = Nothing

        Return dtRetorno

    End Function
    ''' <summary>
    ''' Saves dtIn against Artigos, giving DataTable_Set a SELECT that picks the article by Codigo;
    ''' the Boolean result is whatever the helper reports.
    ''' </summary>
    Public Function EscreverArtigo(ByVal dtIn As DataTable, ByVal sCodigo As String) As Boolean

        Dim strSql As String = String.Empty
        Dim bRetorno As Boolean = False


        strSql = "SELECT * "
        strSql = strSql & "From Artigos "
        ' The N prefix makes the code a Unicode literal, whereas LerArtigo compares it without the
        ' prefix.
        strSql = strSql & " WHERE (Codigo = N'" & TextoSql(sCodigo) & "')"


        Dim Dados As New Geral.AcessoDados

        Dados.ConectionString = mySession.ConnectionString.ToString
        ' dtIn is expected to have the Artigos columns, since the accompanying SELECT returns
        ' every column of that table.
        bRetorno = Dados.DataTable_Set(dtIn, strSql)

        Dados = Nothing


        Return bRetorno
    End Function
    ''' <summary>
    ''' Saves dtIn against Clientes, scoping the helper's SELECT to the client with Codigo sCodigo.
    ''' </summary>
    Public Function EscreverCliente(ByVal dtIn As DataTable, ByVal sCodigo As String) As Boolean

        Dim strSql As String = String.Empty
        Dim bRetorno As Boolean = False


        strSql = "SELECT * "
        strSql = strSql & "From Clientes "
        strSql = strSql & " WHERE (Codigo = N'" & TextoSql(sCodigo) & "')"


        Dim Dados As New Geral.AcessoDados

        Dados.ConectionString = mySession.ConnectionString.ToString
        bRetorno = Dados.DataTable_Set(dtIn, strSql)

        Dados = Nothing


        Return bRetorno
    End Function
    ''' <summary>
    ''' Saves dtIn against Fornec, scoping the helper's SELECT to the supplier with Codigo sCodigo.
    ''' </summary>
    Public Function EscreverFornecedor(ByVal dtIn As DataTable, ByVal sCodigo As String) As Boolean

        Dim strSql As String = String.Empty
        Dim bRetorno As Boolean = False


        strSql = "SELECT * "
        strSql = strSql & "From Fornec "
        strSql = strSql & " WHERE (Codigo = N'" & TextoSql(sCodigo) & "')"


        Dim Dados As New Geral.AcessoDados

        Dados.ConectionString = mySession.ConnectionString.ToString
        bRetorno = Dados.DataTable_Set(dtIn, strSql)

        Dados = Nothing


        Return bRetorno
    End Function

    ''' <summary>
    ''' Saves an address row. The key has three parts: entity type Tpterc, entity code sTerceiro and
    ''' address code sMorada. All three must match the row being written.
    ''' </summary>
    Public Function EscreverMorada(ByVal dtIn As DataTable, ByVal Tpterc As Short, ByVal sTerceiro As String, ByVal sMorada As String) As Boolean

        Dim strSql As String = String.Empty
        Dim bRetorno As Boolean = False


        strSql = "SELECT * "
        strSql = strSql & "From Moradas "
        ' Tpterc is a Short and goes in unquoted. Terceiro uses a Unicode literal, but CdMorada
        ' does not.
        strSql = strSql & " WHERE (TpTerc=" & Tpterc & " and Terceiro = N'" & TextoSql(sTerceiro) & "' and CdMorada='" & TextoSql(sMorada) & "' )"


        Dim Dados As New Geral.AcessoDados

        Dados.ConectionString = mySession.ConnectionString.ToString
        bRetorno = Dados.DataTable_Set(dtIn, strSql)

        Dados = Nothing


        Return bRetorno
    End Function

    ''' <summary>
    ''' Reads the address identified by the same three-part key that EscreverMorada uses.
    ''' </summary>
    Public Function LerMorada(ByVal TpTerc As Short, ByVal sTerceiro As String, ByVal sMorada As String) As DataTable

        Dim dtRetorno As New DataTable
        Dim strSql As String = String.Empty

        strSql = "SELECT * "
        strSql += " From Moradas "
        strSql += " WHERE  Tpterc=" & TpTerc & " and Terceiro='" & TextoSql(sTerceiro) & "' and CdMorada='" & TextoSql(sMorada) & "' "

        Dim Dados As New Geral.AcessoDados

        Dados.ConectionString = mySession.ConnectionString.ToString
        dtRetorno = Dados.DataTable_Get(strSql)

        Dados = Nothing

        Return dtRetorno

    End Function

    ''' <summary>
    ''' Reads barcode rows. The match is exact on barcode, article and the Imprime flag, so a
    ''' barcode stored with a different Imprime value is not returned.
    ''' </summary>
    Public Function LerBarras(ByVal sBarras As String, ByVal sArt As String, ByVal Imprime As Short) As DataTable

        Dim dtRetorno As New DataTable
        Dim strSql As String = String.Empty

        strSql = "SELECT * "
        strSql += " From CBarras "
        ' Imprime is appended as digits, for example 1 gives "Imprime=1".
        strSql += " WHERE  Codigo='" & TextoSql(sBarras) & "' and Artigo='" & TextoSql(sArt) & "' and Imprime=" & Imprime & " "

        Dim Dados As New Geral.AcessoDados

        Dados.ConectionString = mySession.ConnectionString.ToString
        dtRetorno = Dados.DataTable_Get(strSql)

        Dados = Nothing

        Return dtRetorno

    End Function
    ''' <summary>
    ''' Writes barcode rows through DataTable_Set, using the same three-field selection as LerBarras
    ''' so that reads and writes address the same rows.
    ''' </summary>
    Public Function EscreverBarras(ByVal dtIn As DataTable, ByVal sBarras As String, ByVal sArt As String, ByVal Imprime As Short) As Boolean

        Dim strSql As String = String.Empty
        Dim bRetorno As Boolean = False


        strSql = "SELECT * "
        strSql += "From CBarras "
        strSql += " WHERE  Codigo='" & TextoSql(sBarras) & "' and Artigo='" & TextoSql(sArt) & "' and Imprime=" & Imprime & " "


        Dim Dados As New Geral.AcessoDados

        Dados.ConectionString = mySession.ConnectionString.ToString
        bRetorno = Dados.DataTable_Set(dtIn, strSql)

        Dados = Nothing


        Return bRetorno

    End Function
    ''' <summary>
    ''' Reads an imported document header by external type, external number, TpTerc and Terceiro.
    ''' The number is a String here and is compared as quoted text.
    ''' </summary>
    Public Function LerDocCab(ByVal sTpDocExt As String, ByVal lNoDocExt As String, ByVal iTp As Short, ByVal sTerc As String) As DataTable

        Dim dtRetorno As New DataTable
        Dim strSql As String = String.Empty

        strSql = "SELECT * "
        strSql += " From isi_Imp_DocCab "
        ' Because NoDocExterno is quoted, '00012' and '12' are different keys.
        strSql += " WHERE  TpDocExterno='" & TextoSql(sTpDocExt) & "' and NoDocExterno='" & TextoSql(lNoDocExt) & "' and TpTerc =" & iTp & " and Terceiro='" & TextoSql(sTerc) & "' "

        Dim Dados As New Geral.AcessoDados

        Dados.ConectionString = mySession.ConnectionString.ToString
        dtRetorno = Dados.DataTable_Get(strSql)

        Dados = Nothing

        Return dtRetorno

    End Function
    ''' <summary>
    ''' Writes an imported header. Its selection has the same four fields as LerDocCab, only in a
    ''' different order.
    ''' </summary>
    Public Function EscreverDocCab(ByVal dtIn As DataTable, ByVal sTpDocExt As String, ByVal lNoDocExt As String, ByVal iTp As Short, ByVal sTerc As String) As Boolean

        Dim strSql As String = String.Empty
        Dim bRetorno As Boolean = False


        strSql = "SELECT * "
        strSql += "From isi_Imp_DocCab "
        strSql += " WHERE  TpTerc=" & iTp & " and TpDocExterno='" & TextoSql(sTpDocExt) & "' and NoDocExterno='" & TextoSql(lNoDocExt) & "' and Terceiro='" & TextoSql(sTerc) & "' "


        Dim Dados As New Geral.AcessoDados

        Dados.ConectionString = mySession.ConnectionString.ToString
        bRetorno = Dados.DataTable_Set(dtIn, strSql)

        Dados = Nothing


        Return bRetorno

    End Function

    ''' <summary>
    ''' Writes one imported line. The key is external type, external number and line number within
    ''' the TpTerc, and Terceiro is added to the key only in one case.
    ''' </summary>
    Public Function EscreverDocLin(ByVal dtIn As DataTable, ByVal sTpDocExt As String, ByVal lNoDocExt As String, ByVal iLinha As Short, ByVal iTp As Short, ByVal sTerc As String) As Boolean

        Dim strSql As String = String.Empty
        Dim bRetorno As Boolean = False


        strSql = "SELECT * "
        strSql += "From isi_Imp_DocLin "
        strSql += " WHERE  TpTerc=" & iTp & " and TpDocExterno='" & TextoSql(sTpDocExt) & "' and NoDocExterno='" & TextoSql(lNoDocExt) & "' and NoLinhaExterno=" & iLinha & " "

        ' Only when iTp is 1 is Terceiro part of the selection. With iTp 2 the line is identified
        ' without it, so two parties sharing a type and number would address the same line.
        If iTp = 1 Then
            strSql += " and Terceiro ='" & TextoSql(sTerc) & "'"

        End If

        Dim Dados As New Geral.AcessoDados

        Dados.ConectionString = mySession.ConnectionString.ToString
        bRetorno = Dados.DataTable_Set(dtIn, strSql)

        Dados = Nothing


        Return bRetorno

    End Function
    ''' <summary>
    ''' Reads one imported line using the same key rules as EscreverDocLin.
    ''' </summary>
    Public Function LerDocLin(ByVal sTpDocExt As String, ByVal lNoDocExt As String, ByVal iLinha As Short, ByVal iTp As Short, ByVal sTerc As String) As DataTable

        Dim dtRetorno As New DataTable
        Dim strSql As String = String.Empty

        strSql = "SELECT * "
        strSql += " From isi_Imp_DocLin "
        strSql += " WHERE  Tpterc=" & iTp & " and TpDocExterno='" & TextoSql(sTpDocExt) & "' and NoDocExterno='" & TextoSql(lNoDocExt) & "' and NoLinhaExterno=" & iLinha & " "
        ' This mirrors EscreverDocLin's rule, so a line written with a given iTp can be read back
        ' with the same arguments.
        If iTp = 1 Then
            strSql += " and Terceiro ='" & TextoSql(sTerc) & "'"
        End If
        Dim Dados As New Geral.AcessoDados

        Dados.ConectionString = mySession.ConnectionString.ToString
        dtRetorno = Dados.DataTable_Get(strSql)

        Dados = Nothing

        Return dtRetorno

    End Function
    ''' <summary>
    ''' Lists the headers in a given Estado for one TpTerc, sorted by external type and then number
    ''' so that documents of the same type are grouped.
    ''' </summary>
    Public Function LerDocumentos(ByVal iEstado As Short, ByVal iTp As Short) As DataTable

        Dim dtRetorno As New DataTable
        Dim strSql As String = String.Empty

        strSql = "SELECT * "
        strSql += " From isi_Imp_DocCab "
        ' Both filters are numeric and unquoted, for example iEstado 0 and iTp 2 give "Estado=0
        ' and TpTerc=2".
        strSql += " WHERE  Estado=" & iEstado & " and TpTerc=" & iTp & " Order by TpDocExterno,NoDocExterno "

        Dim Dados As New Geral.AcessoDados

        Dados.ConectionString = mySession.ConnectionString.ToString
        dtRetorno = Dados.DataTable_Get(strSql)

        Dados = Nothing

        Return dtRetorno

    End Function
    ''' <summary>
    ''' Variant of LerDocumentos that also restricts to one external document type and therefore
    ''' sorts only by number.
    ''' </summary>
    Public Function LerDocumentos_New(ByVal iEstado As Short, ByVal iTp As Short, ByVal sTpDoc As String) As DataTable

        Dim dtRetorno As New DataTable
        Dim strSql As String = String.Empty

        strSql = "SELECT * "
        strSql += " From isi_Imp_DocCab "
        strSql += " WHERE  Estado=" & iEstado & " and TpTerc=" & iTp & " and TpDocExterno='" & TextoSql(sTpDoc) & "' Order by NoDocExterno "

        Dim Dados As New Geral.AcessoDados

        Dados.ConectionString = mySession.ConnectionString.ToString
        dtRetorno = Dados.DataTable_Get(strSql)

        Dados = Nothing

        Return dtRetorno

    End Function
    ''' <summary>
    ''' Builds per-article quantity totals for one document type. Header state is chosen by the
    ''' caller, while line state is fixed.
    ''' </summary>
    Public Function LerDocumentos_Ac(ByVal iEstado As Short, ByVal iTp As Short, ByVal sTpDoc As String) As DataTable

        Dim dtRetorno As New DataTable
        Dim strSql As String = String.Empty

        ' Returns one row per article with its quantity summed over the lines in state 0 of the
        ' matching headers. For example, two documents with 3 and 4 of the same article give a
        ' single row with Quant 7.
        strSql = " Select  l.Artigo ,sum(l.Quant) As Quant  "
        strSql += " From isi_Imp_DocCab As c"
        ' Lines join their header on type, number and TpTerc only, not on Terceiro, unlike
        ' LerDiagVendasLin.
        strSql += " inner Join isi_Imp_DocLin as l on l.TpDocExterno=c.TpDocExterno And l.NoDocExterno =c.NoDocExterno And l.TpTerc  =c.TpTerc"
        ' l.Estado=0 is fixed, so lines in any other state are left out of the sums even when
        ' their header qualifies.
        strSql += " WHERE  c.Estado=" & iEstado & " and l.Estado=0 and c.TpTerc=" & iTp & " and c.TpDocExterno='" & TextoSql(sTpDoc) & "' "
        strSql += " group by   l.Artigo"

        Dim Dados As New Geral.AcessoDados

        Dados.ConectionString = mySession.ConnectionString.ToString
        dtRetorno = Dados.DataTable_Get(strSql)

        Dados = Nothing

        Return dtRetorno

    End Function
    ''' <summary>
    ''' Returns every line of one external document within a TpTerc, without filtering on Terceiro.
    ''' </summary>
    Public Function LerLinhas(ByVal sTpDocExt As String, ByVal lNoDocExt As String, ByVal iTp As Short) As DataTable

        Dim dtRetorno As New DataTable
        Dim strSql As String = String.Empty

        strSql = "SELECT * "
        strSql += " From isi_Imp_DocLin "
        strSql += " WHERE  TpTerc=" & iTp & " and TpDocExterno='" & TextoSql(sTpDocExt) & "' and NoDocExterno='" & TextoSql(lNoDocExt) & "'  "

        Dim Dados As New Geral.AcessoDados

        Dados.ConectionString = mySession.ConnectionString.ToString
        dtRetorno = Dados.DataTable_Get(strSql)

        Dados = Nothing

        Return dtRetorno

    End Function
    ''' <summary>
    ''' Same as LerLinhas with Terceiro added to the filter, so it returns only the lines of one
    ''' party's document.
    ''' </summary>
    Public Function LerLinhas_Esp(ByVal sTpDocExt As String, ByVal lNoDocExt As String, ByVal iTp As Short, ByVal sTerc As String) As DataTable

        Dim dtRetorno As New DataTable
        Dim strSql As String = String.Empty

        strSql = "SELECT * "
        strSql += " From isi_Imp_DocLin "
        strSql += " WHERE  TpTerc=" & iTp & " and TpDocExterno='" & TextoSql(sTpDocExt) & "' and NoDocExterno='" & TextoSql(lNoDocExt) & "' and  Terceiro='" & TextoSql(sTerc) & "' "

        Dim Dados As New Geral.AcessoDados

        Dados.ConectionString = mySession.ConnectionString.ToString
        dtRetorno = Dados.DataTable_Get(strSql)

        Dados = Nothing

        Return dtRetorno

    End Function

    ''' <summary>
    ''' Reports True when no base table named sTab exists in the current database, using
    ''' INFORMATION_SCHEMA.TABLES, which lists tables and views.
    ''' </summary>
    Public Function FaltaTabela(ByVal sTab As String) As Boolean
        Dim bRetorno As Boolean
        Dim dt As DataTable
        Dim strSql As String = String.Empty
        Try

            strSql = "SELECT COUNT(TABLE_CATALOG) AS Contador "
            strSql += " FROM            INFORMATION_SCHEMA.TABLES "
            ' The TABLE_TYPE filter excludes views, so a view named sTab still counts as missing.
            strSql += " WHERE        (TABLE_TYPE = 'BASE TABLE') AND (TABLE_NAME = '" & TextoSql(sTab) & "')"

            Dim Dados As New Geral.AcessoDados

            Dados.ConectionString = mySession.ConnectionString.ToString
            dt = Dados.DataTable_Get(strSql)

            ' COUNT always yields one row, so the zero-row branch only matters if the helper
            ' returns an empty table.
            If dt.Rows.Count = 0 Then
                bRetorno = True
            Else
                ' For an existing table Contador is 1, which gives False; a count of 0 gives True.
                If dt.Rows(0).Item("Contador") = 0 Then
                    bRetorno = True
                Else
                    bRetorno = False
                End If
            End If
        Catch ex As Exception

            ' Any exception, including a failed connection, ends in False, which callers cannot
            ' tell apart from the table existing.
            dt = Nothing
            bRetorno = False
        End Try

        Return bRetorno
    End Function

    ''' <summary>
    ''' Reads the parameter set with the given Numero from isi_Imp_Parametros.
    ''' </summary>
    Public Function LerParametros(ByVal iNumero As Short) As DataTable

        Dim dtRetorno As DataTable
        Dim strSql As String = String.Empty

        strSql = "SELECT * "
        strSql += "From isi_Imp_Parametros"
        strSql = strSql & " WHERE Numero = " & iNumero & " "

        Dim Dados As New Geral.AcessoDados

        Dados.ConectionString = mySession.ConnectionString.ToString
        dtRetorno = Dados.DataTable_Get(strSql)

        Dados = Nothing

        Return dtRetorno
    End Function
    ''' <summary>
    ''' Returns every row of isi_Imp_Contas, unfiltered.
    ''' </summary>
    Public Function LerContas() As DataTable

        Dim dtRetorno As DataTable
        Dim strSql As String = String.Empty

        strSql = "SELECT * "
        strSql += "From isi_Imp_Contas"


        Dim Dados As New Geral.AcessoDados

        Dados.ConectionString = mySession.ConnectionString.ToString
        dtRetorno = Dados.DataTable_Get(strSql)

        Dados = Nothing

        Return dtRetorno
    End Function
    ''' <summary>
    ''' Deletes the parameter rows for iNumero. The result is ExecutaSql's Boolean, which is the
    ''' usual step before EscreverParametros rewrites that set.
    ''' </summary>
    Public Function ApagarParametros(ByVal iNumero As Short) As Boolean

        Dim strSql As String = String.Empty
        Dim bRetorno As Boolean = False

        strSql = "DELETE FROM isi_Imp_Parametros WHERE Numero = " & iNumero & " "

        Dim Dados As New Geral.AcessoDados

        Dados.ConectionString = mySession.ConnectionString.ToString
        bRetorno = Dados.ExecutaSql(strSql)
        Dados = Nothing
        Return bRetorno
    End Function
    ''' <summary>
    ''' Deletes every row of isi_Imp_Contas; the statement has no WHERE clause.
    ''' </summary>
    Public Function ApagarContas() As Boolean

        Dim strSql As String = String.Empty
        Dim bRetorno As Boolean = False

        strSql = "DELETE FROM isi_Imp_Contas "

        Dim Dados As New Geral.AcessoDados

        Dados.ConectionString = mySession.ConnectionString.ToString
        bRetorno = Dados.ExecutaSql(strSql)
        Dados = Nothing
        Return bRetorno
    End Function
    ''' <summary>
    ''' Writes dtIn to isi_Imp_Parametros, scoped by Numero in the same way as LerParametros and
    ''' ApagarParametros.
    ''' </summary>
    Public Function EscreverParametros(ByVal dtIn As DataTable, ByVal iNumero As Short) As Boolean

        Dim strSql As String = String.Empty
        Dim bRetorno As Boolean = False

        strSql = "SELECT * "
        strSql = strSql & "From isi_Imp_Parametros "
        strSql = strSql & " WHERE Numero = " & iNumero & " "

        Dim Dados As New Geral.AcessoDados

        Dados.ConectionString = mySession.ConnectionString.ToString
        bRetorno = Dados.DataTable_Set(dtIn, strSql)

        Return bRetorno
    End Function
    ''' <summary>
    ''' Reads the stock row for one article in one warehouse from ArtArm; both keys are quoted text.
    ''' </summary>
    Public Function LerStockArtigo(ByVal sArt As String, ByVal sArm As String) As DataTable

        Dim dtRetorno As DataTable
        Dim strSql As String = String.Empty

        strSql = "SELECT * "
        strSql += "From ArtArm"
        strSql = strSql & " WHERE Artigo = '" & TextoSql(sArt) & "' and Armazem='" & TextoSql(sArm) & "' "

        Dim Dados As New Geral.AcessoDados

        Dados.ConectionString = mySession.ConnectionString.ToString
        dtRetorno = Dados.DataTable_Get(strSql)

        Dados = Nothing

        Return dtRetorno
    End Function

    ''' <summary>
    ''' Reads an imported receipt. Here NoDocExterno is an Int64 compared as a bare number, whereas
    ''' the header and line tables compare it as quoted text.
    ''' </summary>
    Public Function LerDocRec(ByVal sTpDocExt As String, ByVal lNoDocExt As Int64) As DataTable

        Dim dtRetorno As New DataTable
        Dim strSql As String = String.Empty

        strSql = "SELECT * "
        strSql += " From isi_Imp_DocRec "
        ' An Int64 renders without quotes or separators, for example 1234 gives
        ' "NoDocExterno=1234".
        strSql += " WHERE  TpDocExterno='" & TextoSql(sTpDocExt) & "' and NoDocExterno=" & lNoDocExt & " "

        Dim Dados As New Geral.AcessoDados

        Dados.ConectionString = mySession.ConnectionString.ToString
        dtRetorno = Dados.DataTable_Get(strSql)

        Dados = Nothing

        Return dtRetorno

    End Function
    ''' <summary>
    ''' Writes receipt rows through DataTable_Set, using the same type and numeric number selection
    ''' as LerDocRec.
    ''' </summary>
    Public Function EscreverDocRec(ByVal dtIn As DataTable, ByVal sTpDocExt As String, ByVal lNoDocExt As Int64) As Boolean

        Dim strSql As String = String.Empty
        Dim bRetorno As Boolean = False


        strSql = "SELECT * "
        strSql += "From isi_Imp_DocRec "
        strSql += " WHERE  TpDocExterno='" & TextoSql(sTpDocExt) & "' and NoDocExterno=" & lNoDocExt & " "

        Dim Dados As New Geral.AcessoDados

        Dados.ConectionString = mySession.ConnectionString.ToString
        bRetorno = Dados.DataTable_Set(dtIn, strSql)

        Dados = Nothing

        Return bRetorno

    End Function
    ''' <summary>
    ''' Lists receipts in one Estado, ordered by document date and then party, across all document
    ''' types.
    ''' </summary>
    Public Function LerRecibos(ByVal iEstado As Short) As DataTable

        Dim dtRetorno As New DataTable
        Dim strSql As String = String.Empty

        strSql = "SELECT * "
        strSql += " From isi_Imp_DocRec "
        strSql += " WHERE  Estado=" & iEstado & " "
        strSql += " Order by DataDoc,Terceiro "

        Dim Dados As New Geral.AcessoDados

        Dados.ConectionString = mySession.ConnectionString.ToString
        dtRetorno = Dados.DataTable_Get(strSql)

        Dados = Nothing

        Return dtRetorno

    End Function

    ''' <summary>
    ''' Reads ERP document headers in DocGcCab whose Processo matches sChave and whose Tpdoc matches
    ''' sTpDocFt.
    ''' </summary>
    Public Function LerGcCab_Processo(ByVal sChave As String, ByVal sTpDocFt As String, ByVal sSeFt As String) As DataTable

        Dim dtRetorno As New DataTable
        Dim strSql As String = String.Empty

        strSql = "SELECT * "
        strSql += " From DocGcCab "
        strSql += " WHERE  Processo='" & TextoSql(sChave) & "' and Tpdoc='" & TextoSql(sTpDocFt) & "' "

        Dim Dados As New Geral.AcessoDados

        Dados.ConectionString = mySession.ConnectionString.ToString
        dtRetorno = Dados.DataTable_Get(strSql)

        Dados = Nothing

        Return dtRetorno

    End Function

    ''' <summary>
    ''' sChave must hold at least four entries: document type, series, number and year. Fewer
    ''' entries raise IndexOutOfRangeException before any query runs.
    ''' </summary>
    Public Function LerPendente(ByVal sChave() As String) As DataTable

        Dim dtRetorno As New DataTable
        Dim strSql As String = String.Empty

        strSql = "SELECT * "
        strSql += " From Pendente "
        ' Entries 2 and 3 pass through Val, which reads leading digits, so "15x" becomes 15 and
        ' text with no leading digits becomes 0. Either way the value is inserted unquoted.
        strSql += " WHERE  TpDoc='" & TextoSql(sChave(0)) & "' and Serie='" & TextoSql(sChave(1)) & "' and NNumdoc=" & Val(sChave(2)) & "  and Ano=" & Val(sChave(3)) & " "

        Dim Dados As New Geral.AcessoDados

        Dados.ConectionString = mySession.ConnectionString.ToString
        dtRetorno = Dados.DataTable_Get(strSql)

        Dados = Nothing

        Return dtRetorno

    End Function

    ''' <summary>
    ''' Produces the receipt diagnostic grid. Each row has a combined external reference, the client
    ''' name when one exists, the ERP reference, the state and the error text, for receipts dated
    ''' within the range.
    ''' </summary>
    Public Function LerDiagRecibos(ByVal sDataI As String, ByVal sDataF As String) As DataTable

        Dim dtRetorno As New DataTable
        Dim strSql As String = String.Empty

        strSql = "Select  Concat(TpDocExterno,'/',NoDocExterno) as DocExterno,DocInterno, DataDoc,"
        strSql += " Terceiro, c.Nome, Valor, "
        ' An empty TpDocERP yields an empty DocERP. Otherwise the four ERP fields are joined as
        ' TpDocERP/SerieERP/NoDocERP/AnoERP.
        strSql += " Case when TpDocERP ='' then ''"
        strSql += " Else "
        strSql += " concat(TpDocERP,'/',SerieERP ,'/',NoDocERP ,'/',AnoERP ) end as DocERP,"
        strSql += " Estado,DescrErro"
        strSql += " From isi_Imp_DocRec "
        strSql += " left Outer Join Clientes as c ON c.Codigo=Terceiro "

        strSql += " WHERE  "
        ' Style 102 makes SQL Server parse the strings as yyyy.mm.dd, so sDataI and sDataF must
        ' arrive in that form. Both bounds are inclusive.
        strSql += " DataDoc >= Convert(DateTime, '" & TextoSql(sDataI) & "', 102) and  DataDoc <= Convert(DateTime, '" & TextoSql(sDataF) & "', 102) "

        strSql += " Order by DataDoc"

        Dim Dados As New Geral.AcessoDados

        Dados.ConectionString = mySession.ConnectionString.ToString
        dtRetorno = Dados.DataTable_Get(strSql)

        Dados = Nothing

        Return dtRetorno

    End Function
    ''' <summary>
    ''' Header diagnostic for one TpTerc and date range. It keeps TpDocExterno and NoDocExterno as
    ''' separate columns alongside the combined DocExterno text.
    ''' </summary>
    Public Function LerDiagVendasCab(ByVal sDataI As String, ByVal sDataF As String, ByVal iTp As Short) As DataTable

        Dim dtRetorno As New DataTable
        Dim strSql As String = String.Empty

        strSql = " Select  Concat(TpDocExterno,'/',NoDocExterno) as DocExterno,DataDoc,"
        strSql += " Terceiro, c.Nome,"
        strSql += "         Case when TpDocERP ='' then ''"
        strSql += " Else "
        strSql += " concat(TpDocERP,'/',SerieERP ,'/',NoDocERP ,'/',AnoERP ) end as DocERP, "
        strSql += " Estado, DescrErro,TpDocExterno,NoDocExterno "
        strSql += " From isi_Imp_DocCab "

        ' Only iTp 2 takes the name from Clientes; any other value uses Fornec. Because the join
        ' is left outer, headers whose party is not found still appear with a null Nome.
        If iTp = 2 Then
            strSql += " left Outer Join Clientes as c ON c.Codigo=Terceiro "
        Else
            strSql += " left Outer Join Fornec as c ON c.Codigo=Terceiro "
        End If

        strSql += " WHERE  "
        strSql += " DataDoc >= Convert(DateTime, '" & TextoSql(sDataI) & "', 102) and  DataDoc <= Convert(DateTime, '" & TextoSql(sDataF) & "', 102) and Tpterc=" & iTp & ""

        strSql += " Order by DataDoc,TpDocExterno,NoDocExterno"

        Dim Dados As New Geral.AcessoDados

        Dados.ConectionString = mySession.ConnectionString.ToString
        dtRetorno = Dados.DataTable_Get(strSql)

        Dados = Nothing

        Return dtRetorno

    End Function
    ''' <summary>
    ''' Line diagnostic matching LerDiagVendasCab. Lines are filtered by their header's date and
    ''' TpTerc, and the party code comes from the header.
    ''' </summary>
    Public Function LerDiagVendasLin(ByVal sDataI As String, ByVal sDataF As String, ByVal iTp As Short) As DataTable

        Dim dtRetorno As New DataTable
        Dim strSql As String = String.Empty

        strSql = " Select Concat(l.TpDocExterno,'/',l.NoDocExterno,'/',l.NoLinhaExterno) as DocExterno,l.Artigo ,l.Descr,l.Quant,l.PrUnit , "
        strSql += " l.Desc1, l.Desc2, l.Estado, l.DescrErro ,l.TpDocExterno,l.NoDocExterno,c.Terceiro "
        strSql += " From isi_Imp_DocCab As c "
        ' The join also matches Terceiro, so a line whose Terceiro differs from its header's is
        ' not listed.
        strSql += " inner Join isi_Imp_DocLin as l ON l.TpDocExterno =c.TpDocExterno And l.NoDocExterno =c.NoDocExterno and l.TpTerc=c.TpTerc and l.Terceiro=c.Terceiro"
        strSql += " WHERE  "
        strSql += " c.DataDoc >= Convert(DateTime, '" & TextoSql(sDataI) & "', 102) and  c.DataDoc <= Convert(DateTime, '" & TextoSql(sDataF) & "', 102)  and c.TpTerc=" & iTp & ""

        strSql += " Order by c.DataDoc"

        Dim Dados As New Geral.AcessoDados

        Dados.ConectionString = mySession.ConnectionString.ToString
        dtRetorno = Dados.DataTable_Get(strSql)

        Dados = Nothing

        Return dtRetorno

    End Function
    ''' <summary>
    ''' Sets Terceiro on every line of one external document and returns ExecutaSql's Boolean.
    ''' </summary>
    Public Function AtualizaTerceiro(ByVal sTp As String, ByVal sNoD As String, ByVal sTerc As String) As Boolean


        Dim strSql As String = String.Empty
        Dim bRetorno As Boolean = False


        ' TpTerc is fixed at 2 in the statement, so lines of any other type are never changed,
        ' whatever the arguments.
        strSql = "Update  isi_Imp_DocLin set Terceiro='" & TextoSql(sTerc) & "' WHERE TpDocExterno='" & TextoSql(sTp) & "' and NoDocExterno='" & TextoSql(sNoD) & "' and TpTerc=2"

        Dim Dados As New Geral.AcessoDados

        Dados.ConectionString = mySession.ConnectionString.ToString
        bRetorno = Dados.ExecutaSql(strSql)
        Dados = Nothing

        Return bRetorno
    End Function
    ''' <summary>
    ''' Returns every header with TpTerc 2, in any state and with no ordering.
    ''' </summary>
    Public Function LerCabAnterior() As DataTable
        Dim dtRetorno As New DataTable
        Dim strSql As String = String.Empty

        strSql = "SELECT * "
        strSql += " From isi_Imp_DocCab "
        strSql += " WHERE  TpTerc = 2 "

        Dim Dados As New Geral.AcessoDados

        Dados.ConectionString = mySession.ConnectionString.ToString
        dtRetorno = Dados.DataTable_Get(strSql)

        Dados = Nothing

        Return dtRetorno
    End Function
    ''' <summary>
    ''' Reads the account-mapping row whose Conta equals sConta.
    ''' </summary>
    Public Function LerConta(ByVal sConta As String) As DataTable

        Dim dtRetorno As New DataTable
        Dim strSql As String = String.Empty

        strSql = "SELECT * "
        strSql += " From isi_Imp_Contas "
        strSql += " WHERE  Conta='" & TextoSql(sConta) & "' "

        Dim Dados As New Geral.AcessoDados

        Dados.ConectionString = mySession.ConnectionString.ToString
        dtRetorno = Dados.DataTable_Get(strSql)

        Dados = Nothing

        Return dtRetorno

    End Function
    ''' <summary>
    ''' Appends one INSERT into isi_Imp_Contas per row of dtin without executing anything. The
    ''' statements take effect only when the list is passed to GravaemTransacao. The method always
    ''' returns True.
    ''' </summary>
    Public Function PreparaConta_Inserir(ByVal dtin As DataTable, ByRef sqlLista As List(Of String)) As Boolean

        Dim strSql As String = String.Empty

        For Each dr As DataRow In dtin.Rows

            strSql = " INSERT INTO isi_Imp_Contas "
            strSql += " (Conta,ModoPgt,Banco,Balcao,ContaBanco,SerieRec)"
            strSql += " VALUES "
            strSql += " ( "
            ' TextoSql turns DBNull into an empty string, so null columns are inserted as ''
            ' rather than NULL.
            strSql += " '" & TextoSql(dr.Item("Conta")) & "','" & TextoSql(dr.Item("ModoPgt")) & "','" & TextoSql(dr.Item("Banco")) & "','" & TextoSql(dr.Item("Balcao")) & "',"
            strSql += " '" & TextoSql(dr.Item("contaBanco")) & "','" & TextoSql(dr.Item("SerieRec")) & "'"
            strSql += ") "
            ' sqlLista must already be created by the caller; the method only adds to it, so
            ' earlier statements in the list stay ahead of these.
            sqlLista.Add(strSql)
        Next

        Return True

    End Function

    ''' <summary>
    ''' Appends one UPDATE per row of dtin, each aimed at the same Conta. The rows' own Conta values
    ''' are ignored.
    ''' </summary>
    Public Function PreparaConta_Update(ByVal dtin As DataTable, ByRef sqlLista As List(Of String), ByVal sConta As String) As Boolean

        Dim strSql As String = String.Empty

        For Each dr As DataRow In dtin.Rows

            strSql = " Update isi_Imp_Contas "

            strSql += " Set ModoPgt='" & TextoSql(dr.Item("ModoPgt")) & "',Banco='" & TextoSql(dr.Item("Banco")) & "', Balcao='" & TextoSql(dr.Item("Balcao")) & "', "
            strSql += " ContaBanco='" & TextoSql(dr.Item("ContaBanco")) & "',SerieRec= '" & TextoSql(dr.Item("SerieRec")) & "'"
            ' Since every statement targets sConta, two rows in dtin give two updates of the same
            ' account, and when the list runs in order the second row's values remain.
            strSql += " where  Conta='" & TextoSql(sConta) & "' "

            sqlLista.Add(strSql)
        Next

        Return True

    End Function

    ''' <summary>
    ''' Appends a DELETE of one account to sqlLista for later execution in GravaemTransacao; it
    ''' always returns True.
    ''' </summary>
    Public Function PreparaApagarConta(ByVal sConta As String, ByRef sqlLista As List(Of String)) As Boolean

        Dim strSql As String = String.Empty


        strSql = "DELETE FROM isi_Imp_Contas WHERE Conta = '" & TextoSql(sConta) & "' "
        sqlLista.Add(strSql)
        Return True

    End Function
    ''' <summary>
    ''' Executes the statements built by the Prepara* methods in one call to ExecutaSqlEmTransacao,
    ''' in list order, and returns its Boolean.
    ''' </summary>
    Public Function GravaemTransacao(ByVal sqlLista As List(Of String)) As Boolean

        Dim strSql As String = String.Empty
        Dim bRetorno As Boolean = False

        Dim objDados As New Geral.AcessoDados

        objDados.ConectionString = mySession.ConnectionString.ToString()
        ' With an empty list, the outcome is whatever ExecutaSqlEmTransacao returns for no
        ' statements.
        bRetorno = objDados.ExecutaSqlEmTransacao(sqlLista)
        objDados = Nothing
        Return bRetorno

    End Function

    ''' <summary>
    ''' Converts any value into text for embedding between single quotes in the statements above.
    ''' </summary>
    Private Function TextoSql(ByVal valor As Object) As String
        ' Nothing and DBNull both become an empty string, so a missing key matches rows whose
        ' column is '' rather than NULL.
        If valor Is Nothing OrElse IsDBNull(valor) Then Return String.Empty
        ' Each apostrophe is doubled, as SQL string literals require, so O'Neil becomes O''Neil
        ' and the value stays inside its quotes.
        Return Replace(CStr(valor), "'", "''")
    End Function

#End Region

#Region "Pagamentos"

#End Region

End Class
