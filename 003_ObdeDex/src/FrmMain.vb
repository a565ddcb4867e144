' Main form of the import tool: on load it connects to SQL Server, prepares the ERP API session,
' and brings the import tables up to date before the menus are used. LigaBD stores the connection
' in the shared mySession and starts the shared mApiXGCO. The table checks, CriarTabelas and the
' Compatibiliza methods all read their connection string from mySession, so they can only run
' after LigaBD. The menu handlers each open one dialog modally, sometimes passing inOp to choose
' the mode. Closing the form ends the API session.
Imports System.ComponentModel

Imports brileVex
Imports evbeVia

Public Class FrmMain
    ''' <summary>
    ''' Holds Application.ProductName from load onward; LigaBD uses it as the base name of the
    ''' settings file.
    ''' </summary>
    Private sFicheiroisi As String
    Private sPercurso As String
    ''' <summary>
    ''' Used at load to test whether isi_Imp_DocCab exists, and by AtualizaTerceiros to read
    ''' document headers and write each Terceiro onto their lines.
    ''' </summary>
    Private oDados As New Cl_Dados
    ''' <summary>
    ''' Filled only by Licenciamento, with the licence's client name.
    ''' </summary>
    Private sLicenciamento As String
    Const SageConf_Bisiness_win As String = "Business.win"
    Const SageConf_100c_win As String = "100c.win"

    Private mDocCom As DocumentoComercial = Nothing
    ''' <summary>
    ''' Order matters here. LigaBD must fill mySession.ConnectionString before any table check.
    ''' CriarTabelas must run before the column checks, because they query tables it creates.
    ''' CriarTabelas makes no FornDef column, so on a new database Compatibiliza01 also runs on the
    ''' first start.
    ''' </summary>
    Private Sub FrmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        sFicheiroisi = Application.ProductName
        LigaBD()
        If oDados.FaltaTabela("isi_Imp_DocCab") Then
            CriarTabelas()
        End If
        ' An empty result means isi_Imp_Parametros has no FornDef column, a column Compatibiliza01
        ' adds. That is the sign this migration has not run yet.
        Dim tb As DataTable = PodeCompatibilizar_01()
        If tb.Rows.Count = 0 Then
            Compatibiliza01()
        End If


        ' Compatibiliza03 runs only when isi_Imp_DocRec has no SerieRec column, the last one it adds.
        tb = PodeCompatibilizar_03()
        If tb.Rows.Count = 0 Then
            Compatibiliza03()
        End If
        ' Runs last because it shows values that LigaBD put into mySession.
        SetupStatusBar()
    End Sub

    ''' <summary>
    ''' Shows server and database name from mySession; these are only set when LigaBD's connection
    ''' step returned True.
    ''' </summary>
    Private Sub SetupStatusBar()
        sb_versao.Text = "Versão: " & My.Application.Info.Version.ToString
        sb_Servidor.Text = "Servidor: " & mySession.Servidor
        sb_bd.Text = "Base de Dados: " & mySession.NomeBaseDados

    End Sub

    ''' <summary>
    ''' Ensures a settings file with SQL connection data exists, asking through Geral dialogs when
    ''' it is missing or incomplete. It then loads the connection into mySession, makes sure the
    ''' Sage settings are filled, and starts the ERP API. Any refusal or API failure stops the
    ''' process with End.
    ''' </summary>
    Private Sub LigaBD()

        Dim sPathIni As String = String.Empty

        KeyPreview = True

        Dim sb As New Geral.Base
        ' The folder must exist before a settings file can be created inside it.
        sb.Directoria_Criar(Environment.GetEnvironmentVariable("PUBLIC") & "\" & "LORVENO")
        sb = Nothing


        ' For a product name P, the path is %PUBLIC%\LORVENO\P.isi; every later step reads this
        ' same file.
        sPathIni = Environment.GetEnvironmentVariable("PUBLIC") & "\" & "LORVENO" & "\" & sFicheiroisi & ".isi"

        ' A new session object replaces mySession; the rest of loading and all table methods read
        ' connection data from it.
        mySession = New cl_sessao

        With mySession
            .FicheiroIni = sPathIni
        End With

        '-- verificar se o ficheiro Ini existe

        Dim sConnect As String = String.Empty
        Dim sServerName As String = String.Empty
        Dim sSqlUserName As String = String.Empty
        Dim sSqlPassWord As String = String.Empty
        Dim sDataBase As String = String.Empty

        Dim oIni As New Geral.ini
        With oIni
            .FicheiroIni = sPathIni
        End With


        ' With no settings file, Ligacaodados_Criar is asked to create one. On False, End stops
        ' the process at once, and no Closing handler runs.
        If System.IO.File.Exists(mySession.FicheiroIni.ToString) = False Then
            Dim oB As New Geral.Base
            If oB.Ligacaodados_Criar(mySession.FicheiroIni.ToString) Then
            Else
                oB = Nothing
                End
            End If
        Else
            ' With an existing file, a blank value in any of the four SQL keys sends the user
            ' through the same creation step; Or evaluates all four reads.
            If oIni.Ler("SQL", "Servidor", False) = "" Or _
                oIni.Ler("Sql", "Username", False) = "" Or _
                      oIni.Ler("Sql", "Password", False) = "" Or _
                      oIni.Ler("Sql", "Empresa", False) = "" Then
                Dim oB As New Geral.Base
                If oB.Ligacaodados_Criar(mySession.FicheiroIni.ToString) Then
                Else
                    oB = Nothing
                    End
                End If
            End If

        End If

        Dim b As New Geral.Base
        ' Only when this returns True are sConnect and the other four strings copied into
        ' mySession. On False the session keeps just FicheiroIni.
        If b.LigacaoBaseDados(sConnect, sServerName, sSqlUserName, sSqlPassWord, sDataBase, mySession.FicheiroIni.ToString) Then
            With mySession
                .ConnectionString = sConnect
                .Servidor = sServerName.ToString
                .SqlUser = sSqlUserName.ToString
                .SqlPassword = sSqlPassWord.ToString
                .NomeBaseDados = sDataBase
                .FicheiroIni = Environment.GetEnvironmentVariable("PUBLIC") & "\" & "LORVENO" & "\" & sFicheiroisi & ".isi"
            End With

        Else

        End If

        b = Nothing

        Dim oSis As New Geral.Sistema
        oSis = Nothing
        b = Nothing

        ' Keeps the settings file path, the same one held in mySession.FicheiroIni.
        sPercurso = sPathIni

        ' The Sage settings come from the same file; if any of the five is blank, the Sage100C
        ' dialog is shown modally before the API is started.
        Dim gSg100c As New Geral.cl_Sage100c

        With gSg100c
            .FicheiroIni = mySession.FicheiroIni
            .Ler()

            If .PercursoSage = "" Or _
                .Password = "" Or _
                .PercursoLog = "" Or _
                .Empresa = "" Or _
                .User = "" Then
                Dim oSage As New Geral.Sage100C
                With oSage
                    .FicheiroIni = mySession.FicheiroIni
                    .ShowDialog()
                End With
            Else

            End If
        End With

        ' Any result other than Success shows its message and ends the process, so the form never
        ' stays open without an initialised API.
        Dim oRes = ApiInicializar()
        If oRes.Tipo = Result.EnumResultType.Success Then
        Else
            Dim sMsg As String = String.Empty
            sMsg = oRes.Mensagem.ToString
            MsgBox(sMsg, MsgBoxStyle.Critical, "ObdeDex")
            End
        End If

        oSis = Nothing
        b = Nothing

    End Sub

    ''' <summary>
    ''' Reads the Sage settings from the file again instead of reusing those from LigaBD, so it sees
    ''' the file as it stands after the Sage100C dialog. The shared mApiXGCO is created only the
    ''' first time, set to S2023. The result of Inicializar is returned unchanged; user and password
    ''' are passed twice.
    ''' </summary>
    Private Function ApiInicializar() As Result
        Dim sEmpresa As String
        Dim sPercursoSage As String
        Dim sPercursoLog As String
        Dim sUser As String
        Dim sPassword As String

        Dim ogSg100c As New Geral.cl_Sage100c

        With ogSg100c
            .FicheiroIni = mySession.FicheiroIni
            .Ler()
            sPercursoSage = .PercursoSage
            sPercursoLog = .PercursoLog
            sEmpresa = .Empresa
            sUser = .User
            sPassword = .Password
        End With

        ogSg100c = Nothing


        If IsNothing(mApiXGCO) Then
            mApiXGCO = New BaseXGCOApi
            mApiXGCO.VersaoGestaoEmpresarial = BaseXGCOApi.VersoesGestaoEmpresarial.S2023
        End If

        Return mApiXGCO.Inicializar(sPercursoSage, sPercursoLog, sEmpresa, sUser, sPassword, sUser, sPassword)

    End Function
    Private Sub SairToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SairToolStripMenuItem.Click
        Me.Close()

    End Sub


    ''' <summary>
    ''' Ends the API session. mApiXGCO exists by then, because loading either calls ApiInicializar
    ''' or stops the process before the form can close.
    ''' </summary>
    Private Sub FrmMain_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

        ApiFinalizar()

    End Sub

    ''' <summary>
    ''' Returns Success whatever Terminar does.
    ''' </summary>
    Private Function ApiFinalizar() As Result
        Dim oResultado As Result = New Result(Result.EnumResultType.Success, "")

        mApiXGCO.Terminar()
        Return oResultado
    End Function

    Private Sub SegurosToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SegurosToolStripMenuItem.Click

    End Sub

    ''' <summary>
    ''' Creates the four import tables, one ExecutaSql per table. Load calls it only when
    ''' isi_Imp_DocCab is missing, so it assumes the other three are missing as well.
    ''' </summary>
    Public Sub CriarTabelas()
        Dim sS As String = String.Empty
        Dim gAl As New Geral.AcessoDados


        With gAl
            .ConectionString = mySession.ConnectionString.ToString
        End With


        ' Headers are keyed by TpTerc, TpDocExterno, NoDocExterno and Terceiro, so one external
        ' number can be stored once per Terceiro and TpTerc.
        sS = "CREATE TABLE [dbo].[isi_Imp_DocCab]( "
        sS = sS & " [TpDocExterno] [nvarchar](10) Not NULL,"
        sS = sS & "            [NoDocExterno] [Int] Not NULL,"
        sS = sS & "            [DataDoc] [DateTime] NULL,"
        ' Terceiro is in the key below, and SQL Server refuses a key on a nullable column.
        sS = sS & "            [Terceiro] [nvarchar](15) Not NULL,"

        sS = sS & " [Vendedor] [nvarchar](6) NULL,"
        sS = sS & "            [Matricula] [nvarchar](20) NULL,"
        sS = sS & "            [TpDocERP] [nvarchar](3) NULL,"
        sS = sS & "            [SerieERP] [nvarchar](10) NULL,"
        sS = sS & "            [AnoERP] [smallint] NULL,"
        sS = sS & "            [NoDocERP] [Int] NULL,"
        sS = sS & "            [Estado] [smallint] NULL,"
        sS = sS & " [DescrErro] [Ntext] NULL,TpTerc smallint Not Null, "
        sS = sS & " Constraint [PK_isi_Imp_DocCab] PRIMARY KEY CLUSTERED "
        sS = sS & " ( TpTerc Asc, "
        sS = sS & " [TpDocExterno] Asc, "
        sS = sS & " [NoDocExterno] ASC,Terceiro ASC "
        sS = sS & "  )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY] "
        sS = sS & " ) ON [PRIMARY]"

        gAl.ExecutaSql(sS)

        ' Lines are keyed without Terceiro, and the table gets no Terceiro column here;
        ' Compatibiliza01 adds it and moves it into the key.
        sS = "CREATE TABLE [dbo].[isi_Imp_DocLin]( "
        sS = sS & " [TpDocExterno] [nvarchar](10) Not NULL,"
        sS = sS & "            [NoDocExterno] [Int] Not NULL,"
        sS = sS & "            [NoLinhaExterno] [smallint] Not NULL,"
        sS = sS & "            [Artigo] [nvarchar](15) NULL,"

        sS = sS & "            [Descr] [nvarchar](80) NULL,"
        sS = sS & "            [Quant] [money] NULL,"
        sS = sS & " [Unidade] [nvarchar](10) NULL,"
        sS = sS & "            [PrUnit] [money] NULL,"
        ' The discounts are kept as text ("" or "10+5"), as the import writes and compares them.
        sS = sS & "            [Desc1] [nvarchar](20) NULL,"
        sS = sS & "            [Desc2] [nvarchar](20) NULL,"
        sS = sS & "            [TpDocERP] [nvarchar](3) NULL, "
        sS = sS & "            [SerieERP] [nvarchar](100) NULL,"
        sS = sS & " [AnoERP] [smallint] NULL,"
        sS = sS & "            [NoDocERP] [Int] NULL,"
        sS = sS & "            [NoLinhaERP] [smallint] NULL,"
        sS = sS & "            [Estado] [smallint] NULL,"
        sS = sS & "            [DescrErro] [NText] NULL, TpTerc Smallint Not Null,"
        sS = sS & " Constraint [PK_isi_Imp_DocLin] PRIMARY KEY CLUSTERED "
        sS = sS & " (TpTerc Asc,"
        sS = sS & " [TpDocExterno] Asc,"
        sS = sS & "            [NoDocExterno] ASC, "


        sS = sS & " [NoLinhaExterno] Asc"

        sS = sS & " ) WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY] "
        sS = sS & " ) ON [PRIMARY] "

        gAl.ExecutaSql(sS)

        ' One row per Numero holds document types, series and source paths. Supplier and inventory
        ' columns are added later by Compatibiliza01.
        sS = "CREATE TABLE [dbo].[isi_Imp_Parametros]("
        sS = sS & " [Numero] [smallint] Not NULL,"
        sS = sS & "    [Arm] [nvarchar](6) NULL,"
        sS = sS & "    [Setor] [nvarchar](6) NULL,"
        sS = sS & "    [ArtDef] [nvarchar](15) NULL,"
        sS = sS & "    [CliDef] [nvarchar](15) NULL,"
        sS = sS & "    [TpDocFt] [nvarchar](3) NULL, "
        sS = sS & " [SeFt] [nvarchar](10) NULL,"
        sS = sS & "    [TpDocNC] [nvarchar](3) NULL,"
        sS = sS & "    [SeNC] [nvarchar](10) NULL,"
        sS = sS & "    [TpDocRec] [nvarchar](3) NULL,"
        sS = sS & "    [SeRec] [nvarchar](10) NULL, "
        sS = sS & " [TpDocEPR] [nvarchar](3) NULL,"
        sS = sS & "    [SeEPR] [nvarchar](10) NULL,"
        sS = sS & " [Path_Cli][nvarchar](100) Null, [Path_Art][nvarchar](100) Null,"
        sS = sS & "[Path_Cab][nvarchar](100) Null,[Path_Lin][nvarchar](100) Null,"

        sS = sS & " CONSTRAINT [PK_isi_Imp_Parametros] PRIMARY KEY CLUSTERED "
        sS = sS & " ("
        sS = sS & " [Numero] ASC "

        sS = sS & " )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]"
        sS = sS & " ) ON [PRIMARY]"
        gAl.ExecutaSql(sS)


        ' Receipts are keyed only by TpDocExterno and NoDocExterno. Desconto is added by
        ' Compatibiliza01, and the account and payment columns by Compatibiliza03.
        sS = "CREATE TABLE [dbo].[isi_Imp_DocRec]("
        sS = sS & " [TpDocExterno] [nvarchar](10) Not NULL,"
        sS = sS & "    [NoDocExterno] [Int] Not NULL,"
        sS = sS & "    [DocInterno] [nvarchar](30) NULL,"
        sS = sS & "    [DataDoc] [DateTime] NULL,"
        sS = sS & "    [Terceiro] [nvarchar](15) NULL,"
        sS = sS & " [Valor] [money] NULL,"
        sS = sS & "    [TpDocERP] [nvarchar](3) NULL,"
        sS = sS & "    [SerieERP] [nvarchar](10) NULL,"
        sS = sS & "    [AnoERP] [smallint] NULL,"
        sS = sS & "    [NoDocERP] [Int] NULL, "
        sS = sS & "    [Estado] [smallint] NULL,"
        sS = sS & " [DescrErro] [ntext] NULL,"

        sS = sS & " Constraint [PK_isi_Imp_DocRec_1] PRIMARY KEY CLUSTERED "
        sS = sS & " ("
        sS = sS & " [TpDocExterno] Asc,"
        sS = sS & " [NoDocExterno] ASC"
        sS = sS & " )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]"
        sS = sS & " ) ON [PRIMARY] TEXTIMAGE_ON [PRIMARY]"
        gAl.ExecutaSql(sS)

    End Sub

    Private Sub ParâmetrosToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ParâmetrosToolStripMenuItem.Click
        Dim [oF] As New FrmParametros

        With [oF]
            .ShowDialog()
        End With

        [oF] = Nothing
    End Sub


    Private Sub MensagensToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles MensagensToolStripMenuItem.Click
        Dim [oF] As New FrmImportarRecibos

        With [oF]
            .ShowDialog()
        End With

        [oF] = Nothing

    End Sub

    Private Sub RecibosToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RecibosToolStripMenuItem.Click
        Dim [OF] As New FrmDiagRecibos

        With [OF]
            .ShowDialog()
        End With

        [OF] = Nothing
    End Sub

    ''' <summary>
    ''' Vendas uses inOp 2 on FrmDiagVendas; ToolStripDiagCompras opens the same form with inOp 1.
    ''' </summary>
    Private Sub VendasToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles VendasToolStripMenuItem.Click
        Dim [oF] As New FrmDiagVendas With {
            .inOp = 2
        }

        With [oF]
            .ShowDialog()
        End With

        [oF] = Nothing
    End Sub

    ''' <summary>
    ''' Stops the process if VerificaLicenca is False. DateDiff with "d" counts day boundaries from
    ''' now to DataValidade. For example, a validity 10 days ahead gives 10 and shows the notice,
    ''' while 20 days ahead shows nothing.
    ''' </summary>
    Public Sub Licenciamento()

        Dim sLic As New Geral.Licenca()
        With sLic
            .Aplicacao = 40
            .VersaoApp = My.Application.Info.Version.ToString

        End With

        If sLic.VerificaLicenca = False Then
            MsgBox(sLic.Mensagem, MsgBoxStyle.Critical, "ObdeDex")
            Me.Close()
            End
        End If
        sLic.Info()
        Dim dias As Long = DateDiff("d", Now, sLic.DataValidade)
        If dias <= 15 Then
            MsgBox("Faltam " & dias & _
             " dias para terminar a licença!", _
             MsgBoxStyle.Information, "ObdeDex")
        End If
        Me.sLicenciamento = sLic.Cliente
    End Sub

    ''' <summary>
    ''' Migrates headers and lines to carry TpTerc and a text NoDocExterno in their keys. It copies
    ''' each header's Terceiro onto its lines and adds the supplier, discount and inventory columns.
    ''' FornDef is the column load tests for, so this only runs while that column is absent.
    ''' </summary>
    Public Sub Compatibiliza01()

        Dim sS As String = String.Empty
        Dim gAl As New Geral.AcessoDados


        With gAl
            .ConectionString = mySession.ConnectionString.ToString
        End With

        ' The key is dropped first, because SQL Server refuses to alter a column that belongs to a
        ' primary key, and NoDocExterno and Terceiro are altered below.
        sS = " ALTER TABLE isi_Imp_DocCab"
        sS = sS & " DROP Constraint PK_isi_Imp_DocCab"
        gAl.ExecutaSql(sS)

        ' Adding the column as nullable, filling it with 2 and only then making it NOT NULL is
        ' needed because a NOT NULL column without a default can't be added to a table with rows.
        sS = " ALTER TABLE  isi_Imp_DocCab ADD "
        sS = sS & " TpTerc smallint NULL"
        gAl.ExecutaSql(sS)

        sS = "Update isi_Imp_DocCab set TpTerc=2"
        gAl.ExecutaSql(sS)

        sS = " ALTER TABLE  isi_Imp_DocCab ALTER COLUMN "
        sS = sS & " TpTerc smallint NOT NULL"
        gAl.ExecutaSql(sS)

        sS = " ALTER TABLE  isi_Imp_DocCab ALTER COLUMN "
        ' Widening from Int to nvarchar(20) keeps the existing numbers as their text form, for
        ' example 125 becomes '125'.
        sS = sS & " NoDocExterno nvarchar(20) Not null"
        gAl.ExecutaSql(sS)

        sS = " ALTER TABLE  isi_Imp_DocCab ALTER COLUMN "
        sS = sS & " Terceiro nvarchar(15) Not null"
        gAl.ExecutaSql(sS)

        ' The new key begins with TpTerc and Terceiro. Every existing row has TpTerc 2, so
        ' uniqueness rests on Terceiro, TpDocExterno and NoDocExterno.
        sS = "ALTER TABLE isi_Imp_DocCab"
        sS = sS & " ADD Constraint PK_isi_Imp_DocCab PRIMARY KEY ( "
        sS = sS & " TpTerc Asc,Terceiro ASC, TpDocExterno Asc,NoDocExterno Asc)"
        gAl.ExecutaSql(sS)

        sS = " ALTER TABLE isi_Imp_DocLin"
        sS = sS & " DROP Constraint PK_isi_Imp_DocLin"
        gAl.ExecutaSql(sS)

        ' Terceiro is set to '' on every line so it can become NOT NULL. The new key still
        ' contains TpDocExterno, NoDocExterno and NoLinhaExterno, so rows that were unique under
        ' the old key stay unique with the shared ''. The two columns are added apart: on a new
        ' database CriarTabelas already made TpTerc, and that ADD fails alone.
        sS = " ALTER TABLE  isi_Imp_DocLin ADD "
        sS = sS & " TpTerc smallint NULL"
        gAl.ExecutaSql(sS)
        gAl.ExecutaSql(" ALTER TABLE  isi_Imp_DocLin ADD Terceiro nvarchar(15) null")

        sS = "Update isi_Imp_DocLin set TpTerc=2,Terceiro=''"
        gAl.ExecutaSql(sS)

        sS = " ALTER TABLE  isi_Imp_DocLin ALTER COLUMN "
        sS = sS & " TpTerc smallint NOT NULL"
        gAl.ExecutaSql(sS)

        sS = " ALTER TABLE  isi_Imp_DocLin ALTER COLUMN "
        sS = sS & " NoDocExterno nvarchar(20) Not null"
        gAl.ExecutaSql(sS)

        sS = " ALTER TABLE  isi_Imp_DocLin ALTER COLUMN "
        sS = sS & " Terceiro nvarchar(15) Not null"
        gAl.ExecutaSql(sS)

        sS = "ALTER TABLE isi_Imp_DocLin"
        sS = sS & " ADD Constraint PK_isi_Imp_DocLin PRIMARY KEY ( "
        sS = sS & " TpTerc Asc, Terceiro Asc,TpDocExterno Asc,NoDocExterno Asc,NoLinhaExterno ASC)"
        gAl.ExecutaSql(sS)

        ' Must come after Terceiro exists on isi_Imp_DocLin; it replaces the '' set above with the
        ' Terceiro of each header.
        AtualizaTerceiros()

        ' The supplier columns are added as nullable and then set to '', so existing rows read as
        ' empty text rather than NULL.
        sS = "ALTER TABLE isi_Imp_Parametros ADD FornDef nvarchar(15) Null, TpDocFtForn Nvarchar(3) Null, SeFtForn Nvarchar(10) Null,TpDocNCForn Nvarchar(3) Null, "
        sS = sS & " SeNCForn nvarchar(10) Null, Path_Forn Nvarchar(100) Null, Path_Art_Forn Nvarchar(100) Null, Path_Cab_Forn Nvarchar(100) Null,Path_Lin_Forn Nvarchar(100) Null"
        gAl.ExecutaSql(sS)

        sS = "Update isi_Imp_Parametros set FornDef='',TpDocFtForn='',SeFtForn='',TpDocNCForn='', SeNCForn='', Path_Forn='', Path_Art_Forn='', Path_Cab_Forn='',Path_Lin_Forn='' "
        gAl.ExecutaSql(sS)

        sS = "ALTER TABLE isi_Imp_DocRec ADD Desconto money  Null"
        gAl.ExecutaSql(sS)

        ' Existing receipts get a discount of 0 instead of NULL.
        sS = "Update isi_Imp_DocRec set Desconto=0"
        gAl.ExecutaSql(sS)

        sS = "ALTER TABLE isi_Imp_Parametros ADD TpDocInv Nvarchar(3) Null, SeInv Nvarchar(10) Null"
        gAl.ExecutaSql(sS)

        sS = "Update isi_Imp_Parametros set TpDocInv='',SeInv=''"
        gAl.ExecutaSql(sS)
    End Sub

    ''' <summary>
    ''' Rebuilds the header key in the order TpTerc, TpDocExterno, NoDocExterno, Terceiro, the same
    ''' order CriarTabelas uses. Compatibiliza01 puts Terceiro second instead.
    ''' </summary>
    Public Sub Compatibiliza02()
        Dim sS As String = String.Empty
        Dim gAl As New Geral.AcessoDados
        With gAl
            .ConectionString = mySession.ConnectionString.ToString
        End With

        sS = " ALTER TABLE isi_Imp_DocCab"
        sS = sS & " DROP Constraint PK_isi_Imp_DocCab"
        gAl.ExecutaSql(sS)


        sS = " ALTER TABLE  isi_Imp_DocCab ALTER COLUMN "
        sS = sS & " Terceiro Nvarchar(15) NOT NULL"
        gAl.ExecutaSql(sS)

        sS = "ALTER TABLE isi_Imp_DocCab"
        sS = sS & " ADD Constraint PK_isi_Imp_DocCab PRIMARY KEY ( "
        sS = sS & " TpTerc Asc, TpDocExterno Asc,NoDocExterno Asc,Terceiro Asc)"
        gAl.ExecutaSql(sS)

    End Sub

    ''' <summary>
    ''' Creates isi_Imp_Contas keyed by Conta, adds the same account and payment columns to
    ''' isi_Imp_DocRec, and sets them to '' on existing receipts.
    ''' </summary>
    Public Sub Compatibiliza03()
        Dim sS As String = String.Empty
        Dim gAl As New Geral.AcessoDados


        With gAl
            .ConectionString = mySession.ConnectionString.ToString
        End With

        sS = "CREATE TABLE [dbo].[isi_Imp_Contas]( "
        sS = sS & " [Conta] [nvarchar](15) Not NULL,"
        sS = sS & " [ModoPgt] [nvarchar](3) NULL,"
        sS = sS & " [Banco] [nvarchar](4) NULL,"
        sS = sS & " [Balcao] [nvarchar](4) NULL, "
        sS = sS & " [ContaBanco] [nvarchar](21) NULL,SerieRec [nvarchar](10) NULL "

        sS = sS & " Constraint [PK_isi_Imp_Contas] PRIMARY KEY CLUSTERED "
        sS = sS & " ( Conta Asc "
        sS = sS & "  )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY] "
        sS = sS & " ) ON [PRIMARY]"

        gAl.ExecutaSql(sS)


        ' SerieRec is added last, and it is the column PodeCompatibilizar_03 looks for, so this
        ' method is repeated until that ADD has succeeded.
        sS = "ALTER TABLE isi_Imp_DocRec ADD Conta Nvarchar(15) Null, ModoPgt Nvarchar(3) Null, Banco Nvarchar(4) Null,Balcao Nvarchar(4) Null,ContaBanco Nvarchar(21) Null,SerieRec Nvarchar(21) Null "
        gAl.ExecutaSql(sS)

        sS = "Update isi_Imp_DocRec set Conta='',ModoPgt='',Banco='',Balcao='', ContaBanco='', SerieRec=''"
        gAl.ExecutaSql(sS)
    End Sub
    ''' <summary>
    ''' Each PodeCompatibilizar function returns the INFORMATION_SCHEMA.COLUMNS rows for one table
    ''' and column name; zero rows means the column is absent. The match is by table name only, in
    ''' any schema of the database.
    ''' </summary>
    Public Function PodeCompatibilizar_01() As DataTable
        Dim sS As String = String.Empty
        Dim tabela As New DataTable
        sS = " Select * "
        sS = sS & " From INFORMATION_SCHEMA.COLUMNS"
        sS = sS & " Where TABLE_NAME = 'isi_Imp_Parametros'"
        sS = sS & " And COLUMN_NAME = 'FornDef'"

        Dim aldb As New Geral.AcessoDados With {
                .ConectionString = mySession.ConnectionString.ToString
            }

        tabela = aldb.DataTable_Get(sS)
        aldb = Nothing
        Return tabela

    End Function

    ''' <summary>
    ''' Looks for TpTerc on isi_Imp_DocCab, a column that CriarTabelas and Compatibiliza01 both
    ''' create.
    ''' </summary>
    Public Function PodeCompatibilizar_02() As DataTable
        Dim sS As String = String.Empty
        Dim tabela As New DataTable
        sS = " Select * "
        sS = sS & " From INFORMATION_SCHEMA.COLUMNS"
        sS = sS & " Where TABLE_NAME = 'isi_Imp_DocCab'"
        sS = sS & " And COLUMN_NAME = 'TpTerc'"

        Dim aldb As New Geral.AcessoDados With {
                .ConectionString = mySession.ConnectionString.ToString
            }

        tabela = aldb.DataTable_Get(sS)
        aldb = Nothing
        Return tabela

    End Function

    ''' <summary>
    ''' Looks for SerieRec on isi_Imp_DocRec, the column Compatibiliza03 adds.
    ''' </summary>
    Public Function PodeCompatibilizar_03() As DataTable
        Dim sS As String = String.Empty
        Dim tabela As New DataTable
        sS = " Select * "
        sS = sS & " From INFORMATION_SCHEMA.COLUMNS"
        sS = sS & " Where TABLE_NAME = 'isi_Imp_DocRec'"
        sS = sS & " And COLUMN_NAME = 'SerieRec'"

        Dim aldb As New Geral.AcessoDados With {
                .ConectionString = mySession.ConnectionString.ToString
            }

        tabela = aldb.DataTable_Get(sS)
        aldb = Nothing
        Return tabela

    End Function
    ''' <summary>
    ''' Compras opens the same diagnostics form as Vendas, with inOp 1 instead of 2.
    ''' </summary>
    Private Sub ToolStripDiagCompras_Click(sender As Object, e As EventArgs) Handles ToolStripDiagCompras.Click
        Dim [OF] As New FrmDiagVendas With {
            .inOp = 1
        }
        With [OF]
            .ShowDialog()
        End With
        [OF] = Nothing
    End Sub


    ''' <summary>
    ''' FrmImportarVendas serves both directions: inOp 2 here, and 1 from ComprasToolStripMenuItem.
    ''' </summary>
    Private Sub VendasToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles VendasToolStripMenuItem1.Click
        Dim [oF] As New FrmImportarVendas With {
            .inOp = 2
        }

        With [oF]
            .ShowDialog()
        End With

        [oF] = Nothing
    End Sub

    Private Sub ComprasToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ComprasToolStripMenuItem.Click
        Dim [oF] As New FrmImportarVendas With {
            .inOp = 1
        }

        With [oF]
            .ShowDialog()
        End With

        [oF] = Nothing
    End Sub

    Private Sub ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem1.Click
        Dim [oF] As New FrmImportarInv

        With [oF]
            .ShowDialog()
        End With

        [oF] = Nothing
    End Sub

    ''' <summary>
    ''' Reads the rows that LerCabAnterior returns and, for each one, passes TpDocExterno,
    ''' NoDocExterno and Terceiro as text to AtualizaTerceiro. Compatibiliza01 calls it once the
    ''' line table has its Terceiro column.
    ''' </summary>
    Public Sub AtualizaTerceiros()
        Dim tb As DataTable = oDados.LerCabAnterior
        If tb.Rows.Count > 0 Then
            For Each oRow As DataRow In tb.Rows
                oDados.AtualizaTerceiro(CStr(oRow("TpDocExterno")), CStr(oRow("NoDocExterno")), CStr(oRow("Terceiro")))
            Next
        End If

    End Sub

End Class
