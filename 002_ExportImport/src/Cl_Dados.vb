' Reads from and writes to a SQL Server database through Geral.AcessoDados. It covers lookups of
' clients, suppliers, articles, warehouses, sectors and document types, GC document headers and
' lines, and upkeep of the velvovo_DocsImportados table, which links an origin document key to a
' destination key. Every method builds its SQL by concatenation and doubles single quotes in
' string values. Each one creates its own AcessoDados with mySession's connection string and
' returns a DataTable or a Boolean, so calls share no state. FaltaTabela decides whether
' CriaTabela is needed. When TipoDadosSerie returns False, the AlteraSerie_ steps convert SerieOr.
Imports Geral.Funcoes
Imports System.Data.SqlClient
Imports Geral.Tipos

Public Class Cl_Dados


    ''' <summary>
    ''' Selects every column of the Clientes row with this Codigo. The query is the same as in
    ''' LerCliente.
    ''' </summary>
    Public Function Ler(ByVal sCodigo As String) As DataTable
        Dim sSql As String = String.Empty
        Dim dTabela As DataTable
        Dim db As New Geral.AcessoDados

        sSql = "SELECT * " _
            & " From Clientes"
        ' Quotes are doubled so a quote in the code cannot close the literal: O'Neil is sent as
        ' N'O''Neil'. The N prefix makes the literal Unicode.
        sSql += " WHERE Codigo = N'" & Replace(sCodigo, "'", "''") & "' "

        ' The connection string is read on every call, so a change to mySession applies from the
        ' next query on.
        db.ConectionString = mySession.ConnectionString.ToString

        dTabela = db.DataTable_Get(sSql)

        db = Nothing
        Return dTabela

    End Function

    ''' <summary>
    ''' Lists every client with no filter. Columns are renamed Código and Nome for display.
    ''' </summary>
    Public Function Lista() As DataTable
        Dim sSql As String = String.Empty
        Dim dTabela As DataTable
        Dim db As New Geral.AcessoDados

        sSql = "SELECT Codigo AS Código, " _
            & " Nome AS Nome " _
            & " FROM Clientes "

        db.ConectionString = mySession.ConnectionString.ToString

        dTabela = db.DataTable_Get(sSql)

        db = Nothing
        Return dTabela

    End Function

    ''' <summary>
    ''' Has the same filter as LerTpDocCli (ENTIDADE = 2), so both return the same rows for a code.
    ''' </summary>
    Public Function LerTpDoc(ByVal sCodigo As String) As DataTable
        Dim sSql As String = String.Empty
        Dim dTabela As DataTable
        Dim db As New Geral.AcessoDados

        sSql = "SELECT * " _
            & " From TpDoc"
        ' A code that exists in TpDoc but fails any of the three fixed conditions returns no rows.
        sSql += " WHERE Codigo = N'" & Replace(sCodigo, "'", "''") & "' and  (AREAG = 4) AND (ENTIDADE = 2) AND (NATCONTA = 1)"

        db.ConectionString = mySession.ConnectionString.ToString

        dTabela = db.DataTable_Get(sSql)

        db = Nothing
        Return dTabela

    End Function

    ''' <summary>
    ''' Lists the same set of types as ListaTpDocCli, with the description shown as Descrição.
    ''' </summary>
    Public Function ListaTpDoc() As DataTable
        Dim sSql As String = String.Empty
        Dim dTabela As DataTable
        Dim db As New Geral.AcessoDados

        sSql = "SELECT Codigo AS Código, " _
            & " Descr AS 'Descrição' " _
            & " FROM TpDoc where (AREAG = 4) AND (ENTIDADE = 2) AND (NATCONTA = 1) "

        db.ConectionString = mySession.ConnectionString.ToString

        dTabela = db.DataTable_Get(sSql)

        db = Nothing
        Return dTabela

    End Function

    ''' <summary>
    ''' Returns one row per document line, with the header fields repeated on each. sSerie "0" or blank
    ''' means any series and lNoDoc 0 means any number.
    ''' </summary>
    Function LerDocumentos(ByVal sCliente As String, ByVal sTpDoc As String, ByVal sDataIn As String, ByVal sDataF As String, ByVal sSerie As String, ByVal lNoDoc As Long) As DataTable
        Dim sSql As String = String.Empty
        Dim dTabela As DataTable
        Dim db As New Geral.AcessoDados


        ' Header fields come from c and line fields from l, so header values repeat on each line
        ' row.
        sSql = "Select  c.Terceiro, c.TpDoc,c.NNumdoc,c.Serie,c.Ano,l.TpLinha ,l.Artigo,l.Descr,l.Quant,l.Prunit,l.NUMLINHA,L.Desconto,l.TxDesc "
        sSql += " from DocGcCab As c "
        ' Lines are matched to their header on all four key parts, including the document type
        ' column, which is named TpDocum on the line table.
        sSql += " Inner Join DocGclin as l ON l.TpDocum=c.TpDoc And l.Ano=c.Ano And l.NNumdoc=c.NNumdoc And l.Serie=c.Serie "
        ' Excludes headers with Nvias -1. Serie > '0' is a string comparison, so an empty series
        ' and anything sorting at or below '0' is dropped.
        sSql += " where c.Nvias <> -1 And c.Serie > '0' "
        sSql += " and c.Terceiro='" & Replace(sCliente, "'", "''") & "' "
        sSql += " And c.TpDoc='" & Replace(sTpDoc, "'", "''") & "' "
        ' Style 102 parses text as yyyy.mm.dd, so callers must pass that format. A date with no
        ' time converts to midnight, so a Data value later on the end day falls outside the range.
        sSql += " and c.Data >= Convert(DateTime, '" & Replace(sDataIn, "'", "''") & "', 102) and  c.Data <= Convert(DateTime, '" & Replace(sDataF, "'", "''") & "', 102) "
        ' In VB, Nothing = "" is True, so a Nothing series also means any series.
        If Not sSerie = "0" And Not sSerie = "" Then
            sSql += " And c.Serie ='" & Replace(sSerie, "'", "''") & "' "
        End If
        If Not lNoDoc = 0 Then
            ' The number is appended as bare digits. For example, 1520 gives c.NNumDoc=1520.
            sSql += " and c.NNumDoc=" & lNoDoc & " "
        End If
        ' Sorting by the full key and then the line number keeps each document's lines together
        ' and in order, which helps a caller that groups rows per document.
        sSql += "Order by  c.TpDoc, c.NNumdoc, c.Serie, c.Ano, l.NumLinha "

        db.ConectionString = mySession.ConnectionString.ToString

        dTabela = db.DataTable_Get(sSql)

        db = Nothing
        Return dTabela

    End Function

    ''' <summary>
    ''' Reads a supplier from Fornec by Codigo, whether or not it is active.
    ''' </summary>
    Public Function LerFornecedor(ByVal sCodigo As String) As DataTable
        Dim sSql As String = String.Empty
        Dim dTabela As DataTable
        Dim db As New Geral.AcessoDados

        sSql = "SELECT * " _
            & " From Fornec"
        sSql += " WHERE Codigo = N'" & Replace(sCodigo, "'", "''") & "' "

        db.ConectionString = mySession.ConnectionString.ToString

        dTabela = db.DataTable_Get(sSql)

        db = Nothing
        Return dTabela

    End Function

    Public Function ListaFornecedores() As DataTable
        Dim sSql As String = String.Empty
        Dim dTabela As DataTable
        Dim db As New Geral.AcessoDados

        sSql = "SELECT Codigo AS Código, " _
            & " Nome AS Nome " _
            & " FROM Fornec where Inactivo<>-1"

        db.ConectionString = mySession.ConnectionString.ToString

        dTabela = db.DataTable_Get(sSql)

        db = Nothing
        Return dTabela

    End Function

    ''' <summary>
    ''' Differs from LerTpDocCli only in ENTIDADE = 1, which selects the supplier-side document
    ''' types.
    ''' </summary>
    Public Function LerTpDocForn(ByVal sCodigo As String) As DataTable
        Dim sSql As String = String.Empty
        Dim dTabela As DataTable
        Dim db As New Geral.AcessoDados

        sSql = "SELECT * " _
            & " From TpDoc"
        sSql += " WHERE Codigo = N'" & Replace(sCodigo, "'", "''") & "' and  (AREAG = 4) AND (ENTIDADE = 1) AND (NATCONTA = 1) "

        db.ConectionString = mySession.ConnectionString.ToString

        dTabela = db.DataTable_Get(sSql)

        db = Nothing
        Return dTabela

    End Function
    ''' <summary>
    ''' The same three conditions as LerTpDoc, written in a different order.
    ''' </summary>
    Public Function LerTpDocCli(ByVal sCodigo As String) As DataTable
        Dim sSql As String = String.Empty
        Dim dTabela As DataTable
        Dim db As New Geral.AcessoDados

        sSql = "SELECT * " _
            & " From TpDoc"
        sSql += " WHERE Codigo = N'" & Replace(sCodigo, "'", "''") & "' and  (ENTIDADE = 2) AND (AREAG = 4) AND (NATCONTA = 1) "

        db.ConectionString = mySession.ConnectionString.ToString

        dTabela = db.DataTable_Get(sSql)

        db = Nothing
        Return dTabela

    End Function

    ''' <summary>
    ''' Supplier-side list (ENTIDADE = 1), the counterpart of ListaTpDocCli.
    ''' </summary>
    Public Function ListaTpDocForn() As DataTable
        Dim sSql As String = String.Empty
        Dim dTabela As DataTable
        Dim db As New Geral.AcessoDados

        sSql = "SELECT Codigo AS Código, " _
            & " Descr AS 'Descrição' " _
            & " FROM TpDoc where (AREAG = 4) AND (ENTIDADE = 1) AND (NATCONTA = 1) "

        db.ConectionString = mySession.ConnectionString.ToString

        dTabela = db.DataTable_Get(sSql)

        db = Nothing
        Return dTabela

    End Function
    Public Function ListaTpDocCli() As DataTable
        Dim sSql As String = String.Empty
        Dim dTabela As DataTable
        Dim db As New Geral.AcessoDados

        sSql = "SELECT Codigo AS Código, " _
            & " Descr AS 'Descrição' " _
            & " FROM TpDoc where (ENTIDADE = 2) AND (AREAG = 4) AND (NATCONTA = 1)"

        db.ConectionString = mySession.ConnectionString.ToString

        dTabela = db.DataTable_Get(sSql)

        db = Nothing
        Return dTabela

    End Function

    ''' <summary>
    ''' Reads an article by Codigo from Artigos.
    ''' </summary>
    Public Function LerArtigo(ByVal sCodigo As String) As DataTable
        Dim sSql As String = String.Empty
        Dim dTabela As DataTable
        Dim db As New Geral.AcessoDados

        sSql = "SELECT * " _
            & " From Artigos"
        sSql += " WHERE Codigo = N'" & Replace(sCodigo, "'", "''") & "' "

        db.ConectionString = mySession.ConnectionString.ToString

        dTabela = db.DataTable_Get(sSql)

        db = Nothing
        Return dTabela

    End Function

    Public Function LerCliente(ByVal sCodigo As String) As DataTable
        Dim sSql As String = String.Empty
        Dim dTabela As DataTable
        Dim db As New Geral.AcessoDados

        sSql = "SELECT * " _
            & " From Clientes"
        sSql += " WHERE Codigo = N'" & Replace(sCodigo, "'", "''") & "' "

        db.ConectionString = mySession.ConnectionString.ToString

        dTabela = db.DataTable_Get(sSql)

        db = Nothing
        Return dTabela

    End Function

    ''' <summary>
    ''' Nome is aliased Descrição so the warehouse list has the same column headings as the sector
    ''' and document type lists.
    ''' </summary>
    Public Function ListaArmazens() As DataTable
        Dim sSql As String = String.Empty
        Dim dTabela As DataTable
        Dim db As New Geral.AcessoDados

        sSql = "SELECT Codigo AS Código, " _
            & " Nome AS 'Descrição' " _
            & " from Armazens"

        db.ConectionString = mySession.ConnectionString.ToString

        dTabela = db.DataTable_Get(sSql)

        db = Nothing
        Return dTabela

    End Function
    Public Function ListaSetores() As DataTable
        Dim sSql As String = String.Empty
        Dim dTabela As DataTable
        Dim db As New Geral.AcessoDados

        sSql = "SELECT Codigo AS Código, " _
            & " Descr AS 'Descrição' " _
            & " from Sectores"

        db.ConectionString = mySession.ConnectionString.ToString

        dTabela = db.DataTable_Get(sSql)

        db = Nothing
        Return dTabela

    End Function

    ''' <summary>
    ''' Reads a sector by Codigo from Sectores, the same table that ListaSetores lists.
    ''' </summary>
    Function LerSetor(ByVal sCodigo As String) As DataTable
        Dim sSql As String = String.Empty
        Dim dTabela As DataTable
        Dim db As New Geral.AcessoDados

        sSql = "SELECT * " _
            & " From Sectores"
        sSql += " WHERE Codigo = N'" & Replace(sCodigo, "'", "''") & "' "

        db.ConectionString = mySession.ConnectionString.ToString

        dTabela = db.DataTable_Get(sSql)

        db = Nothing
        Return dTabela

    End Function

    Public Function LerArmazem(ByVal sCodigo As String) As DataTable
        Dim sSql As String = String.Empty
        Dim dTabela As DataTable
        Dim db As New Geral.AcessoDados

        sSql = "SELECT * " _
            & " From Armazens"
        sSql += " WHERE Codigo = N'" & Replace(sCodigo, "'", "''") & "' "

        db.ConectionString = mySession.ConnectionString.ToString

        dTabela = db.DataTable_Get(sSql)

        db = Nothing
        Return dTabela

    End Function

    ''' <summary>
    ''' Returns True when velvovo_DocsImportados is not found as a base table. Returns False when it
    ''' exists or when the query throws.
    ''' </summary>
    Public Function FaltaTabela() As Boolean
        Dim sSql As String = String.Empty
        Dim dTabela As DataTable
        Try
            ' COUNT always returns one row, so the zero-row check below only guards an empty
            ' result from DataTable_Get.
            sSql = "SELECT COUNT(TABLE_CATALOG) AS Contador "
            sSql += " FROM            INFORMATION_SCHEMA.TABLES "
            ' The name is matched in any schema, while CriaTabela creates the table in dbo.
            sSql += " WHERE        (TABLE_TYPE = 'BASE TABLE') AND (TABLE_NAME = 'velvovo_DocsImportados')"

            Dim db As New Geral.AcessoDados

            db.ConectionString = mySession.ConnectionString.ToString

            dTabela = db.DataTable_Get(sSql)

            If dTabela.Rows.Count = 0 Then
                Return True
            End If
            ' Contador is compared late-bound with 0, so a count of 0 means the table is missing.
            If dTabela.Rows(0)("Contador") = 0 Then
                Return True
            End If

            Return False
        Catch ex As Exception
            ' On any error the result is False, so a failed connection reads as "table present"
            ' and CriaTabela is not triggered.
            dTabela = Nothing
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Creates velvovo_DocsImportados as a single statement sent through ExecutaSqlEmTransacao.
    ''' CREATE TABLE errors if the table already exists, so call this only after FaltaTabela returns
    ''' True.
    ''' </summary>
    Public Function CriaTabela() As Boolean
        Dim sSql As String = String.Empty
        Dim bResultado As Boolean = False
        Dim ListaSql As New List(Of String)


        sSql = " CREATE TABLE [dbo].[velvovo_DocsImportados]( "

        ' The four origin columns are NOT NULL because they form the primary key. The destination
        ' columns accept NULL.
        sSql += " [TpDocOr] [nvarchar](3) Not NULL, "
        sSql += "   [AnoOr] [smallint] Not NULL, "
        sSql += "   [SerieOr] [nvarchar](10) Not NULL, "
        sSql += "   [NoDocOr] [Int] Not NULL,"

        sSql += " [TpDocDst] [nvarchar](3) NULL, "
        sSql += "   [AnoDst] [smallint] NULL, "
        sSql += "   [SerieDst] [nvarchar](10) NULL, "
        sSql += " [NoDocDst] [Int] NULL, "

        sSql += " Constraint [PK_velvovo_DocsImportados] PRIMARY KEY CLUSTERED "
        sSql += " ( "
        sSql += " [TpDocOr] Asc, "
        sSql += "   [AnoOr] ASC, "
        sSql += "   [SerieOr] Asc, "
        sSql += " [NoDocOr] ASC "
        ' IGNORE_DUP_KEY = OFF makes a second insert with the same origin key raise an error
        ' rather than being skipped silently.
        sSql += " )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY] "
        sSql += " ) ON [PRIMARY] "


        ListaSql.Add(sSql)

        Dim db As New Geral.AcessoDados

        db.ConectionString = mySession.ConnectionString.ToString
        bResultado = db.ExecutaSqlEmTransacao(ListaSql)

        db = Nothing

        Return bResultado
    End Function

    ''' <summary>
    ''' Reads one GC header by type, year, series and number. Year and number are inserted as bare
    ''' numbers.
    ''' </summary>
    Function LerDocumentoGC(sTpdoc As String, iAno As Short, sSerie As String, lNoDoc As Long) As Data.DataTable
        Dim sSql As String = String.Empty
        Dim dTabela As DataTable
        Dim db As New Geral.AcessoDados

        sSql = "SELECT * " _
            & " From DocGCCab"
        sSql += " WHERE Tpdoc = N'" & Replace(sTpdoc, "'", "''") & "' and Ano=" & iAno & " and Serie='" & Replace(sSerie, "'", "''") & "' and NNumdoc=" & lNoDoc & " "

        db.ConectionString = mySession.ConnectionString.ToString

        dTabela = db.DataTable_Get(sSql)

        db = Nothing
        Return dTabela
    End Function

    ''' <summary>
    ''' The success of the DELETE is passed on. The caller gets True even when no row matched.
    ''' </summary>
    Function ApagaDocImportado(sTpdoc As String, iAno As Short, sSerie As String, lNoDoc As Long) As Boolean
        Dim sSql As String = String.Empty
        Dim bResultado As Boolean = False


        sSql = "DELETE FROM velvovo_DocsImportados "
        ' Removes the link for this origin key, so GravadocImportado can later record the same
        ' origin again without a key violation.
        sSql += " WHERE TpdocOr = N'" & Replace(sTpdoc, "'", "''") & "' and AnoOr=" & iAno & " and SerieOr='" & Replace(sSerie, "'", "''") & "' and NoDocOr=" & lNoDoc & " "

        Dim db As New Geral.AcessoDados

        db.ConectionString = mySession.ConnectionString.ToString
        bResultado = db.ExecutaSql(sSql)

        db = Nothing

        Return bResultado
    End Function

    ''' <summary>
    ''' sChave holds the origin key as text: index 0 is the type, 1 the number, 2 the series and 3
    ''' the year. An array shorter than four elements throws before any SQL runs.
    ''' </summary>
    Function GravadocImportado(sChave() As String, sTpdoc As String, iAno As Short, sSerie As String, lNoDoc As Long) As Boolean
        Dim sSql As String = String.Empty
        Dim bResultado As Boolean = False
        Dim ListaSql As New List(Of String)
        Dim iAnoOr As Short
        Dim lNoDocOr As Long

        ' If either number fails to parse, the method returns False and the database is not
        ' touched. For example, year "2a", or any year above 32767 (the Short limit), fails.
        If Not Short.TryParse(sChave(3), iAnoOr) OrElse Not Long.TryParse(sChave(1), lNoDocOr) Then
            Return False
        End If

        sSql = " INSERT INTO velvovo_DocsImportados (TpDocOr,AnoOr,SerieOr,NoDocOr,TpDocDst,AnoDst,SerieDst,NoDocDst)"
        sSql += " VALUES "
        sSql += "("
        ' The values follow the column list order: type, year, series and number of the origin,
        ' then the same for the destination.
        sSql += "'" & Replace(sChave(0), "'", "''") & "' , " & iAnoOr & " , '" & Replace(sChave(2), "'", "''") & "' ," & lNoDocOr & " ,"
        sSql += "'" & Replace(sTpdoc, "'", "''") & "' , " & iAno & " , '" & Replace(sSerie, "'", "''") & "' ," & lNoDoc & " "
        sSql += ")"

        ListaSql.Add(sSql)

        Dim db As New Geral.AcessoDados

        db.ConectionString = mySession.ConnectionString.ToString

        ' An origin key that is already recorded breaks the primary key, and the INSERT fails.
        bResultado = db.ExecutaSqlEmTransacao(ListaSql)

        db = Nothing

        Return bResultado
    End Function

    ''' <summary>
    ''' Looks up the link for an origin document. With the primary key that CriaTabela creates, the
    ''' result has at most one row.
    ''' </summary>
    Function LerDocImportado(sTpdoc As String, iAno As Short, sSerie As String, lNoDoc As Long) As Data.DataTable
        Dim sSql As String = String.Empty
        Dim dTabela As DataTable
        Dim db As New Geral.AcessoDados

        sSql = "SELECT * " _
            & " From velvovo_DocsImportados"
        sSql += " WHERE TpdocOr = N'" & Replace(sTpdoc, "'", "''") & "' and AnoOr=" & iAno & " and SerieOr='" & Replace(sSerie, "'", "''") & "' and NoDocOr=" & lNoDoc & " "

        db.ConectionString = mySession.ConnectionString.ToString

        dTabela = db.DataTable_Get(sSql)

        db = Nothing
        Return dTabela
    End Function

    ''' <summary>
    ''' Returns the Tx1 to Tx4 rates of the VAT regime set on the supplier (Fornec.RegIVA joined to
    ''' RgIVA.Codigo). There is no row when the supplier is missing or its RegIVA has no match.
    ''' </summary>
    Function LerIVAS(ByVal sCodigo As String) As DataTable
        Dim sSql As String = String.Empty
        Dim dTabela As DataTable
        Dim db As New Geral.AcessoDados

        sSql = " Select  r.Tx1,r.Tx2,r.Tx3,r.Tx4 "
        sSql += " From fornec As f "
        sSql += "inner Join RgIVA as r ON r.Codigo=f.RegIVA "
        sSql += "  where f.codigo =N'" & Replace(sCodigo, "'", "''") & "' "

        db.ConectionString = mySession.ConnectionString.ToString

        dTabela = db.DataTable_Get(sSql)

        db = Nothing
        Return dTabela

    End Function

    ''' <summary>
    ''' Returns False only when the SerieOr column of sTabela exists with a type other than
    ''' nvarchar. A missing table or column, or an error, returns True, and the caller then makes no
    ''' conversion.
    ''' </summary>
    Function TipoDadosSerie(sTabela As String) As Boolean
        Dim sSql As String = String.Empty
        Dim dTabela As DataTable
        Try
            ' Tamanho and Column_Name are fetched, but only TipoDado is read.
            sSql = "Select  DATA_TYPE As TipoDado,coalesce(Character_Maximum_length,0) As Tamanho,Column_Name"
            sSql += " From INFORMATION_SCHEMA.COLUMNS "
            sSql += " Where TABLE_NAME = '" & Replace(sTabela, "'", "''") & "' " & " and Column_Name='SerieOr' "

            Dim db As New Geral.AcessoDados

            db.ConectionString = mySession.ConnectionString.ToString

            dTabela = db.DataTable_Get(sSql)

            If dTabela.Rows.Count = 0 Then
                Return True
            End If
            If dTabela.Rows(0)("TipoDado") = "nvarchar" Then
                Return True
            End If
            Return False
        Catch ex As Exception
            dTabela = Nothing
            Return True
        End Try

    End Function
    ''' <summary>
    ''' The table and constraint names are inserted unquoted, so they must be valid SQL identifiers.
    ''' The key is dropped first because SQL Server will not alter a column that belongs to a
    ''' primary key.
    ''' </summary>
    Public Function AlteraSerie_DropChave(ByVal sTabela As String, sChave As String) As Boolean
        Dim bResultado = False
        Dim sSql As String = String.Empty
        Dim ListaSql As New List(Of String)

        sSql = " ALTER TABLE  " & sTabela & " "
        sSql += " DROP Constraint " & sChave & " "

        ListaSql.Add(sSql)

        Dim db As New Geral.AcessoDados

        db.ConectionString = mySession.ConnectionString.ToString
        bResultado = db.ExecutaSqlEmTransacao(ListaSql)

        db = Nothing

        Return bResultado
    End Function
    ''' <summary>
    ''' Brings SerieOr to nvarchar(10) NOT NULL, as CriaTabela defines it. Run this between
    ''' AlteraSerie_DropChave and AlteraSerie_AddChave. Values longer than 10 characters make the
    ''' ALTER fail.
    ''' </summary>
    Public Function AlteraSerie_AlteraTipo(ByVal sTabela As String) As Boolean
        Dim bResultado As Boolean = False
        Dim sSql As String = String.Empty
        Dim ListaSql As New List(Of String)

        sSql = " ALTER TABLE  " & sTabela & " "
        sSql += " ALTER COLUMN"
        sSql += " SerieOr nvarchar(10) Not NULL"
        ListaSql.Add(sSql)

        Dim db As New Geral.AcessoDados

        db.ConectionString = mySession.ConnectionString.ToString
        bResultado = db.ExecutaSqlEmTransacao(ListaSql)

        db = Nothing

        Return bResultado
    End Function
    ''' <summary>
    ''' Rebuilds the primary key on the same four origin columns as CriaTabela. With no CLUSTERED or
    ''' NONCLUSTERED given, SQL Server makes it clustered unless the table already has a clustered
    ''' index.
    ''' </summary>
    Public Function AlteraSerie_AddChave(ByVal sTabela As String, sChave As String) As Boolean
        Dim bResultado = False
        Dim sSql As String = String.Empty
        Dim ListaSql As New List(Of String)

        sSql = "ALTER TABLE " & sTabela & " "
        sSql += " ADD Constraint " & sChave & " "
        sSql += " PRIMARY KEY ("
        sSql += " TpDocOr Asc, AnoOr Asc,SerieOr Asc,NoDocOr Asc)"
        ListaSql.Add(sSql)

        Dim db As New Geral.AcessoDados

        db.ConectionString = mySession.ConnectionString.ToString
        bResultado = db.ExecutaSqlEmTransacao(ListaSql)

        db = Nothing

        Return bResultado
    End Function
    ''' <summary>
    ''' Sets SerieDst to nvarchar(10) NOT NULL, where CriaTabela allows NULL. The ALTER fails if any
    ''' existing row has a NULL SerieDst.
    ''' </summary>
    Public Function AlteraSerie_AlteraTipo_Outro(ByVal sTabela As String) As Boolean
        Dim bResultado As Boolean = False
        Dim sSql As String = String.Empty
        Dim ListaSql As New List(Of String)

        sSql = " ALTER TABLE  " & sTabela & " "
        sSql += " ALTER COLUMN"
        sSql += " SerieDst nvarchar(10) Not NULL"
        ListaSql.Add(sSql)

        Dim db As New Geral.AcessoDados

        db.ConectionString = mySession.ConnectionString.ToString
        bResultado = db.ExecutaSqlEmTransacao(ListaSql)

        db = Nothing

        Return bResultado
    End Function

End Class
