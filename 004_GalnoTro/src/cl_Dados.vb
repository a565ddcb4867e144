''' <summary>
''' Wraps one SQL query or command per method for clients, suppliers, articles, warehouses, users,
''' parameters, order headers and lines, and quotation links. Each call builds the SQL text by
''' concatenation and runs it on a new Geral.AcessoDados set up with mySession's connection string,
''' which is read at call time. Reads return the DataTable from DataTable_Get as is, and direct
''' writes return the Boolean from the data layer. The Prepara* methods run nothing; they append
''' statements to a caller's list, which GravaemTransacao can then run in one transaction. Text
''' values pass through SqlTexto, while numeric, date and boolean values are written straight into
''' the SQL.
''' </summary>
Public Class Cl_Dados

    ''' <summary>
    ''' Turns any value into text for a single-quoted SQL literal. Nothing and DBNull become an
    ''' empty string, so a null column is written as '' rather than NULL. Each single quote is
    ''' doubled, so a'b becomes a''b and the literal does not end early. Non-null values go through
    ''' CStr, so a value CStr cannot convert throws.
    ''' </summary>
    Private Function SqlTexto(valor As Object) As String
        If valor Is Nothing OrElse IsDBNull(valor) Then Return String.Empty
        Return CStr(valor).Replace("'", "''")
    End Function

    ''' <summary>
    ''' Lists users as code and name, sorted by name, for pick lists. Its columns are Código and
    ''' Nome; ListaTecnicosAtr and ListaTecnicosGrelha read the same table with other aliases or
    ''' another sort order.
    ''' </summary>
    Public Function ListaTecnicos() As DataTable
        Dim sSql As String = String.Empty
        Dim dt As DataTable
        sSql = "SELECT CodUtil AS Código, "
        sSql = sSql & " Nome "
        sSql = sSql & " FROM isi_Utilizadores order by Nome "
        ' Each method makes its own data-access object and drops it after one call, so no
        ' connection object is shared between methods.
        Dim bd As New Geral.AcessoDados With {.ConectionString = mySession.ConnectionString.ToString}
        dt = bd.DataTable_Get(sSql)
        bd = Nothing
        Return dt
    End Function
    ''' <summary>
    ''' Returns every column of the client whose Codigo equals sCodigo exactly; an empty table means
    ''' no such client. The N prefix makes the literal Unicode.
    ''' </summary>
    Public Function LerCliente(sCodigo As String) As DataTable
        Dim sSql As String = "SELECT * "
        sSql = sSql & " From Clientes"
        sSql = sSql & " WHERE (Codigo = N'" & SqlTexto(sCodigo) & "'  )"
        Dim dt As DataTable
        Dim bd As New Geral.AcessoDados With {.ConectionString = mySession.ConnectionString.ToString}
        dt = bd.DataTable_Get(sSql)
        bd = Nothing
        Return dt
    End Function
    ''' <summary>
    ''' Same lookup as LerCliente but on the Fornec table. Inactive suppliers are still returned,
    ''' unlike in ListaFornec.
    ''' </summary>
    Public Function LerFornecedor(sCodigo As String) As DataTable
        Dim sSql As String = String.Empty
        sSql = "SELECT * "
        sSql = sSql & " From Fornec"
        sSql = sSql & " WHERE (Codigo = N'" & SqlTexto(sCodigo) & "'  )"
        Dim dt As DataTable
        Dim bd As New Geral.AcessoDados With {.ConectionString = mySession.ConnectionString.ToString}
        dt = bd.DataTable_Get(sSql)
        bd = Nothing
        Return dt
    End Function
    ''' <summary>
    ''' Lists clients as code, name and NIF (from NContrib), ordered by code.
    ''' </summary>
    Public Function ListaClientes() As DataTable
        Dim sSql As String = String.Empty
        Dim dt As DataTable
        sSql = "SELECT Codigo AS Código, "
        sSql = sSql & " Nome AS Nome, NContrib as NIF "
        ' Codigo>'' keeps only non-empty codes; NULL codes also drop out because the comparison is
        ' not true for NULL.
        sSql = sSql & " FROM Clientes where Codigo>'' Order by Codigo "
        Dim bd As New Geral.AcessoDados With {.ConectionString = mySession.ConnectionString.ToString}
        dt = bd.DataTable_Get(sSql)
        bd = Nothing
        Return dt
    End Function
    ''' <summary>
    ''' Existence check: TOP 1 caps the result at one row, so the table holds zero rows when
    ''' isi_ATI_L_ArquivoFicheiros has no line for that CodEntidade and one row otherwise.
    ''' </summary>
    Public Function TemArquivo(sC As String) As DataTable
        Dim sSql As String = String.Empty
        Dim dt As DataTable
        sSql = "SELECT Top 1 CodEntidade "
        sSql = sSql & "From isi_ATI_L_ArquivoFicheiros "
        sSql = sSql & " WHERE (CodEntidade = '" & SqlTexto(sC) & "') "
        Dim bd As New Geral.AcessoDados With {.ConectionString = mySession.ConnectionString.ToString}
        dt = bd.DataTable_Get(sSql)
        bd = Nothing
        Return dt
    End Function
    ''' <summary>
    ''' Lists active rows of Artigos whose ArtouDes is -1, ordered by code, with the headers
    ''' Descritor and Descrição.
    ''' </summary>
    Public Function ListaDescritoresbyCodigo() As DataTable
        Dim sSql As String = String.Empty
        Dim dt As DataTable
        sSql = "SELECT Codigo as 'Descritor', "
        sSql = sSql & " Nome as 'Descrição' "
        sSql = sSql & " FROM Artigos  "
        sSql = sSql & " where ArtouDes=-1 and Inactivo=0 Order by Codigo"
        Dim bd As New Geral.AcessoDados With {.ConectionString = mySession.ConnectionString.ToString}
        dt = bd.DataTable_Get(sSql)
        bd = Nothing
        Return dt
    End Function
    ''' <summary>
    ''' Lists every active article, whatever its ArtouDes, with its code, name and StDisp shown as
    ''' Stock.
    ''' </summary>
    Public Function ListaArtigosbyCodigo() As DataTable
        Dim sSql As String = String.Empty
        Dim dt As DataTable
        sSql = "SELECT Codigo as 'Artigo', "
        sSql = sSql & " Nome as 'Descrição',StDisp as Stock"
        sSql = sSql & " FROM Artigos  "
        sSql = sSql & " where Inactivo=0 Order by Codigo"
        Dim bd As New Geral.AcessoDados With {.ConectionString = mySession.ConnectionString.ToString}
        dt = bd.DataTable_Get(sSql)
        bd = Nothing
        Return dt
    End Function
    ''' <summary>
    ''' Lists barcodes with the name and Abrev of their article, ordered by barcode.
    ''' </summary>
    Public Function ListaBarras() As DataTable
        Dim sSql As String = String.Empty
        Dim dt As DataTable
        sSql = "SELECT b.Codigo as 'Barras', "
        sSql = sSql & " a.Nome as 'Descrição', a.Abrev as 'Abrev.' "
        ' The inner join drops any cBarras row whose Artigo has no match in Artigos. An article
        ' with several barcodes appears once per barcode.
        sSql = sSql & " FROM cBarras as b inner join Artigos as a ON a.Codigo=b.Artigo"

        sSql = sSql & " Order by b.Codigo"
        Dim bd As New Geral.AcessoDados With {.ConectionString = mySession.ConnectionString.ToString}
        dt = bd.DataTable_Get(sSql)
        bd = Nothing
        Return dt
    End Function
    ''' <summary>
    ''' Lists suppliers with Inactivo=0 by code and name; LerFornecedor and LerFornecedorbyNumero do
    ''' not apply this filter.
    ''' </summary>
    Public Function ListaFornec() As DataTable
        Dim sSql As String = String.Empty
        Dim dt As DataTable
        sSql = "SELECT Codigo as 'Código', "
        sSql = sSql & " Nome "
        sSql = sSql & " FROM Fornec  "
        sSql = sSql & " where Inactivo=0 Order by Codigo"
        Dim bd As New Geral.AcessoDados With {.ConectionString = mySession.ConnectionString.ToString}
        dt = bd.DataTable_Get(sSql)
        bd = Nothing
        Return dt
    End Function
    ''' <summary>
    ''' Deletes every isi_STP_Parametros row with this Numero, and returns the Boolean from
    ''' ExecutaSql.
    ''' </summary>
    Public Function ApagarParametros(iNumero As Int16) As Boolean
        Dim sSql As String = String.Empty
        Dim blnOk As Boolean = False

        sSql = "DELETE FROM isi_STP_Parametros WHERE Numero = " & iNumero & " "

        Dim bd As New Geral.AcessoDados With {.ConectionString = mySession.ConnectionString.ToString}
        blnOk = bd.ExecutaSql(sSql)
        bd = Nothing

        Return blnOk
    End Function
    ''' <summary>
    ''' Hands DtIn to DataTable_Set together with a SELECT that covers only this Numero's rows in
    ''' isi_STP_Parametros. The result comes straight from DataTable_Set.
    ''' </summary>
    Public Function EscreverParametros(DtIn As DataTable, iNumero As Int16) As Boolean
        Dim sSql As String = String.Empty
        Dim blnOk As Boolean = False
        sSql = "SELECT * "
        sSql = sSql & "From isi_STP_Parametros "
        sSql = sSql & " WHERE Numero = " & iNumero & " "
        Dim bd As New Geral.AcessoDados With {.ConectionString = mySession.ConnectionString.ToString}
        blnOk = bd.DataTable_Set(DtIn, sSql)
        Return blnOk
    End Function
    ''' <summary>
    ''' Reads all isi_STP_Parametros rows stored under Numero, in no set order because there is no
    ''' ORDER BY.
    ''' </summary>
    Public Function LerParametros(iNumero As Int16) As DataTable
        Dim sSql As String = String.Empty
        Dim dt As DataTable
        sSql = "SELECT * "
        sSql = sSql & "From isi_STP_Parametros"
        sSql = sSql & " WHERE Numero = " & iNumero & " "
        Dim bd As New Geral.AcessoDados With {.ConectionString = mySession.ConnectionString.ToString}
        dt = bd.DataTable_Get(sSql)
        bd = Nothing
        Return dt
    End Function

    ''' <summary>
    ''' Same users as ListaTecnicos, but the columns are named CodResol and NomeResol, so the table
    ''' fits where those names are expected.
    ''' </summary>
    Public Function ListaTecnicosAtr() As DataTable
        Dim sSql As String = String.Empty
        sSql = "SELECT CodUtil AS CodResol, "
        sSql = sSql & " Nome as NomeResol "
        sSql = sSql & " FROM isi_Utilizadores order by Nome "
        Dim dt As DataTable
        Dim bd As New Geral.AcessoDados With {.ConectionString = mySession.ConnectionString.ToString}
        dt = bd.DataTable_Get(sSql)
        bd = Nothing
        Return dt
    End Function
    ''' <summary>
    ''' Same as ListaTecnicos except the sort is by CodUtil instead of Nome.
    ''' </summary>
    Public Function ListaTecnicosGrelha() As DataTable
        Dim sSql As String = String.Empty
        sSql = "SELECT CodUtil AS Código, "
        sSql = sSql & " Nome  "
        sSql = sSql & " FROM isi_Utilizadores order by CodUtil "
        Dim dt As DataTable
        Dim bd As New Geral.AcessoDados With {.ConectionString = mySession.ConnectionString.ToString}
        dt = bd.DataTable_Get(sSql)
        bd = Nothing
        Return dt
    End Function
    ''' <summary>
    ''' Lists warehouses as code and name, ordered by code.
    ''' </summary>
    Public Function ListaArmazens() As DataTable
        Dim sSql As String = String.Empty
        sSql = "SELECT Codigo AS Código, "
        sSql = sSql & " Nome  "
        sSql = sSql & " FROM Armazens order by Codigo "
        Dim dt As DataTable
        Dim bd As New Geral.AcessoDados With {.ConectionString = mySession.ConnectionString.ToString}
        dt = bd.DataTable_Get(sSql)
        bd = Nothing
        Return dt
    End Function
    ''' <summary>
    ''' Lists units of measure from Unid as Código and Descrição, ordered by Cod.
    ''' </summary>
    Public Function ListaUnidades() As DataTable
        Dim sSql As String = String.Empty
        sSql = "SELECT Cod AS Código, "
        sSql = sSql & " Descr as 'Descrição'  "
        sSql = sSql & " FROM Unid order by Cod "
        Dim dt As DataTable
        Dim bd As New Geral.AcessoDados With {.ConectionString = mySession.ConnectionString.ToString}
        dt = bd.DataTable_Get(sSql)
        bd = Nothing
        Return dt
    End Function
    ''' <summary>
    ''' Lists cost centres from CCusto with the same column shape as ListaUnidades.
    ''' </summary>
    Public Function ListaCCusto() As DataTable
        Dim sSql As String = String.Empty
        sSql = "SELECT Cod AS Código, "
        sSql = sSql & " Descr as 'Descrição'  "
        sSql = sSql & " FROM CCusto order by Cod "
        Dim dt As DataTable
        Dim bd As New Geral.AcessoDados With {.ConectionString = mySession.ConnectionString.ToString}
        dt = bd.DataTable_Get(sSql)
        bd = Nothing
        Return dt
    End Function
    ''' <summary>
    ''' Reads the full Artigos row whose Codigo equals sArm; the parameter holds an article code
    ''' despite its name.
    ''' </summary>
    Public Function LerArtigo(sArm As String) As DataTable
        Dim sSql As String = String.Empty
        sSql = "Select  * "
        sSql = sSql & " From Artigos As a "
        sSql = sSql & " where a.Codigo='" & SqlTexto(sArm) & "' "
        Dim dt As DataTable
        Dim bd As New Geral.AcessoDados With {.ConectionString = mySession.ConnectionString.ToString}
        dt = bd.DataTable_Get(sSql)
        bd = Nothing
        Return dt
    End Function
    ''' <summary>
    ''' Reads the full Armazens row whose Codigo equals sArt; the parameter holds a warehouse code.
    ''' </summary>
    Public Function LerArmazem(sArt As String) As DataTable
        Dim sSql As String = String.Empty
        sSql = "Select  * "
        sSql = sSql & " From Armazens As a "
        sSql = sSql & " where a.Codigo='" & SqlTexto(sArt) & "' "
        Dim dt As DataTable
        Dim bd As New Geral.AcessoDados With {.ConectionString = mySession.ConnectionString.ToString}
        dt = bd.DataTable_Get(sSql)
        bd = Nothing
        Return dt
    End Function
    ''' <summary>
    ''' Reads every column of the isi_Utilizadores row for one CodUtil; an empty table means no such
    ''' user.
    ''' </summary>
    Public Function LerTecnico(sTec As String) As DataTable
        Dim sSql As String = String.Empty

        sSql = "SELECT * "
        sSql = sSql & " FROM isi_Utilizadores Where CodUtil='" & SqlTexto(sTec) & "'  "
        Dim dt As DataTable
        Dim bd As New Geral.AcessoDados With {.ConectionString = mySession.ConnectionString.ToString}
        dt = bd.DataTable_Get(sSql)
        bd = Nothing
        Return dt
    End Function
    ''' <summary>
    ''' Reads the ArtArm row for one article and warehouse pair; both codes must match.
    ''' </summary>
    Public Function LerArtArm(sArt As String, sArm As String) As DataTable
        Dim sSql As String = String.Empty
        sSql = "Select  * "
        sSql = sSql & " From ArtArm As a "
        sSql = sSql & " where a.Artigo='" & SqlTexto(sArt) & "' and a.Armazem='" & SqlTexto(sArm) & "' "
        Dim dt As DataTable
        Dim bd As New Geral.AcessoDados With {.ConectionString = mySession.ConnectionString.ToString}
        dt = bd.DataTable_Get(sSql)
        bd = Nothing
        Return dt
    End Function
    ''' <summary>
    ''' Reads one unit of measure by its Cod.
    ''' </summary>
    Public Function LerUnidade(sUn As String) As DataTable
        Dim sSql As String = String.Empty
        sSql = "Select  * "
        sSql = sSql & " From Unid  "
        sSql = sSql & " where Cod='" & SqlTexto(sUn) & "' "
        Dim dt As DataTable
        Dim bd As New Geral.AcessoDados With {.ConectionString = mySession.ConnectionString.ToString}
        dt = bd.DataTable_Get(sSql)
        bd = Nothing
        Return dt
    End Function
    ''' <summary>
    ''' Runs the whole list through one ExecutaSqlEmTransacao call and returns its Boolean. This is
    ''' where statements collected by the Prepara* methods are meant to end up.
    ''' </summary>
    Public Function GravaemTransacao(sqlLista As List(Of String)) As Boolean
        Dim sSql As String = String.Empty
        Dim blnOk As Boolean = False

        Dim bd As New Geral.AcessoDados With {.ConectionString = mySession.ConnectionString.ToString()}
        blnOk = bd.ExecutaSqlEmTransacao(sqlLista)
        bd = Nothing
        Return blnOk
    End Function
    ''' <summary>
    ''' Lists postal codes with their Localidade. There is no ORDER BY, so the database chooses the
    ''' row order.
    ''' </summary>
    Public Function ListaPostais() As DataTable
        Dim sSql As String = String.Empty
        sSql = "SELECT Cod AS Código, "
        sSql = sSql & " Descr AS Localidade "
        sSql = sSql & " FROM CodPost"
        Dim dt As DataTable
        Dim bd As New Geral.AcessoDados With {.ConectionString = mySession.ConnectionString.ToString}
        dt = bd.DataTable_Get(sSql)
        bd = Nothing
        Return dt
    End Function
    ''' <summary>
    ''' Looks up one postal code and returns only Cod and Descr.
    ''' </summary>
    Public Function LerPostal(sCodigo As String) As DataTable
        Dim sSql As String = String.Empty
        sSql = "SELECT Cod, "
        sSql = sSql & " Descr "
        sSql = sSql & "From CodPost"
        sSql = sSql & " WHERE (Cod = N'" & SqlTexto(sCodigo) & "')"
        Dim dt As DataTable
        Dim bd As New Geral.AcessoDados With {.ConectionString = mySession.ConnectionString.ToString}
        dt = bd.DataTable_Get(sSql)
        bd = Nothing
        Return dt
    End Function
    ''' <summary>
    ''' Lists articles with ArtouDes=0 and Inactivo other than -1, ordered by name. This is the
    ''' opposite ArtouDes value to ListaDescritoresbyCodigo, and a looser activity test than
    ''' Inactivo=0.
    ''' </summary>
    Public Function ListaArtigosByNome() As DataTable
        Dim sSql As String = String.Empty
        sSql = " SELECT Codigo as 'Código', "
        sSql = sSql & " Nome as 'Nome',Abrev as 'Abrev.' "
        ' Inactivo<>-1 also keeps values other than 0, and rows where Inactivo is NULL drop out.
        sSql = sSql & " FROM Artigos  where ArtouDes=0 and Inactivo<>-1"
        sSql = sSql & " Order by Nome"
        Dim dt As DataTable
        Dim bd As New Geral.AcessoDados With {.ConectionString = mySession.ConnectionString.ToString}
        dt = bd.DataTable_Get(sSql)
        bd = Nothing
        Return dt
    End Function
    ''' <summary>
    ''' Finds articles by exact name; several rows come back if more than one article has that Nome.
    ''' </summary>
    Public Function LerArtigoByNome(sDescr As String) As DataTable
        Dim sSql As String = String.Empty
        sSql = "SELECT * "
        sSql = sSql & "From Artigos "
        sSql = sSql & " WHERE (Nome = N'" & SqlTexto(sDescr) & "')"
        Dim dt As DataTable
        Dim bd As New Geral.AcessoDados With {.ConectionString = mySession.ConnectionString.ToString}
        dt = bd.DataTable_Get(sSql)
        bd = Nothing
        Return dt
    End Function
    ''' <summary>
    ''' Resolves a barcode to its article. The result holds the barcode as Barras, the cBarras
    ''' article code as ArtBarras, and then all Artigos columns.
    ''' </summary>
    Public Function LerArtigoByBarras(sBarras As String) As DataTable
        Dim sSql As String = String.Empty
        ' ArtBarras and a.Codigo always hold the same value here, because the join requires
        ' a.codigo=b.Artigo.
        sSql = "SELECT b.Codigo as Barras,b.Artigo as ArtBarras,a.* "
        sSql = sSql & "From cBarras as b inner join Artigos as a ON a.codigo=b.Artigo "
        sSql = sSql & " WHERE (b.Codigo = N'" & SqlTexto(sBarras) & "')"
        Dim dt As DataTable
        Dim bd As New Geral.AcessoDados With {.ConectionString = mySession.ConnectionString.ToString}
        dt = bd.DataTable_Get(sSql)
        bd = Nothing
        Return dt
    End Function
    ''' <summary>
    ''' Reads one order line by Id with its article name, in the same column order as LerMovimentos.
    ''' </summary>
    Public Function LerMovimentoById(Id As Int64) As DataTable
        Dim sSql As String = String.Empty
        ' StkDisp and StkPrz are constant 0 here, unlike LerMovimentos which computes them. The
        ' columns exist only so both tables share one layout.
        sSql = "SELECT o.Id,o.Tipo,o.Arm,o.Artigo,a.Nome,o.Quant,o.Unidade,o.PrUnit,o.Desconto,o.CCusto,o.DataEntrega,0 as StkDisp,0 as StkPrz,o.Cotada,o.DocOrcDetalhe"
        sSql = sSql & " FROM isi_STP_Mov_Lin as o Inner join Artigos as a ON a.Codigo=o.Artigo"
        sSql = sSql & " where  o.Id=" & Id & " "
        Dim dt As DataTable
        Dim bd As New Geral.AcessoDados With {.ConectionString = mySession.ConnectionString.ToString}
        dt = bd.DataTable_Get(sSql)
        bd = Nothing
        Return dt
    End Function

    ''' <summary>
    ''' Returns one row with column MaxPedido, the highest header Numero for this Tipo. COALESCE
    ''' gives 0 when that Tipo has no headers; for example, with numbers 3 and 7 present it returns
    ''' 7.
    ''' </summary>
    Public Function LerMaxPedidos(iTipo As Int16) As DataTable
        Dim sSql As String = String.Empty
        sSql = "SELECT  coalesce(max(Numero),0) as MaxPedido  from isi_STP_Mov_Cab where Tipo=" & iTipo & " "
        Dim dt As DataTable
        Dim bd As New Geral.AcessoDados With {.ConectionString = mySession.ConnectionString.ToString}
        dt = bd.DataTable_Get(sSql)
        bd = Nothing
        Return dt
    End Function
    ''' <summary>
    ''' Reads the header that matches both number and type, so the same Numero can exist once per
    ''' Tipo.
    ''' </summary>
    Public Function LerPedidoCab(lPedido As Int64, iTipo As Int16) As DataTable
        Dim sSql As String = String.Empty
        sSql = "SELECT * "
        sSql = sSql & " FROM isi_STP_Mov_Cab as o "
        sSql = sSql & " where  o.Numero=" & lPedido & " and o.Tipo=" & iTipo & ""
        Dim dt As DataTable
        Dim bd As New Geral.AcessoDados With {.ConectionString = mySession.ConnectionString.ToString}
        dt = bd.DataTable_Get(sSql)
        bd = Nothing
        Return dt
    End Function
    ''' <summary>
    ''' Appends one INSERT into isi_STP_Mov_Cab for each row of dtin and executes nothing itself.
    ''' The return is True whatever the rows contained.
    ''' </summary>
    Public Function PreparaPedidoCab_Inserir(dtin As DataTable, ByRef sqlLista As List(Of String)) As Boolean
        Dim sSql As String = String.Empty
        For Each row As DataRow In dtin.Rows
            ' sSql is rebuilt from scratch each pass, so every row yields its own independent
            ' statement in sqlLista.
            sSql = " INSERT INTO isi_STP_Mov_Cab "
            sSql = sSql & " (Numero,Tipo,Data,Estado,Fornecedor,Ref,Anulado,OpNovo,DataNovo,OpUpdate,DataUpdate,Id_Doc,Doc_Seg,DataAprovPI,DataAprovPE,QuemAprovPI,QuemAprovPE,Moeda,AbertoParaOrc)"
            sSql = sSql & " VALUES "
            sSql = sSql & " ( "
            ' Numero, Tipo, Estado and Anulado go in unquoted, so they must hold numeric text.
            ' Data is written as an eight-digit year-month-day literal with no separators, and
            ' text columns become '' when DBNull.
            sSql = sSql & " " & row("Numero") & "," & row("Tipo") & ",'" & Format(row("Data"), "yyyyMMdd") & "'," & row("Estado") & ",'" & SqlTexto(row("Fornecedor")) & "','" & SqlTexto(row("Ref")) & "'," & row("Anulado") & ", "
            ' DataNovo and DataUpdate include the time as HH:mm:ss. Format on these values assumes
            ' they are dates; a DBNull here is not turned into NULL the way the approval dates
            ' below are.
            sSql = sSql & " '" & SqlTexto(row("OpNovo")) & "' ,'" & Format(row("DataNovo"), "yyyyMMdd HH:mm:ss") & "','" & SqlTexto(row("OpUpdate")) & "','" & Format(row("DataUpdate"), "yyyyMMdd HH:mm:ss") & "','" & SqlTexto(row("Id_Doc")) & "','" & SqlTexto(row("Doc_Seg")) & "', "
            ' The two approval dates are the only columns that may be written as SQL NULL; a
            ' DBNull in either becomes the NULL keyword.
            If IsDBNull(row("DataAprovPI")) Then
                sSql = sSql & " Null,"
            Else
                sSql = sSql & " '" & Format(row("DataAprovPI"), "yyyyMMdd") & "',"
            End If
            If IsDBNull(row("DataAprovPE")) Then
                sSql = sSql & " Null,"
            Else
                sSql = sSql & " '" & Format(row("DataAprovPE"), "yyyyMMdd") & "',"
            End If
            ' AbertoParaOrc is always inserted as 0, whatever dtin holds.
            sSql = sSql & " '" & SqlTexto(row("QuemAprovPI")) & "','" & SqlTexto(row("QuemAprovPE")) & "','" & SqlTexto(row("Moeda")) & "',0"
            sSql = sSql & " ) "
            ' The caller's list collects the statements in row order, so the headers are inserted
            ' in the same order when the list runs.
            sqlLista.Add(sSql)
        Next

        Return True
    End Function
    ''' <summary>
    ''' Appends one UPDATE per dtin row. Every statement targets the header given by lPedido and
    ''' iTipo, not the row's own Numero, so several rows would all write to the same header and the
    ''' last one wins.
    ''' </summary>
    Public Function PreparaPedidoCab_Update(dtin As DataTable, ByRef sqlLista As List(Of String), lPedido As Int64, iTipo As Int16) As Boolean
        Dim sSql As String = String.Empty
        For Each row As DataRow In dtin.Rows
            sSql = " Update isi_STP_Mov_Cab "
            ' Tipo is set from the row while the WHERE uses iTipo. A row with a different Tipo
            ' therefore moves the header to that type.
            sSql = sSql & " Set Tipo=" & row("Tipo") & ",Data= '" & Format(row("Data"), "yyyyMMdd") & "', Estado=" & row("Estado") & ",Fornecedor='" & SqlTexto(row("Fornecedor")) & "',Ref='" & SqlTexto(row("Ref")) & "',Anulado=" & row("Anulado") & ",  "
            ' Numero, OpNovo, DataNovo and AbertoParaOrc are not in the SET list, so their stored
            ' values stay unchanged. The DataUpDate lookup finds the DataUpdate column because
            ' DataTable column names are matched without regard to case.
            sSql = sSql & " OpUpdate='" & SqlTexto(row("OpUpdate")) & "',DataUpdate='" & Format(row("DataUpDate"), "yyyyMMdd HH:mm:ss") & "', Id_Doc='" & SqlTexto(row("Id_Doc")) & "',Doc_Seg='" & SqlTexto(row("Doc_Seg")) & "' ,"

            If IsDBNull(row("DataAprovPI")) Then
                sSql = sSql & " DataAprovPI=Null,"
            Else
                sSql = sSql & "DataAprovPI= '" & Format(row("DataAprovPI"), "yyyyMMdd") & "',"
            End If
            If IsDBNull(row("DataAprovPE")) Then
                sSql = sSql & " DataAprovPE=Null,"
            Else
                sSql = sSql & " DataAprovPE='" & Format(row("DataAprovPE"), "yyyyMMdd") & "',"
            End If
            sSql = sSql & " QuemAprovPI='" & SqlTexto(row("QuemAprovPI")) & "',QuemAprovPE='" & SqlTexto(row("QuemAprovPE")) & "',Moeda='" & SqlTexto(row("Moeda")) & "'"
            ' The key comes from the parameters, so dtin does not need a Numero column matching
            ' the header being updated.
            sSql = sSql & " where  Numero=" & lPedido & " and Tipo=" & iTipo & "  "
            sqlLista.Add(sSql)
        Next
        Return True
    End Function
    ''' <summary>
    ''' Lists headers of one Tipo with the date formatted as day-month-year and Estado turned into a
    ''' label by the CASE below.
    ''' </summary>
    Public Function ListaPedidos(iTipo As Int16) As DataTable
        Dim sSql As String = String.Empty
        sSql = "Select  Numero As 'Número', format(Data,'dd-MM-yyyy') as Data, "
        sSql = sSql & " Case Estado When 0 Then 'Ped. Interno'"
        sSql = sSql & " when 1 then 'Ped. Interno-Em Aprovação'"
        sSql = sSql & " when 2 then 'Ped. Interno-Aprovada'"
        sSql = sSql & " when 3 then 'Ped. Interno-Orçamento'"
        sSql = sSql & " when 4 then 'Ped. Encomenda'"
        sSql = sSql & " when 5 then 'Ped. Encomenda-Em Aprovação'"
        sSql = sSql & " when 6 then 'Ped. Encomenda-Aprovado'"
        ' Estado values 0 to 6 each get a label; any other value, such as 7 or -1, falls into this
        ' Else label.
        sSql = sSql & " Else  'Ped. Encomenda-Encomenda'"
        sSql = sSql & " End As Estado"
        sSql = sSql & " From isi_STP_Mov_Cab"
        sSql = sSql & " Where Tipo = " & iTipo & " "
        sSql = sSql & " Order By Numero"
        Dim dt As DataTable
        Dim bd As New Geral.AcessoDados With {.ConectionString = mySession.ConnectionString.ToString}
        dt = bd.DataTable_Get(sSql)
        bd = Nothing
        Return dt
    End Function

    ''' <summary>
    ''' Reads one line by Id, and the line must also belong to order number lPedido; a mismatched
    ''' pair returns an empty table.
    ''' </summary>
    Public Function LerLinhaMovimento(lPedido As Int64, Id As Int64) As DataTable
        Dim sSql As String = String.Empty
        sSql = "SELECT * "
        sSql = sSql & " FROM isi_STP_Mov_Lin as o "
        sSql = sSql & " where  o.Numero=" & lPedido & " and o.Id=" & Id & " "
        Dim dt As DataTable
        Dim bd As New Geral.AcessoDados With {.ConectionString = mySession.ConnectionString.ToString}
        dt = bd.DataTable_Get(sSql)
        bd = Nothing
        Return dt
    End Function
    ''' <summary>
    ''' Appends one INSERT into isi_STP_Mov_Lin for each dtin row. Id is not in the column list, so
    ''' its value is not taken from dtin. The return is always True.
    ''' </summary>
    Public Function PreparaLinhaMovimento_Inserir(dtin As DataTable, ByRef sqlLista As List(Of String)) As Boolean
        Dim sSql As String = String.Empty
        For Each row As DataRow In dtin.Rows
            sSql = " INSERT INTO isi_STP_Mov_Lin "
            sSql = sSql & " (Numero,Tipo,Artigo,Quant,PrUnit,Desconto,Arm,CCusto,Unidade,DataEntrega,Cotada,DocOrcDetalhe)"
            sSql = sSql & " VALUES "
            sSql = sSql & " ( "
            ' Replace turns a decimal comma into a dot so SQL reads the value as a number; for
            ' example, Quant 12,5 becomes 12.5. A value that already uses a dot passes through
            ' unchanged.
            sSql = sSql & " " & row("Numero") & "," & row("Tipo") & ",'" & SqlTexto(row("Artigo")) & "'," & Replace(row("Quant"), ",", ".") & ","
            sSql = sSql & " " & Replace(row("PrUnit"), ",", ".") & "," & Replace(row("Desconto"), ",", ".") & ",'" & SqlTexto(row("Arm")) & "',"
            sSql = sSql & " '" & SqlTexto(row("CCusto")) & "', '" & SqlTexto(row("Unidade")) & "' ,"
            If IsDBNull(row("DataEntrega")) Then
                sSql = sSql & " Null,"
            Else
                sSql = sSql & " '" & Format(row("DataEntrega"), "yyyyMMdd") & "',"
            End If
            ' Cotada is stored as -1 when True and 0 otherwise, matching the -1/0 flag style used
            ' in the Inactivo and ArtouDes filters.
            If row("Cotada") = True Then
                sSql = sSql & " -1,"
            Else
                sSql = sSql & "0,"
            End If
            ' DocOrcDetalhe is set only on insert; PreparaLinhaMovimento_Update leaves it
            ' unchanged.
            sSql = sSql & " '" & SqlTexto(row("DocOrcDetalhe")) & "') "
            sqlLista.Add(sSql)
        Next

        Return True
    End Function
    ''' <summary>
    ''' Appends one UPDATE per dtin row, keyed by the lPedido and Id parameters, so every row
    ''' rewrites the same line. Numero and DocOrcDetalhe are not changed.
    ''' </summary>
    Public Function PreparaLinhaMovimento_Update(dtin As DataTable, ByRef sqlLista As List(Of String), lPedido As Int64, Id As Int64) As Boolean
        Dim sSql As String = String.Empty
        For Each row As DataRow In dtin.Rows
            sSql = " Update isi_STP_Mov_Lin "
            sSql = sSql & " Set  Tipo=" & row("Tipo") & ",Artigo='" & SqlTexto(row("Artigo")) & "',Quant=" & Replace(row("Quant"), ",", ".") & ","
            sSql = sSql & " PrUnit=" & Replace(row("PrUnit"), ",", ".") & ",Desconto=" & Replace(row("Desconto"), ",", ".") & ",Arm='" & SqlTexto(row("Arm")) & "',"
            sSql = sSql & " CCusto='" & SqlTexto(row("CCusto")) & "', Unidade='" & SqlTexto(row("Unidade")) & "',"
            If IsDBNull(row("DataEntrega")) Then
                sSql = sSql & " DataEntrega= Null,"
            Else
                sSql = sSql & " DataEntrega= '" & Format(row("DataEntrega"), "yyyyMMdd") & "',"
            End If
            ' Same True to -1 and False to 0 mapping as the insert, so rows written either way
            ' store the same flag values.
            If row("Cotada") = True Then
                sSql = sSql & " Cotada=-1"
            Else
                sSql = sSql & " Cotada= 0"
            End If
            ' Both key parts come from the parameters; the row's own Numero and Id are ignored.
            sSql = sSql & " where  Numero=" & lPedido & " and Id= " & Id & " "
            sqlLista.Add(sSql)
        Next
        Return True
    End Function
    ''' <summary>
    ''' Appends a DELETE for one line by Id and runs nothing. The line is removed only when the list
    ''' is executed.
    ''' </summary>
    Public Function PreparaApagarMovimento(lIndice As Int64, ByRef sqlLista As List(Of String)) As Boolean
        Dim sSql As String = String.Empty
        ' The number is written inside N'...' quotes, so the database must convert that text to
        ' compare it with Id.
        sSql = "DELETE FROM isi_STP_Mov_Lin WHERE (Id = N'" & lIndice & "')"
        sqlLista.Add(sSql)
        Return True
    End Function

    ''' <summary>
    ''' Reads all lines of one order and type, joined to Artigos to add the article name and two
    ''' stock figures.
    ''' </summary>
    Public Function LerMovimentos(lPedido As Int64, iTipo As Int16) As DataTable
        Dim sSql As String = String.Empty
        ' StkDisp is the article's StDisp. StkPrz adds supplier orders and subtracts client
        ' orders: StDisp 10, TotEncFo 5 and TotEncCl 3 give 12. The inner join leaves out lines
        ' whose article is missing from Artigos.
        sSql = "SELECT o.Id,o.Tipo,o.Artigo,a.Nome ,o.Quant,o.PrUnit,o.Desconto,o.Arm,o.CCusto,o.Unidade,o.DataEntrega,a.StDisp as StkDisp, a.StDisp+a.TotEncFo-a.TotEncCl as StkPrz,o.Cotada,o.DocOrcDetalhe"
        sSql = sSql & " FROM isi_STP_Mov_Lin as o Inner Join Artigos as a ON a.Codigo=o.Artigo"
        sSql = sSql & " where  o.Numero=" & lPedido & " and o.Tipo=" & iTipo & " "
        Dim dt As DataTable
        Dim bd As New Geral.AcessoDados With {.ConectionString = mySession.ConnectionString.ToString}
        dt = bd.DataTable_Get(sSql)
        bd = Nothing
        Return dt
    End Function
    ''' <summary>
    ''' Same pattern as EscreverParametros: dtin and a SELECT scoped to this header's Numero and
    ''' Tipo go to DataTable_Set, and its Boolean is returned.
    ''' </summary>
    Public Function AtualizaPedido(dtin As DataTable, lPedido As Int64, iTipo As Int16) As Boolean
        Dim sSql As String = String.Empty
        Dim blnOK As Boolean = False
        sSql = "SELECT * "
        sSql = sSql & " From isi_STP_Mov_Cab "
        sSql = sSql & " WHERE Numero = " & lPedido & " and Tipo=" & iTipo & " "
        Dim bd As New Geral.AcessoDados With {.ConectionString = mySession.ConnectionString.ToString}
        blnOK = bd.DataTable_Set(dtin, sSql)
        Return blnOK
    End Function
    ''' <summary>
    ''' Gives one row per warehouse that has an ArtArm entry for the article, ordered by warehouse
    ''' code.
    ''' </summary>
    Public Function LerStkArm(sArtigo As String) As DataTable
        Dim sSql As String = String.Empty
        ' Per-warehouse version of the stock sum in LerMovimentos. For example, EXISTENC 8,
        ' ARMENCFO 2 and ARMENCCL 5 give StkPrz 5; the result can be negative.
        sSql = " Select aa.Armazem, ar.Nome ,aa.EXISTENC As StkDisp,aa.EXISTENC+aa.ARMENCFO -aa.ARMENCCL As StkPrz"
        sSql = sSql & " From ARTARM As aa Inner Join ARMAZENS As ar On ar.CODIGO =aa.ARMAZEM "
        sSql = sSql & " Where ARTIGO ='" & SqlTexto(sArtigo) & "'"
        sSql = sSql & " Order by aa.ARMAZEM "
        Dim dt As DataTable
        Dim bd As New Geral.AcessoDados With {.ConectionString = mySession.ConnectionString.ToString}
        dt = bd.DataTable_Get(sSql)
        bd = Nothing
        Return dt
    End Function

    ''' <summary>
    ''' Returns every user that has a row in isi_Utilizadores_EXT, with the columns of both tables.
    ''' The inner join drops users without that extension row.
    ''' </summary>
    Public Function LerUtilizadores() As DataTable
        Dim sSql As String = String.Empty
        sSql = "SELECT u.*,afo.* "
        sSql = sSql & " From isi_Utilizadores as u INNER JOIN isi_Utilizadores_EXT as afo ON u.CodUtil = afo.CodUtil "
        Dim dt As DataTable
        Dim bd As New Geral.AcessoDados With {.ConectionString = mySession.ConnectionString.ToString}
        dt = bd.DataTable_Get(sSql)
        bd = Nothing
        Return dt
    End Function

    ''' <summary>
    ''' Lists headers of one type and state that are not annulled (Anulado = 0), oldest Data first.
    ''' </summary>
    Public Function LerPedidos(iTipo As Int16, iEstado As Int16) As DataTable
        Dim sSql As String = String.Empty
        sSql = "Select  c.Numero,c.Data, c.Ref,c.Fornecedor,coalesce(f.Nome,'') as Nome "
        sSql = sSql & " From isi_STP_Mov_Cab As c"
        ' The left join keeps headers whose Fornecedor has no row in FORNEC; COALESCE then shows
        ' their Nome as ''.
        sSql = sSql & " Left outer Join FORNEC as f ON f.CODIGO=c.Fornecedor"
        sSql = sSql & " where c.Tipo = " & iTipo & " And c.Estado = " & iEstado & " And c.Anulado = 0"
        sSql = sSql & " order by c.Data"
        Dim dt As DataTable
        Dim bd As New Geral.AcessoDados With {.ConectionString = mySession.ConnectionString.ToString}
        dt = bd.DataTable_Get(sSql)
        bd = Nothing
        Return dt
    End Function
    ''' <summary>
    ''' Returns the user and extension columns for one CodUtil; an empty table means the user or its
    ''' extension row is missing.
    ''' </summary>
    Public Function LerPermissoes(sUt As String) As DataTable
        Dim sSql As String = String.Empty
        sSql = "SELECT u.*,afo.* "
        ' The CodUtil filter sits in the join condition. With an inner join this gives the same
        ' rows as putting it in a WHERE clause.
        sSql = sSql & " From isi_Utilizadores as u INNER JOIN isi_Utilizadores_EXT as afo ON afo.CodUtil = u.CodUtil and u.CodUtil='" & SqlTexto(sUt) & "' "
        Dim dt As DataTable
        Dim bd As New Geral.AcessoDados With {.ConectionString = mySession.ConnectionString.ToString}
        dt = bd.DataTable_Get(sSql)
        bd = Nothing
        Return dt
    End Function

    ''' <summary>
    ''' Lists headers that hold a document in Id_Doc but none in Doc_Seg for one supplier, showing
    ''' the number, date and Id_Doc.
    ''' </summary>
    Public Function ListaOrcamentos_Old(sForn As String) As DataTable
        Dim sSql As String = String.Empty
        sSql = "Select  c.Numero As Pedido,c.Data As Data, c.Id_Doc As 'Orç ERP'"
        sSql = sSql & " From isi_STP_Mov_Cab As c"
        ' Id_Doc>'' needs a non-empty value, and Doc_Seg='' needs an empty string; a NULL in
        ' either column excludes the row.
        sSql = sSql & " where c.Anulado = 0 And c.Tipo = 0 And c.Estado = 3 And c.Id_Doc >'' and c.Doc_Seg =''"
        sSql = sSql & " and c.Fornecedor='" & SqlTexto(sForn) & "' "
        Dim dt As DataTable
        Dim bd As New Geral.AcessoDados With {.ConectionString = mySession.ConnectionString.ToString}
        dt = bd.DataTable_Get(sSql)
        bd = Nothing
        Return dt
    End Function

    ''' <summary>
    ''' Reads all header and line columns of one document identified by type, year, series and
    ''' number, in line order.
    ''' </summary>
    Public Function LerLinhasOrcamento(sTp As String, iAno As Int16, sSer As String, lNum As Int64) As DataTable
        Dim sSql As String = String.Empty
        sSql = "Select  * "
        ' The join matches the four key parts (type, year, series, number) so that only this
        ' document's lines are paired with its header.
        sSql = sSql & " From DocGcCab as c inner join DocGcLin as l ON l.TpDocum=c.TpDoc and l.Ano=c.Ano and l.Serie=c.Serie and l.NNumdoc=c.NNumDoc"
        sSql = sSql & " where c.Nvias<>-1"
        ' The document is left out when its header has Nvias -1, and lines with LinAnu other than
        ' 0 are dropped.
        sSql = sSql & " And c.TpDoc='" & SqlTexto(sTp) & "' and c.Ano=" & iAno & " and c.Serie='" & SqlTexto(sSer) & "' and c.NNumdoc=" & lNum & " and l.LinAnu=0"
        sSql = sSql & " order by l.NUMLINHA "
        Dim dt As DataTable
        Dim bd As New Geral.AcessoDados With {.ConectionString = mySession.ConnectionString.ToString}
        dt = bd.DataTable_Get(sSql)
        bd = Nothing
        Return dt
    End Function

    ''' <summary>
    ''' Returns every row and column of Empresa without a filter.
    ''' </summary>
    Public Function LerEmpresa() As DataTable
        Dim sSql As String = String.Empty
        sSql = "Select  * "
        sSql = sSql & " From Empresa "
        Dim dt As DataTable
        Dim bd As New Geral.AcessoDados With {.ConectionString = mySession.ConnectionString.ToString}
        dt = bd.DataTable_Get(sSql)
        bd = Nothing
        Return dt
    End Function
    ''' <summary>
    ''' Finds a supplier by its numeric Numero and returns only Codigo, Nome and Moeda.
    ''' </summary>
    Public Function LerFornecedorbyNumero(lNumero As Int64) As DataTable
        Dim sSql As String = String.Empty
        sSql = "Select  Codigo,Nome,Moeda "
        sSql = sSql & " From Fornec where Numero=" & lNumero & " "
        Dim dt As DataTable
        Dim bd As New Geral.AcessoDados With {.ConectionString = mySession.ConnectionString.ToString}
        dt = bd.DataTable_Get(sSql)
        bd = Nothing
        Return dt
    End Function
    ''' <summary>
    ''' Lists currencies as Código and Descrição, in no set order.
    ''' </summary>
    Public Function ListaMoedas() As DataTable
        Dim sSql As String = String.Empty
        sSql = "Select  Codigo as 'Código',Descr as 'Descrição' "
        sSql = sSql & " From Moedas "
        Dim dt As DataTable
        Dim bd As New Geral.AcessoDados With {.ConectionString = mySession.ConnectionString.ToString}
        dt = bd.DataTable_Get(sSql)
        bd = Nothing
        Return dt
    End Function
    ''' <summary>
    ''' Reads every column of one currency by its Codigo.
    ''' </summary>
    Public Function LerMoeda(sMoeda As String) As DataTable
        Dim sSql As String = String.Empty
        sSql = "Select  * "
        sSql = sSql & " From Moedas where Codigo='" & SqlTexto(sMoeda) & "' "
        Dim dt As DataTable
        Dim bd As New Geral.AcessoDados With {.ConectionString = mySession.ConnectionString.ToString}
        dt = bd.DataTable_Get(sSql)
        bd = Nothing
        Return dt
    End Function
    ''' <summary>
    ''' Reads the isi_STP_PedidosOrc row with this Id; an empty table means there is none.
    ''' </summary>
    Public Function LerPedidosOrc(lIndice As Int64) As DataTable
        Dim sSql As String = String.Empty
        sSql = "Select  * "
        sSql = sSql & " From isi_STP_PedidosOrc where Id=" & lIndice & " "
        Dim dt As DataTable
        Dim bd As New Geral.AcessoDados With {.ConectionString = mySession.ConnectionString.ToString}
        dt = bd.DataTable_Get(sSql)
        bd = Nothing
        Return dt
    End Function
    ''' <summary>
    ''' Builds one INSERT per dtin row into its own list and runs the list in a single
    ''' ExecutaSqlEmTransacao call. The result is that call's Boolean.
    ''' </summary>
    Public Function GravaPedidosOrc(dtin As DataTable) As Boolean
        Dim sSql As String = String.Empty
        Dim blnOk As Boolean = False
        Dim sqlLista As New List(Of String)
        For Each row As DataRow In dtin.Rows
            sSql = " INSERT INTO isi_STP_PedidosOrc "
            sSql = sSql & " (NoPedido,IdDoc,Fornec)"
            sSql = sSql & " VALUES "
            sSql = sSql & " ( "
            ' NoPedido goes in unquoted and must be numeric; IdDoc and Fornec pass through
            ' SqlTexto, so a DBNull is stored as ''.
            sSql = sSql & " " & row("NoPedido") & ",'" & SqlTexto(row("IdDoc")) & "' ,'" & SqlTexto(row("Fornec")) & "'"
            sSql = sSql & " ) "
            sqlLista.Add(sSql)
        Next
        Dim bd As New Geral.AcessoDados With {.ConectionString = mySession.ConnectionString.ToString()}
        blnOk = bd.ExecutaSqlEmTransacao(sqlLista)
        Return blnOk
    End Function
    ''' <summary>
    ''' Lists the quotation links recorded for one supplier, with the supplier's name when it exists
    ''' in Fornec.
    ''' </summary>
    Public Function ListaOrcamentos(sForn As String) As DataTable
        Dim sSql As String = String.Empty
        sSql = "Select  c.NoPedido As Pedido,c.IdDoc As 'Orç ERP',c.Fornec as 'Fornecedor',coalesce(f.Nome,'') as 'Nome Fornecedor'"
        sSql = sSql & " From isi_STP_PedidosOrc As c left outer Join Fornec as f ON f.Codigo=c.Fornec"
        ' NOT EXISTS drops any link whose IdDoc already appears as Id_Doc on some isi_STP_Mov_Cab
        ' header, so a document already attached to an order is not offered again.
        sSql = sSql & " where c.Fornec='" & SqlTexto(sForn) & "' and  not exists (select * from isi_STP_Mov_Cab as cab where cab.Id_Doc =c.IdDoc )"
        Dim dt As DataTable
        Dim bd As New Geral.AcessoDados With {.ConectionString = mySession.ConnectionString.ToString}
        dt = bd.DataTable_Get(sSql)
        bd = Nothing
        Return dt
    End Function
    ''' <summary>
    ''' Lists every quotation link recorded against one order number, with no supplier or usage
    ''' filter.
    ''' </summary>
    Public Function ListaOrcamentosByPedido(lNumero As Int64) As DataTable
        Dim sSql As String = String.Empty
        sSql = "Select  c.NoPedido As Pedido,c.IdDoc As 'Orç ERP',c.Fornec as 'Fornecedor',coalesce(f.Nome,'') as 'Nome Fornecedor'"
        sSql = sSql & " From isi_STP_PedidosOrc As c left outer Join Fornec as f ON f.Codigo=c.Fornec"
        sSql = sSql & " where c.NoPedido=" & lNumero & " "
        Dim dt As DataTable
        Dim bd As New Geral.AcessoDados With {.ConectionString = mySession.ConnectionString.ToString}
        dt = bd.DataTable_Get(sSql)
        bd = Nothing
        Return dt
    End Function
    ''' <summary>
    ''' Lists stored quotation links whose document exists in DOCGCCAB for the given type, series,
    ''' year and party, is not marked CONVERT -1, and has a positive total line quantity.
    ''' </summary>
    Public Function ListaOrcamentos_New(sForn As String, sTp As String, sSe As String, iAno As Int16) As DataTable
        Dim sSql As String = String.Empty
        sSql = " Select cab.NoPedido As Pedido,cab.IdDoc As 'Orç ERP',c.TERCEIRO  as 'Fornecedor',coalesce(f.Nome,'') as 'Nome Fornecedor'"
        sSql = sSql & " From DOCGCCAB As c"
        ' The link is found by rebuilding the document key as text: type X, year N, series S and
        ' number 15 give X/N/S/15. IdDoc must match that exact form, separators included.
        sSql = sSql & " inner Join isi_STP_PedidosOrc As cab On cab.IdDoc =concat(c.Tpdoc,'/',c.Ano,'/', c.Serie,'/',c.NNUMDOC )"
        sSql = sSql & " Left outer Join Fornec as f ON f.Codigo=c.Terceiro"
        sSql = sSql & " where TPDOC ='" & SqlTexto(sTp) & "' and SERIE= '" & SqlTexto(sSe) & "' And ANO = " & iAno & " And TERCEIRO ='" & SqlTexto(sForn) & "'"
        ' CONVERT is a reserved word in T-SQL, so the column name needs square brackets.
        sSql = sSql & " And c.[CONVERT] <> -1"
        ' A document with no lines has a NULL sum, which does not pass >0, so it is left out just
        ' like one whose quantities total zero or less.
        sSql = sSql & " And (select sum(Quant) from DOCGCLIN as l where l.Tpdocum=c.tpdoc And l.Ano=c.Ano And l.serie=c.serie And l.nnumdoc=c.Nnumdoc)>0"
        Dim dt As DataTable
        Dim bd As New Geral.AcessoDados With {.ConectionString = mySession.ConnectionString.ToString}
        dt = bd.DataTable_Get(sSql)
        bd = Nothing
        Return dt
    End Function
    ''' <summary>
    ''' Finds live lines (LinAnu=0) whose origin fields point at one document. cc must hold at least
    ''' four elements, or indexing throws IndexOutOfRangeException.
    ''' </summary>
    Public Function LerGcLinByOrDoc(cc As String()) As DataTable
        Dim sSql As String = String.Empty

        sSql = "Select  * "
        sSql = sSql & " From DocGclin"
        ' The elements are read in order as OrDoc, OrAno, OrSerie and OrNum. Val reads the leading
        ' number of the two numeric parts, so 15 stays 15, 12abc gives 12 and text with no leading
        ' digits gives 0.
        sSql = sSql & " where OrDoc='" & SqlTexto(cc(0)) & "' and OrAno=" & Val(cc(1)) & " and OrSerie='" & SqlTexto(cc(2)) & "' and OrNum= " & Val(cc(3)) & " and LinAnu=0 "
        Dim dt As DataTable
        Dim bd As New Geral.AcessoDados With {.ConectionString = mySession.ConnectionString.ToString}
        dt = bd.DataTable_Get(sSql)
        bd = Nothing
        Return dt
    End Function


End Class
