''' <summary>
''' Builds SQL text for article, price, supplier, barcode, free-field, document-line and lot tables,
''' and runs it through Geral.AcessoDados. Apart from the three private helpers, each method follows
''' the same path: it concatenates a statement, escapes text values with SqlTexto, identifiers with
''' SqlNome or quoted lists with SqlListaTexto, creates a new AcessoDados, copies the connection
''' string from Variaveis.mySession into it, and then calls one of three entry points. Reads use
''' DataTable_Get, table saves use DataTable_Set with a SELECT, and writes use ExecutaSqlEmTransacao
''' with a list of statements. The class holds no fields, so calls share no state and need no order.
''' The LerValores methods build the purchase-help grid: stock, orders and period or yearly totals
''' per article, where an empty filter argument adds no condition.
''' </summary>
Public Class Cl_Dados
    ''' <summary>
    ''' Turns any value into text for a single-quoted SQL literal by doubling each apostrophe, so
    ''' a'b becomes a''b and the server reads it back as a'b. Concatenating with "" first makes
    ''' Nothing come out as an empty string. Callers write the surrounding quotes themselves, with
    ''' or without the N prefix.
    ''' </summary>
    Private Function SqlTexto(ByVal oValor As Object) As String
        Return Replace(CStr(oValor & ""), "'", "''")
    End Function
    ''' <summary>
    ''' Quotes a possibly dotted identifier, such as a column name or a database name, as bracketed
    ''' parts, because identifiers go into the SQL text where a quoted literal cannot. Each
    ''' dot-separated part is trimmed. A part that is already bracketed is unwrapped and its ]]
    ''' unescaped first, so quoted input is not quoted twice. Example: dbo.[Cl]]01] splits into dbo
    ''' and [Cl]]01], which become [dbo] and [Cl]]01], joined as [dbo].[Cl]]01].
    ''' </summary>
    Private Function SqlNome(ByVal sNome As String) As String
        Dim lPartes As New List(Of String)
        For Each sParte As String In Split(sNome, ".")
            Dim sNomeParte As String = Trim(sParte)
            If sNomeParte.Length >= 2 AndAlso sNomeParte.StartsWith("[") AndAlso sNomeParte.EndsWith("]") Then
                sNomeParte = Replace(sNomeParte.Substring(1, sNomeParte.Length - 2), "]]", "]")
            End If
            ' Any ] left in the bare part is doubled before bracketing, which is the escape the
            ' server expects inside [ ]: a]b becomes [a]]b].
            lPartes.Add("[" & Replace(sNomeParte, "]", "]]") & "]")
        Next
        Return String.Join(".", lPartes)
    End Function
    ''' <summary>
    ''' Rebuilds a comma-separated list of text values as single-quoted literals for an IN (...)
    ''' clause, accepting items that are bare, quoted or N-quoted. Each item is trimmed, an N before
    ''' a quote is dropped, enclosing quotes are removed and doubled quotes unescaped, and then
    ''' SqlTexto escapes the item again. Example: RES, 'ENM', N'E''I' becomes 'RES','ENM','E''I'.
    ''' LerENC_Reservas passes its document-type list through here.
    ''' </summary>
    Private Function SqlListaTexto(ByVal sLista As String) As String
        Dim lItens As New List(Of String)
        For Each sParte As String In Split(sLista, ",")
            Dim sItem As String = Trim(sParte)
            ' Dropping only the N leaves 'x' for the quote check that follows, so N'x' and 'x'
            ' give the same output.
            If sItem.StartsWith("N'") Then
                sItem = sItem.Substring(1)
            End If
            If sItem.Length >= 2 AndAlso sItem.StartsWith("'") AndAlso sItem.EndsWith("'") Then
                sItem = Replace(sItem.Substring(1, sItem.Length - 2), "''", "'")
            End If
            ' Every item, however it arrived, leaves with exactly one pair of quotes and its
            ' apostrophes doubled once.
            lItens.Add("'" & SqlTexto(sItem) & "'")
        Next
        Return String.Join(",", lItens)
    End Function
    ''' <summary>
    ''' Returns all columns of the Artigos rows whose Codigo equals sCodigo; a code that matches
    ''' nothing gives a table with no rows.
    ''' </summary>
    Function LerArtigo(ByVal sCodigo As String) As DataTable
        Dim sSql As String = String.Empty
        Dim dtRec As DataTable
        'Query 
        sSql = "SELECT * "
        sSql = sSql & " From Artigos"
        ' The N prefix marks the literal as Unicode text for the server; the value inside is still
        ' escaped by SqlTexto.
        sSql = sSql & " WHERE Codigo = N'" & SqlTexto(sCodigo) & "' "
        ''Pesquisa dados
        Dim objDados As New Geral.AcessoDados()
        ' The connection string is read from the session on every call, so a change to
        ' Variaveis.mySession affects the next query without any reset here.
        objDados.ConectionString = Variaveis.mySession.ConnectionString.ToString
        dtRec = objDados.DataTable_Get(sSql)
        objDados = Nothing
        Return dtRec
    End Function
    ''' <summary>
    ''' iLinha is a Short, so it goes into the SQL as a bare number without quotes; the result is
    ''' the LinPrc rows for that price line.
    ''' </summary>
    Function LerLinhaPreco(ByVal iLinha As Short) As DataTable
        Dim sSql As String = String.Empty
        Dim dtRec As DataTable
        'Query 
        sSql = "Select * from LinPrc where Linha=" & iLinha & " "
        ''Pesquisa dados
        Dim objDados As New Geral.AcessoDados()
        objDados.ConectionString = Variaveis.mySession.ConnectionString.ToString
        dtRec = objDados.DataTable_Get(sSql)
        objDados = Nothing
        Return dtRec
    End Function
    ''' <summary>
    ''' Reads the Precos rows for one article, currency and price line, the same three columns
    ''' GravaPrecos uses in the WHERE of its UPDATE.
    ''' </summary>
    Function LerPrecos(ByVal sArt As String, ByVal sMoeda As String, ByVal iLinha As Short) As DataTable
        Dim sSql As String = String.Empty
        Dim dtRec As DataTable
        'Query 
        sSql = "Select * from Precos where Artigo='" & SqlTexto(sArt) & "' and Moeda='" & SqlTexto(sMoeda) & "' and LinPrc=" & iLinha & " "
        ''Pesquisa dados
        Dim objDados As New Geral.AcessoDados()
        objDados.ConectionString = Variaveis.mySession.ConnectionString.ToString
        dtRec = objDados.DataTable_Get(sSql)
        objDados = Nothing
        Return dtRec
    End Function
    ''' <summary>
    ''' Turns every row of dtIn into one statement, all of them UPDATE when bNovo is False or all of
    ''' them INSERT when it is True. The whole list goes to a single ExecutaSqlEmTransacao call, and
    ''' its Boolean is returned. The flag applies to every row, so new and existing prices cannot be
    ''' mixed in one call. An empty dtIn produces an empty list.
    ''' </summary>
    Function GravaPrecos(ByVal dtIn As DataTable, bNovo As Boolean) As Boolean
        Dim sSql As String = String.Empty
        Dim bRes As Boolean = False
        Dim sSqlList As New List(Of String)
        For Each dtReg As DataRow In dtIn.Rows
            If bNovo = False Then
                sSql = " UPDATE Precos "
                sSql = sSql & " Set Artigo = '" & SqlTexto(dtReg("Artigo")) & "' ,"
                sSql = sSql & " Moeda = '" & SqlTexto(dtReg("Moeda")) & "' ,"
                ' LinPrc is written without quotes, so the row value must convert to numeric text.
                sSql = sSql & " LinPrc = " & dtReg("LinPrc") & " ,"
                ' Dates are written as yyyyMMdd text.
                sSql = sSql & " DatInic = '" & Format(dtReg("DatInic"), "yyyyMMdd") & "' ,"
                ' PVP is turned into text with the current culture, and a comma decimal separator
                ' is swapped for a dot so the server reads a number: 12,50 becomes 12.50. PVPIVA
                ' gets the same treatment.
                sSql = sSql & " PVP = " & Replace(dtReg("PVP"), ",", ".") & " ,"
                sSql = sSql & " PVPIVA = " & Replace(dtReg("PVPIVA"), ",", ".") & " "
                ' The WHERE uses the same row's Artigo, Moeda and LinPrc that the SET writes, so
                ' only DatInic, PVP and PVPIVA can change; the key columns are rewritten with
                ' their own values.
                sSql = sSql & " WHERE Artigo='" & SqlTexto(dtReg("Artigo")) & "' and Moeda= '" & SqlTexto(dtReg("Moeda")) & "' and LinPrc=" & dtReg("LinPrc") & " "
            Else
                ' The column list fixes the order of the VALUES that follow, and DatInic comes
                ' first in it.
                sSql = " INSERT INTO Precos "
                sSql = sSql & " (DatInic,Artigo ,Moeda,LinPrc,PVP, PVPIVA) "
                sSql = sSql & " VALUES "
                sSql = sSql & "('" & Format(dtReg("DatInic"), "yyyyMMdd") & "' ,"
                sSql = sSql & "'" & SqlTexto(dtReg("Artigo")) & "' ,"
                sSql = sSql & "'" & SqlTexto(dtReg("Moeda")) & "' ,"
                sSql = sSql & "'" & SqlTexto(dtReg("LinPrc")) & "' ,"
                sSql = sSql & "'" & Replace(dtReg("PVP"), ",", ".") & "' ,"
                sSql = sSql & "'" & Replace(dtReg("PVPIVA"), ",", ".") & "' )"

            End If
            ' sSql is overwritten at the start of each branch, so every list entry is a complete
            ' statement for exactly one row.
            sSqlList.Add(sSql)
        Next dtReg
        Dim objCnn As New Geral.AcessoDados()
        objCnn.ConectionString = Variaveis.mySession.ConnectionString.ToString
        ' All statements are handed over together; the Boolean returned here is the only success
        ' signal the caller gets.
        bRes = objCnn.ExecutaSqlEmTransacao(sSqlList)
        objCnn = Nothing
        Return bRes
    End Function
    ''' <summary>
    ''' Returns the Fornec rows for one supplier code, all columns.
    ''' </summary>
    Function LerFornecedor(ByVal sCodigo As String) As DataTable
        Dim sSql As String = String.Empty
        Dim dtRec As DataTable
        'Query 
        sSql = "SELECT * "
        sSql = sSql & " From Fornec"
        sSql = sSql & " WHERE Codigo = N'" & SqlTexto(sCodigo) & "' "
        ''Pesquisa dados
        Dim objDados As New Geral.AcessoDados()
        objDados.ConectionString = Variaveis.mySession.ConnectionString.ToString
        dtRec = objDados.DataTable_Get(sSql)
        objDados = Nothing
        Return dtRec
    End Function
    ''' <summary>
    ''' Builds only a SELECT for the Artigos row whose Codigo is sCodigo and hands it to
    ''' DataTable_Set together with dtIn; that SELECT is what the save works against.
    ''' </summary>
    Function GravarArtigo(ByVal dtIn As DataTable, sCodigo As String) As Boolean
        Dim sSql As String = String.Empty
        Dim bRes As Boolean = False


        sSql = "SELECT * "
        sSql = sSql & "From Artigos "
        sSql = sSql & " WHERE (Codigo = N'" & SqlTexto(sCodigo) & "')"

        ''Pesquisa dados
        Dim objCnn As New Geral.AcessoDados()
        objCnn.ConectionString = Variaveis.mySession.ConnectionString.ToString
        ' The Boolean from DataTable_Set is returned unchanged.
        bRes = objCnn.DataTable_Set(dtIn, sSql)

        Return bRes
    End Function
    ''' <summary>
    ''' Returns one row with a single column, Numero, holding the highest article number. On an
    ''' empty Artigos table MAX yields NULL, so the caller gets DBNull there, not 0.
    ''' </summary>
    Function PrxNumeroArtigo() As DataTable
        Dim sSql As String = String.Empty
        Dim dtRec As DataTable
        'Query 
        sSql = "SELECT Max(Numero) as Numero "
        sSql = sSql & " From Artigos"
        ''Pesquisa dados
        Dim objDados As New Geral.AcessoDados()
        objDados.ConectionString = Variaveis.mySession.ConnectionString.ToString
        dtRec = objDados.DataTable_Get(sSql)
        objDados = Nothing
        Return dtRec
    End Function
    ''' <summary>
    ''' Saves dtIn through DataTable_Set against the AjudaCmp rows for one article and supplier
    ''' pair. LerAjudaCompra uses the same WHERE, so both methods work on the same rows. Argument
    ''' order differs between them: article then supplier here, supplier then article in
    ''' LerAjudaCompra.
    ''' </summary>
    Function GravarAjudaCompra(ByVal dtIn As DataTable, ByVal sArt As String, ByVal sForn As String) As Boolean
        Dim sSql As String = String.Empty
        Dim bRes As Boolean = False


        sSql = "SELECT * "
        sSql = sSql & " From AjudaCmp"
        ' Forneced is the AjudaCmp column holding the supplier code; both values are Unicode
        ' literals.
        sSql = sSql & " WHERE Artigo = N'" & SqlTexto(sArt) & "' and Forneced= N'" & SqlTexto(sForn) & "'"

        ''Pesquisa dados
        Dim objCnn As New Geral.AcessoDados()
        objCnn.ConectionString = Variaveis.mySession.ConnectionString.ToString
        bRes = objCnn.DataTable_Set(dtIn, sSql)

        Return bRes
    End Function
    ''' <summary>
    ''' Note the parameter order, supplier before article, which is the reverse of
    ''' GravarAjudaCompra.
    ''' </summary>
    Function LerAjudaCompra(ByVal sForn As String, ByVal sArt As String) As DataTable
        Dim sSql As String = String.Empty
        Dim dtRec As DataTable
        'Query 
        sSql = "SELECT * "
        sSql = sSql & " From AjudaCmp"
        sSql = sSql & " WHERE Artigo = N'" & SqlTexto(sArt) & "' and Forneced= N'" & SqlTexto(sForn) & "'"
        ''Pesquisa dados
        Dim objDados As New Geral.AcessoDados()
        objDados.ConectionString = Variaveis.mySession.ConnectionString.ToString
        dtRec = objDados.DataTable_Get(sSql)
        objDados = Nothing
        Return dtRec
    End Function
    ''' <summary>
    ''' Reads the ClArt free-field row of one article; GravarCamposLivres saves through the same
    ''' WHERE.
    ''' </summary>
    Public Function LerCamposLivres(ByVal sArt As String) As DataTable
        Dim sSql As String = String.Empty
        Dim dtRec As DataTable
        'Query 
        sSql = "SELECT * "
        sSql = sSql & " From ClArt"
        sSql = sSql & " WHERE Codigo = N'" & SqlTexto(sArt) & "' "
        ''Pesquisa dados
        Dim objDados As New Geral.AcessoDados()
        objDados.ConectionString = Variaveis.mySession.ConnectionString.ToString
        dtRec = objDados.DataTable_Get(sSql)
        objDados = Nothing
        Return dtRec
    End Function
    ''' <summary>
    ''' Saves dtIn against the ClArt row of sArt through DataTable_Set, using the same WHERE as
    ''' LerCamposLivres.
    ''' </summary>
    Public Function GravarCamposLivres(ByVal dtIn As DataTable, sArt As String) As Boolean
        Dim sSql As String = String.Empty
        Dim bRes As Boolean = False


        sSql = "SELECT * "
        sSql = sSql & " From ClArt"
        sSql = sSql & " WHERE Codigo = N'" & SqlTexto(sArt) & "' "


        ''Pesquisa dados
        Dim objCnn As New Geral.AcessoDados()
        objCnn.ConectionString = Variaveis.mySession.ConnectionString.ToString
        bRes = objCnn.DataTable_Set(dtIn, sSql)

        Return bRes
    End Function
    ''' <summary>
    ''' Grupos is keyed on Cod rather than Codigo, unlike the article and supplier tables.
    ''' </summary>
    Public Function LerGrupo(ByVal sCodigo As String) As DataTable
        Dim sSql As String = String.Empty
        Dim dtRec As DataTable
        'Query 
        sSql = "SELECT * "
        sSql = sSql & " From Grupos"
        sSql = sSql & " WHERE Cod = N'" & SqlTexto(sCodigo) & "' "
        ''Pesquisa dados
        Dim objDados As New Geral.AcessoDados()
        objDados.ConectionString = Variaveis.mySession.ConnectionString.ToString
        dtRec = objDados.DataTable_Get(sSql)
        objDados = Nothing
        Return dtRec
    End Function
    ''' <summary>
    ''' Looks up a family by code, restricted to a group when sGrp is given. In VB a string compares
    ''' greater than "" only when it has at least one character, and Nothing compares equal to "".
    ''' An empty or Nothing sGrp therefore drops the group condition and can return the same family
    ''' code from several groups.
    ''' </summary>
    Public Function LerFamilia(ByVal sGrp As String, ByVal sFam As String) As DataTable
        Dim sSql As String = String.Empty
        Dim dtRec As DataTable
        'Query 
        sSql = "SELECT * "
        sSql = sSql & " From Familia"
        ' Only the Cod literal carries the N prefix; the group literal is plain text.
        If sGrp > "" Then
            sSql = sSql & " WHERE Cod = N'" & SqlTexto(sFam) & "' and Grupo='" & SqlTexto(sGrp) & "' "
        Else
            sSql = sSql & " WHERE Cod = N'" & SqlTexto(sFam) & "' "
        End If
        ''Pesquisa dados
        Dim objDados As New Geral.AcessoDados()
        objDados.ConectionString = Variaveis.mySession.ConnectionString.ToString
        dtRec = objDados.DataTable_Get(sSql)
        objDados = Nothing
        Return dtRec
    End Function
    ''' <summary>
    ''' Group and family narrow the search only when both are non-empty. With either one missing,
    ''' only the subfamily code is used, so a subfamily code shared by several families can return
    ''' several rows.
    ''' </summary>
    Public Function LerSubFamilia(ByVal sGrp As String, ByVal sFam As String, ByVal sSubFam As String) As DataTable
        Dim sSql As String = String.Empty
        Dim dtRec As DataTable
        'Query 
        sSql = "SELECT * "
        sSql = sSql & " From SubFamil"
        ' And evaluates both sides here, which changes nothing because both are plain string
        ' comparisons.
        If sGrp > "" And sFam > "" Then
            sSql = sSql & " WHERE Cod = N'" & SqlTexto(sSubFam) & "' and Grupo='" & SqlTexto(sGrp) & "' " & " and Familia='" & SqlTexto(sFam) & "' "
        Else
            sSql = sSql & " WHERE Cod = N'" & SqlTexto(sSubFam) & "' "
        End If
        ''Pesquisa dados
        Dim objDados As New Geral.AcessoDados()
        objDados.ConectionString = Variaveis.mySession.ConnectionString.ToString
        dtRec = objDados.DataTable_Get(sSql)
        objDados = Nothing
        Return dtRec
    End Function
    ''' <summary>
    ''' Returns the Unid row whose Cod equals sCodigo.
    ''' </summary>
    Public Function LerUnidade(ByVal sCodigo As String) As DataTable
        Dim sSql As String = String.Empty
        Dim dtRec As DataTable
        'Query 
        sSql = "SELECT * "
        sSql = sSql & " From Unid"
        sSql = sSql & " WHERE Cod = N'" & SqlTexto(sCodigo) & "' "
        ''Pesquisa dados
        Dim objDados As New Geral.AcessoDados()
        objDados.ConectionString = Variaveis.mySession.ConnectionString.ToString
        dtRec = objDados.DataTable_Get(sSql)
        objDados = Nothing
        Return dtRec
    End Function
    ''' <summary>
    ''' In CBarras, Codigo holds the barcode and Artigo holds the article. So sBarras goes to Codigo
    ''' and sCodigo goes to Artigo, crosswise to what the parameter names suggest.
    ''' </summary>
    Public Function LerCodBarras(ByVal sCodigo As String, ByVal sBarras As String) As DataTable
        Dim sSql As String = String.Empty
        Dim dtRec As DataTable
        'Query 
        sSql = "SELECT * "
        sSql = sSql & " From CBarras"
        ' Both conditions are needed because one barcode row is identified by the barcode together
        ' with its article.
        sSql = sSql & " WHERE Codigo = N'" & SqlTexto(sBarras) & "' and Artigo='" & SqlTexto(sCodigo) & "' "
        ''Pesquisa dados
        Dim objDados As New Geral.AcessoDados()
        objDados.ConectionString = Variaveis.mySession.ConnectionString.ToString
        dtRec = objDados.DataTable_Get(sSql)
        objDados = Nothing
        Return dtRec
    End Function
    ''' <summary>
    ''' Uses the same barcode-and-article WHERE as LerCodBarras and passes it with dtIn to
    ''' DataTable_Set.
    ''' </summary>
    Public Function GravarCodBarras(ByVal dtIn As DataTable, sCodigo As String, ByVal sBarras As String) As Boolean
        Dim sSql As String = String.Empty
        Dim bRes As Boolean = False
        sSql = "SELECT * "
        sSql = sSql & "From CBarras "
        sSql = sSql & " WHERE (Codigo = N'" & SqlTexto(sBarras) & "') and Artigo='" & SqlTexto(sCodigo) & "'  "
        ''Pesquisa dados
        Dim objCnn As New Geral.AcessoDados()
        objCnn.ConectionString = Variaveis.mySession.ConnectionString.ToString
        bRes = objCnn.DataTable_Set(dtIn, sSql)

        Return bRes
    End Function
    ''' <summary>
    ''' Sets Imprime to 0 on every CBarras row whose barcode (Codigo) equals sCodigo, whatever the
    ''' article. LerCodBarrasbyImprime selects rows with Imprime -1, so after this call that barcode
    ''' no longer shows up there.
    ''' </summary>
    Public Function LimpaAtiva(ByVal sCodigo As String) As Boolean
        Dim sSql As String = String.Empty
        Dim bRes As Boolean = False


        sSql = " UPDATE CBarras "
        sSql = sSql & " Set Imprime = 0 "
        sSql = sSql & " WHERE Codigo='" & SqlTexto(sCodigo) & "' "
        ' Even a single statement goes through ExecutaSqlEmTransacao in a list, the same write
        ' path the multi-row methods use.
        Dim sSqlList As New List(Of String)
        sSqlList.Add(sSql)
        Dim objCnn As New Geral.AcessoDados()
        objCnn.ConectionString = Variaveis.mySession.ConnectionString.ToString
        bRes = objCnn.ExecutaSqlEmTransacao(sSqlList)
        objCnn = Nothing
        Return bRes
    End Function
    ''' <summary>
    ''' Returns the whole Empresa table, with no filter.
    ''' </summary>
    Public Function LerEmpresa() As DataTable
        Dim sSql As String = String.Empty
        Dim dtRec As DataTable
        'Query 
        sSql = "SELECT * "
        sSql = sSql & " From Empresa"
        ''Pesquisa dados
        Dim objDados As New Geral.AcessoDados()
        objDados.ConectionString = Variaveis.mySession.ConnectionString.ToString
        dtRec = objDados.DataTable_Get(sSql)
        objDados = Nothing
        Return dtRec
    End Function
    ''' <summary>
    ''' Returns the whole ParamApl table, with no filter.
    ''' </summary>
    Public Function LerParamApl() As DataTable
        Dim sSql As String = String.Empty
        Dim dtRec As DataTable
        'Query 
        sSql = "SELECT * "
        sSql = sSql & " From ParamApl"
        ''Pesquisa dados
        Dim objDados As New Geral.AcessoDados()
        objDados.ConectionString = Variaveis.mySession.ConnectionString.ToString
        dtRec = objDados.DataTable_Get(sSql)
        objDados = Nothing
        Return dtRec
    End Function
    ''' <summary>
    ''' Keeps only rows whose Imprime is -1, the value that LimpaAtiva resets to 0.
    ''' </summary>
    Public Function LerCodBarrasbyImprime(ByVal sBarras As String) As DataTable
        Dim sSql As String = String.Empty
        Dim dtRec As DataTable
        'Query 
        sSql = "SELECT * "
        sSql = sSql & " From CBarras"
        sSql = sSql & " WHERE Codigo = N'" & SqlTexto(sBarras) & "' and Imprime=-1 "
        ''Pesquisa dados
        Dim objDados As New Geral.AcessoDados()
        objDados.ConectionString = Variaveis.mySession.ConnectionString.ToString
        dtRec = objDados.DataTable_Get(sSql)
        objDados = Nothing
        Return dtRec
    End Function
    ''' <summary>
    ''' sRegIva has no declared type, so it arrives as Object; SqlTexto accepts any value and
    ''' converts it to text. The literal has no N prefix.
    ''' </summary>
    Public Function LerRgIvaNac(ByVal sRegIva) As DataTable
        Dim sSql As String = String.Empty
        Dim dtRec As DataTable
        'Query 
        sSql = "SELECT * "
        sSql = sSql & " From RgIva"
        sSql = sSql & " WHERE Codigo = '" & SqlTexto(sRegIva) & "' "
        ''Pesquisa dados
        Dim objDados As New Geral.AcessoDados()
        objDados.ConectionString = Variaveis.mySession.ConnectionString.ToString
        dtRec = objDados.DataTable_Get(sSql)
        objDados = Nothing
        Return dtRec
    End Function
    ''' <summary>
    ''' Returns only suppliers with Inactivo 0. The aliases Código and Designação become the column
    ''' names of the returned table, so code that reads it by name must use them with their accents.
    ''' </summary>
    Public Function ListaFornecedores() As DataTable
        Dim sSql As String = String.Empty
        Dim dtRec As DataTable
        sSql = "SELECT Codigo AS Código, "
        sSql = sSql & " Nome AS 'Designação' "
        sSql = sSql & " FROM Fornec where Inactivo=0"
        ''Pesquisa dados
        Dim objDados As New Geral.AcessoDados()
        objDados.ConectionString = Variaveis.mySession.ConnectionString.ToString
        dtRec = objDados.DataTable_Get(sSql)
        objDados = Nothing
        Return dtRec
    End Function
    ''' <summary>
    ''' Same shape as ListaFornecedores for articles with Inactivo 0: columns Código and Designação.
    ''' </summary>
    Public Function ListaArtigos() As DataTable
        Dim sSql As String = String.Empty
        Dim dtRec As DataTable
        sSql = "SELECT Codigo AS Código, "
        sSql = sSql & " Nome AS 'Designação' "
        sSql = sSql & " FROM Artigos where Inactivo=0"
        ''Pesquisa dados
        Dim objDados As New Geral.AcessoDados()
        objDados.ConectionString = Variaveis.mySession.ConnectionString.ToString
        dtRec = objDados.DataTable_Get(sSql)
        objDados = Nothing
        Return dtRec
    End Function
    ''' <summary>
    ''' Returns all warehouses with no activity condition; the second column is named Descrição
    ''' rather than Designação.
    ''' </summary>
    Public Function ListaArmazens() As DataTable
        Dim sSql As String = String.Empty
        Dim dtRec As DataTable
        sSql = "SELECT Codigo AS Código, "
        sSql = sSql & " Nome AS 'Descrição' "
        sSql = sSql & " from Armazens"


        ''Pesquisa dados
        Dim objDados As New Geral.AcessoDados()
        objDados.ConectionString = Variaveis.mySession.ConnectionString.ToString
        dtRec = objDados.DataTable_Get(sSql)
        objDados = Nothing
        Return dtRec
    End Function
    ''' <summary>
    ''' Returns the Armazens row for one warehouse code, all columns.
    ''' </summary>
    Public Function LerArmazem(ByVal sCodigo As String) As DataTable
        Dim sSql As String = String.Empty
        Dim dtRec As DataTable
        'Query 
        sSql = "SELECT * "
        sSql = sSql & " From Armazens"
        sSql = sSql & " WHERE Codigo = N'" & SqlTexto(sCodigo) & "' "
        ''Pesquisa dados
        Dim objDados As New Geral.AcessoDados()
        objDados.ConectionString = Variaveis.mySession.ConnectionString.ToString
        dtRec = objDados.DataTable_Get(sSql)
        objDados = Nothing
        Return dtRec
    End Function
    ''' <summary>
    ''' Lists every group as Código and Descrição, in the order the server returns.
    ''' </summary>
    Public Function ListaGrupos() As DataTable
        Dim sSql As String = String.Empty
        Dim dtRec As DataTable

        sSql = "SELECT Cod AS Código, "
        sSql = sSql & " Descr AS 'Descrição' "
        sSql = sSql & " from Grupos "
        ''Pesquisa dados
        Dim objDados As New Geral.AcessoDados()
        objDados.ConectionString = Variaveis.mySession.ConnectionString.ToString
        dtRec = objDados.DataTable_Get(sSql)
        objDados = Nothing
        Return dtRec

    End Function
    ''' <summary>
    ''' With a group, lists that group's families. Without one, GROUP BY Cod,Descr merges families
    ''' that share both code and description across groups. Example: family F1 with description X in
    ''' groups G1 and G2 gives one row, while different descriptions give two rows.
    ''' </summary>
    Public Function ListaFamilias(ByVal sGrupo As String) As DataTable
        Dim sSql As String = String.Empty
        Dim dtRec As DataTable

        sSql = "SELECT Cod AS Código, "
        sSql = sSql & " Descr AS 'Descrição' "
        sSql = sSql & " from Familia "
        If sGrupo > "" Then
            sSql = sSql & " where Grupo='" & SqlTexto(sGrupo) & "' "
        Else
            ' The GROUP BY is what makes the list unique when no group restricts it.
            sSql = sSql & " group by Cod,Descr"
        End If
        ' The ORDER BY is appended after both branches, so it follows either the WHERE or the
        ' GROUP BY.
        sSql = sSql & " Order by Cod"

        ''Pesquisa dados
        Dim objDados As New Geral.AcessoDados()
        objDados.ConectionString = Variaveis.mySession.ConnectionString.ToString
        dtRec = objDados.DataTable_Get(sSql)
        objDados = Nothing
        Return dtRec

    End Function
    ''' <summary>
    ''' Needs both group and family to filter; otherwise it merges duplicates by code and
    ''' description as ListaFamilias does. There is no ORDER BY, so the row order is left to the
    ''' server.
    ''' </summary>
    Public Function ListaSubFamilias(ByVal sGrupo As String, sFam As String) As DataTable
        Dim sSql As String = String.Empty
        Dim dtRec As DataTable

        sSql = "SELECT Cod AS Código, "
        sSql = sSql & " Descr AS 'Descrição' "
        sSql = sSql & " from SubFamil "
        If sGrupo > "" And sFam > "" Then
            sSql = sSql & " where Grupo ='" & SqlTexto(sGrupo) & "' and Familia='" & SqlTexto(sFam) & "' "
        Else
            sSql = sSql & " Group by Cod,Descr"
        End If

        ''Pesquisa dados
        Dim objDados As New Geral.AcessoDados()
        objDados.ConectionString = Variaveis.mySession.ConnectionString.ToString
        dtRec = objDados.DataTable_Get(sSql)
        objDados = Nothing
        Return dtRec

    End Function
    ''' <summary>
    ''' Builds one row per article with ArtOuDes 0 and Inactivo 0. Each row holds stock, customer
    ''' and supplier orders, projected stock, last purchase and sale dates, minimum stock and two
    ''' sales totals, plus constant columns. sArm switches every stock figure from the article
    ''' totals to that warehouse's ArtArm row. Group, family and subfamily narrow only in that
    ''' nested order, so a family given without a group is ignored.
    ''' </summary>
    Public Function LerValores(ByVal sPrArt As String, ByVal sUltArt As String, ByVal sForn As String, ByVal sGrupo As String, sFam As String, ByVal sSubFam As String, ByVal sArm As String, ByVal sDataIn As String, ByVal sDataFin As String, sCampoLivre As String, ByVal iOpcaoControl As Short) As DataTable
        Dim sSql As String = String.Empty
        Dim dtRec As DataTable
        ' The free-field name is pasted into the SQL as a column identifier, so it is bracketed by
        ' SqlNome rather than quoted; every later use of sCampoLivre relies on this reassignment.
        If sCampoLivre > "" Then sCampoLivre = SqlNome(sCampoLivre)
        sSql = " Select  a.Codigo,a.Nome,a.StDisp,"
        If sArm > "" Then

            ' The outer join leaves the ArtArm values NULL for articles with no row in that
            ' warehouse; coalesce reads them as 0.
            sSql = sSql & " coalesce(ar.Existenc,0) as 'StkTotal',Coalesce(ar.ArmEncCl,0) as 'ENC',coalesce(ar.ArmEncFo, 0) As 'ENF',"
            ' StkPrev is stock plus supplier orders minus customer orders: Existenc 10, ArmEncFo 5
            ' and ArmEncCl 20 give -5.
            sSql = sSql & " coalesce(ar.Existenc, 0)+coalesce(ar.ArmEncFo,0)-Coalesce(ar.ArmEncCl,0) As 'StkPrev',"
            sSql = sSql & " ar.DtUltCp as 'UltimaCompra',ar.DtSaid as 'UltimaVenda',"
            sSql = sSql & " coalesce(ar.StcMinAr,0) as 'StkMin',"
        Else
            sSql = sSql & " a.StDisp As 'StkTotal',coalesce(a.TotEncCl,0) as 'ENC',coalesce(a.TotEncFo,0) as 'ENF',"
            sSql = sSql & " a.StDisp+coalesce(a.TotEncFo,0)-coalesce(a.TotEncCl,0) as 'StkPrev',"
            sSql = sSql & " a.DtUltCp as 'UltimaCompra',a.DtSaid as 'UltimaVenda',"
            sSql = sSql & " coalesce(a.StMin, 0) as 'StkMin',"
        End If
        ' The sign factor is -(|TPTERC - tpfstc| * 2 - 1). With TPTERC 2, a tpfstc of 2 gives
        ' -(0*2-1) = 1 and a tpfstc of 1 gives -(1*2-1) = -1, so lines of the second kind are
        ' subtracted from the sum.
        sSql = sSql & " coalesce((Select sum(lv.Quant * ((ABS(cv.TPTERC - cv.tpfstc) * 2 - 1) * -1))"
        sSql = sSql & " From DocGcCab As cv "
        sSql = sSql & " inner Join DocGcLin as lv ON lv.Tpdocum=cv.Tpdoc And lv.NNUMDOC =cv.NNumdoc And lv.Serie=cv.Serie And lv.Ano=cv.Ano "
        ' Only headers with nvias other than -1, Tpterc 2, Areag 4 and Natconta 1 count.
        ' lv.Artigo=a.Codigo makes this a correlated subquery evaluated for each article.
        sSql = sSql & " where cv.nvias <> -1 And cv.Tpterc = 2 And cv.Areag = 4 And cv.Natconta = 1 and lv.Artigo=a.Codigo"
        ' CONVERT style 102 reads the date text as yyyy.mm.dd, so sDataIn and sDataFin must come
        ' in that form; both bounds are inclusive.
        sSql = sSql & " And cv.Data >= Convert(DateTime, '" & SqlTexto(sDataIn) & "', 102) and  cv.Data <= Convert(DateTime, '" & SqlTexto(sDataFin) & "', 102)),0) as VendasPeriodo, "
        sSql = sSql & " Coalesce((Select sum(lv.Quant * ((ABS(cv.TPTERC - cv.tpfstc) * 2 - 1) * -1))"
        sSql = sSql & " From DocGcCab As cv "
        sSql = sSql & " inner Join DocGcLin as lv ON lv.Tpdocum=cv.Tpdoc And lv.NNUMDOC =cv.NNumdoc And lv.Serie=cv.Serie And lv.Ano=cv.Ano "
        sSql = sSql & " where cv.nvias <> -1 And cv.Tpterc = 2 And cv.Areag = 4 And cv.Natconta = 1  and lv.Artigo=a.Codigo"
        ' VendasAno uses the server's current year, not the period dates passed in.
        sSql = sSql & " And cv.ano = Year(getdate())),0) As VendasAno, "
        ' These constant columns give the returned table its numeric and text slots, all starting
        ' at 0 or empty; no stored data feeds them.
        sSql = sSql & " 0.0 As Media,'' as UltEncForn,a.QtMinCom as QtdEmb, 0.0 as QtdCalc, 0.0 as PrUnit,0.0 as QtdEnc,0.0 as Valor "
        If sCampoLivre > "" Then
            ' ControlN is the chosen free field, with NULL or a missing ClArt row read as 0.
            sSql = sSql & " ,Coalesce(cl." & sCampoLivre & ",0) as ControlN ,"
        Else
            sSql = sSql & " , 0 as ControlN ,"
        End If
        ' With no supplier argument, each row shows the article's own supplier. With one, every
        ' row shows sForn, and the supplier does not restrict which articles are returned.
        If sForn = "" Then
            sSql = sSql & " a.Fornec as Fornecedor"
        Else
            sSql = sSql & " '" & SqlTexto(sForn) & "' as Fornecedor"
        End If
        sSql = sSql & " From Artigos As a "
        If sArm > "" Then
            sSql = sSql & " Left outer join ArtArm As ar On ar.ARTIGO =a.Codigo And ar.Armazem='" & SqlTexto(sArm) & "' "
        End If
        ' ClArt is joined whether or not a free field is chosen; the outer join keeps articles
        ' that have no free-field row.
        sSql = sSql & " Left outer Join ClArt as cl ON cl.Codigo=a.Codigo"
        sSql = sSql & " where a.ArtOuDes = 0 and a.Inactivo=0 "

        If sGrupo > "" Then
            sSql = sSql & " and a.Grupo='" & SqlTexto(sGrupo) & "' "
            If sFam > "" Then
                sSql = sSql & " and a.Familia='" & SqlTexto(sFam) & "' "
                If sSubFam > "" Then
                    sSql = sSql & " and a.SubFamil='" & SqlTexto(sSubFam) & "' "
                End If
            End If
        End If
        ' Once either bound is set, both comparisons are added and an empty bound is compared as
        ' ''. Callers set both bounds to get a range.
        If sPrArt > "" Or sUltArt > "" Then
            sSql = sSql & " and a.Codigo>='" & SqlTexto(sPrArt) & "' and a.Codigo<='" & SqlTexto(sUltArt) & "' "
        End If
        If sCampoLivre > "" Then
            ' iOpcaoControl 0 keeps only articles whose free field is -1, and 1 keeps those at 0
            ' or missing; any other value leaves the free field unfiltered.
            If iOpcaoControl = 0 Then
                sSql = sSql & " and Coalesce(cl." & sCampoLivre & ",0)=-1"
            End If
            If iOpcaoControl = 1 Then
                sSql = sSql & " and Coalesce(cl." & sCampoLivre & ",0)=0"
            End If
        End If

        ''Pesquisa dados
        Dim objDados As New Geral.AcessoDados()
        objDados.ConectionString = Variaveis.mySession.ConnectionString.ToString
        dtRec = objDados.DataTable_Get(sSql)
        objDados = Nothing
        Return dtRec
    End Function
    ''' <summary>
    ''' Extended grid query. Besides the columns of LerValores, it brings the AjudaCmp reference,
    ''' abbreviation, observations, period and yearly purchases, the last supplier-side document
    ''' line, net weight and supplier name, and it adds a stock condition chosen by iOp. Totals come
    ''' from grouped derived tables joined per article, and per warehouse when sArm is set, rather
    ''' than from correlated subqueries. Period totals can add lines from the database named by
    ''' sBDHistorica.
    ''' </summary>
    Public Function LerValores_New(ByVal sPrArt As String, ByVal sUltArt As String, ByVal sForn As String, ByVal sGrupo As String, sFam As String, ByVal sSubFam As String, ByVal sArm As String, ByVal sDataIn As String, ByVal sDataFin As String, sCampoLivre As String, ByVal iOpcaoControl As Short, ByVal iOp As Short, sVersao As String, sBDHistorica As String) As DataTable
        Dim sSql As String = String.Empty
        Dim dtRec As DataTable
        ' Both names go into the SQL as identifiers, the free-field column and the historical
        ' database prefix, so both are bracketed with SqlNome.
        If sCampoLivre > "" Then sCampoLivre = SqlNome(sCampoLivre)
        If sBDHistorica > "" Then sBDHistorica = SqlNome(sBDHistorica)
        sSql = " Select  a.Codigo,aj.RefArt as VCodigo,a.Nome,a.Abrev,a.Observ,"
        If sArm > "" Then
            ' ENCR and ENCS start at 0.0. In the warehouse case StkTotal is the warehouse stock,
            ' while StDisp still carries the article-wide figure.
            sSql = sSql & " StkTotal=coalesce(ar.Existenc,0) ,a.StDisp,ENC=Coalesce(ar.ArmEncCl,0) ,0.0 as 'ENCR',0.0 as 'ENCS',ENF=coalesce(ar.ArmEncFo, 0) ,"
            sSql = sSql & " coalesce(ar.Existenc, 0)+coalesce(ar.ArmEncFo,0)-Coalesce(ar.ArmEncCl,0) As 'StkPrev',"
            sSql = sSql & " ar.DtUltCp as 'UltimaCompra',ar.DtSaid as 'UltimaVenda',"
            sSql = sSql & " StkMin=coalesce(ar.StcMinAr,0) ,"
        Else
            ' Without a warehouse, StkTotal is the article stock, StDisp.
            sSql = sSql & " a.StDisp As 'StkTotal',a.StDisp,coalesce(a.TotEncCl,0) as 'ENC',0.0 as 'ENCR',0.0 as 'ENCS',coalesce(a.TotEncFo,0) as 'ENF',"
            sSql = sSql & " a.StDisp+coalesce(a.TotEncFo,0)-coalesce(a.TotEncCl,0) as 'StkPrev',"
            sSql = sSql & " a.DtUltCp as 'UltimaCompra',a.DtSaid as 'UltimaVenda',"
            sSql = sSql & " coalesce(a.StMin, 0) as 'StkMin',"
        End If
        ' ISNULL turns a missing aggregate row, meaning an article with no matching lines, into 0.
        sSql = sSql & " ISNULL(vp.VendasPeriodo, 0) as VendasPeriodo,"
        sSql = sSql & " ISNULL(va.VendasAno, 0) as VendasAno,"
        sSql = sSql & " ISNULL(cp.ComprasPeriodo, 0) as ComprasPeriodo,"
        sSql = sSql & " ISNULL(ca.ComprasAno, 0) as ComprasAno,"
        sSql = sSql & " 0.0 As Media,"
        ' UltEncForn takes the newest line by l.DATA for this article whose document type has
        ' AREAG 2 and ENTIDADE 1 and whose LinAnu is 0. It is formatted as
        ' TpDocum/Ano/Serie/NNumdoc/Numlinha and is NULL when no such line exists.
        sSql = sSql & " UltEncForn = (Select TOP (1) concat(l.TpDocum,'/',l.Ano,'/',l.Serie,'/',l.NNumdoc,'/',l.Numlinha) FROM DOCGCLIN l WITH (NoLock) INNER JOIN TPDOC t WITH (NoLock) ON l.TPDOCUM = t.CODIGO WHERE l.ARTIGO = a.CODIGO  AND t.AREAG = 2 AND t.ENTIDADE = 1 AND l.LinAnu = 0 ORDER BY l.DATA DESC),"
        sSql = sSql & " a.QtMinCom as QtdEmb, 0.0 as QtdCalc, 0.0 as PrUnit,0.0 as QtdEnc,0.0 as Valor,0.0 as ValorEnc,a.PesoLiq as Peso "
        If sCampoLivre > "" Then
            sSql = sSql & " ,Coalesce(cl." & sCampoLivre & ",0) as ControlN ,"
        Else
            sSql = sSql & " , 0 as ControlN ,"
        End If
        If sForn = "" Then
            sSql = sSql & " a.Fornec as Fornecedor,"
        Else
            sSql = sSql & " '" & SqlTexto(sForn) & "' as Fornecedor,"
        End If
        sSql = sSql & " f.Nome as NomeFornec"
        sSql = sSql & " From Artigos As a "
        ' AjudaCmp is matched on the article's own supplier, a.Fornec, not on sForn, so VCodigo
        ' comes from the default supplier's entry even when sForn is given.
        sSql = sSql & " Left outer join AjudaCmp as aj ON aj.Artigo=a.Codigo and aj.Forneced=a.Fornec"
        If sArm > "" Then
            sSql = sSql & " Left outer join ArtArm As ar  With (NoLock) On ar.ARTIGO =a.Codigo And ar.Armazem='" & SqlTexto(sArm) & "' "
        End If
        sSql = sSql & " Left outer Join ClArt as cl  WITH (NoLock) ON cl.Codigo=a.Codigo"
        ' The f join follows the same supplier choice as the Fornecedor column, so NomeFornec
        ' names whichever supplier that column shows.
        If sForn = "" Then
            sSql = sSql & " Left outer Join Fornec as f  WITH (NoLock) ON f.Codigo=a.Fornec"
        Else
            sSql = sSql & " Left outer Join Fornec as f  WITH (NoLock) ON f.Codigo='" & SqlTexto(sForn) & "'"
        End If

        'Pesquisam por Periodo 
        sSql = sSql & " Left outer JOIN"
        If sArm > "" Then
            ' Each derived table first signs every line and then sums per article, or per article
            ' and warehouse when sArm is set.
            sSql = sSql & " (SELECT ls.Artigo, ls.Armazem, VendasPeriodo = SUM(ls.VendasPeriodo)"
        Else
            sSql = sSql & " (SELECT ls.Artigo, VendasPeriodo = SUM(ls.VendasPeriodo)"
        End If
        sSql = sSql & " FROM"
        ' For period sales a TPFSTC of 1 negates QTDORIG: lines of 10 and 4 plus a TPFSTC-1 line
        ' of 3 give 10 + 4 - 3 = 11. WITH (NoLock) reads without waiting for locks, so uncommitted
        ' changes can be included.
        sSql = sSql & " (SELECT l.ARTIGO, l.ARMAZEM, VENDASPERIODO = (CASE t.TPFSTC WHEN 1 THEN l.QTDORIG * (- 1) ELSE l.QTDORIG END)"
        sSql = sSql & " From DOCGCLIN l WITH (NoLock) INNER Join TPDOC t WITH (NoLock) ON l.TPDOCUM = t.CODIGO"
        sSql = sSql & " Where (l.DATA BETWEEN Convert(DateTime, '" & SqlTexto(sDataIn) & "', 102) AND Convert(DateTime, '" & SqlTexto(sDataFin) & "', 102)) AND (l.MovStc <> 0) AND (l.LinAnu = 0) AND ((t.AREAG = 4 AND t.ENTIDADE = 2 AND t.NATCONTA = 1) )"
        ' With sBDHistorica set, the same selection from that database's DOCGCLIN is appended with
        ' UNION ALL, which keeps every line from both sources.
        If sBDHistorica > "" Then
            sSql = sSql & " Union all"
            sSql = sSql & " SELECT l.ARTIGO, l.ARMAZEM, VENDASPERIODO = (CASE t.TPFSTC WHEN 1 THEN l.QTDORIG * (- 1) ELSE l.QTDORIG END)"
            ' Only DOCGCLIN is taken from the historical database; TPDOC is still read from the
            ' current one to classify those lines.
            sSql = sSql & " From " & sBDHistorica & ".dbo.DOCGCLIN l WITH (NoLock) INNER Join TPDOC t WITH (NoLock) ON l.TPDOCUM = t.CODIGO"
            sSql = sSql & " Where (l.DATA BETWEEN Convert(DateTime, '" & SqlTexto(sDataIn) & "', 102) AND Convert(DateTime, '" & SqlTexto(sDataFin) & "', 102)) AND (l.MovStc <> 0) AND (l.LinAnu = 0) AND ((t.AREAG = 4 AND t.ENTIDADE = 2 AND t.NATCONTA = 1) )"
        End If
        sSql = sSql & " ) ls"
        If sArm > "" Then
            sSql = sSql & " GROUP BY ls.ARTIGO, ls.ARMAZEM"
            ' With a warehouse, the totals are matched on ar.ARMAZEM as well, so only that
            ' warehouse's lines count.
            sSql = sSql & " ) vp ON a.Codigo = vp.ARTIGO  And ar.ARMAZEM = vp.ARMAZEM"
        Else
            sSql = sSql & " GROUP BY ls.ARTIGO"
            sSql = sSql & " ) vp ON a.Codigo = vp.ARTIGO "
        End If

        'Pesquisa por Ano
        sSql = sSql & " Left outer JOIN"
        If sArm > "" Then
            sSql = sSql & "  (SELECT ls.Artigo, ls.Armazem, VendasAno = SUM(ls.VENDASANO)"
        Else
            sSql = sSql & "  (SELECT ls.Artigo, VendasAno = SUM(ls.VENDASANO)"
        End If
        sSql = sSql & " FROM"
        sSql = sSql & " (SELECT l.ARTIGO, l.ARMAZEM, VENDASANO = CASE t.TPFSTC WHEN 1 THEN l.QTDORIG * (- 1) ELSE l.QTDORIG END"
        sSql = sSql & " From DOCGCLIN l WITH (NoLock) INNER Join TPDOC t WITH (NoLock) ON l.TPDOCUM = t.CODIGO"
        ' Yearly sales compare l.Ano with the server year, skip the MovStc condition that the
        ' period totals apply, and never read the historical database.
        sSql = sSql & " Where l.Ano = Year(getdate()) And (l.LinAnu = 0) And t.AREAG = 4 And t.ENTIDADE = 2 And t.NATCONTA = 1"
        sSql = sSql & " ) ls"
        If sArm > "" Then
            sSql = sSql & " GROUP BY ls.ARTIGO, ls.ARMAZEM"
            sSql = sSql & " ) va ON a.Codigo = va.ARTIGO And ar.ARMAZEM = va.ARMAZEM"
        Else
            sSql = sSql & " GROUP BY ls.ARTIGO"
            sSql = sSql & " ) va ON a.Codigo = va.ARTIGO "
        End If

        'Pesquisa por Compras Ano
        sSql = sSql & " Left outer JOIN"
        If sArm > "" Then
            sSql = sSql & "  (SELECT ls.Artigo, ls.Armazem, ComprasAno = SUM(ls.COMPRASANO)"
        Else
            sSql = sSql & "  (SELECT ls.Artigo, ComprasAno = SUM(ls.COMPRASANO)"
        End If
        sSql = sSql & " FROM"
        ' For purchases the negated TPFSTC value is 2 rather than 1, and ENTIDADE is 1 instead of
        ' 2.
        sSql = sSql & " (SELECT l.ARTIGO, l.ARMAZEM, COMPRASANO = CASE t.TPFSTC WHEN 2 THEN l.QTDORIG * (- 1) ELSE l.QTDORIG END"
        sSql = sSql & " From DOCGCLIN l WITH (NoLock) INNER Join TPDOC t WITH (NoLock) ON l.TPDOCUM = t.CODIGO"
        sSql = sSql & " Where l.Ano = Year(getdate()) And (l.LinAnu = 0) And t.AREAG = 4 And t.ENTIDADE = 1 And t.NATCONTA = 1"
        sSql = sSql & " ) ls"
        If sArm > "" Then
            sSql = sSql & " GROUP BY ls.ARTIGO, ls.ARMAZEM"
            sSql = sSql & " ) ca ON a.Codigo = ca.ARTIGO And ar.ARMAZEM = ca.ARMAZEM"
        Else
            sSql = sSql & " GROUP BY ls.ARTIGO"
            sSql = sSql & " ) ca ON a.Codigo = ca.ARTIGO "
        End If

        'Pesquisa por Compras Periodo
        sSql = sSql & " Left outer JOIN"
        If sArm > "" Then
            sSql = sSql & " (SELECT ls.Artigo, ls.Armazem, ComprasPeriodo = SUM(ls.ComprasPeriodo)"
        Else
            sSql = sSql & " (SELECT ls.Artigo, ComprasPeriodo = SUM(ls.ComprasPeriodo)"
        End If
        sSql = sSql & " FROM"
        sSql = sSql & " (SELECT l.ARTIGO, l.ARMAZEM, COMPRASPERIODO = (CASE t.TPFSTC WHEN 2 THEN l.QTDORIG * (- 1) ELSE l.QTDORIG END)"
        sSql = sSql & " From DOCGCLIN l WITH (NoLock) INNER Join TPDOC t WITH (NoLock) ON l.TPDOCUM = t.CODIGO"
        sSql = sSql & " Where (l.DATA BETWEEN Convert(DateTime, '" & SqlTexto(sDataIn) & "', 102) AND Convert(DateTime, '" & SqlTexto(sDataFin) & "', 102)) AND (l.MovStc <> 0) AND (l.LinAnu = 0) AND ((t.AREAG = 4 AND t.ENTIDADE = 1 AND t.NATCONTA = 1) )"
        If sBDHistorica > "" Then
            sSql = sSql & " Union all"
            sSql = sSql & " SELECT l.ARTIGO, l.ARMAZEM, COMPRASPERIODO = (CASE t.TPFSTC WHEN 2 THEN l.QTDORIG * (- 1) ELSE l.QTDORIG END)"
            sSql = sSql & " From " & sBDHistorica & ".dbo.DOCGCLIN l WITH (NoLock) INNER Join TPDOC t WITH (NoLock) ON l.TPDOCUM = t.CODIGO"
            sSql = sSql & " Where (l.DATA BETWEEN Convert(DateTime, '" & SqlTexto(sDataIn) & "', 102) AND Convert(DateTime, '" & SqlTexto(sDataFin) & "', 102)) AND (l.MovStc <> 0) AND (l.LinAnu = 0) AND ((t.AREAG = 4 AND t.ENTIDADE = 1 AND t.NATCONTA = 1) )"
        End If
        sSql = sSql & " ) ls"
        If sArm > "" Then
            sSql = sSql & " GROUP BY ls.ARTIGO, ls.ARMAZEM"
            sSql = sSql & " ) cp ON a.Codigo = cp.ARTIGO  And ar.ARMAZEM = cp.ARMAZEM"
        Else
            sSql = sSql & " GROUP BY ls.ARTIGO"
            sSql = sSql & " ) cp ON a.Codigo = cp.ARTIGO "
        End If

        ' Unlike LerValores, the warehouse condition is repeated in the WHERE. This turns the
        ' ArtArm outer join into a filter: articles with no row in that warehouse are left out.
        sSql = sSql & " where a.ArtOuDes = 0 and a.Inactivo=0 "
        If sArm > "" Then
            sSql = sSql & " And ar.Armazem='" & SqlTexto(sArm) & "'"
            ' Version B also keeps only ArtArm rows whose Local is 'S'.
            If sVersao = "B" Then
                sSql = sSql & " and ar.Local='S' "
            End If
        End If
        If sGrupo > "" Then
            sSql = sSql & " and a.Grupo='" & SqlTexto(sGrupo) & "' "
            If sFam > "" Then
                sSql = sSql & " and a.Familia='" & SqlTexto(sFam) & "' "
                If sSubFam > "" Then
                    sSql = sSql & " and a.SubFamil='" & SqlTexto(sSubFam) & "' "
                End If
            End If
        Else
            ' Without a group, family and subfamily still filter on their own. With a group but no
            ' family, a subfamily is ignored.
            If sFam > "" Then
                sSql = sSql & " and a.Familia='" & SqlTexto(sFam) & "' "
                If sSubFam > "" Then
                    sSql = sSql & " and a.SubFamil='" & SqlTexto(sSubFam) & "' "
                End If
            Else
                If sSubFam > "" Then
                    sSql = sSql & " and a.SubFamil='" & SqlTexto(sSubFam) & "' "
                End If
            End If
        End If
        If sPrArt > "" Or sUltArt > "" Then
            sSql = sSql & " and a.Codigo>='" & SqlTexto(sPrArt) & "' and a.Codigo<='" & SqlTexto(sUltArt) & "' "
        End If

        If sCampoLivre > "" Then
            If iOpcaoControl = 0 Then
                sSql = sSql & " and Coalesce(cl." & sCampoLivre & ",0)=-1"
            End If
            If iOpcaoControl = 1 Then
                sSql = sSql & " and Coalesce(cl." & sCampoLivre & ",0)=0"
            End If
        End If

        ' iOp picks a stock condition. Take stock 10, supplier orders 5, customer orders 20 and
        ' minimum 4: iOp 0 keeps the article (15 < 20), 1 drops it (15 > 4), and 2 keeps it (15 -
        ' 20 = -5 <= 4). Any other iOp adds no condition.
        If sArm > "" Then
            Select Case iOp
                Case 0 'Dá encomenda Fornecedor
                    sSql = sSql & " and (coalesce(ar.Existenc,0)+Coalesce(ar.ArmEncFo,0))<coalesce(ar.ArmEncCl, 0)"
                Case 1 'Stk Prev <= Stk Min
                    sSql = sSql & " and (coalesce(ar.Existenc,0)+Coalesce(ar.ArmEncFo,0))<=coalesce(ar.StcMinAr,0)"
                Case 2 'Stk Prev Deduz Enc Clientes<= Stk Min
                    sSql = sSql & " and (coalesce(ar.Existenc,0)+Coalesce(ar.ArmEncFo,0)-coalesce(ar.ArmEncCl, 0))<=coalesce(ar.StcMinAr,0)"
            End Select
        Else
            ' These are the same conditions applied to the article-wide StDisp, TotEncFo, TotEncCl
            ' and StMin.
            Select Case iOp
                Case 0 'Dá encomenda Fornecedor
                    sSql = sSql & " and (a.StDisp+coalesce(a.TotEncFo,0))<coalesce(a.TotEncCl, 0)"
                Case 1 'Stk Prev <= Stk Min
                    sSql = sSql & " and (a.StDisp+coalesce(a.TotEncFo,0))<=coalesce(a.StMin, 0)"
                Case 2 'Stk Prev Deduz Enc Clientes<= Stk Min
                    sSql = sSql & " and (a.StDisp+coalesce(a.TotEncFo,0)-coalesce(a.TotEncCl,0))<=coalesce(a.StMin, 0)"
            End Select
        End If
        ' Rows come back ordered by article code, which LerValores does not guarantee.
        sSql = sSql & " Order by a.Codigo "
        ''Pesquisa dados
        Dim objDados As New Geral.AcessoDados()
        objDados.ConectionString = Variaveis.mySession.ConnectionString.ToString
        dtRec = objDados.DataTable_Get(sSql)
        objDados = Nothing
        Return dtRec
    End Function
    ''' <summary>
    ''' Variant of LerValores_New shaped for two order quantities per article. QtdEnc_1/2,
    ''' QtdCalc_1/2 and Valor_1/2 all start at 0, and the row also carries maximum stock, a Desconto
    ''' column and ClArt's Cl06 as CLivre. It has no version switch, no AjudaCmp or supplier-name
    ''' join, and no warehouse condition in its WHERE.
    ''' </summary>
    Public Function LerValores_New_VC(ByVal sPrArt As String, ByVal sUltArt As String, ByVal sForn As String, ByVal sGrupo As String, sFam As String, ByVal sSubFam As String, ByVal sArm As String, ByVal sDataIn As String, ByVal sDataFin As String, sCampoLivre As String, ByVal iOpcaoControl As Short, ByVal iOp As Short, sBDHistorica As String) As DataTable
        Dim sSql As String = String.Empty
        Dim dtRec As DataTable
        If sCampoLivre > "" Then sCampoLivre = SqlNome(sCampoLivre)
        If sBDHistorica > "" Then sBDHistorica = SqlNome(sBDHistorica)
        ' StkTotal is always the article-wide StDisp, even when a warehouse is given.
        sSql = " Select  a.Codigo,a.Nome,0 as QtdEnc_1, 0 as QtdEnc_2,a.StDisp as StkTotal,"
        If sArm > "" Then
            sSql = sSql & " ENC=Coalesce(ar.ArmEncCl,0) ,ENF=coalesce(ar.ArmEncFo, 0) ,"
            sSql = sSql & " ar.DtUltCp as 'UltimaCompra',ar.DtSaid as 'UltimaVenda',"
            sSql = sSql & " StkMin=coalesce(ar.StcMinAr,0) ,StkMax=coalesce(ar.StcMaxAr,0), "
        Else
            sSql = sSql & " coalesce(a.TotEncCl,0) as 'ENC',coalesce(a.TotEncFo,0) as 'ENF',"
            sSql = sSql & " a.DtUltCp as 'UltimaCompra',a.DtSaid as 'UltimaVenda',"
            sSql = sSql & " coalesce(a.StMin, 0) as 'StkMin',coalesce(a.StMax, 0) as 'StkMax',"
        End If
        sSql = sSql & " ISNULL(vp.VendasPeriodo, 0) as VendasPeriodo,"
        sSql = sSql & " ISNULL(cp.ComprasPeriodo, 0) as ComprasPeriodo,"
        sSql = sSql & " ISNULL(va.VendasAno, 0) as VendasAno,"
        sSql = sSql & " ISNULL(ca.ComprasAno, 0) as ComprasAno,"
        sSql = sSql & " 0.0 As Media,"
        sSql = sSql & " a.QtMinCom as QtdEmb, 0.0 as QtdCalc_1, 0.0 as QtdCalc_2,0.0 as PrUnit,0.0 as Desconto,0.0 as Valor_1,0.0 as Valor_2,cl.Cl06 as CLivre "
        If sCampoLivre > "" Then
            sSql = sSql & " ,Coalesce(cl." & sCampoLivre & ",0) as ControlN ,"
        Else
            sSql = sSql & " , 0 as ControlN ,"
        End If
        If sForn = "" Then
            sSql = sSql & " a.Fornec as Fornecedor"
        Else
            sSql = sSql & " '" & SqlTexto(sForn) & "' as Fornecedor"
        End If
        sSql = sSql & " From Artigos As a "
        If sArm > "" Then
            sSql = sSql & " Left outer join ArtArm As ar  WITH (NoLock) On ar.ARTIGO =a.Codigo And ar.Armazem='" & SqlTexto(sArm) & "' "
        End If
        sSql = sSql & " Left outer Join ClArt as cl  WITH (NoLock) ON cl.Codigo=a.Codigo"

        'Pesquisam por Periodo 
        sSql = sSql & " Left outer JOIN"
        If sArm > "" Then
            sSql = sSql & " (SELECT ls.Artigo, ls.Armazem, VendasPeriodo = SUM(ls.VendasPeriodo)"
        Else
            sSql = sSql & " (SELECT ls.Artigo, VendasPeriodo = SUM(ls.VendasPeriodo)"
        End If
        sSql = sSql & " FROM"
        sSql = sSql & " (SELECT l.ARTIGO, l.ARMAZEM, VENDASPERIODO = (CASE t.TPFSTC WHEN 1 THEN l.QTDORIG * (- 1) ELSE l.QTDORIG END)"
        sSql = sSql & " From DOCGCLIN l WITH (NoLock) INNER Join TPDOC t WITH (NoLock) ON l.TPDOCUM = t.CODIGO"
        sSql = sSql & " Where (l.DATA BETWEEN Convert(DateTime, '" & SqlTexto(sDataIn) & "', 102) AND Convert(DateTime, '" & SqlTexto(sDataFin) & "', 102)) AND (l.MovStc <> 0) AND (l.LinAnu = 0) AND ((t.AREAG = 4 AND t.ENTIDADE = 2 AND t.NATCONTA = 1) )"
        If sBDHistorica > "" Then
            sSql = sSql & " Union all"
            sSql = sSql & " SELECT l.ARTIGO, l.ARMAZEM, VENDASPERIODO = (CASE t.TPFSTC WHEN 1 THEN l.QTDORIG * (- 1) ELSE l.QTDORIG END)"
            sSql = sSql & " From " & sBDHistorica & ".dbo.DOCGCLIN l WITH (NoLock) INNER Join TPDOC t WITH (NoLock) ON l.TPDOCUM = t.CODIGO"
            sSql = sSql & " Where (l.DATA BETWEEN Convert(DateTime, '" & SqlTexto(sDataIn) & "', 102) AND Convert(DateTime, '" & SqlTexto(sDataFin) & "', 102)) AND (l.MovStc <> 0) AND (l.LinAnu = 0) AND ((t.AREAG = 4 AND t.ENTIDADE = 2 AND t.NATCONTA = 1) )"
        End If
        sSql = sSql & " ) ls"
        If sArm > "" Then
            sSql = sSql & " GROUP BY ls.ARTIGO, ls.ARMAZEM"
            sSql = sSql & " ) vp ON a.Codigo = vp.ARTIGO  And ar.ARMAZEM = vp.ARMAZEM"
        Else
            sSql = sSql & " GROUP BY ls.ARTIGO"
            sSql = sSql & " ) vp ON a.Codigo = vp.ARTIGO "
        End If

        'Pesquisa por Compras Periodo
        sSql = sSql & " Left outer JOIN"
        If sArm > "" Then
            sSql = sSql & " (SELECT ls.Artigo, ls.Armazem, ComprasPeriodo = SUM(ls.ComprasPeriodo)"
        Else
            sSql = sSql & " (SELECT ls.Artigo, ComprasPeriodo = SUM(ls.ComprasPeriodo)"
        End If
        sSql = sSql & " FROM"
        sSql = sSql & " (SELECT l.ARTIGO, l.ARMAZEM, COMPRASPERIODO = (CASE t.TPFSTC WHEN 2 THEN l.QTDORIG * (- 1) ELSE l.QTDORIG END)"
        sSql = sSql & " From DOCGCLIN l WITH (NoLock) INNER Join TPDOC t WITH (NoLock) ON l.TPDOCUM = t.CODIGO"
        sSql = sSql & " Where (l.DATA BETWEEN Convert(DateTime, '" & SqlTexto(sDataIn) & "', 102) AND Convert(DateTime, '" & SqlTexto(sDataFin) & "', 102)) AND (l.MovStc <> 0) AND (l.LinAnu = 0) AND ((t.AREAG = 4 AND t.ENTIDADE = 1 AND t.NATCONTA = 1) )"
        If sBDHistorica > "" Then
            sSql = sSql & " Union all"
            sSql = sSql & " SELECT l.ARTIGO, l.ARMAZEM, COMPRASPERIODO = (CASE t.TPFSTC WHEN 2 THEN l.QTDORIG * (- 1) ELSE l.QTDORIG END)"
            sSql = sSql & " From " & sBDHistorica & ".dbo.DOCGCLIN l WITH (NoLock) INNER Join TPDOC t WITH (NoLock) ON l.TPDOCUM = t.CODIGO"
            sSql = sSql & " Where (l.DATA BETWEEN Convert(DateTime, '" & SqlTexto(sDataIn) & "', 102) AND Convert(DateTime, '" & SqlTexto(sDataFin) & "', 102)) AND (l.MovStc <> 0) AND (l.LinAnu = 0) AND ((t.AREAG = 4 AND t.ENTIDADE = 1 AND t.NATCONTA = 1) )"
        End If
        sSql = sSql & " ) ls"
        If sArm > "" Then
            sSql = sSql & " GROUP BY ls.ARTIGO, ls.ARMAZEM"
            sSql = sSql & " ) cp ON a.Codigo = cp.ARTIGO  And ar.ARMAZEM = cp.ARMAZEM"
        Else
            sSql = sSql & " GROUP BY ls.ARTIGO"
            sSql = sSql & " ) cp ON a.Codigo = cp.ARTIGO "
        End If

        'Pesquisa por Ano
        sSql = sSql & " Left outer JOIN"
        If sArm > "" Then
            sSql = sSql & "  (SELECT ls.Artigo, ls.Armazem, VendasAno = SUM(ls.VENDASANO)"
        Else
            sSql = sSql & "  (SELECT ls.Artigo, VendasAno = SUM(ls.VENDASANO)"
        End If
        sSql = sSql & " FROM"
        sSql = sSql & " (SELECT l.ARTIGO, l.ARMAZEM, VENDASANO = CASE t.TPFSTC WHEN 1 THEN l.QTDORIG * (- 1) ELSE l.QTDORIG END"
        sSql = sSql & " From DOCGCLIN l WITH (NoLock) INNER Join TPDOC t WITH (NoLock) ON l.TPDOCUM = t.CODIGO"
        sSql = sSql & " Where l.Ano = Year(getdate()) And (l.LinAnu = 0) And t.AREAG = 4 And t.ENTIDADE = 2 And t.NATCONTA = 1"
        sSql = sSql & " ) ls"
        If sArm > "" Then
            sSql = sSql & " GROUP BY ls.ARTIGO, ls.ARMAZEM"
            sSql = sSql & " ) va ON a.Codigo = va.ARTIGO And ar.ARMAZEM = va.ARMAZEM"
        Else
            sSql = sSql & " GROUP BY ls.ARTIGO"
            sSql = sSql & " ) va ON a.Codigo = va.ARTIGO "
        End If

        'Pesquisa por Compras Ano
        sSql = sSql & " Left outer JOIN"
        If sArm > "" Then
            sSql = sSql & "  (SELECT ls.Artigo, ls.Armazem, ComprasAno = SUM(ls.COMPRASANO)"
        Else
            sSql = sSql & "  (SELECT ls.Artigo, ComprasAno = SUM(ls.COMPRASANO)"
        End If
        sSql = sSql & " FROM"
        sSql = sSql & " (SELECT l.ARTIGO, l.ARMAZEM, COMPRASANO = CASE t.TPFSTC WHEN 2 THEN l.QTDORIG * (- 1) ELSE l.QTDORIG END"
        sSql = sSql & " From DOCGCLIN l WITH (NoLock) INNER Join TPDOC t WITH (NoLock) ON l.TPDOCUM = t.CODIGO"
        sSql = sSql & " Where l.Ano = Year(getdate()) And (l.LinAnu = 0) And t.AREAG = 4 And t.ENTIDADE = 1 And t.NATCONTA = 1"
        sSql = sSql & " ) ls"
        If sArm > "" Then
            sSql = sSql & " GROUP BY ls.ARTIGO, ls.ARMAZEM"
            sSql = sSql & " ) ca ON a.Codigo = ca.ARTIGO And ar.ARMAZEM = ca.ARMAZEM"
        Else
            sSql = sSql & " GROUP BY ls.ARTIGO"
            sSql = sSql & " ) ca ON a.Codigo = ca.ARTIGO "
        End If

        ' With no ar.Armazem condition here, articles lacking a row for sArm stay in the result.
        ' Their ar columns read 0 through coalesce, and their period and year totals are 0 because
        ' each total join also compares ar.ARMAZEM, which is NULL for them.
        sSql = sSql & " where a.ArtOuDes = 0 and a.Inactivo=0 "

        If sGrupo > "" Then
            sSql = sSql & " and a.Grupo='" & SqlTexto(sGrupo) & "' "
            If sFam > "" Then
                sSql = sSql & " and a.Familia='" & SqlTexto(sFam) & "' "
                If sSubFam > "" Then
                    sSql = sSql & " and a.SubFamil='" & SqlTexto(sSubFam) & "' "
                End If
            End If
        Else
            If sFam > "" Then
                sSql = sSql & " and a.Familia='" & SqlTexto(sFam) & "' "
                If sSubFam > "" Then
                    sSql = sSql & " and a.SubFamil='" & SqlTexto(sSubFam) & "' "
                End If
            Else
                If sSubFam > "" Then
                    sSql = sSql & " and a.SubFamil='" & SqlTexto(sSubFam) & "' "
                End If
            End If
        End If
        If sPrArt > "" Or sUltArt > "" Then
            sSql = sSql & " and a.Codigo>='" & SqlTexto(sPrArt) & "' and a.Codigo<='" & SqlTexto(sUltArt) & "' "
        End If

        If sCampoLivre > "" Then
            If iOpcaoControl = 0 Then
                sSql = sSql & " and Coalesce(cl." & sCampoLivre & ",0)=-1"
            End If
            If iOpcaoControl = 1 Then
                sSql = sSql & " and Coalesce(cl." & sCampoLivre & ",0)=0"
            End If
        End If

        ' Same iOp conditions as LerValores_New. For an article with no ArtArm row every figure is
        ' 0, so it passes iOp 1 and 2 (0 <= 0) but not 0 (0 < 0 is false).
        If sArm > "" Then
            Select Case iOp
                Case 0 'Dá encomenda Fornecedor
                    sSql = sSql & " and (coalesce(ar.Existenc,0)+Coalesce(ar.ArmEncFo,0))<coalesce(ar.ArmEncCl, 0)"
                Case 1 'Stk Prev <= Stk Min
                    sSql = sSql & " and (coalesce(ar.Existenc,0)+Coalesce(ar.ArmEncFo,0))<=coalesce(ar.StcMinAr,0)"
                Case 2 'Stk Prev Deduz Enc Clientes<= Stk Min
                    sSql = sSql & " and (coalesce(ar.Existenc,0)+Coalesce(ar.ArmEncFo,0)-coalesce(ar.ArmEncCl, 0))<=coalesce(ar.StcMinAr,0)"
            End Select
        Else
            Select Case iOp
                Case 0 'Dá encomenda Fornecedor
                    sSql = sSql & " and (a.StDisp+coalesce(a.TotEncFo,0))<coalesce(a.TotEncCl, 0)"
                Case 1 'Stk Prev <= Stk Min
                    sSql = sSql & " and (a.StDisp+coalesce(a.TotEncFo,0))<=coalesce(a.StMin, 0)"
                Case 2 'Stk Prev Deduz Enc Clientes<= Stk Min
                    sSql = sSql & " and (a.StDisp+coalesce(a.TotEncFo,0)-coalesce(a.TotEncCl,0))<=coalesce(a.StMin, 0)"
            End Select
        End If
        sSql = sSql & " Order by a.Codigo "
        ''Pesquisa dados
        Dim objDados As New Geral.AcessoDados()
        objDados.ConectionString = Variaveis.mySession.ConnectionString.ToString
        dtRec = objDados.DataTable_Get(sSql)
        objDados = Nothing
        Return dtRec
    End Function
    ''' <summary>
    ''' Returns at most one row, Doc, the key of the latest line of this article on a header with
    ''' Tpterc 1, Areag 2 and nvias other than -1. The latest line is chosen by header date; no
    ''' match gives no rows.
    ''' </summary>
    Public Function LerUltimaENF(ByVal sArt As String) As DataTable
        Dim sSql As String = String.Empty
        Dim dtRec As DataTable
        ' Doc uses the same TpDoc/Ano/Serie/NNumdoc/Numlinha layout as UltEncForn in
        ' LerValores_New, but it is chosen by header criteria instead of document type.
        sSql = "Select Top 1 concat(cv.TpDoc,'/',cv.Ano,'/',cv.Serie,'/',cv.NNumdoc,'/',lv.Numlinha) as Doc "
        sSql = sSql & " From DocGcCab As cv  "
        sSql = sSql & " inner Join DocGcLin as lv ON lv.Tpdocum=cv.Tpdoc And lv.NNUMDOC =cv.NNumdoc "
        sSql = sSql & " And lv.Serie=cv.Serie And lv.Ano=cv.Ano  "
        sSql = sSql & " where cv.nvias <> -1 "
        sSql = sSql & " And cv.Tpterc = 1 And cv.Areag = 2 "
        sSql = sSql & " and lv.ARTIGo ='" & SqlTexto(sArt) & " '"
        sSql = sSql & " order by cv.Data desc "
        ''Pesquisa dados
        Dim objDados As New Geral.AcessoDados()
        objDados.ConectionString = Variaveis.mySession.ConnectionString.ToString
        dtRec = objDados.DataTable_Get(sSql)
        objDados = Nothing
        Return dtRec
    End Function
    ''' <summary>
    ''' Writes a new warehouse minimum. dValor is turned into text with the current culture and a
    ''' comma is replaced, so 7,5 reaches the server as 7.5. A missing ArtArm row means no row is
    ''' updated.
    ''' </summary>
    Public Function AtualizaStockMinArm(ByVal sArm As String, ByVal sArt As String, ByVal dValor As Decimal) As Boolean
        Dim sSql As String = String.Empty
        Dim bRes As Boolean = False
        Dim sSqlList As New List(Of String)

        sSql = " UPDATE ArtArm "
        ' The value is not quoted, so the server receives a plain number once the comma is
        ' swapped.
        sSql = sSql & " Set StcMinAr = " & Replace(dValor, ",", ".") & " "
        sSql = sSql & " WHERE Artigo='" & SqlTexto(sArt) & "' and Armazem= '" & SqlTexto(sArm) & "' "
        sSqlList.Add(sSql)
        Dim objCnn As New Geral.AcessoDados()
        objCnn.ConectionString = Variaveis.mySession.ConnectionString.ToString
        bRes = objCnn.ExecutaSqlEmTransacao(sSqlList)
        objCnn = Nothing
        Return bRes
    End Function
    ''' <summary>
    ''' Article-wide counterpart that writes Artigos.StMin, the figure the grid queries read as
    ''' StkMin when no warehouse is set.
    ''' </summary>
    Public Function AtualizaStockMinArtigo(ByVal sArt As String, ByVal dValor As Decimal) As Boolean
        Dim sSql As String = String.Empty
        Dim bRes As Boolean = False
        Dim sSqlList As New List(Of String)

        sSql = " UPDATE Artigos "
        sSql = sSql & " Set StMin = " & Replace(dValor, ",", ".") & " "
        sSql = sSql & " WHERE Codigo='" & SqlTexto(sArt) & "'"
        sSqlList.Add(sSql)
        Dim objCnn As New Geral.AcessoDados()
        objCnn.ConectionString = Variaveis.mySession.ConnectionString.ToString
        bRes = objCnn.ExecutaSqlEmTransacao(sSqlList)
        objCnn = Nothing
        Return bRes
    End Function
    ''' <summary>
    ''' Sets the named ClArt column to -1 for one article, which is the value the grid queries match
    ''' when iOpcaoControl is 0. The article is then picked by that filter. The column name goes
    ''' through SqlNome because it is an identifier.
    ''' </summary>
    Public Function AtualizaCampoLivre(ByVal sArt As String, ByVal sCampoLivre As String) As Boolean
        Dim sSql As String = String.Empty
        Dim bRes As Boolean = False
        Dim sSqlList As New List(Of String)

        sSql = " UPDATE ClArt "
        sSql = sSql & " Set " & SqlNome(sCampoLivre) & " = -1 "
        sSql = sSql & " WHERE Codigo='" & SqlTexto(sArt) & "' "
        sSqlList.Add(sSql)
        Dim objCnn As New Geral.AcessoDados()
        objCnn.ConectionString = Variaveis.mySession.ConnectionString.ToString
        bRes = objCnn.ExecutaSqlEmTransacao(sSqlList)
        objCnn = Nothing
        Return bRes
    End Function
    ''' <summary>
    ''' Writes dDataEntrega as yyyyMMdd into Data on every DocGcLin line of the document, since the
    ''' WHERE has no line number. LerMovimentos shows that column as DataEntrega. No return type is
    ''' declared, so the Boolean comes back as Object.
    ''' </summary>
    Public Function MartelaDataEntrega(ByVal sTpDoc As String, ByVal iAno As Short, ByVal sSerie As String, ByVal lNumero As Long, ByVal dDataEntrega As Date)
        Dim sSql As String = String.Empty
        Dim bRes As Boolean = False
        Dim sSqlList As New List(Of String)

        sSql = " UPDATE DocGcLin "
        sSql = sSql & " Set Data ='" & Format(dDataEntrega, "yyyyMMdd") & "' "
        ' The document is identified by four parts; Ano and NNumDoc go in as bare numbers.
        sSql = sSql & " WHERE TpDocum='" & SqlTexto(sTpDoc) & "' and Ano=" & iAno & " and Serie='" & SqlTexto(sSerie) & "' and NNumDoc=" & lNumero & ""
        sSqlList.Add(sSql)
        Dim objCnn As New Geral.AcessoDados()
        objCnn.ConectionString = Variaveis.mySession.ConnectionString.ToString
        bRes = objCnn.ExecutaSqlEmTransacao(sSqlList)
        objCnn = Nothing
        Return bRes
    End Function
    ''' <summary>
    ''' Movement lines of one article by type. iTp also takes 9 to 12 beyond the list below.
    ''' </summary>
    Public Function LerMovimentos(ByVal sArt As String, ByVal iTp As Short, ByVal sDataI As String, ByVal sDataF As String, ByVal sArm As String, ByVal sVersaoAPP As String) As DataTable
        Dim sSql As String = String.Empty
        Dim dtRec As DataTable
        'iTp:1-Vendas Ult. Encomenda 
        '    2-Compras Ult. Encomenda de Fornecedor
        '    3-Vendas Param. Periodo
        '    4-Compras Param. Periodo
        '    5-Vendas Ano
        '    6-Compras Ano
        sSql = " Select "
        ' The year lists (iTp 5, 6, 10, 11) are cut to 40 rows; combined with their descending
        ' order, these are the 40 newest by header date.
        If iTp = 5 Or iTp = 6 Or iTp = 10 Or iTp = 11 Then
            sSql = sSql & " Top 40 "
        End If
        sSql = sSql & " concat(c.TpDoc,'/',c.Ano,'/',c.Serie,'/',c.NNumdoc,'/',l.NumLinha) as Doc,c.Data as DataDoc,c.Terceiro,t.Nome,"
        ' The factor |TPTERC - SINALCT| * 2 - 1 is 1 when the two differ by one and -1 when they
        ' are equal. TPTERC 2 with SINALCT 1 gives 1, and with SINALCT 2 gives -1; Quant, PrUnit
        ' and Valor all take the same sign.
        sSql = sSql & " coalesce(((ABS(c.TPTERC - c.SINALCT) * 2 - 1) * l.Quant), 0) As Quant,"
        sSql = sSql & " coalesce(((ABS(c.TPTERC - c.SINALCT) * 2 - 1) * l.PrUnit), 0) As PrUnit,"
        sSql = sSql & " coalesce(((ABS(c.TPTERC - c.SINALCT) * 2 - 1) * l.Valor), 0) As Valor,l.Data as DataEntrega"
        sSql = sSql & " From DocgcCab As c"
        sSql = sSql & " inner Join Docgclin as l ON l.TpDocum=c.TpDoc And l.Ano=c.Ano And l.NNumdoc=c.NNumdoc And l.Serie=c.Serie"

        ' The table aliased t, whose Nome is selected, is Clientes for the listed customer-side
        ' types and Fornec for 2, 4 and 6. Each iTp a caller uses must appear in one of these
        ' lists.
        Select Case iTp
            Case 1, 3, 5, 9, 10, 11, 12
                sSql = sSql & " inner Join Clientes as t ON t.Codigo=c.Terceiro "
            Case 2, 4, 6
                sSql = sSql & " inner Join Fornec as t ON t.Codigo=c.terceiro"
        End Select
        sSql = sSql & " where c.nvias <> -1 "
        ' l.Quant>0 drops zero and negative quantity lines before signing.
        sSql = sSql & " And l.Quant>0 "
        sSql = sSql & " And l.Artigo='" & SqlTexto(sArt) & "' "
        If sArm > "" Then
            sSql = sSql & " and l.armazem='" & SqlTexto(sArm) & "' "
        End If
        Select Case iTp
            Case 1
                ' In version E, the customer orders are the reserve documents ENC sums.
                If sVersaoAPP <> "E" Then
                    ' Outside version E, customer-side documents are chosen by Areag 2 or 0 and
                    ' listed oldest first.
                    sSql = sSql & " And c.Tpterc = 2"
                    sSql = sSql & " And (c.Areag = 2 Or c.Areag=0)"  'Para se verificar a Compra de Interesse também
                    sSql = sSql & " order by c.Data"
                Else
                    sSql = sSql & " And c.Tpterc = 2"
                    ' Version E picks documents by type code instead of Areag, still oldest first.
                    sSql = sSql & " And c.TpDoc IN ('RES','ENM','EII','ETE') "
                    sSql = sSql & " order by c.Data"
                End If

            ' Supplier-side counterpart of case 1, with Tpterc 1, oldest first.
            Case 2
                sSql = sSql & " And c.Tpterc = 1"
                sSql = sSql & " And (c.Areag = 2 Or c.Areag=0)"  'Para se verificar a Compra de Interesse também
                sSql = sSql & " order by c.Data"
            Case 3
                ' The period cases filter on the line date l.DATA, read with CONVERT style 102
                ' (yyyy.mm.dd text) and inclusive at both ends, but they sort by header date,
                ' newest first.
                sSql = sSql & " And c.Tpterc = 2 And c.AREAG = 4 And c.NATCONTA = 1"
                sSql = sSql & " And (l.DATA BETWEEN Convert(DateTime, '" & SqlTexto(sDataI) & "', 102) AND Convert(DateTime, '" & SqlTexto(sDataF) & "', 102))"
                sSql = sSql & " order by c.Data Desc"
            Case 4
                sSql = sSql & " and c.Tpterc = 1 And c.AREAG = 4 And c.NATCONTA = 1"
                sSql = sSql & " and (l.DATA BETWEEN Convert(DateTime, '" & SqlTexto(sDataI) & "', 102) AND Convert(DateTime, '" & SqlTexto(sDataF) & "', 102))"
                sSql = sSql & " order by c.Data Desc"
            Case 5
                sSql = sSql & " and c.Tpterc = 2 And c.AREAG = 4 And c.NATCONTA = 1"
                sSql = sSql & " and l.Ano = Year(getdate())"
                sSql = sSql & " order by c.Data Desc"
            Case 6
                sSql = sSql & " and c.Tpterc = 1 And c.AREAG = 4 And c.NATCONTA = 1"
                sSql = sSql & " and l.Ano = Year(getdate())"
                sSql = sSql & " order by c.Data Desc"
            ' Case 9 keeps only RCL documents (ENCR) of third-party type 2, oldest first; 12 the ESS
            ' documents (ENCS).
            Case 9, 12
                sSql = sSql & " And c.Tpterc = 2"
                sSql = sSql & " And c.TpDoc='" & IIf(iTp = 9, "RCL", "ESS") & "' "
                sSql = sSql & " order by c.Data"
            Case 10 'Vendas do ano -1
                sSql = sSql & " and c.Tpterc = 2 And c.AREAG = 4 And c.NATCONTA = 1"
                ' Year offsets are taken from the server clock, so -1 and -2 are the two years
                ' before the current one.
                sSql = sSql & " and l.Ano = Year(getdate())-1"
                sSql = sSql & " order by c.Data Desc"
            Case 11 'Vendas do ano -2
                sSql = sSql & " and c.Tpterc = 2 And c.AREAG = 4 And c.NATCONTA = 1"
                sSql = sSql & " and l.Ano = Year(getdate())-2"
                sSql = sSql & " order by c.Data Desc"
        End Select

        ''Pesquisa dados

        Dim objDados As New Geral.AcessoDados()
        objDados.ConectionString = Variaveis.mySession.ConnectionString.ToString
        dtRec = objDados.DataTable_Get(sSql)
        objDados = Nothing
        Return dtRec
    End Function
    ''' <summary>
    ''' Combines the period lines of sArt in the current database with those in the database named
    ''' by sHistorico, then keeps the 40 newest by DataDoc. In the historical part the article code
    ''' is sArt_CL when given, for articles coded differently there. Only iTp 3 (Clientes join) and
    ''' 4 (Fornec join) add the name join and period filter.
    ''' </summary>
    Public Function LerMovimentosHistorico(ByVal sArt As String, ByVal iTp As Short, ByVal sDataI As String, ByVal sDataF As String, sHistorico As String, ByVal sArt_CL As String, ByVal sArm As String) As DataTable
        Dim sSql As String = String.Empty
        Dim dtRec As DataTable
        'iTp:1-Vendas Ult. Encomenda 
        '    2-Compras Ult. Encomenda de Fornecedor
        '    3-Vendas Param. Periodo
        '    4-Compras Param. Periodo
        '    5-Vendas Ano
        '    6-Compras Ano
        sSql = " Select Top 40 * from ("
        sSql = sSql & " Select concat(c.TpDoc,'/',c.Ano,'/',c.Serie,'/',c.NNumdoc,'/',l.NumLinha) as Doc,c.Data as DataDoc,c.Terceiro,t.Nome,"
        sSql = sSql & " coalesce(((ABS(c.TPTERC - c.SINALCT) * 2 - 1) * l.Quant), 0) As Quant,"
        sSql = sSql & " coalesce(((ABS(c.TPTERC - c.SINALCT) * 2 - 1) * l.PrUnit), 0) As PrUnit,"
        sSql = sSql & " coalesce(((ABS(c.TPTERC - c.SINALCT) * 2 - 1) * l.Valor), 0) As Valor,l.Data as DataEntrega"
        sSql = sSql & " From DocgcCab As c"
        sSql = sSql & " inner Join Docgclin as l ON l.TpDocum=c.TpDoc And l.Ano=c.Ano And l.NNumdoc=c.NNumdoc And l.Serie=c.Serie"

        Select Case iTp
            Case 3
                sSql = sSql & " inner Join Clientes as t ON t.Codigo=c.Terceiro "
            Case 4
                sSql = sSql & " inner Join Fornec as t ON t.Codigo=c.terceiro"
        End Select
        sSql = sSql & " where c.nvias <> -1 "
        sSql = sSql & " And l.Quant>0 "
        sSql = sSql & " And l.Artigo='" & SqlTexto(sArt) & "' "
        If sArm > "" Then
            sSql = sSql & " and l.Armazem='" & SqlTexto(sArm) & "' "
        End If
        Select Case iTp
            Case 3
                sSql = sSql & " and c.Tpterc = 2 And c.AREAG = 4 And c.NATCONTA = 1"
                sSql = sSql & " and (l.DATA BETWEEN Convert(DateTime, '" & SqlTexto(sDataI) & "', 102) AND Convert(DateTime, '" & SqlTexto(sDataF) & "', 102))"
            Case 4
                sSql = sSql & " and c.Tpterc = 1 And c.AREAG = 4 And c.NATCONTA = 1"
                sSql = sSql & " and (l.DATA BETWEEN Convert(DateTime, '" & SqlTexto(sDataI) & "', 102) AND Convert(DateTime, '" & SqlTexto(sDataF) & "', 102))"
        End Select
        If sHistorico > "" Then
            sSql = sSql & " Union All "
            sSql = sSql & " Select concat(c.TpDoc,'/',c.Ano,'/',c.Serie,'/',c.NNumdoc,'/',l.NumLinha) as Doc,c.Data as DataDoc,c.Terceiro,t.Nome,"
            sSql = sSql & " coalesce(((ABS(c.TPTERC - c.SINALCT) * 2 - 1) * l.Quant), 0) As Quant,"
            sSql = sSql & " coalesce(((ABS(c.TPTERC - c.SINALCT) * 2 - 1) * l.PrUnit), 0) As PrUnit,"
            sSql = sSql & " coalesce(((ABS(c.TPTERC - c.SINALCT) * 2 - 1) * l.Valor), 0) As Valor,l.Data as DataEntrega"
            ' The historical tables are addressed as database.dbo.table, with the database name
            ' bracketed by SqlNome. Clientes and Fornec still come from the current database.
            sSql = sSql & " From " & SqlNome(sHistorico) & ".dbo.DocgcCab As c"
            sSql = sSql & " inner Join " & SqlNome(sHistorico) & ".dbo.Docgclin as l ON l.TpDocum=c.TpDoc And l.Ano=c.Ano And l.NNumdoc=c.NNumdoc And l.Serie=c.Serie"

            Select Case iTp
                Case 3
                    sSql = sSql & " inner Join Clientes as t ON t.Codigo=c.Terceiro "
                Case 4
                    sSql = sSql & " inner Join Fornec as t ON t.Codigo=c.terceiro"
            End Select
            sSql = sSql & " where c.nvias <> -1 "
            sSql = sSql & " And l.Quant>0 "
            ' An empty sArt_CL means the article keeps the same code in the historical database.
            If sArt_CL = "" Then
                sSql = sSql & " And l.Artigo='" & SqlTexto(sArt) & "' "
            Else
                sSql = sSql & " And l.Artigo='" & SqlTexto(sArt_CL) & "' "
            End If
            If sArm > "" Then
                sSql = sSql & " and l.Armazem='" & SqlTexto(sArm) & "' "
            End If

            Select Case iTp
                Case 3
                    sSql = sSql & " and c.Tpterc = 2 And c.AREAG = 4 And c.NATCONTA = 1"
                    sSql = sSql & " and (l.DATA BETWEEN Convert(DateTime, '" & SqlTexto(sDataI) & "', 102) AND Convert(DateTime, '" & SqlTexto(sDataF) & "', 102))"
                Case 4
                    sSql = sSql & " and c.Tpterc = 1 And c.AREAG = 4 And c.NATCONTA = 1"
                    sSql = sSql & " and (l.DATA BETWEEN Convert(DateTime, '" & SqlTexto(sDataI) & "', 102) AND Convert(DateTime, '" & SqlTexto(sDataF) & "', 102))"
            End Select
        End If

        sSql = sSql & " ) as Hist"
        sSql = sSql & " order by hist.DataDoc Desc"
        ''Pesquisa dados

        Dim objDados As New Geral.AcessoDados()
        objDados.ConectionString = Variaveis.mySession.ConnectionString.ToString
        dtRec = objDados.DataTable_Get(sSql)
        objDados = Nothing
        Return dtRec
    End Function
    ''' <summary>
    ''' Lists lots of one article with Esgotado 0, with remaining quantity and warehouse name,
    ''' ordered by warehouse. An iTp of 7 limits the list to sArm; any other value returns all
    ''' warehouses.
    ''' </summary>
    Public Function Ler_Lotes(ByVal sArt As String, ByVal iTp As Short, ByVal sArm As String) As DataTable
        Dim sSql As String = String.Empty
        Dim dtRec As DataTable
        sSql = " Select "
        ' Quant is what remains of the lot: QtdInici 50 and QtdSid 18 give 32.
        sSql = sSql & " al.CodLote,al.VossLote, al.QtdInici-al.QtdSid as Quant,al.Armazem,ar.Nome as NomeArmazem "
        sSql = sSql & " From ArtLot As al"
        sSql = sSql & " inner Join Armazens as ar ON ar.Codigo=al.Armazem"

        ' The article and Esgotado conditions sit in the ON clause of the inner join, where they
        ' filter rows just as a WHERE would.
        sSql = sSql & " And al.Artigo='" & SqlTexto(sArt) & "' and al.Esgotado=0"

        ' Only iTp 7 uses sArm; with other values the warehouse argument is ignored.
        If iTp = 7 Then
            sSql = sSql & " And al.Armazem='" & SqlTexto(sArm) & "' "
        End If
        sSql = sSql & " order by al.Armazem "
        ''Pesquisa dados

        Dim objDados As New Geral.AcessoDados()
        objDados.ConectionString = Variaveis.mySession.ConnectionString.ToString
        dtRec = objDados.DataTable_Get(sSql)
        objDados = Nothing
        Return dtRec
    End Function
    ''' <summary>
    ''' Returns the same ClArt row as LerCamposLivres, read through the alias cl with a plain
    ''' literal.
    ''' </summary>
    Public Function LerCampoLivreArtigo(ByVal sArt As String) As DataTable
        Dim sSql As String = String.Empty
        Dim dtRec As DataTable
        sSql = " Select * "
        sSql = sSql & " From ClArt As cl"
        sSql = sSql & " Where cl.Codigo='" & SqlTexto(sArt) & "' "
        ''Pesquisa dados
        Dim objDados As New Geral.AcessoDados()
        objDados.ConectionString = Variaveis.mySession.ConnectionString.ToString
        dtRec = objDados.DataTable_Get(sSql)
        objDados = Nothing
        Return dtRec
    End Function
    ''' <summary>
    ''' Returns one row for sArt with MovPeriodo, the signed sum of its lines in the date range with
    ''' MovStc not 0 and LinAnu 0. Only document types with AREAG 4, NATCONTA 1 and ENTIDADE equal
    ''' to iTpterc count. iTpterc 2 negates lines whose TPFSTC is 1, and any other value negates
    ''' TPFSTC 2, the same rules as the grid's sales and purchase totals. With no matching lines
    ''' MovPeriodo is 0.
    ''' </summary>
    Public Function LerMovPeriodo(ByVal sArt As String, ByVal sArtCl10 As String, ByVal sArm As String, ByVal sDataIn As String, ByVal sDataFin As String, ByVal sBDHistorica As String, ByVal iTpterc As Short) As DataTable
        Dim sSql As String = String.Empty
        Dim dtRec As DataTable
        sSql = "Select  a.Codigo,ISNULL(vp.MovPeriodo, 0) As MovPeriodo "
        sSql = sSql & "From ARTIGOS As a"
        If sArm > "" Then
            sSql = sSql & " Left outer join ArtArm As ar  WITH (NoLock) On ar.ARTIGO =a.Codigo And ar.Armazem='" & SqlTexto(sArm) & "' "
        End If
        sSql = sSql & " Left outer JOIN"
        If sArm > "" Then
            sSql = sSql & " (SELECT ls.Artigo, ls.Armazem, MovPeriodo = SUM(ls.MovPeriodo)"
        Else
            sSql = sSql & " (SELECT ls.Artigo, MovPeriodo = SUM(ls.MovPeriodo)"
        End If
        sSql = sSql & " FROM"
        If iTpterc = 2 Then
            sSql = sSql & " (SELECT l.ARTIGO, l.ARMAZEM, MovPeriodo = (CASE t.TPFSTC WHEN 1 THEN l.QTDORIG * (- 1) ELSE l.QTDORIG END)"
        Else
            sSql = sSql & " (SELECT l.ARTIGO, l.ARMAZEM, MovPeriodo = (CASE t.TPFSTC WHEN 2 THEN l.QTDORIG * (- 1) ELSE l.QTDORIG END)"
        End If
        sSql = sSql & " From DOCGCLIN l WITH (NoLock) INNER Join TPDOC t WITH (NoLock) ON l.TPDOCUM = t.CODIGO"
        ' iTpterc is pasted as a number into the ENTIDADE test, so the same argument picks both
        ' the document side and the sign rule.
        sSql = sSql & " Where (l.DATA BETWEEN Convert(DateTime, '" & SqlTexto(sDataIn) & "', 102) AND Convert(DateTime, '" & SqlTexto(sDataFin) & "', 102)) AND (l.MovStc <> 0) AND (l.LinAnu = 0) and l.ARTIGO='" & SqlTexto(sArt) & "' AND ((t.AREAG = 4 And t.ENTIDADE = " & iTpterc & " And t.NATCONTA = 1) )"
        If sBDHistorica > "" Then
            sSql = sSql & " Union all"
            If iTpterc = 2 Then
                ' Historical lines are read under code sArtCl10 but reported as cl.Codigo, the
                ' ClArt row of sArt joined on a constant, so they group with sArt. Lines of an old
                ' code X in the historical database therefore add to sArt's total. If sArt has no
                ' ClArt row, cl.Codigo is NULL and those lines do not reach the result.
                sSql = sSql & " Select cl.Codigo As Artigo, l.ARMAZEM, MovPeriodo = (Case t.TPFSTC When 1 Then l.QTDORIG * (- 1) Else l.QTDORIG End)"
            Else
                sSql = sSql & " Select cl.Codigo As Artigo, l.ARMAZEM, MovPeriodo = (Case t.TPFSTC When 2 Then l.QTDORIG * (- 1) Else l.QTDORIG End)"
            End If

            sSql = sSql & " From " & SqlNome(sBDHistorica) & ".dbo.DOCGCLIN l With (NoLock) INNER Join TPDOC t With (NoLock) On l.TPDOCUM = t.CODIGO"
            sSql = sSql & " left outer join CLART As cl On cl.CODIGO ='" & SqlTexto(sArt) & "'"
            sSql = sSql & " Where (l.DATA BETWEEN Convert(DateTime, '" & SqlTexto(sDataIn) & "', 102) AND Convert(DateTime, '" & SqlTexto(sDataFin) & "', 102)) and  l.ARTIGO ='" & SqlTexto(sArtCl10) & "' AND (l.MovStc <> 0) AND (l.LinAnu = 0) AND ((t.AREAG = 4 AND t.ENTIDADE = " & iTpterc & " AND t.NATCONTA = 1) )"
        End If
        sSql = sSql & " ) ls"
        If sArm > "" Then
            sSql = sSql & " GROUP BY ls.ARTIGO, ls.ARMAZEM"
            sSql = sSql & " ) vp ON a.Codigo = vp.ARTIGO  And ar.ARMAZEM = vp.ARMAZEM"
        Else
            sSql = sSql & " GROUP BY ls.ARTIGO"
            sSql = sSql & " ) vp ON a.Codigo = vp.ARTIGO "
        End If
        ' The outer WHERE keeps only sArt; an article missing from Artigos gives no rows.
        sSql = sSql & " where a.CODIGO='" & SqlTexto(sArt) & "' "
        ''Pesquisa dados
        Dim objCnn As New Geral.AcessoDados()
        objCnn.ConectionString = Variaveis.mySession.ConnectionString.ToString
        dtRec = objCnn.DataTable_Get(sSql)
        objCnn = Nothing
        Return dtRec
    End Function
    ''' <summary>
    ''' Returns every DocGcLin line of one document, all columns.
    ''' </summary>
    Public Function LerDocumento(ByVal sTp As String, ByVal iAno As Short, ByVal sSerie As String, ByVal lNum As Long) As DataTable
        Dim sSql As String = String.Empty
        Dim dtRec As DataTable
        'Query 
        sSql = " Select * "
        sSql = sSql & " From DocGcLin "
        sSql = sSql & " Where TpDocum='" & SqlTexto(sTp) & "' and Ano=" & iAno & " and Serie='" & SqlTexto(sSerie) & "' and NNumdoc=" & lNum & " "
        ''Pesquisa dados
        Dim objDados As New Geral.AcessoDados()
        objDados.ConectionString = Variaveis.mySession.ConnectionString.ToString
        dtRec = objDados.DataTable_Get(sSql)
        objDados = Nothing
        Return dtRec
    End Function
    ''' <summary>
    ''' Inserts one U_ISI_CPDOCGCLIN row keyed by document type, year, series, number and line,
    ''' carrying the family description, article abbreviation and observations as escaped text; the
    ''' numeric parts go in unquoted.
    ''' </summary>
    Public Function GravaExtensao(ByVal sTp As String, ByVal iAno As Short, ByVal sSerie As String, ByVal lNum As Long, ByVal iLinha As Short, ByVal sFam As String, ByVal sAbrev As String, ByVal sObs As String) As Boolean
        Dim sSql As String = String.Empty
        Dim bRes As Boolean = False

        Dim sSqlList As New List(Of String)

        sSql = " INSERT INTO U_ISI_CPDOCGCLIN "
        sSql = sSql & " (TpDocum,Ano ,Serie,NNumDoc,NumLinha,FamDescr,ArtAbrev,ArtObserv)"
        sSql = sSql & " VALUES "
        sSql = sSql & "('" & SqlTexto(sTp) & "',"
        sSql = sSql & iAno & " ,'" & SqlTexto(sSerie) & "'," & lNum & "," & iLinha & ","
        sSql = sSql & "'" & SqlTexto(sFam) & "' ,"
        sSql = sSql & "'" & SqlTexto(sAbrev) & "' ,"
        sSql = sSql & "'" & SqlTexto(sObs) & "') "


        sSqlList.Add(sSql)
        Dim objCnn As New Geral.AcessoDados()
        objCnn.ConectionString = Variaveis.mySession.ConnectionString.ToString
        bRes = objCnn.ExecutaSqlEmTransacao(sSqlList)
        objCnn = Nothing
        Return bRes
    End Function
    ''' <summary>
    ''' Sums l.quant over the article's lines on headers whose type is in sTp, a comma-separated
    ''' list normalised by SqlListaTexto, optionally for one warehouse. With no GROUP BY the
    ''' aggregate returns exactly one row, and coalesce makes it 0 when nothing matches. For
    ''' example, an sTp of RCL,ESS adds the quantities of both types.
    ''' </summary>
    Public Function LerENC_Reservas(ByVal sArt As String, ByVal sArm As String, ByVal sTp As String) As DataTable
        Dim sSql As String = String.Empty
        Dim dtRec As DataTable
        sSql = " Select  coalesce(sum(l.quant), 0) As Quant"
        sSql = sSql & " From docgcCab As c"
        sSql = sSql & " inner Join DOCGCLIN as l ON l.TPDOCUM =c.TPDOC And l.ano=c.ano And l.serie=c.serie And l.NNUMDOC =c.NNUMDOC "
        ' Headers with nvias -1 are excluded, as in the other document queries.
        sSql = sSql & " where c.nvias <> -1 And c.Tpdoc in (" & SqlListaTexto(sTp) & " )"
        sSql = sSql & " and l.Artigo='" & SqlTexto(sArt) & "'"
        If sArm > "" Then
            sSql = sSql & " and l.Armazem='" & SqlTexto(sArm) & "'"
        End If

        ''Pesquisa dados
        Dim objCnn As New Geral.AcessoDados()
        objCnn.ConectionString = Variaveis.mySession.ConnectionString.ToString
        dtRec = objCnn.DataTable_Get(sSql)
        objCnn = Nothing
        Return dtRec
    End Function
    ''' <summary>
    ''' Returns the lot movements (code, supplier lot, quantity) of one document line, found by the
    ''' same five key parts LerMovimentos joins into Doc, ordered by lot code.
    ''' </summary>
    Public Function LerMovimentos_Lotes(ByVal sTp As String, ByVal iAno As Short, ByVal sSerie As String, ByVal lNumDoc As Long, ByVal iNumLinha As Short) As DataTable
        Dim sSql As String = String.Empty
        Dim dtRec As DataTable
        sSql = " Select "
        sSql = sSql & " al.CodLot,al.VossLote, al.Quant "
        sSql = sSql & " From LoteMovs As al"
        sSql = sSql & " Where al.TpDocum='" & SqlTexto(sTp) & "' and al.NNumDoc=" & lNumDoc & " and al.Serie='" & SqlTexto(sSerie) & "' "
        sSql = sSql & " and al.Ano=" & iAno & " "
        sSql = sSql & " and al.NumLinha=" & iNumLinha & " "
        sSql = sSql & " Order by al.Codlot "
        Dim objDados As New Geral.AcessoDados()
        objDados.ConectionString = Variaveis.mySession.ConnectionString.ToString
        dtRec = objDados.DataTable_Get(sSql)
        objDados = Nothing
        Return dtRec
    End Function
    ''' <summary>
    ''' Grid for articles with a non-empty CODREF. Each row shows the referenced article's name,
    ''' MedVert as Cor, stock, orders and a proposed quantity. It also shows sales for iAno and the
    ''' two years before, both as signed quantities (VendasAno) and as line counts (NV_Ano). Unlike
    ''' the other grid queries, sForn also filters by the article's supplier here, and bSoEnc keeps
    ''' only articles with customer orders.
    ''' </summary>
    Public Function LerValores_New_VF(ByVal sPrArt As String, ByVal sUltArt As String, ByVal sForn As String, ByVal sGrupo As String, sFam As String, ByVal sSubFam As String, ByVal sArm As String, ByVal sDataIn As String, ByVal sDataFin As String, sCampoLivre As String, ByVal iOpcaoControl As Short, ByVal iOp As Short, sBDHistorica As String, ByVal iAno As Short, ByVal bSoEnc As Boolean) As DataTable
        Dim sSql As String = String.Empty
        Dim dtRec As DataTable
        If sCampoLivre > "" Then sCampoLivre = SqlNome(sCampoLivre)
        sSql = " Select  a.Codigo, a.MedVert As Cor,a.CodRef  ,coalesce(art.Nome,'') as Nome,a.SubFamil,a.ArtAssoc,"
        sSql = sSql & " a.DtUltCp as 'UltimaCompra',a.DtSaid as 'UltimaVenda' ,a.QtMinCom as QtdMin,"
        If sArm = "" Then
            sSql = sSql & " coalesce(a.StMin, 0) As 'StkMin',coalesce(a.TotEncCl,0) as 'ENC',a.StDisp as Existenc,"
            sSql = sSql & " coalesce(a.TotEncFo, 0) As 'ENF',"
            ' Proposta is the minimum minus projected stock: StMin 10, StDisp 3, TotEncFo 2 and
            ' TotEncCl 4 give 10 - (3 + 2 - 4) = 9. A negative result means projected stock is
            ' above the minimum.
            sSql = sSql & " coalesce(a.StMin, 0)-(coalesce(a.stDisp,0)+coalesce(a.TotEncFo,0)-coalesce(a.TotEncCL,0)) As Proposta,"
        Else
            sSql = sSql & " StkMin=coalesce(ar.StcMinAr,0),ENC=Coalesce(ar.ArmEncCl,0),coalesce(ar.Existenc, 0) as Existenc,"
            sSql = sSql & " ENF=coalesce(ar.ArmEncFo, 0),"
            sSql = sSql & " coalesce(ar.StcMinAr, 0)-(coalesce(ar.Existenc,0)+coalesce(ar.ArmEncFo,0)-coalesce(ar.ArmEncCl,0)) As Proposta,"
        End If
        sSql = sSql & " 0.0 as QtdEnc,"
        sSql = sSql & " ISNULL(va.VendasAno, 0) As VendasAno,"
        sSql = sSql & " ISNULL(va_1.VendasAno, 0) As VendasAno_1,"
        sSql = sSql & " ISNULL(va_2.VendasAno, 0) As VendasAno_2,"
        ' NV_Ano counts matching lines, not quantities, so three sale lines of any size give 3.
        sSql = sSql & " (select count(l.Artigo) as NV_Ano from docgclin as l inner Join TpDoc as t ON t.Codigo=l.Tpdocum"
        sSql = sSql & " where l.Artigo=a.Codigo  And l.Ano=" & iAno & "  And l.MovStc <> 0 And l.LinAnu = 0 "
        sSql = sSql & " And t.AREAG = 4 And t.ENTIDADE = 2 And t.NATCONTA = 1  "

        If sArm = "" Then
            sSql = sSql & " ) As NV_Ano,"
        Else
            sSql = sSql & "  And l.Armazem='" & SqlTexto(sArm) & "' ) as NV_Ano,"
        End If
        ' The year arithmetic is left to the server: the text reads l.Ano=<iAno> -1, and the next
        ' subquery does the same with -2.
        sSql = sSql & " (Select count(l.Artigo) As NV_Ano from docgclin As l inner Join TpDoc As t On t.Codigo=l.Tpdocum where l.Artigo=a.Codigo  And l.Ano=" & iAno & " -1 And l.MovStc <> 0 And l.LinAnu = 0 "
        sSql = sSql & " And t.AREAG = 4 And t.ENTIDADE = 2 And t.NATCONTA = 1 "

        If sArm = "" Then
            sSql = sSql & " ) as NV_Ano_1,"
        Else
            sSql = sSql & "  and l.Armazem='" & SqlTexto(sArm) & "' ) as  NV_Ano_1,"
        End If
        sSql = sSql & " (Select count(l.Artigo) As NV_Ano from docgclin As l inner Join TpDoc As t On t.Codigo=l.Tpdocum where l.Artigo=a.Codigo  And l.Ano=" & iAno & " -2 And l.MovStc <> 0 And l.LinAnu = 0 "
        sSql = sSql & " And t.AREAG = 4 And t.ENTIDADE = 2 And t.NATCONTA = 1 "
        If sArm = "" Then
            sSql = sSql & " ) as NV_Ano_2,"
        Else
            sSql = sSql & " and l.Armazem='" & SqlTexto(sArm) & "' ) as NV_Ano_2,"
        End If
        sSql = sSql & " 0.0 as Media, 0.0 as PrUnit,0.0 as Desconto,0.0 as NewStkMin,"
        If sCampoLivre > "" Then
            sSql = sSql & " Coalesce(cl." & sCampoLivre & ",0) as ControlN ,"
        Else
            sSql = sSql & "  0 as ControlN ,"
        End If
        If sForn = "" Then
            sSql = sSql & " a.Fornec as Fornecedor"
        Else
            sSql = sSql & " '" & SqlTexto(sForn) & "' as Fornecedor"
        End If
        sSql = sSql & " From Artigos As a"
        ' art is a second alias on Artigos, reached through a.CODREF; its Nome is shown, or ''
        ' when the reference has no article.
        sSql = sSql & " Left outer Join artigos As art On art.Codigo=a.CODREF"
        If sArm > "" Then
            sSql = sSql & " Left outer join ArtArm As ar  With (NoLock) On ar.ARTIGO =a.Codigo And ar.Armazem='" & SqlTexto(sArm) & "' "
        End If
        sSql = sSql & " Left outer Join ClArt as cl  WITH (NoLock) ON cl.Codigo=a.Codigo"
        sSql = sSql & " Left outer JOIN "


        If sArm > "" Then
            sSql = sSql & " (SELECT ls.Artigo, ls.Armazem, VendasAno = SUM(ls.VendasAno)"
        Else
            sSql = sSql & " (SELECT ls.Artigo, VendasAno = SUM(ls.VendasAno)"
        End If
        sSql = sSql & " from "
        sSql = sSql & " (SELECT l.ARTIGO, l.ARMAZEM, VendasAno = (CASE t.TPFSTC WHEN 1 THEN l.QTDORIG * (- 1) ELSE l.QTDORIG END) From DOCGCLIN l WITH (NoLock) "
        sSql = sSql & " INNER Join TPDOC t WITH (NoLock) ON l.TPDOCUM = t.CODIGO Where (l.Ano=" & iAno & ") "
        sSql = sSql & " And (l.MovStc <> 0) And (l.LinAnu = 0) And ((t.AREAG = 4 And t.ENTIDADE = 2 And t.NATCONTA = 1) ) ) ls "
        If sArm > "" Then
            sSql = sSql & " GROUP BY ls.ARTIGO, ls.ARMAZEM"
            ' Warehouse totals are matched on ar.ARMAZEM, and there is no WHERE on ar.Armazem.
            ' Articles lacking a row for sArm therefore remain, with 0 figures.
            sSql = sSql & " ) va ON a.Codigo = va.ARTIGO  And ar.ARMAZEM = va.ARMAZEM"
        Else
            sSql = sSql & " GROUP BY ls.ARTIGO"
            sSql = sSql & " ) va ON a.Codigo = va.ARTIGO "
        End If
        sSql = sSql & " Left outer JOIN "


        If sArm > "" Then
            sSql = sSql & " (SELECT ls.Artigo, ls.Armazem, VendasAno = SUM(ls.VendasAno)"
        Else
            sSql = sSql & " (SELECT ls.Artigo, VendasAno = SUM(ls.VendasAno)"
        End If
        sSql = sSql & " from "
        sSql = sSql & " (SELECT l.ARTIGO, l.ARMAZEM, VendasAno = (CASE t.TPFSTC WHEN 1 THEN l.QTDORIG * (- 1) ELSE l.QTDORIG END) From DOCGCLIN l WITH (NoLock) "
        sSql = sSql & " INNER Join TPDOC t WITH (NoLock) ON l.TPDOCUM = t.CODIGO Where (l.Ano=" & iAno & " -1) "
        sSql = sSql & " And (l.MovStc <> 0) And (l.LinAnu = 0) And ((t.AREAG = 4 And t.ENTIDADE = 2 And t.NATCONTA = 1) ) ) ls "
        If sArm > "" Then
            sSql = sSql & " GROUP BY ls.ARTIGO, ls.ARMAZEM"
            sSql = sSql & " ) va_1 ON a.Codigo = va_1.ARTIGO  And ar.ARMAZEM = va_1.ARMAZEM"
        Else
            sSql = sSql & " GROUP BY ls.ARTIGO"
            sSql = sSql & " ) va_1 ON a.Codigo = va_1.ARTIGO "
        End If
        sSql = sSql & " Left outer JOIN "


        If sArm > "" Then
            sSql = sSql & " (SELECT ls.Artigo, ls.Armazem, VendasAno = SUM(ls.VendasAno)"
        Else
            sSql = sSql & " (SELECT ls.Artigo, VendasAno = SUM(ls.VendasAno)"
        End If
        sSql = sSql & " from "
        sSql = sSql & " (SELECT l.ARTIGO, l.ARMAZEM, VendasAno = (CASE t.TPFSTC WHEN 1 THEN l.QTDORIG * (- 1) ELSE l.QTDORIG END) From DOCGCLIN l WITH (NoLock) "
        sSql = sSql & " INNER Join TPDOC t WITH (NoLock) ON l.TPDOCUM = t.CODIGO Where (l.Ano=" & iAno & " -2) "
        sSql = sSql & " And (l.MovStc <> 0) And (l.LinAnu = 0) And ((t.AREAG = 4 And t.ENTIDADE = 2 And t.NATCONTA = 1) ) ) ls "
        If sArm > "" Then
            sSql = sSql & " GROUP BY ls.ARTIGO, ls.ARMAZEM"
            sSql = sSql & " ) va_2 ON a.Codigo = va_2.ARTIGO  And ar.ARMAZEM = va_2.ARMAZEM"
        Else
            sSql = sSql & " GROUP BY ls.ARTIGO"
            sSql = sSql & " ) va_2 ON a.Codigo = va_2.ARTIGO "
        End If
        ' a.CODREF >'' excludes both empty and NULL references, because a comparison with NULL is
        ' not true.
        sSql = sSql & " where  a.CODREF >''"
        ' bSoEnc keeps only articles whose customer orders, per warehouse or article-wide, are
        ' above 0.
        If bSoEnc Then
            If sArm > "" Then
                sSql = sSql & " and Coalesce(ar.ArmEncCl,0)>0 "
            Else
                sSql = sSql & " and coalesce(a.TotEncCl,0)>0 "
            End If
        End If

        sSql = sSql & " and  a.ArtOuDes = 0 and a.Inactivo=0 "
        If sGrupo > "" Then
            sSql = sSql & " and a.Grupo='" & SqlTexto(sGrupo) & "' "
            If sFam > "" Then
                sSql = sSql & " and a.Familia='" & SqlTexto(sFam) & "' "
                If sSubFam > "" Then
                    sSql = sSql & " and a.SubFamil='" & SqlTexto(sSubFam) & "' "
                End If
            End If
        Else
            If sFam > "" Then
                sSql = sSql & " and a.Familia='" & SqlTexto(sFam) & "' "
                If sSubFam > "" Then
                    sSql = sSql & " and a.SubFamil='" & SqlTexto(sSubFam) & "' "
                End If
            Else
                If sSubFam > "" Then
                    sSql = sSql & " and a.SubFamil='" & SqlTexto(sSubFam) & "' "
                End If
            End If
        End If

        If sPrArt > "" Or sUltArt > "" Then
            sSql = sSql & " and a.Codigo>='" & SqlTexto(sPrArt) & "' and a.Codigo<='" & SqlTexto(sUltArt) & "' "
        End If
        If sCampoLivre > "" Then
            If iOpcaoControl = 0 Then
                sSql = sSql & " and Coalesce(cl." & sCampoLivre & ",0)=-1"
            End If
            If iOpcaoControl = 1 Then
                sSql = sSql & " and Coalesce(cl." & sCampoLivre & ",0)=0"
            End If
        End If
        ' sForn filters here as well as filling the Fornecedor column, so only that supplier's
        ' articles are returned.
        If sForn > "" Then
            sSql = sSql & " and a.Fornec='" & SqlTexto(sForn) & "' "
        End If
        sSql = sSql & " order by a.codigo"
        Dim objDados As New Geral.AcessoDados()
        objDados.ConectionString = Variaveis.mySession.ConnectionString.ToString
        dtRec = objDados.DataTable_Get(sSql)
        objDados = Nothing
        Return dtRec
    End Function
End Class
