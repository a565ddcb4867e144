''' <summary>
''' Brings the application's SQL Server catalog up to a target version, based on the VersaoCatalogo
''' value stored in isi_sistema for the row whose Numero is iNumeroAplicacao. dbUpdate reads that
''' value and picks a step: CriarTabelas for a fresh catalog, or Compatibiliza01 for version 1.
''' Updatecatalogo then writes the target version. Every statement runs through a new
''' Geral.AcessoDados built from mySession.ConnectionString. Update is separate from this path: it
''' runs a script file batch by batch, split on GO lines.
''' </summary>
Public Class cl_DataBaseUpdate

    ''' <summary>
    ''' Version 0 creates every table and version 1 only widens the user e-mail column; both then
    ''' store iNovaVersao, version 0 only once all its tables exist. Any other stored version
    ''' changes nothing. The result is always True, so a caller cannot tell from it whether a
    ''' statement failed.
    ''' </summary>
    Public Function dbUpdate(ByVal iNovaVersao As Integer) As Boolean
        Dim Sql As String = String.Empty
        Dim Tabela As DataTable
        Dim iVersao As Integer
        ' iNumeroAplicacao selects this application's row in isi_sistema; the same filter is used
        ' when Updatecatalogo writes the version back.
        Sql = "SELECT VersaoCatalogo FROM  isi_sistema WHERE  (Numero = " & iNumeroAplicacao & ")"
        Tabela = (New Geral.AcessoDados() With {.ConectionString = mySession.ConnectionString.ToString}).DataTable_Get(Sql)
        ' Rows(0) requires that row to exist. With no match, this line throws, and nothing in
        ' dbUpdate catches the exception.
        iVersao = TransformaEmInteiro(Tabela.Rows(0)("VersaoCatalogo"))
        Select Case iVersao
            Case 0
                ' A fresh catalog goes straight to iNovaVersao without running Compatibiliza01,
                ' because CriarTabelas already declares eMail as nvarchar(100), the width that
                ' Compatibiliza01 sets.
                CriarTabelas()
                ' The new version is written only when every table created above exists.
                Sql = "SELECT COUNT(*) AS Total FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_SCHEMA = 'dbo' AND TABLE_NAME IN ('isi_Utilizadores','isi_Utilizadores_EXT','isi_STP_Parametros','isi_STP_Mov_Lin','isi_STP_Mov_Cab','isi_STP_PedidosOrc')"
                Tabela = (New Geral.AcessoDados() With {.ConectionString = mySession.ConnectionString.ToString}).DataTable_Get(Sql)
                ' The query counts which tables exist, not whether each CREATE succeeded. A rerun
                ' in which some tables already existed still reaches 6 and records the version. If
                ' only 5 are found, the version stays 0 and the next call tries CriarTabelas
                ' again.
                If TransformaEmInteiro(Tabela.Rows(0)("Total")) = 6 Then
                    Updatecatalogo(iNovaVersao)
                End If
            Case 1
                ' Example: a stored version of 1 with iNovaVersao 2 widens eMail and stores 2. A
                ' later call then finds 2, matches no Case and changes nothing.
                Compatibiliza01()
                Updatecatalogo(iNovaVersao)

        End Select
        Return True
    End Function
    ''' <summary>
    ''' Runs a SQL script file as batches. Lines accumulate until one whose trimmed text is GO, and
    ''' then that batch is executed. Blank lines are dropped, and other lines keep their original
    ''' indentation.
    ''' </summary>
    Private Function Update(ByVal sFile As String, ByVal iCatalogo As Integer) As Boolean
        Dim sql As String
        Dim MyLine As String
        Dim sTextoSQL As String = String.Empty
        Dim bRet As Boolean


        With New Geral.AcessoDados() : .ConectionString = mySession.ConnectionString.ToString()

            Try

                ' File number 1 is fixed, so this call fails into the Catch if number 1 is already
                ' open elsewhere in the program.
                FileOpen(1, sFile, OpenMode.Input)
                Do Until EOF(1)
                    MyLine = LineInput(1)
                    sql = Trim(MyLine)

                    If (sql = "GO") Then
                        ' bRet keeps only the latest batch's result, so the return value reflects
                        ' the last GO-terminated batch. If the file has no GO line, bRet stays
                        ' False and nothing is executed.
                        bRet = (.ExecutaSql(sTextoSQL))
                        sTextoSQL = ""
                    ElseIf (sql = "") Then
                    Else
                        ' Lines after the final GO are collected here but never executed, because
                        ' a batch runs only when a GO line is reached.
                        sTextoSQL &= MyLine & ControlChars.CrLf


                    End If
                Loop
                FileClose(1)

            Catch exc As Exception
                ' A read failure shows the message to the user and makes the function return
                ' False. Batches executed before the failure stay applied.
                MsgBox(exc.Message.ToString)
                bRet = False
                ' Closing here as well releases file number 1 when the error happens partway
                ' through reading.
                FileClose(1)
            End Try

        End With

        Return bRet
    End Function
    ''' <summary>
    ''' Writes iVersao as the catalog version for this application's row and returns the ExecutaSql
    ''' result. dbUpdate calls it without checking that result.
    ''' </summary>
    Private Function Updatecatalogo(ByVal iVersao As Integer) As Boolean
        Dim Sql As String = String.Empty

        Dim bRet As Boolean = False

        Sql = "UPDATE  isi_sistema SET VersaoCatalogo =" & iVersao & " WHERE  (Numero = " & iNumeroAplicacao & ")"

        With New Geral.AcessoDados() : .ConectionString = mySession.ConnectionString.ToString()
            bRet = (.ExecutaSql(Sql))

        End With
        Return bRet
    End Function
    ''' <summary>
    ''' Issues one CREATE TABLE per table through a single AcessoDados. Each result lands in bRet,
    ''' is overwritten by the next one and is never reported, which is why dbUpdate checks the
    ''' outcome by counting the tables afterwards.
    ''' </summary>
    Public Sub CriarTabelas()
        Dim sTextoSQL As String = String.Empty
        Dim bRet As Boolean

        With New Geral.AcessoDados() : .ConectionString = mySession.ConnectionString.ToString()
            'Utilizadores
            sTextoSQL = "CREATE Table [dbo].[isi_Utilizadores]("
            sTextoSQL += " [CodUtil] [nvarchar](10) Not NULL,    [Nome] [nvarchar](50) NULL,    [Password] [nvarchar](10) NULL,    [eMail] [nvarchar](100) NULL,"
            sTextoSQL += " Constraint [PK_isi_Utilizadores] PRIMARY KEY CLUSTERED "
            sTextoSQL += " ("
            sTextoSQL += " [CodUtil] Asc"
            sTextoSQL += " )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]"
            sTextoSQL += " ) ON [PRIMARY]"
            bRet = (.ExecutaSql(sTextoSQL))

            'Utilizadores Níveis
            sTextoSQL = "CREATE Table [dbo].[isi_Utilizadores_EXT]("
            ' isi_Utilizadores_EXT uses the same CodUtil key as isi_Utilizadores, giving one row
            ' per user, but no foreign key links the two tables.
            sTextoSQL += " [CodUtil] [nvarchar](10) Not NULL,    " & _
                        "    [Nivel] [smallint] NULL,    [PedidoInterno] [smallint] NULL,    [AprovarPedInterno] [smallint] NULL,"
            sTextoSQL += " [GerarOrcamento] [smallint] NULL,    [PedidoEncomenda] [smallint] NULL,    [AprovarPedEncomenda] [smallint] NULL,"
            sTextoSQL += " [GerarEncomenda] [smallint] NULL,"
            sTextoSQL += " Constraint [PK_isi_Utilizadores_EXT] PRIMARY KEY CLUSTERED "
            sTextoSQL += " ("
            sTextoSQL += " [CodUtil] Asc"
            sTextoSQL += " )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]"
            sTextoSQL += " ) ON [PRIMARY]"
            bRet = (.ExecutaSql(sTextoSQL))

            'Parametros Operacionais
            sTextoSQL = "CREATE Table [dbo].[isi_STP_Parametros]("
            sTextoSQL += " [Numero] [smallint] Not NULL,    [Setor] [nvarchar](3) NULL,    [Arm] [nvarchar](6) NULL,    [TpDocEnc] [nvarchar](3) NULL,    [SerieEnc] [nvarchar](10) NULL,"
            sTextoSQL += " [TpDocOrc] [nvarchar](3) NULL,"
            sTextoSQL += " [SerieOrc] [nvarchar](10) NULL,"
            sTextoSQL += " Constraint [PK_isi_STP_Parametros] PRIMARY KEY CLUSTERED "
            sTextoSQL += " ("
            sTextoSQL += " [Numero] Asc"
            sTextoSQL += " )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]"
            sTextoSQL += " ) ON [PRIMARY]"
            bRet = (.ExecutaSql(sTextoSQL))

            'DOCUMENTOS
            sTextoSQL = "CREATE Table [dbo].[isi_STP_Mov_Lin]("
            ' isi_STP_Mov_Lin is keyed by (Numero, Tipo, Id). Because Id is an identity, many
            ' lines can share one Numero and Tipo pair.
            sTextoSQL += " [Numero] [Int] Not NULL,    [Tipo] [smallint] Not NULL,    [Artigo] [nvarchar](15) NULL,    [Unidade] [nvarchar](3) NULL," & _
                        "    [Quant] [money] NULL,    [PrUnit] [money] NULL,"
            sTextoSQL += " [Desconto] [money] NULL,    [Arm] [nvarchar](3) NULL,    [CCusto] [nvarchar](6) NULL,    [Id] [Int] IDENTITY(1, 1) Not NULL," & _
                         vbTab & "[DataEntrega] [DateTime] NULL,    [Cotada] [bit] NULL,"
            sTextoSQL += " [DocOrcDetalhe] [nvarchar](30) NULL,"
            sTextoSQL += " Constraint [PK_isi_STP_Mov_Lin] PRIMARY KEY CLUSTERED "
            sTextoSQL += " ("
            sTextoSQL += "   [Numero] Asc,    [Tipo] ASC," & _
                        ""
            sTextoSQL += " [Id] Asc"
            sTextoSQL += " )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]"
            sTextoSQL += " ) ON [PRIMARY]"
            bRet = (.ExecutaSql(sTextoSQL))

            ' isi_STP_Mov_Cab is keyed by (Numero, Tipo) alone, which is the leading part of the
            ' line table's key. No foreign key ties the lines to this table.
            sTextoSQL = " CREATE Table [dbo].[isi_STP_Mov_Cab]("
            sTextoSQL += " [Numero] [Int] Not NULL,    [Tipo] [smallint] Not NULL,    [Fornecedor] [nvarchar](15) NULL,    [Data] [DateTime] NULL," & _
                        "    [Estado] [smallint] NULL,    [Ref] [nvarchar](25) NULL,    [Anulado] [smallint] NULL,"
            sTextoSQL += " [OpNovo] [nvarchar](10) NULL,    [DataNovo] [DateTime] NULL,    [OpUpDate] [nvarchar](10) NULL,    [DataUpDate] [DateTime] NULL,    " & _
                        "[Id_Doc] [nvarchar](25) NULL,    [Doc_Seg] [nvarchar](25) NULL,    " & _
                        "[DataAprovPI] [DateTime] NULL,    [QuemAprovPI] [nvarchar](10) NULL,"
            sTextoSQL += " [DataAprovPE] [DateTime] NULL,    [QuemAprovPE] [nvarchar](10) NULL,    [Moeda] [nvarchar](3) NULL,    " & _
                        "[AbertoParaOrc] [smallint] NULL,"

            sTextoSQL += " Constraint [PK_isi_STP_Mov_Cab] PRIMARY KEY CLUSTERED "
            sTextoSQL += " ("
            sTextoSQL += " [Numero] Asc,"
            sTextoSQL += " [Tipo] ASC"
            sTextoSQL += " )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]"
            sTextoSQL += " ) ON [PRIMARY]"
            bRet = (.ExecutaSql(sTextoSQL))
            'Cotacoes
            sTextoSQL = " CREATE Table [dbo].[isi_STP_PedidosOrc]("
            ' Id is an identity and leads the key, so several rows may share a NoPedido, each with
            ' its own Id.
            sTextoSQL += " [Id] [Int] IDENTITY(1, 1) Not NULL," & vbTab & "[NoPedido] [Int] Not NULL,    [IdDoc] [nvarchar](25) NULL," & _
                        "    [Fornec] [nvarchar](15) NULL,"
            sTextoSQL += " Constraint [PK_isi_STP_PedidosOrc] PRIMARY KEY CLUSTERED "
            sTextoSQL += " ("
            sTextoSQL += " [Id] Asc,"
            sTextoSQL += " [NoPedido] ASC"
            sTextoSQL += " )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]"
            sTextoSQL += " ) ON [PRIMARY]"
            bRet = (.ExecutaSql(sTextoSQL))


        End With

    End Sub
    ''' <summary>
    ''' Widens isi_utilizadores.eMail to nvarchar(100) for catalogs at version 1. The ExecutaSql
    ''' result is discarded, so dbUpdate records the new version whether or not the ALTER succeeded.
    ''' </summary>
    Public Sub Compatibiliza01()
        Dim sTextoSQL As String = String.Empty
        Dim bRet As Boolean

        With New Geral.AcessoDados() : .ConectionString = mySession.ConnectionString.ToString()
            sTextoSQL = "ALTER Table isi_utilizadores"
            sTextoSQL += " ALTER COLUMN eMail NVARCHAR(100)"
            bRet = (.ExecutaSql(sTextoSQL))
        End With
    End Sub
End Class
