Imports System.Data.SqlClient
Imports evbeVia

Public Class GcHlpDb

#Region "Declarations"

    ' Módulos da aplicação 
    Public Const ModuloM1 As String = "M1"
    ''' <summary>
    ''' These module codes are compared with the shared mModulo field. Within this class only M5,
    ''' M6, M522, M622, M522S and M622S are tested, in GenericBusinessLeiturasNotImportedGet and
    ''' GenericBusinessLeiturasGet. When mModulo holds one of those six codes, both queries change
    ''' shape: they filter on destination fields and return extra Dest_ columns.
    ''' </summary>
    Public Const ModuloM122 As String = "M122" 'isiUtils para ArmazemAuTerceiros 
    Public Const ModuloM2 As String = "M2"
    Public Const ModuloM3 As String = "M3"
    Public Const ModuloM4 As String = "M4"
    Public Const ModuloM5 As String = "M5"
    Public Const ModuloM6 As String = "M6"
    Public Const ModuloM522 As String = "M522" 'isiUtils para ArmazemAuTerceiros 
    Public Const ModuloM622 As String = "M622" 'isiUtils para ArmazemAuTerceiros 
    Public Const ModuloM522S As String = "M522S" 'isiUtils para ArmazemAuTerceiros 
    Public Const ModuloM622S As String = "M622S" 'isiUtils para ArmazemAuTerceiros 
    Public Const ModuloM7 As String = "M7"
    Public Const ModuloM8 As String = "M8"
    Public Const ModuloM822 As String = "M822" 'isiUtils para L2C
    Public Const ModuloM822S As String = "M822S" 'isiUtils para L2C
    Public Const ModuloM9 As String = "M922S"
    Public Const ModuloM10 As String = "M10"
    Public Const ModuloM11 As String = "M11"
    Public Const ModuloM12 As String = "M12"
    Public Const ModuloM22 As String = "M22" 'isiUtils para Inventários
    Public Const ModuloM22S As String = "M22S" 'isiUtils para Inventários

    'Strings de ligação ao sistema comercial
    Private Shared mConnstr As String = "data source={0};initial catalog={1};persist security info=True;user id={2};password={3};"
    ''' <summary>
    ''' Settings for the main database. They are public and shared, so the host application can
    ''' overwrite them before the first query. DbSysBuildConnectionString reads them again on every
    ''' call and puts server, database, user id and password into the {0}..{3} slots of mConnstr. A
    ''' change therefore applies to the next query without any restart.
    ''' </summary>
    Public Shared mDbServer As String = "sqlserver.example"
    Public Shared mDbDataBase As String = "CALTAVO"
    Public Shared mDbUserId As String = "sa"
    Public Shared mDbPassword As String = "YOUR_PASSWORD"

    'Strings de ligação a um sistema comercial SOURCE 
    Public Shared mDbServerSource As String = "sqlserver.example"
    ''' <summary>
    ''' Second set of connection settings, read only by DbSysBuildConnectionStringSource. The
    ''' methods that read the source tables (docs, conf_docs, linhas_docs, clientes,
    ''' amostrasTodasEstacoes) connect through them, while the import history table is always read
    ''' and written through the main settings. Giving both sets the same values makes both sides run
    ''' against one database.
    ''' </summary>
    Public Shared mDbDataBaseSource As String = "CALTAVO"
    Public Shared mDbUserIdSource As String = "sa"
    Public Shared mDbPasswordSource As String = "YOUR_PASSWORD"

    'apontador para o LogFile
    Public Shared mLogFile As String = ""

    'apontador para o modulo utilizador
    Public Shared mModulo As String = ""

    'Enumerados comuns às duas aplicações
    '--------------------------------------------------------------------------------------------- 
    Public Enum Atributos
        ''' <summary>
        ''' Atributos chooses the column set in ArtigosGenericQuery, ClientesGenericQuery and
        ''' FornecedoresGenericQuery. Only ArtigosGenericQuery gives WebAtributos an explicit column
        ''' list. For CLIENTES and FORNEC both handled values produce the same SELECT *.
        ''' </summary>
        TodosAtributos = 0
        WebAtributos = 1
        WebAtributosComValidacao = 2
    End Enum

    ''' <summary>
    ''' EstadoLeitura values are written into the Estado columns of isi_ARM_Picking_Movimentos and
    ''' isiPicking5_DocCab. The &amp; operator turns an enum member into its underlying number, so
    ''' the SQL text receives 0, 1, 1000 or 9999, never the member name. Any other table or report
    ''' that reads Estado must use these numbers.
    ''' </summary>
    Public Enum EstadoLeitura
        NaoImportado = 0
        Importado = 1
        EmProcessamento = 1000
        NaoImportadoComErro = 9999
    End Enum

    ''' <summary>
    ''' The TipoImportacao members map to the integers 0 through 4 in declaration order, so the
    ''' numbers are what gets stored when a caller writes the enum to a column.
    ''' </summary>
    Public Enum TipoImportacao
        TI_InventarioInicial = 0
        TI_Venda = 1
        TI_Compra = 2
        TI_AcertoInventario = 3
        TI_TransferenciasArm = 4
    End Enum

#End Region
#Region "Generic DataGet and DataSet Functions"

    ''' <summary>
    '''Get  EmPresa (Parâmetros da Aplicação)
    '''hnadles . 
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function EmpresaParametrosAplicacao() As DataTable
        ' Returns at most one row from PARAMAPL. TOP(1) has no ORDER BY, so if the table ever
        ' holds several rows the server decides which one comes back. An empty PARAMAPL gives an
        ' empty DataTable, not Nothing, so callers must check Rows.Count before reading Rows(0).
        Dim dt As New DataTable

        '---------------------------------------------------------------
        ' Obter o registo da tabela EMPRESA que contém os parametros da
        ' aplicação 
        '---------------------------------------------------------------
        Dim sSQL As String = String.Empty
        sSQL = "SELECT TOP(1) * " +
                "FROM [PARAMAPL] " + vbCrLf

        Try
            ' Every query method follows this pattern. A fresh connection is built from the
            ' current shared settings and wrapped in Using, so it is disposed even when Fill
            ' throws. Fill would open and close a closed connection on its own; opening it
            ' explicitly keeps it open until the Close below.
            Using connection As New SqlConnection(DbSysBuildConnectionString())
                connection.Open()
                Using daArmaz As New SqlDataAdapter(sSQL, connection)
                    daArmaz.Fill(dt)
                End Using
                connection.Close()
            End Using
        Catch ex As Exception
            ' Any error from opening, querying or filling goes back to the caller as an exception,
            ' so the method never returns a half-filled table.
            Throw ex
        End Try
        Return dt
    End Function

    ''' <summary>
    ''' É devolvido o máximo Número de Artigos (máximo 999999)
    ''' Hanldes: GcoBSTDTLINGetUltimoNumero. 
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function ArtigosUltimoNumero() As DataTable
        ' MAX over an aggregate always yields exactly one row, even when ARTIGOS is empty; MAXIMO
        ' is then DBNull. A caller deriving the next article number must handle DBNull before
        ' adding one: with MAXIMO = 41 the next free value is 42.
        Dim dt As New DataTable

        '----------------------------------------------
        ' Obter o último Número de Artigo, inclusivé Null
        '----------------------------------------------
        Dim sSQL As String = String.Empty
        sSQL = "SELECT MAX([NUMERO]) AS MAXIMO " +
               "FROM ARTIGOS " + vbCrLf

        Try
            Using connection As New SqlConnection(DbSysBuildConnectionString())
                connection.Open()
                Using daArmaz As New SqlDataAdapter(sSQL, connection)
                    daArmaz.Fill(dt)
                End Using
                connection.Close()
            End Using
        Catch ex As Exception
            Throw ex
        End Try
        Return dt
    End Function

    ''' <summary>
    ''' Get all Artigos By Query 
    ''' Handles: GcoBSTDARTGetLista 
    ''' </summary>
    ''' <param name="where"></param>
    ''' <param name="order"></param>
    ''' <returns></returns>
    Public Shared Function ArtigosGenericQuery(ByVal where As String, ByVal order As String, Optional ByVal atr As Atributos = Atributos.TodosAtributos) As DataTable
        ' Selects articles with a caller-supplied filter and sort. atr only controls the column
        ' list, and the where and order texts are the same for every column set.
        Dim dt As New DataTable

        '----------------------------------------------
        'Gets the SQL where sentence 
        '----------------------------------------------
        Dim sSQL As String = String.Empty
        Select Case atr
            Case Atributos.TodosAtributos
                sSQL = sSQL + " SELECT *" &
                              " FROM [ARTIGOS] " + vbCrLf
            Case Atributos.WebAtributos
                sSQL = sSQL + " SELECT       [CODIGO],[NUMERO],[NOME],[IVA],[STDISP],[ARTSUBST],[ARTASSOC],[OBSERV],[BLNOTAS],[FAMILIA],[SUBFAMIL] " &
                              "             ,[CTRSTOCK],[GRUPO],[PESO],[VOLUME],[TPBEM],[UNBASE],[UNEMB],[UNTRANS],[FACTEMB],[FACTTRA],[UNCMP],[UNVND],[PVPCIVA] " &
                              "             ,[PVPSIVA],[PCMPCIVA],[PCMPSIVA],[ARTOUDES],[INACTIVO],[WEB],[PESOLIQ],[PVALSIVA],[PVALCIVA],[PESOART],[TAXA],[TIPO_PRECO] " &
                              "             ,[DESCRICAO_COMPLETA],[PVP3_SEM_IVA],[PVP3_COM_IVA],[DBTS] " + vbCrLf &
                              " FROM         [ARTIGOS] " + vbCrLf
        End Select

        ' where and order are pasted in as raw SQL, without their keywords. In VB, Nothing
        ' compares equal to "", so Nothing or an empty string adds no clause. Example: where
        ' "FAMILIA='X'" and order "NOME" append "WHERE FAMILIA='X'" and then "ORDER BY NOME".
        sSQL = sSQL & IIf(where = "", "", "WHERE " + where) & vbCrLf
        sSQL = sSQL & IIf(order = "", "", "ORDER BY " + order) & vbCrLf

        Try
            Using connection As New SqlConnection(DbSysBuildConnectionString())
                connection.Open()
                Using daArmaz As New SqlDataAdapter(sSQL, connection)
                    daArmaz.Fill(dt)
                End Using
                connection.Close()
            End Using
        Catch ex As Exception
            Throw ex
        End Try
        Return dt
    End Function

    ''' <summary>
    ''' Verifica se o Cod.Barras está associado a um Artigo que, imprimir=True
    ''' Retorna o Código Gestão se o encontrar. 
    ''' Hanldes: GcoBSTDCODBGetByCodigo. 
    ''' </summary>
    ''' <param name="CodBarras"></param>
    ''' <returns></returns>
    Public Shared Function ArtigosByCodBarrasActivo(ByVal CodBarras As String) As DataTable
        ' Looks up the article linked to a barcode. Only CBARRAS rows whose IMPRIME flag is -1
        ' count. No match gives an empty table, and a barcode linked to several such rows gives
        ' one row each.
        Dim dt As New DataTable

        Dim sSQL As String = String.Empty
        ' SqlStr doubles embedded quotes so the value stays inside its literal: a code O'N becomes
        ' 'O''N' in the SQL.
        sSQL = "Select [ARTIGO] FROM [CBARRAS] WHERE CODIGO='" + SqlStr(CodBarras) + "' AND IMPRIME=-1"
        Try
            Using connection As New SqlConnection(DbSysBuildConnectionString())
                connection.Open()
                Using daArmaz As New SqlDataAdapter(sSQL, connection)
                    daArmaz.Fill(dt)
                End Using
                connection.Close()
            End Using
        Catch ex As Exception
            Throw ex
        End Try
        Return dt

    End Function

    ''' <summary>
    ''' Devolve o conjunto de CodigoGest.art. que tenham associado uma dada RefForn.+Fornec
    ''' Na realidade deverá retornar sempre no MAXIMO UM registo, que irá ser utilizado por defeito.
    ''' Hanldes: GcoBSTDARTGetByRefArtFor.
    ''' </summary>
    ''' <param name="Fornec"></param>
    ''' <param name="RefFornec"></param>
    ''' <returns></returns>
    Public Shared Function ArtigosByRefFornecedor(ByVal Fornec As String, ByVal RefFornec As String) As DataTable
        ' Both the supplier code and its reference must match. The query does not limit the result
        ' to one row, so "at most one" depends on the AJUDACMP data; a caller taking Rows(0) gets
        ' whichever row the server returned first.
        Dim dt As New DataTable

        Dim sSQL As String = String.Empty
        ' Both values are escaped with SqlStr and compared as text literals, so leading zeros or
        ' trailing spaces in the inputs must match the stored values exactly.
        sSQL = "SELECT [ARTIGO] FROM [AJUDACMP] WHERE FORNECED ='" + SqlStr(Fornec) + "' AND REFART='" + SqlStr(RefFornec) + "' "
        Try
            Using connection As New SqlConnection(DbSysBuildConnectionString())
                connection.Open()
                Using daArmaz As New SqlDataAdapter(sSQL, connection)
                    daArmaz.Fill(dt)
                End Using
                connection.Close()
            End Using
        Catch ex As Exception
            Throw ex
        End Try
        Return dt
    End Function

    ''' <summary>
    ''' Dado um artigo verifica se este tem composição associada13
    ''' Handles: GcoBSTDARTIsComposto
    ''' </summary>
    ''' <param name="CodArtigo"></param>
    ''' <returns></returns>
    Public Shared Function ArtigoTemComposicao(ByVal CodArtigo As String) As Boolean
        ' The result is False when the article code does not exist, when INACTIVO is not 0, or
        ' when TCOMPOSI is 0. Only an active article with a non-zero TCOMPOSI gives True.
        Dim bp As Boolean = False
        Dim dt As New DataTable
        Dim sSQL As String = String.Empty
        Dim Dr As DataRow = Nothing

        sSQL = "SELECT [TCOMPOSI] FROM [ARTIGOS]" &
                " WHERE CODIGO='" + SqlStr(CodArtigo) + "' AND INACTIVO=0"

        Try
            Using connection As New SqlConnection(DbSysBuildConnectionString())
                connection.Open()
                Using daArmaz As New SqlDataAdapter(sSQL, connection)
                    daArmaz.Fill(dt)
                End Using
                connection.Close()
            End Using

            If dt.Rows.Count > 0 Then
                Dr = dt.Rows(0)
                ' Any non-zero TCOMPOSI counts, whether 1 or -1, so the column may hold either
                ' flag convention.
                If Dr("TCOMPOSI") <> 0 Then bp = True

            End If
        Catch ex As Exception
            Throw ex
        End Try
        Return bp

    End Function

    ''' <summary>
    ''' Dado um artigo retorna os componentes e respectivas quantidades base
    ''' Esta função irá ser consumida por um SP dado o GcoBSTDCOMPOSGet só 
    ''' retorna um componente de cada vez. 
    ''' </summary>
    ''' <param name="CodArtigo"></param>
    ''' <returns></returns>
    Public Shared Function ArtigoComponentes(ByVal CodArtigo As String) As DataTable
        ' Returns one row per OPERAFAC entry of the article that also has a matching ARTOPERA row
        ' on both ARTIGO and OPERACAO. The INNER JOIN drops operations without that match. Only
        ' FACTOR, QUANTIDA and CUSTOTEO are selected, so callers cannot tell from the result which
        ' operation a row came from.
        Dim dt As New DataTable
        Dim sSQL As String = String.Empty
        Dim Dr As DataRow = Nothing
        '-------------------------------------------------
        sSQL = sSQL + "SELECT   OP.[FACTOR], OP.[QUANTIDA], OP.[CUSTOTEO]  " + vbCrLf
        sSQL = sSQL + "FROM     [OPERAFAC] AS OP " + vbCrLf
        sSQL = sSQL + "             INNER JOIN [ARTOPERA] AO " + vbCrLf
        sSQL = sSQL + "             ON AO.ARTIGO=OP.ARTIGO AND AO.OPERACAO=OP.OPERACAO " + vbCrLf
        ' The article code is the only filter. An unknown or empty code returns an empty table,
        ' not an error.
        sSQL = sSQL + "WHERE    OP.ARTIGO='" + SqlStr(CodArtigo) + "' " + vbCrLf
        '-------------------------------------------------
        Try
            Using connection As New SqlConnection(DbSysBuildConnectionString())
                connection.Open()
                Using daArmaz As New SqlDataAdapter(sSQL, connection)
                    daArmaz.Fill(dt)
                End Using
                connection.Close()
            End Using
        Catch ex As Exception
            Throw ex
        End Try
        Return dt

    End Function

    ''' <summary>
    ''' Esta função é invocada sempre antes da classe Documentos. Aqui testa-se a existência em
    ''' exist.sistema e exist. por armazem. No caso de armazens multiplos, basta que o stock 
    ''' disponivel no conjunto dos armazens seja suficiente para satisfazer a menor quantidade possível
    ''' Já os stocks, exceptuando os segundos armazens S ainda não reservados ou teoricamente repetidos
    ''' foram reservados pelo Documento de encomenda V
    ''' Handles: ST_GetSelectedArmOnArtDispAtReq
    ''' </summary>
    ''' <param name="CodArtigo"></param>
    ''' <param name="Quant"></param>
    ''' <param name="Armazens"></param>
    ''' <returns></returns>
    Public Shared Function ArtigoTemExistenciaSuficiente(ByVal CodArtigo As String,
                                                          ByVal Quant As Double,
                                                          ByVal Armazens As String) As Boolean
        ' Decides whether Quant can be met. With no warehouse list it checks the article's STDISP
        ' column. With a ';'-separated list it sums EXISTENC from ARTARM across the listed
        ' warehouses, in order, until the running total reaches Quant. bp starts False, so every
        ' path that finds too little, or no rows at all, returns False.
        Dim bp As Boolean = False
        Dim dt As New DataTable
        Dim sSQL As String = String.Empty
        Dim Dr As DataRow = Nothing
        Try

            'Teste dos stocks disponíveis para Artigos Não Multipico ou Sem Armazém
            '-----------------------------------------------------------------------

            If Armazens.Length = 0 Then
                '-------------------------------------------------
                sSQL = "SELECT [STDISP] FROM [ARTIGOS]" &
                       " WHERE CODIGO='" + SqlStr(CodArtigo) + "' AND INACTIVO=0"

                ' Empty Armazens path: a single query on ARTIGOS, restricted to active articles
                ' (INACTIVO=0).
                Using connection As New SqlConnection(DbSysBuildConnectionString())
                    connection.Open()
                    Using daArmaz As New SqlDataAdapter(sSQL, connection)
                        daArmaz.Fill(dt)
                    End Using
                    connection.Close()
                End Using

                If dt.Rows.Count > 0 Then
                    Dr = dt.Rows(0)
                    ' The comparison includes equality. With STDISP 10, a Quant of 10 returns True
                    ' and a Quant of 10.5 returns False. A missing or inactive article leaves bp
                    ' False.
                    If Dr("STDISP") >= Quant Then bp = True
                End If
                '-------------------------------------------------
            Else

                ' "01;02" splits into {"01","02"}. A trailing ';' produces an empty code, which is
                ' queried as ARMAZEM='' and normally adds nothing.
                Dim arrArm() = Armazens.Split(";")
                Dim dSoma As Double = 0
                ' Se para TODOS os armazens somados o estdisp < que Quant = retorna False ...
                '-------------------------------------------------
                For Each Arm As String In arrArm
                    ' One query and one connection per warehouse. The loop stops at the first
                    ' warehouse that pushes the running total over the threshold, so later
                    ' warehouses are never queried.
                    sSQL = "SELECT [EXISTENC] FROM [ARTARM] WHERE ARTIGO='" + SqlStr(CodArtigo) + "' AND ARMAZEM='" + SqlStr(Arm) + "' "
                    Using connection As New SqlConnection(DbSysBuildConnectionString())
                        connection.Open()
                        Using daArmaz As New SqlDataAdapter(sSQL, connection)
                            ' The same DataTable is reused across iterations. Clearing it first
                            ' ensures that Rows(0) belongs to the warehouse just queried and not
                            ' to a previous one.
                            dt.Clear()
                            daArmaz.Fill(dt)
                        End Using
                        connection.Close()
                    End Using
                    ' A warehouse without an ARTARM row for the article contributes nothing and
                    ' the loop moves on.
                    If dt.Rows.Count > 0 Then
                        Dr = dt.Rows(0)
                        dSoma = dSoma + Dr("EXISTENC")
                        ' Worked case: warehouses "A;B", Quant 10, EXISTENC 6 in A and 5 in B. The
                        ' total is 6 after A (still short) and 11 after B, so the method returns
                        ' True and exits. If B held 3, the total would end at 9 and the method
                        ' would return False.
                        If dSoma >= Quant Then
                            bp = True
                            Exit For
                        End If
                    End If
                Next
            End If

        Catch ex As Exception
            Throw ex
        End Try
        Return bp
    End Function

    ''' <summary>
    ''' Dado um artigo pesquisa na tabela LOTEMOVS se existe um lote associado a ele 
    ''' Handles:  GcoBSTDARTIsLote()
    ''' </summary>
    ''' <param name="CodArtigo"></param>
    ''' <returns></returns>
    Public Shared Function ArtigoTemLotes(ByVal CodArtigo As String) As Boolean
        ' True as soon as LOTEMOVS holds any row for the article, whatever its quantity or state.
        ' TOP(1) keeps the transfer to a single row, since only existence matters.
        Dim bp As Boolean = False
        Dim dt As New DataTable
        Dim sSQL As String = String.Empty

        Try
            '-------------------------------------------------
            sSQL = "SELECT TOP(1) ARTIGO" &
                   " FROM [LOTEMOVS] " &
                   " WHERE ARTIGO='" + SqlStr(CodArtigo) + "' "

            Using connection As New SqlConnection(DbSysBuildConnectionString())
                connection.Open()
                Using daArmaz As New SqlDataAdapter(sSQL, connection)
                    daArmaz.Fill(dt)
                End Using
                connection.Close()
            End Using

            If dt.Rows.Count > 0 Then bp = True
        Catch ex As Exception
            Throw ex
        End Try
        Return bp
    End Function

    ''' <summary>
    '''  Tenta encontrar uma LoteMaisAntigo (Lote+VossoLote), com existência Suficiente 
    '''                                                      E Estado=0 (Não Entrado)
    '''  Se houver retorna a Página 0 com o Lote+VossoLote. Senão será lançada a Página 1
    '''  para selecionar lote novo e VossoLote
    '''  Handles: GcoBSTDLTGetLoteMaisAntigo
    ''' </summary>
    ''' <param name="CodArtigo"></param>
    ''' <param name="Armazem"></param>
    ''' <param name="dQuant"></param>
    ''' <returns></returns>
    Public Shared Function ArtigoLoteMaisAntigo(ByVal CodArtigo As String, ByVal Armazem As String, ByVal dQuant As Double) As DataTable
        ' Looks for the earliest-entered lot of the article in one warehouse that is not exhausted
        ' and still has at least dQuant left. An empty table means no lot qualifies.
        Dim dt As New DataTable
        Dim sSQL As String = String.Empty
        ' SQL needs '.' as the decimal separator. Under a culture that formats 2.5 as "2,5", the
        ' Replace turns it back into "2.5" before it goes into the numeric comparison.
        Dim sQUANTIDA As String = dQuant.ToString.Replace(",", ".")

        Try

            '------------------------------------------------
            sSQL = sSQL + "SELECT		TOP(1) [CODLOTE], [VOSSLOTE] " + vbCrLf
            sSQL = sSQL + "FROM		    [ARTLOT] " + vbCrLf
            ' The remaining quantity is QTDINICI minus QTDSID, and ESGOTADO must be 0. A lot with
            ' QTDINICI 100 and QTDSID 80 has 20 left: it qualifies for 15 but not for 25.
            sSQL = sSQL + "WHERE		(ARTIGO='" + SqlStr(CodArtigo) + "' AND ARMAZEM='" + SqlStr(Armazem) + "' AND ESGOTADO=0) AND (QTDINICI-QTDSID>=" + sQUANTIDA + ") " + vbCrLf
            ' Ordering by DTAENTRA together with TOP(1) selects the lot with the oldest entry date
            ' among those that qualify. When several lots share that date, the server picks one of
            ' them.
            sSQL = sSQL + "ORDER BY	[DTAENTRA] " + vbCrLf

            Using connection As New SqlConnection(DbSysBuildConnectionString())
                connection.Open()
                Using daArmaz As New SqlDataAdapter(sSQL, connection)
                    daArmaz.Fill(dt)
                End Using
                connection.Close()
            End Using
        Catch ex As Exception
            Throw ex
        End Try
        Return dt
    End Function

    ''' <summary>
    ''' Cria um Novo Artigo na Tabela Artigos a partir daTabela Terceiros
    ''' Handles:  GcoBSTdartAddNew
    ''' </summary>
    ''' <param name="drTerc"></param>
    Public Shared Sub ArtigosInsereNovo(ByVal drTerc As DataRow)
        ' Builds one INSERT into ARTIGOS from every column of the row's DataTable, in column
        ' order. The DataTable's column names must therefore match ARTIGOS columns. Values are
        ' formatted as SQL literals by column type, and some columns are forced to NULL or to
        ' today's date.
        Dim sSQL, sFIELDS, sVALUES, sDATAINI, dsValor As String

        sSQL = String.Empty
        sFIELDS = String.Empty
        sVALUES = String.Empty
        sDATAINI = String.Empty
        dsValor = String.Empty


        ' The field list and the value list are built in the same iteration, so position n in each
        ' refers to the same column. Every skip or Continue must keep them in step.
        For Each dataTab As DataColumn In drTerc.Table.Columns

            ' DBTS is left out of both lists, so the value from the source row is never sent and
            ' the server fills that column itself.
            If dataTab.ColumnName.ToUpper() = "DBTS" Then Continue For
            'Constroi a parte dos Fields
            sFIELDS = sFIELDS + dataTab.ColumnName + vbCrLf + ", "

            'Constroi a parte dos Values 
            Dim tTipo As String = dataTab.DataType.Name
            ' The type check runs before the name-based Select. Any String column is quoted and
            ' escaped here with its row value, so a String-typed DATACRI or DTENTR keeps the row's
            ' own value. DBNull in a String column prints as "" and is inserted as '' rather than
            ' NULL.
            Select Case tTipo
                Case "String"
                    sVALUES = sVALUES + "'" + SqlStr(drTerc(dataTab.ColumnName).ToString()) + "'" + vbCrLf + ", "
                    Continue For
                Case Else
            End Select

            Select Case dataTab.ColumnName.ToUpper()

                Case "DBTS"
                    sVALUES = sVALUES + "NULL" + vbCrLf + ", "
                    Continue For

                    'Estes campos podem ser alterados mas tém que ser inicializados. 
                Case "DATACRI"
                    ' DATACRI is stamped with the current date as eight unseparated digits
                    ' (yyyyMMdd), a form SQL Server reads the same way under any language setting.
                    ' This replaces whatever the source row held.
                    sDATAINI = Now.ToString("yyyyMMdd")
                    sVALUES += "'" + sDATAINI + "'" + vbCrLf + ", "
                    Continue For

                    'Estes campos não podem ser alterados
                Case "DTENTR"
                    ' DTENTR, DTSAID, DTEXMIN and DTULTCP are always inserted as NULL when they
                    ' are not String columns, whatever the source row contains.
                    sVALUES += "NULL" + vbCrLf + ", "
                    Continue For
                Case "DTSAID"
                    sVALUES += "NULL" + vbCrLf + ", "
                    Continue For
                Case "DTEXMIN"
                    sVALUES += "NULL" + vbCrLf + ", "
                    Continue For
                Case "DTULTCP"
                    sVALUES += "NULL" + vbCrLf + ", "
                    Continue For

                Case Else
                    ' Remaining columns: Nothing or DBNull become NULL. Dates become 'yyyyMMdd
                    ' HH:mm:ss'. Anything else is written unquoted from ToString with commas
                    ' turned into dots, so 12,5 under a comma culture is sent as 12.5.
                    If IsNothing(drTerc(dataTab.ColumnName)) OrElse IsDBNull(drTerc(dataTab.ColumnName)) Then
                        sVALUES += "NULL" + vbCrLf + ", "
                    ElseIf TypeOf drTerc(dataTab.ColumnName) Is Date Then
                        sVALUES += "'" + Format(drTerc(dataTab.ColumnName), "yyyyMMdd HH:mm:ss") + "'" + vbCrLf + ", "
                    Else
                        dsValor = drTerc(dataTab.ColumnName).ToString
                        dsValor = dsValor.Replace(",", ".")
                        sVALUES += dsValor + vbCrLf + ", "
                    End If
                    Continue For
            End Select

        Next dataTab

        ' Each entry ended with vbCrLf plus ", ", which is four characters (CR, LF, comma, space);
        ' cutting four removes only the last separator. "A\r\n, B\r\n, " becomes "A\r\n, B". The
        ' table needs at least one column other than DBTS, otherwise Substring receives a negative
        ' length and throws.
        sFIELDS = sFIELDS.Substring(0, sFIELDS.Length - 4)
        sVALUES = sVALUES.Substring(0, sVALUES.Length - 4)

        ' The resulting statement has the form INSERT INTO ARTIGOS (col1, col2, ...) VALUES (v1,
        ' v2, ...), with one line break after each name and value.
        sSQL = sSQL + "INSERT INTO  ARTIGOS " + vbCrLf
        sSQL = sSQL + "             ( " + vbCrLf
        sSQL = sSQL + "             " + sFIELDS + " " + vbCrLf
        sSQL = sSQL + "             ) " + vbCrLf
        sSQL = sSQL + "             VALUES " + vbCrLf
        sSQL = sSQL + "             ( " + vbCrLf
        sSQL = sSQL + "             " + sVALUES + " " + vbCrLf
        sSQL = sSQL + "             ) " + vbCrLf

        Try
            ' The statement is sent in one ExecuteNonQuery call. A constraint violation such as a
            ' duplicate code surfaces as an exception to the caller, and no row is written.
            Using sqlConnA1 As New SqlConnection(DbSysBuildConnectionString())
                Using cmdA1 As New SqlCommand(sSQL)
                    cmdA1.Connection = sqlConnA1
                    sqlConnA1.Open()
                    cmdA1.ExecuteNonQuery()
                    sqlConnA1.Close()
                End Using
            End Using
        Catch ex As Exception
            Throw ex
        End Try
    End Sub


#Region "Gestão de Armazens"

    ''' <summary>
    ''' Get all Artigos/Armazens By Query 
    ''' Handles: GcoBSTDARTGetLista 
    ''' </summary>
    ''' <param name="where"></param>
    ''' <param name="order"></param>
    ''' <returns></returns>
    Public Shared Function ArtigosArmazensGenericQuery(ByVal where As String, ByVal order As String) As DataTable
        ' Selects ARTARM rows (article per warehouse) using the same raw where/order pattern as
        ' the other GenericQuery methods. Nothing or "" means no clause.
        Dim dt As New DataTable

        '----------------------------------------------
        'Gets the SQL where sentence 
        '----------------------------------------------
        Dim sSQL As String = String.Empty
        'Todos os atributos 
        sSQL = sSQL + " SELECT       * "
        sSQL = sSQL + " FROM         [ARTARM] " + vbCrLf

        sSQL = sSQL & IIf(where = "", "", "WHERE " + where) & vbCrLf
        sSQL = sSQL & IIf(order = "", "", "ORDER BY " + order) & vbCrLf

        Try
            Using connection As New SqlConnection(DbSysBuildConnectionString())
                connection.Open()
                Using daArmaz As New SqlDataAdapter(sSQL, connection)
                    daArmaz.Fill(dt)
                End Using
                connection.Close()
            End Using
        Catch ex As Exception
            Throw ex
        End Try
        Return dt
    End Function

#End Region
#End Region
#Region "Terceiros"
    Public Shared Function TerceirosUltimoNumero(ByVal isCliente As Boolean) As DataTable
        ' isCliente chooses CLIENTES or FORNEC, and the result is a single row whose MAXIMO is
        ' DBNull when the chosen table is empty. Both IIf branches are plain literals, so
        ' evaluating both of them has no side effect.
        Dim dt As New DataTable

        '----------------------------------------------
        'Gets the SQL where sentence 
        '----------------------------------------------
        Dim sSQL As String = String.Empty
        'Todos os atributos 
        sSQL = "SELECT MAX([NUMERO]) AS MAXIMO " &
               " FROM " & IIf(isCliente, "CLIENTES", "FORNEC") & " " & vbCrLf


        Try
            Using connection As New SqlConnection(DbSysBuildConnectionString())
                connection.Open()
                Using daArmaz As New SqlDataAdapter(sSQL, connection)
                    daArmaz.Fill(dt)
                End Using
                connection.Close()
            End Using
        Catch ex As Exception
            Throw ex
        End Try
        Return dt
    End Function

    ''' <summary>
    ''' Same INSERT builder as ArtigosInsereNovo, but the target table depends on IsCliente and the
    ''' columns forced to NULL differ. The DataTable's columns must match the chosen table.
    ''' </summary>
    Public Shared Sub TerceirosInsereNovo(ByVal drTerc As DataRow, ByVal IsCliente As Boolean)
        Dim sSQL, sFIELDS, sVALUES, sDATAINI, dsValor As String

        sSQL = String.Empty
        sFIELDS = String.Empty
        sVALUES = String.Empty
        sDATAINI = String.Empty
        dsValor = String.Empty

        'Contém todos os dados dos atributos deste terceiros 
        For Each dataTab As DataColumn In drTerc.Table.Columns


            ' DBTS is skipped in both lists so they stay aligned, and the server supplies its
            ' value.
            If dataTab.ColumnName.ToUpper() = "DBTS" Then Continue For

            'Constroi a parte dos Fields
            sFIELDS = sFIELDS + dataTab.ColumnName + vbCrLf + ", "

            'Constroi a parte dos Values 
            Dim tTipo As String = dataTab.DataType.Name
            Select Case tTipo
                Case "String"
                    ' String columns are quoted with quotes doubled; DBNull text becomes ''
                    ' instead of NULL.
                    sVALUES = sVALUES + "'" + SqlStr(drTerc(dataTab.ColumnName).ToString()) + "'" + vbCrLf + ", "
                    Continue For
                Case Else
            End Select

            Select Case dataTab.ColumnName.ToUpper()

                Case "DBTS"
                    sVALUES = sVALUES + "NULL" + vbCrLf + ", "
                    Continue For

                    'Estes campos podem ser alterados mas tém que ser inicializados. 
                Case "DATACRI"
                    ' DATACRI always receives the current date as yyyyMMdd.
                    sDATAINI = Now.ToString("yyyyMMdd")
                    sVALUES += "'" + sDATAINI + "'" + vbCrLf + ", "
                    Continue For

                    'Estes campos não podem ser alterados
                Case "VLDTINI"
                    ' VLDTINI, VLDTFIM, CONSENTIMENTO_DATA_HORA and ESQUECIMENTO_DATA_HORA start
                    ' as NULL on every new record, whatever the source row holds.
                    sVALUES += "NULL" + vbCrLf + ", "
                    Continue For
                Case "VLDTFIM"
                    sVALUES += "NULL" + vbCrLf + ", "
                    Continue For
                Case "CONSENTIMENTO_DATA_HORA"
                    sVALUES += "NULL" + vbCrLf + ", "
                    Continue For
                Case "ESQUECIMENTO_DATA_HORA"
                    sVALUES += "NULL" + vbCrLf + ", "
                    Continue For

                Case Else
                    ' This builder has no separate Date branch. Any other non-null value, dates
                    ' included, is written unquoted from its ToString text with commas replaced by
                    ' dots.
                    If IsNothing(drTerc(dataTab.ColumnName)) OrElse IsDBNull(drTerc(dataTab.ColumnName)) Then
                        sVALUES += "NULL" + vbCrLf + ", "
                    Else
                        dsValor = drTerc(dataTab.ColumnName).ToString
                        dsValor = dsValor.Replace(",", ".")
                        sVALUES += dsValor + vbCrLf + ", "
                    End If
                    Continue For
            End Select

        Next dataTab

        ' Removes the last four-character separator (CR, LF, comma, space) from each list, exactly
        ' as in ArtigosInsereNovo.
        sFIELDS = sFIELDS.Substring(0, sFIELDS.Length - 4)
        sVALUES = sVALUES.Substring(0, sVALUES.Length - 4)

        ' The table name comes from IsCliente alone: True inserts into CLIENTES, False into
        ' FORNEC.
        sSQL = sSQL & "INSERT INTO  " & IIf(IsCliente, "CLIENTES", "FORNEC") & " " & vbCrLf
        sSQL = sSQL + "             ( " + vbCrLf
        sSQL = sSQL + "             " + sFIELDS + " " + vbCrLf
        sSQL = sSQL + "             ) " + vbCrLf
        sSQL = sSQL + "             VALUES " + vbCrLf
        sSQL = sSQL + "             ( " + vbCrLf
        sSQL = sSQL + "             " + sVALUES + " " + vbCrLf
        sSQL = sSQL + "             ) " + vbCrLf

        Try
            Using sqlConnA1 As New SqlConnection(DbSysBuildConnectionString())
                Using cmdA1 As New SqlCommand(sSQL)
                    cmdA1.Connection = sqlConnA1
                    sqlConnA1.Open()
                    cmdA1.ExecuteNonQuery()
                    sqlConnA1.Close()
                End Using
            End Using
        Catch ex As Exception
            Throw ex
        End Try
    End Sub


#End Region
#Region "Clientes"

    ''' <summary>
    ''' Get  CLIENTES by normal Where/Order Sentences 
    ''' hanldes: DbClienteGetLista
    ''' </summary>
    ''' <param name="where"></param>
    ''' <param name="order"></param>
    ''' <param name="atr"></param>
    ''' <returns></returns>
    Public Shared Function ClientesGenericQuery(ByVal where As String, ByVal order As String, Optional ByVal atr As Atributos = Atributos.TodosAtributos) As DataTable
        ' Both handled atr values return every CLIENTES column. The where/order handling is the
        ' same raw-SQL pattern as in ArtigosGenericQuery.
        Dim dt As New DataTable

        '----------------------------------------------
        'Gets the SQL where sentence 
        '----------------------------------------------
        Dim sSQL As String = String.Empty
        Select Case atr
            'Todos os atributos 
            Case Atributos.TodosAtributos
                sSQL = sSQL + " Select *" + " FROM [CLIENTES] " + vbCrLf
                'Atributos basicos para web e sem capacidade de alterar ao longo do tempo!
            Case Atributos.WebAtributos
                'NAO HA' WEB EM CALTAVO 
                sSQL = sSQL + " Select *" + " FROM [CLIENTES] " + vbCrLf
        End Select

        ' The caller supplies the condition and sort without the WHERE and ORDER BY keywords;
        ' Nothing or "" adds no clause.
        sSQL = sSQL & IIf(where = "", "", "WHERE " + where) & vbCrLf
        sSQL = sSQL & IIf(order = "", "", "ORDER BY " + order) & vbCrLf

        Try
            Using connection As New SqlConnection(DbSysBuildConnectionString())
                connection.Open()
                Using daArmaz As New SqlDataAdapter(sSQL, connection)
                    daArmaz.Fill(dt)
                End Using
                connection.Close()
            End Using
        Catch ex As Exception
            Throw ex
        End Try
        Return dt
    End Function
#End Region
#Region "Fornecedores"
    ''' <summary>
    ''' Get  FORNECEDORES by normal Where/Order Sentences 
    ''' hanldes:  DbFornecedorGetLista 
    ''' </summary>
    ''' <param name="where"></param>
    ''' <param name="order"></param>
    ''' <param name="atr"></param>
    ''' <returns></returns>
    Public Shared Function FornecedoresGenericQuery(ByVal where As String, ByVal order As String, Optional ByVal atr As Atributos = Atributos.TodosAtributos) As DataTable
        Dim dt As New DataTable

        '----------------------------------------------
        'Gets the SQL where sentence 
        '----------------------------------------------
        Dim sSQL As String = String.Empty
        Select Case atr
            'Todos os atributos 
            Case Atributos.TodosAtributos
                sSQL = sSQL + " Select *" + " FROM [FORNEC] " + vbCrLf
                'Atributos basicos para web e sem capacidade de alterar ao longo do tempo!
            Case Atributos.WebAtributos
                'NAO HA' WEB EM CALTAVO 
                sSQL = sSQL + " Select *" + " FROM [FORNEC] " + vbCrLf
        End Select

        sSQL = sSQL & IIf(where = "", "", "WHERE " + where) & vbCrLf
        sSQL = sSQL & IIf(order = "", "", "ORDER BY " + order) & vbCrLf

        Try
            Using connection As New SqlConnection(DbSysBuildConnectionString())
                connection.Open()
                Using daArmaz As New SqlDataAdapter(sSQL, connection)
                    daArmaz.Fill(dt)
                End Using
                connection.Close()
            End Using
        Catch ex As Exception
            Throw ex
        End Try
        Return dt
    End Function

#End Region
#Region "Documentos [DOCGCCAB]"
    ''' <summary>
    ''' Get  DOCGCCAB (documento existente no G-Communiceted... 
    ''' Hanldes: GcoDOCCABEnter. 
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function DocGcCabGenericGet(ByVal sTpDoc As String, ByVal lNumDoc As Long,
                                            ByVal sSerie As String, ByVal iAno As Integer) As DataTable
        ' Reads document headers matching the four-part key TPDOC, NNUMDOC, SERIE and ANO. An
        ' empty table means the document does not exist.
        Dim dt As New DataTable

        '---------------------------------------------------------------
        ' Obtem o Documento se existir!
        '---------------------------------------------------------------
        Dim sSQL As String = String.Empty
        sSQL = sSQL + " Select      * FROM [DOCGCCAB] " + vbCrLf
        ' The two numeric key parts are concatenated without quotes, because Long and Integer
        ' print as plain digits. The text parts go through SqlStr.
        sSQL = sSQL & " WHERE       TPDOC='" & SqlStr(sTpDoc) & "' AND NNUMDOC=" & lNumDoc & " AND SERIE ='" & SqlStr(sSerie) & "' AND ANO =" & iAno & " " & vbCrLf

        Try
            Using connection As New SqlConnection(DbSysBuildConnectionString())
                connection.Open()
                Using daArmaz As New SqlDataAdapter(sSQL, connection)
                    daArmaz.Fill(dt)
                End Using
                connection.Close()
            End Using
        Catch ex As Exception
            Throw ex
        End Try
        Return dt
    End Function

    ''' <summary>
    ''' Get all DocGcCab 
    ''' Handles: GcoDOCCABGetLista. 
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function DocGcCabGenericQuery(ByVal where As String, ByVal order As String) As DataTable
        ' Free filter over DOCGCCAB using the raw where/order pattern.
        Dim dt As New DataTable

        '---------------------------------------------------------------
        ' Obtem o Documento se existir!
        '---------------------------------------------------------------
        Dim sSQL As String = String.Empty
        sSQL = sSQL + " Select      * FROM [DOCGCCAB] " + vbCrLf

        sSQL = sSQL & IIf(where = "", "", "WHERE " + where) & vbCrLf
        sSQL = sSQL & IIf(order = "", "", "ORDER BY " + order) & vbCrLf

        Try
            Using connection As New SqlConnection(DbSysBuildConnectionString())
                connection.Open()
                Using daArmaz As New SqlDataAdapter(sSQL, connection)
                    daArmaz.Fill(dt)
                End Using
                connection.Close()
            End Using
        Catch ex As Exception
            Throw ex
        End Try
        Return dt
    End Function

    ''' <summary>
    '''  Set de flag convertido
    ''' Handles: GcoDOCCABEnter. 
    ''' </summary>
    ''' <param name="sTpDoc"></param>
    ''' <param name="lNumDoc"></param>
    ''' <param name="sSerie"></param>
    ''' <param name="iAno"></param>
    Public Shared Sub DocGcCabConvertidoUpd(ByVal sTpDoc As String, ByVal lNumDoc As Long,
                                             ByVal sSerie As String, ByVal iAno As Integer, ByVal conv As Integer)

        ' Writes conv into CONVERT for the header with this key. SatisfazDocumentosHeaderOrigem
        ' writes -1 into the same column. A key that matches nothing updates zero rows and raises
        ' no error.
        Dim sSQL As String = String.Empty

        sSQL = sSQL + " UPDATE      [DOCGCCAB] " + vbCrLf
        sSQL = sSQL & " SET         [CONVERT] = " & conv & " " & vbCrLf
        sSQL = sSQL & " WHERE       TPDOC='" & SqlStr(sTpDoc) & "' AND NNUMDOC=" & lNumDoc & " AND SERIE ='" & SqlStr(sSerie) & "' AND ANO =" & iAno & " " & vbCrLf

        Try
            Using sqlConnA1 As New SqlConnection(DbSysBuildConnectionString())
                Using cmdA1 As New SqlCommand(sSQL)
                    cmdA1.Connection = sqlConnA1
                    sqlConnA1.Open()
                    cmdA1.ExecuteNonQuery()
                    sqlConnA1.Close()
                End Using
            End Using
        Catch ex As Exception
            Throw ex
        End Try

    End Sub

#Region "Cl_DocGc"
    ''' <summary>
    ''' Get  DocGc Observações  
    ''' Hanldes: GcoSetCLEnter. 
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function DocGcCabCpLivresGet(ByVal sTpDoc As String, ByVal lNumDoc As Long,
                                            ByVal sSerie As String, ByVal iAno As Integer) As DataTable

        ' The CLDOCGC table names its key columns TIPODOC and NDOC, where DOCGCCAB uses TPDOC and
        ' NNUMDOC, so the same four values are bound to different column names here.
        Dim dt As New DataTable

        '---------------------------------------------------------------
        ' Obtem as Observacoes do documento 
        '---------------------------------------------------------------
        Dim sSQL As String = String.Empty
        sSQL = sSQL + " SELECT      * FROM [CLDOCGC] " + vbCrLf
        sSQL = sSQL & " WHERE       TIPODOC='" & SqlStr(sTpDoc) & "' AND NDOC=" & lNumDoc & " AND SERIE ='" & SqlStr(sSerie) & "' AND ANO =" & iAno & " " & vbCrLf

        Try
            Using connection As New SqlConnection(DbSysBuildConnectionString())
                connection.Open()
                Using daArmaz As New SqlDataAdapter(sSQL, connection)
                    daArmaz.Fill(dt)
                End Using
                connection.Close()
            End Using
        Catch ex As Exception
            Throw ex
        End Try
        Return dt
    End Function

    Public Shared Function DocGcCabCpLivresDel(ByVal sTpDoc As String, ByVal lNumDoc As Long,
                                               ByVal sSerie As String, ByVal iAno As Integer) As Result

        ' Unlike the query methods, this one does not throw. Failures are reported in the returned
        ' Result, which otherwise stays as constructed here.
        Dim rResult As New evbeVia.Result(0, "")
        Dim sSQL As String = String.Empty


        '---------------------------------------------------------------
        ' Remove as Observações do Documento se existir! ???
        '---------------------------------------------------------------
        sSQL = ""
        sSQL = sSQL + " DELETE FROM CLDOCGC " + vbCrLf
        ' Deletes every CLDOCGC row with this key, which is the key DocGcCabCpLivresAdd writes.
        ' Calling Del before Add for the same key therefore leaves only the newly added row.
        sSQL = sSQL & " WHERE       TIPODOC='" & SqlStr(sTpDoc) & "' AND NDOC=" & lNumDoc & " AND SERIE ='" & SqlStr(sSerie) & "' AND ANO =" & iAno & " " & vbCrLf

        Try
            Using sqlConnA1 As New SqlConnection(DbSysBuildConnectionString())
                Using cmdA1 As New SqlCommand(sSQL)
                    cmdA1.Connection = sqlConnA1
                    sqlConnA1.Open()
                    cmdA1.ExecuteNonQuery()
                    sqlConnA1.Close()
                End Using
            End Using
        Catch ex As Exception
            rResult.Tipo = Result.EnumResultType.gxError
            rResult.Mensagem = ex.Message
            ' When an inner exception exists, its message is appended after a line break: "outer
            ' message" + CRLF + "inner message".
            If Not IsNothing(ex.InnerException) Then rResult.Mensagem = rResult.Mensagem + vbCrLf + ex.InnerException.Message
        End Try
        'Linha a Linha
        Return rResult
    End Function

    ''' <summary>
    ''' The row must contain the columns ANO, TIPODOC, SERIE, NDOC and CL01 to CL20. The statement
    ''' is built before the Try, so a missing column throws ArgumentException from the DataRow
    ''' indexer instead of coming back as an error Result.
    ''' </summary>
    Public Shared Function DocGcCabCpLivresAdd(ByVal rwCabCpLiv As DataRow) As Result

        Dim rResult As New evbeVia.Result(0, "")
        Dim sSQL As String = String.Empty
        sSQL = sSQL + "  INSERT INTO CLDOCGC "
        sSQL = sSQL + "("
        sSQL = sSQL + "      [ANO] " + vbCrLf
        sSQL = sSQL + "     ,[TIPODOC] " + vbCrLf
        sSQL = sSQL + "     ,[SERIE] " + vbCrLf
        sSQL = sSQL + "     ,[NDOC] " + vbCrLf
        sSQL = sSQL + "     ,[CL01] " + vbCrLf
        sSQL = sSQL + "     ,[CL02] " + vbCrLf
        sSQL = sSQL + "     ,[CL03] " + vbCrLf
        sSQL = sSQL + "     ,[CL04] " + vbCrLf
        sSQL = sSQL + "     ,[CL05] " + vbCrLf
        sSQL = sSQL + "     ,[CL06] " + vbCrLf
        sSQL = sSQL + "     ,[CL07] " + vbCrLf
        sSQL = sSQL + "     ,[CL08] " + vbCrLf
        sSQL = sSQL + "     ,[CL09] " + vbCrLf
        sSQL = sSQL + "     ,[CL10] " + vbCrLf
        sSQL = sSQL + "     ,[CL11] " + vbCrLf
        sSQL = sSQL + "     ,[CL12] " + vbCrLf
        sSQL = sSQL + "     ,[CL13] " + vbCrLf
        sSQL = sSQL + "     ,[CL14] " + vbCrLf
        sSQL = sSQL + "     ,[CL15] " + vbCrLf
        sSQL = sSQL + "     ,[CL16] " + vbCrLf
        sSQL = sSQL + "     ,[CL17] " + vbCrLf
        sSQL = sSQL + "     ,[CL18] " + vbCrLf
        sSQL = sSQL + "     ,[CL19] " + vbCrLf
        sSQL = sSQL + "     ,[CL20] " + vbCrLf
        sSQL = sSQL + "     ) " + vbCrLf
        sSQL = sSQL + "VALUES " + vbCrLf
        sSQL = sSQL + "(  " + vbCrLf

        ' ANO and NDOC are written unquoted from their values. A DBNull there becomes empty text
        ' and leaves nothing between the commas, so both must hold numbers.
        sSQL = sSQL & "   " & rwCabCpLiv("ANO") & vbCrLf
        sSQL = sSQL & "   ,'" & SqlStr(rwCabCpLiv("TIPODOC").ToString()) & "' " & vbCrLf
        sSQL = sSQL & "   ,'" & SqlStr(rwCabCpLiv("SERIE").ToString()) & "' " & vbCrLf
        sSQL = sSQL & "   , " & rwCabCpLiv("NDOC") & " " & vbCrLf

        ' Each CL column is written as a quoted, escaped string. DBNull prints as "", so an empty
        ' field is stored as '' and not as NULL.
        sSQL = sSQL & "   ,'" & SqlStr(rwCabCpLiv("CL01").ToString()) & "' " & vbCrLf
        sSQL = sSQL & "   ,'" & SqlStr(rwCabCpLiv("CL02").ToString()) & "' " & vbCrLf
        sSQL = sSQL & "   ,'" & SqlStr(rwCabCpLiv("CL03").ToString()) & "' " & vbCrLf
        sSQL = sSQL & "   ,'" & SqlStr(rwCabCpLiv("CL04").ToString()) & "' " & vbCrLf
        sSQL = sSQL & "   ,'" & SqlStr(rwCabCpLiv("CL05").ToString()) & "' " & vbCrLf
        sSQL = sSQL & "   ,'" & SqlStr(rwCabCpLiv("CL06").ToString()) & "' " & vbCrLf
        sSQL = sSQL & "   ,'" & SqlStr(rwCabCpLiv("CL07").ToString()) & "' " & vbCrLf
        sSQL = sSQL & "   ,'" & SqlStr(rwCabCpLiv("CL08").ToString()) & "' " & vbCrLf
        sSQL = sSQL & "   ,'" & SqlStr(rwCabCpLiv("CL09").ToString()) & "' " & vbCrLf
        sSQL = sSQL & "   ,'" & SqlStr(rwCabCpLiv("CL10").ToString()) & "' " & vbCrLf
        sSQL = sSQL & "   ,'" & SqlStr(rwCabCpLiv("CL11").ToString()) & "' " & vbCrLf
        sSQL = sSQL & "   ,'" & SqlStr(rwCabCpLiv("CL12").ToString()) & "' " & vbCrLf
        sSQL = sSQL & "   ,'" & SqlStr(rwCabCpLiv("CL13").ToString()) & "' " & vbCrLf
        sSQL = sSQL & "   ,'" & SqlStr(rwCabCpLiv("CL14").ToString()) & "' " & vbCrLf
        sSQL = sSQL & "   ,'" & SqlStr(rwCabCpLiv("CL15").ToString()) & "' " & vbCrLf
        sSQL = sSQL & "   ,'" & SqlStr(rwCabCpLiv("CL16").ToString()) & "' " & vbCrLf
        sSQL = sSQL & "   ,'" & SqlStr(rwCabCpLiv("CL17").ToString()) & "' " & vbCrLf
        sSQL = sSQL & "   ,'" & SqlStr(rwCabCpLiv("CL18").ToString()) & "' " & vbCrLf
        sSQL = sSQL & "   ,'" & SqlStr(rwCabCpLiv("CL19").ToString()) & "' " & vbCrLf
        sSQL = sSQL & "   ,'" & SqlStr(rwCabCpLiv("CL20").ToString()) & "' " & vbCrLf
        sSQL = sSQL + ") " + vbCrLf

        ' Execution errors such as a duplicate key or a conversion failure are captured into
        ' Result.Tipo and Result.Mensagem and not rethrown.
        Try
            Using sqlConnA1 As New SqlConnection(DbSysBuildConnectionString())
                Using cmdA1 As New SqlCommand(sSQL)
                    cmdA1.Connection = sqlConnA1
                    sqlConnA1.Open()
                    cmdA1.ExecuteNonQuery()
                    sqlConnA1.Close()
                End Using
            End Using
        Catch ex As Exception
            rResult.Tipo = Result.EnumResultType.gxError
            rResult.Mensagem = ex.Message
            If Not IsNothing(ex.InnerException) Then rResult.Mensagem = rResult.Mensagem + vbCrLf + ex.InnerException.Message
        End Try
        'Linha a Linha
        Return rResult

    End Function

#End Region

#End Region
#Region "Documentos [DOCGCLIN]"

    ''' <summary>
    ''' Get  DOCGCLIN (documento existente no G-Communiceted...
    ''' and DOCGCCAB.CONVERT=0 
    ''' Hanldes: GcoDOCLINGetAllFromDocumento. 
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function DocGcLinGenericGet(ByVal sTpDoc As String, ByVal lNumDoc As Long,
                                            ByVal sSerie As String, ByVal iAno As Integer) As DataTable
        ' Returns the lines of one document. Only lines with LINANU = 0 are included, so lines
        ' with any other LINANU value are left out. The lines use TPDOCUM where the header uses
        ' TPDOC.
        Dim dt As New DataTable
        '---------------------------------------------------------------
        ' Obtem o Documento se existir!
        '---------------------------------------------------------------
        Dim sSQL As String = String.Empty
        sSQL = sSQL + " SELECT      * FROM [DOCGCLIN] " + vbCrLf
        sSQL = sSQL & " WHERE       TPDOCUM='" & SqlStr(sTpDoc) & "' AND NNUMDOC=" & lNumDoc & " AND SERIE ='" & SqlStr(sSerie) & "' AND ANO =" & iAno &
                               " AND LINANU = 0 " & vbCrLf
        Try
            Using connection As New SqlConnection(DbSysBuildConnectionString())
                connection.Open()
                Using daArmaz As New SqlDataAdapter(sSQL, connection)
                    daArmaz.Fill(dt)
                End Using
                connection.Close()
            End Using
        Catch ex As Exception
            Throw ex
        End Try
        Return dt
    End Function

    ''' <summary>
    ''' Get all DocGcLin 
    ''' Handles: GcoDOCLINGetLista. 
    ''' </summary>
    ''' <param name="where"></param>
    ''' <param name="order"></param>
    ''' <returns></returns>
    Public Shared Function DocGcLinGenericQuery(ByVal where As String, ByVal order As String) As DataTable
        ' Free filter over DOCGCLIN. Unlike DocGcLinGenericGet, no LINANU condition is added, so
        ' the caller decides whether to include lines with other LINANU values.
        Dim dt As New DataTable

        '---------------------------------------------------------------
        ' Obtem o Documento se existir!
        '---------------------------------------------------------------
        Dim sSQL As String = String.Empty
        sSQL = sSQL + " Select      * FROM [DOCGCLIN]  " + vbCrLf

        sSQL = sSQL & IIf(where = "", "", "WHERE " + where) & vbCrLf
        sSQL = sSQL & IIf(order = "", "", "ORDER BY " + order) & vbCrLf

        Try
            Using connection As New SqlConnection(DbSysBuildConnectionString())
                connection.Open()
                Using daArmaz As New SqlDataAdapter(sSQL, connection)
                    daArmaz.Fill(dt)
                End Using
                connection.Close()
            End Using
        Catch ex As Exception
            Throw ex
        End Try
        Return dt
    End Function

    ''' <summary>
    '''  Set de flag convertido
    ''' Handles: GcoDOCLINConverte. 
    ''' </summary>
    ''' <param name="sTpDoc"></param>
    ''' <param name="lNumDoc"></param>
    ''' <param name="sSerie"></param>
    ''' <param name="iAno"></param>
    Public Shared Sub DocGcLinQuantUpd(ByVal sTpDoc As String, ByVal lNumDoc As Long,
                                             ByVal sSerie As String, ByVal iAno As Integer,
                                             ByVal iLinha As Integer, ByVal quant As Double)

        ' Sets QUANT to an absolute value for one line, identified by the four-part key plus
        ' NUMLINHA. SatisfazDocumentosLinhaOrigem instead subtracts from QUANT. iResult receives
        ' the affected row count but is not returned, so a key that matches nothing passes
        ' silently.
        Dim iResult As Integer = 0
        Dim sSQL As String = String.Empty
        ' Decimal point forced to '.'. Under a comma culture, 3,75 is sent as 3.75.
        Dim dsValor As String = quant.ToString.Replace(",", ".") '@ForcesOutputPtFormat

        sSQL = sSQL + " UPDATE      [DOCGCLIN] " + vbCrLf
        sSQL = sSQL + " SET         [QUANT] = " + dsValor + " " + vbCrLf
        sSQL = sSQL & " WHERE       TPDOCUM='" & SqlStr(sTpDoc) & "' AND NNUMDOC=" & lNumDoc & " AND SERIE ='" & SqlStr(sSerie) & "' AND ANO =" & iAno & " AND NUMLINHA = " & iLinha & " " & vbCrLf

        Try
            Using sqlConnA1 As New SqlConnection(DbSysBuildConnectionString())
                Using cmdA1 As New SqlCommand(sSQL)
                    cmdA1.Connection = sqlConnA1
                    sqlConnA1.Open()
                    iResult = cmdA1.ExecuteNonQuery()
                    sqlConnA1.Close()
                End Using
            End Using
        Catch ex As Exception
            Throw ex
        End Try

    End Sub

#End Region
#Region "Tipos de Documento"

    Public Shared Function TiposDocumentoGenericLightGet(ByVal where As String, ByVal order As String) As DataTable
        ' Returns only CODIGO and DESCR from TPDOC, enough for code/description lists.
        ' TiposDocumentoGet returns every column.
        Dim dt As New DataTable

        '----------------------------------------------
        'Gets the SQL where sentence 
        '----------------------------------------------
        Dim sSQL As String = String.Empty

        'Todos os atributos 
        sSQL = sSQL + " SELECT [CODIGO],[DESCR] FROM [TPDOC] " + vbCrLf

        sSQL = sSQL & IIf(where = "", "", "WHERE " + where) & vbCrLf
        sSQL = sSQL & IIf(order = "", "", "ORDER BY " + order) & vbCrLf

        Try
            Using connection As New SqlConnection(DbSysBuildConnectionString())
                connection.Open()
                Using daArmaz As New SqlDataAdapter(sSQL, connection)
                    daArmaz.Fill(dt)
                End Using
                connection.Close()
            End Using
        Catch ex As Exception
            Throw ex
        End Try
        Return dt
    End Function

    Public Shared Function TiposDocumentoGet(ByVal where As String, ByVal order As String) As DataTable
        ' Full TPDOC rows with the raw where/order pattern.
        Dim dt As New DataTable

        '----------------------------------------------
        'Gets the SQL where sentence 
        '----------------------------------------------
        Dim sSQL As String = String.Empty

        'Todos os atributos 
        sSQL = sSQL + " SELECT * FROM [TPDOC] " + vbCrLf

        sSQL = sSQL & IIf(where = "", "", "WHERE " + where) & vbCrLf
        sSQL = sSQL & IIf(order = "", "", "ORDER BY " + order) & vbCrLf

        Try
            Using connection As New SqlConnection(DbSysBuildConnectionString())
                connection.Open()
                Using daArmaz As New SqlDataAdapter(sSQL, connection)
                    daArmaz.Fill(dt)
                End Using
                connection.Close()
            End Using
        Catch ex As Exception
            Throw ex
        End Try
        Return dt
    End Function
#End Region
#Region " Sectores"

    ''' <summary>
    ''' Lista de Sectores para poupar tempo ao utilizador. 
    ''' Hanldes: GcaSectorGetLista
    ''' </summary>
    ''' <param name="where"></param>
    ''' <param name="order"></param>
    ''' <returns></returns>
    Public Shared Function SectoresGenericLightGet(ByVal where As String, ByVal order As String) As DataTable
        ' All SECTORES columns, using the same raw where/order pattern as the other GenericQuery
        ' methods.
        Dim dt As New DataTable

        '----------------------------------------------
        'Gets the SQL where sentence 
        '----------------------------------------------
        Dim sSQL As String = String.Empty

        'Todos os atributos 
        sSQL = sSQL + " SELECT * FROM [SECTORES] " + vbCrLf

        sSQL = sSQL & IIf(where = "", "", "WHERE " + where) & vbCrLf
        sSQL = sSQL & IIf(order = "", "", "ORDER BY " + order) & vbCrLf

        Try
            Using connection As New SqlConnection(DbSysBuildConnectionString())
                connection.Open()
                Using daArmaz As New SqlDataAdapter(sSQL, connection)
                    daArmaz.Fill(dt)
                End Using
                connection.Close()
            End Using
        Catch ex As Exception
            Throw ex
        End Try
        Return dt
    End Function

#End Region
#Region "MOEDAS"

    ''' <summary>
    ''' Get  Moedas by normal Where/Order Sentences 
    ''' hanldes: GcoMOedasGet
    ''' </summary>
    ''' <param name="where"></param>
    ''' <param name="order"></param>
    ''' <returns></returns>
    Public Shared Function MoedasGenericQuery(ByVal where As String, ByVal order As String) As DataTable
        ' All MOEDAS columns; where and order are raw SQL fragments without their keywords.
        Dim dt As New DataTable

        '----------------------------------------------
        'Gets the SQL where sentence 
        '----------------------------------------------
        Dim sSQL As String = String.Empty

        'Todos os atributos 
        sSQL = sSQL + "SELECT * FROM [MOEDAS] " + vbCrLf

        'Estas sentenças irão ser armazenadas na Tabela de configuração 
        'para preparar a VIEW_D e VIEW_S. 

        sSQL = sSQL & IIf(where = "", "", "WHERE " + where) & vbCrLf
        sSQL = sSQL & IIf(order = "", "", "ORDER BY " + order) & vbCrLf

        Try
            Using connection As New SqlConnection(DbSysBuildConnectionString())
                connection.Open()
                Using daArmaz As New SqlDataAdapter(sSQL, connection)
                    daArmaz.Fill(dt)
                End Using
                connection.Close()
            End Using
        Catch ex As Exception
            Throw ex
        End Try
        Return dt
    End Function
#End Region
#Region "CALTAVO"
    ''' <summary>
    ''' Handles: DbCaltavoLocalizacoesGet.
    ''' </summary>
    ''' <param name="Where"></param>
    ''' <param name="Order"></param>
    ''' <returns></returns>
    Public Shared Function CaltavoLocalizacoesGet(ByVal Where As String, ByVal Order As String) As DataTable
        ' Returns LOCAL, ARMAZEM and DESCR from U_LOCALIZ. Where and Order follow the same
        ' raw-fragment rule as the other query methods.
        Dim dt As New DataTable
        Dim sSQL As String = String.Empty

        'Todos os atributos 
        sSQL = sSQL + "SELECT [LOCAL],[ARMAZEM],[DESCR] FROM [U_LOCALIZ] " + vbCrLf
        sSQL = sSQL & IIf(Where = "", "", "WHERE " + Where) & vbCrLf
        sSQL = sSQL & IIf(Order = "", "", "ORDER BY " + Order) & vbCrLf

        Try
            Using connection As New SqlConnection(DbSysBuildConnectionString())
                connection.Open()
                Using daArmaz As New SqlDataAdapter(sSQL, connection)
                    daArmaz.Fill(dt)
                End Using
                connection.Close()
            End Using
        Catch ex As Exception
            Throw ex
        End Try
        Return dt
    End Function

    ''' <summary>
    ''' Na confirmação das LeituraMercadorias ( Documento de Entrada) a LocaliExist é actualizada nos stocks.
    ''' Se a Combinação Artigo+Lote+Local não existir é adicionada. 
    ''' Handles:  DbLocalExistQuantUpd  
    ''' </summary>
    ''' <param name="artigo"></param>
    ''' <param name="lote"></param>
    ''' <param name="vossolote"></param>
    ''' <param name="local"></param>
    ''' <param name="rolo"></param>
    ''' <param name="quant"></param>
    Public Shared Sub CaltaVoLocalExistQuantUpd(ByVal artigo As String, ByVal lote As String, ByVal vossolote As String, ByVal local As String, ByVal rolo As String, ByVal armazem As String, ByVal quant As Double)
        ' Adds quant to the stock of one location record and creates the record when it is
        ' missing. An UPDATE runs first; only when it changes no row is an INSERT sent.
        Dim iResult As Integer = 0
        Dim sSQL As String = String.Empty
        ' '.' decimal separator for the arithmetic in SQL. Under a comma culture, 2,5 becomes 2.5.
        Dim dsValor As String = quant.ToString.Replace(",", ".") '@ForcesOutputPtFormat

        sSQL = sSQL + " UPDATE      [isi_LOCALEXIST] " + vbCrLf
        ' The update is relative: QNT = QNT + value. A negative quant lowers the stock, so QNT 5
        ' with quant -2 leaves 3.
        sSQL = sSQL + " SET         [QNT] = [QNT] + " + dsValor + " " + vbCrLf
        ' The record is identified by all six of ARTIGO, LOTE, LOTEFORN, LOCAL, ROLO and ARMAZEM.
        ' A difference in any one of them, including ROLO, counts as a different record.
        sSQL = sSQL + " WHERE       ARTIGO='" + SqlStr(artigo) + "' AND LOTE='" + SqlStr(lote) + "' AND LOTEFORN ='" +
                                    SqlStr(vossolote) + "' AND LOCAL ='" + SqlStr(local) + "' AND ROLO ='" + SqlStr(rolo) + "' AND ARMAZEM='" + SqlStr(armazem) + "'" + vbCrLf
        Try
            Using sqlConnA1 As New SqlConnection(DbSysBuildConnectionString())
                Using cmdA1 As New SqlCommand(sSQL)
                    cmdA1.Connection = sqlConnA1
                    sqlConnA1.Open()
                    iResult = cmdA1.ExecuteNonQuery()
                    sqlConnA1.Close()
                End Using
                ' Se nao existir, tem que inserir...
                If (iResult = 0) Then
                    ' Zero affected rows means no record with that six-part key exists, so a new
                    ' one is inserted with QNT equal to quant. Worked case: an existing QNT of 5
                    ' with quant 2.5 becomes 7.5; a missing record is created with 2.5.
                    sSQL = String.Empty
                    sSQL = sSQL + "INSERT INTO [isi_LOCALEXIST]   " + vbCrLf
                    sSQL = sSQL + "            ([ARTIGO], [lote], [LOTEFORN], [local], [rolo], [QNT], [armazem])  " + vbCrLf
                    sSQL = sSQL + "VALUES      ('" + SqlStr(artigo) + "','" + SqlStr(lote) + "','" + SqlStr(vossolote) + "','" + SqlStr(local) + "','" + SqlStr(rolo) + "'," + dsValor + ",'" + SqlStr(armazem) + "')  " + vbCrLf

                    Using cmd As New SqlCommand(sSQL)
                        ' The connection closed after the UPDATE is still inside its Using block,
                        ' so it can be reopened for the INSERT.
                        cmd.Connection = sqlConnA1
                        sqlConnA1.Open()
                        iResult = cmd.ExecuteNonQuery()
                        sqlConnA1.Close()
                    End Using

                End If
            End Using
        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    ''' <summary>
    '''  Add New Record to isi_LOCALMOVIM: Para cada registo na Linha de Leituras é criado um registo correspondente
    '''   em biLOCALEXIST. Se o documento foi originado externamente então o respectivo registo deve ser alterado com:
    ''' 1- Local Temporário 
    ''' 2- Novo Número de Lote (que terá que definido externamente pr. Hanldes:
    ''' </summary>
    ''' <param name="sTpDoc"></param>
    ''' <param name="lNumDoc"></param>
    ''' <param name="sSerie"></param>
    ''' <param name="iAno"></param>
    ''' <param name="iLinha"></param>
    ''' <param name="artigo"></param>
    ''' <param name="lote"></param>
    ''' <param name="vossolote"></param>
    ''' <param name="local"></param>
    ''' <param name="rolo"></param>
    ''' <param name="quant"></param>
    Public Shared Sub CaltaVoLocalMovimIns(ByVal sTpDoc As String, ByVal lNumDoc As Long, ByVal sSerie As String,
                                            ByVal iAno As Integer, ByVal iLinha As Integer, ByVal artigo As String,
                                             ByVal lote As String, ByVal vossolote As String, ByVal local As String,
                                            ByVal rolo As String, ByVal quant As Double)

        ' Inserts one movement row for each call, with no check for an existing row for the same
        ' document line. Unlike isi_LOCALEXIST, this table receives no ARMAZEM value.
        Dim dsValor As String = quant.ToString.Replace(",", ".") '@ForcesOutputPtFormat
        Dim sSQL As String = String.Empty

        sSQL = sSQL + " INSERT INTO [isi_LOCALMOVIM]  " + vbCrLf
        sSQL = sSQL + "            ([TPDOCUM] " + vbCrLf
        sSQL = sSQL + "            ,[NNUMDOC] " + vbCrLf
        sSQL = sSQL + "            ,[SERIE] " + vbCrLf
        sSQL = sSQL + "            ,[ANO] " + vbCrLf
        sSQL = sSQL + "            ,[NUMLINHA] " + vbCrLf
        sSQL = sSQL + "            ,[ARTIGO] " + vbCrLf
        sSQL = sSQL + "            ,[LOTE] " + vbCrLf
        sSQL = sSQL + "            ,[LOTEFORN] " + vbCrLf
        sSQL = sSQL + "            ,[LOCAL] " + vbCrLf
        sSQL = sSQL + "            ,[ROLO] " + vbCrLf
        sSQL = sSQL + "            ,[QNT]) " + vbCrLf
        sSQL = sSQL + "VALUES      ( " + vbCrLf
        sSQL = sSQL + "             '" + SqlStr(sTpDoc) + "' " + vbCrLf
        ' lNumDoc, iAno and iLinha are integers, so they are concatenated unquoted. dsValor
        ' carries the quantity with a '.' decimal point.
        sSQL = sSQL & "            , " & lNumDoc & " " & vbCrLf
        sSQL = sSQL + "            ,'" + SqlStr(sSerie) + "' " + vbCrLf
        sSQL = sSQL & "            , " & iAno & " " & vbCrLf
        sSQL = sSQL & "            , " & iLinha & " " & vbCrLf
        sSQL = sSQL + "            ,'" + SqlStr(artigo) + "' " + vbCrLf
        sSQL = sSQL + "            ,'" + SqlStr(lote) + "' " + vbCrLf
        sSQL = sSQL + "            ,'" + SqlStr(vossolote) + "'  " + vbCrLf
        sSQL = sSQL + "            ,'" + SqlStr(local) + "' " + vbCrLf
        sSQL = sSQL + "            ,'" + SqlStr(rolo) + "' " + vbCrLf
        sSQL = sSQL + "            , " + dsValor + " " + vbCrLf
        sSQL = sSQL + " ) "
        Try
            Using sqlConnA1 As New SqlConnection(DbSysBuildConnectionString())
                Using cmdA1 As New SqlCommand(sSQL)
                    cmdA1.Connection = sqlConnA1
                    sqlConnA1.Open()
                    cmdA1.ExecuteNonQuery()
                    sqlConnA1.Close()
                End Using
            End Using
        Catch ex As Exception
            Throw ex
        End Try

    End Sub

#End Region
#Region "PICKING V5"

    ''' <summary>
    ''' Handles:
    ''' PickingCABGetLista
    ''' PickingCABGetByPicId
    ''' PickingCABGetByNumDoc
    ''' Select  * from isiPicking5_DocCab 
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function Pick5DocCabGenericGet(ByVal where As String, ByVal order As String) As DataTable

        ' All isiPicking5_DocCab columns, filtered and sorted by raw caller fragments.
        Dim dt As New DataTable

        Dim sSQL As String = String.Empty
        sSQL = sSQL + "SELECT	 * " + vbCrLf
        sSQL = sSQL + "FROM      [isiPicking5_DocCab]    " + vbCrLf
        sSQL = sSQL & IIf(where = "", "", "WHERE " + where) & vbCrLf
        sSQL = sSQL & IIf(order = "", "", "ORDER BY " + order) & vbCrLf

        Try
            Using connection As New SqlConnection(DbSysBuildConnectionString())
                connection.Open()
                Using daArmaz As New SqlDataAdapter(sSQL, connection)
                    daArmaz.Fill(dt)
                End Using
                connection.Close()
            End Using
        Catch ex As Exception
            Throw ex
        End Try
        Return dt
    End Function

    ''' <summary>
    ''' Hanldes:
    ''' PickingLINGetLista
    ''' PickingLINGetByPicIdLote... 
    ''' Select  * from isiPicking5_DocLin            
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function Pick5DocLinGenericGet(ByVal where As String, ByVal order As String) As DataTable

        ' Returns picking lines enriched with warehouse stock and article packaging data. Both
        ' joins are LEFT OUTER, so a line is kept even when its article or its article/warehouse
        ' pair has no row.
        Dim dt As New DataTable

        Dim sSQL As String = String.Empty
        sSQL = sSQL + "SELECT	 isiPicking5_DocLin.* " + vbCrLf
        ' A missing ARTARM row gives StockArm 0 instead of NULL, and a NULL ARTASSOC gives ''. The
        ' other AR columns stay NULL when the article is missing.
        sSQL = sSQL + "         ,COALESCE(AM.[EXISTENC],0)    AS StockArm      " + vbCrLf
        sSQL = sSQL + "         ,AR.[UNEMB]                   AS UnEmbalagem   " + vbCrLf
        sSQL = sSQL + "         ,AR.[UNTRANS]                 AS UnTransporte  " + vbCrLf
        sSQL = sSQL + "         ,AR.[FACTEMB]                 AS FactorEmb     " + vbCrLf
        sSQL = sSQL + "         ,AR.[FACTTRA]                 AS FactorTrp     " + vbCrLf
        sSQL = sSQL + "         ,AR.[CTRSTOCK]                AS CtrlStock     " + vbCrLf
        sSQL = sSQL + "         ,AR.[ARTOUDES]                AS ArtOuDesc     " + vbCrLf
        sSQL = sSQL + "         ,COALESCE(AR.[ARTASSOC],'')   AS ArtAssoc      " + vbCrLf
        sSQL = sSQL + "FROM      [isiPicking5_DocLin]    " + vbCrLf
        sSQL = sSQL + "             LEFT OUTER JOIN [ARTARM] AS AM               " + vbCrLf
        sSQL = sSQL + "                 ON AM.ARMAZEM = isiPicking5_DocLin.Armazem AND AM.ARTIGO = isiPicking5_DocLin.Artigo " + vbCrLf
        sSQL = sSQL + "             LEFT OUTER JOIN [ARTIGOS] AS AR " + vbCrLf
        sSQL = sSQL + "                 ON AR.CODIGO = isiPicking5_DocLin.Artigo " + vbCrLf

        ' The where and order fragments run against the joined set. A column name that exists in
        ' more than one of the three tables must be qualified with isiPicking5_DocLin, AM or AR.
        sSQL = sSQL & IIf(where = "", "", "WHERE " + where) & vbCrLf
        sSQL = sSQL & IIf(order = "", "", "ORDER BY " + order) & vbCrLf

        Try
            Using connection As New SqlConnection(DbSysBuildConnectionString())
                connection.Open()
                Using daArmaz As New SqlDataAdapter(sSQL, connection)
                    daArmaz.Fill(dt)
                End Using
                connection.Close()
            End Using
        Catch ex As Exception
            Throw ex
        End Try
        Return dt
    End Function
    ''' <summary>
    ''' Hanldes:
    ''' PicLotesGetLista
    ''' PingLotesGetByPicId
    ''' PicLotesGetLtId
    ''' Select * from isiPicking_DocLotesSerie         
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function Pick5DocLotesNumSerieGenericGet(ByVal where As String, ByVal order As String) As DataTable

        ' All isiPicking5_DocLotesSerie columns, filtered and sorted by raw caller fragments.
        Dim dt As New DataTable

        Dim sSQL As String = String.Empty
        sSQL = sSQL + "SELECT	 * " + vbCrLf
        sSQL = sSQL + "FROM      [isiPicking5_DocLotesSerie]    " + vbCrLf
        sSQL = sSQL & IIf(where = "", "", "WHERE " + where) & vbCrLf
        sSQL = sSQL & IIf(order = "", "", "ORDER BY " + order) & vbCrLf

        Try
            Using connection As New SqlConnection(DbSysBuildConnectionString())
                connection.Open()
                Using daArmaz As New SqlDataAdapter(sSQL, connection)
                    daArmaz.Fill(dt)
                End Using
                connection.Close()
            End Using
        Catch ex As Exception
            Throw ex
        End Try
        Return dt
    End Function
#End Region
#Region "COMMON PICKING  And EXPEDICAO 5... "
    ''' <summary>
    ''' Goal
    '''    - Satisfaz as quantidades em Documento de Origem através da tabela [DOCGCLIN]
    '''    - Se Documento de Origem for uma requisição interna são também actualizadas as quantidades 
    '''      na tabela [isi_LOG_Requisicoes_Lin]
    ''' </summary>
    ''' <param name="qnt"></param>
    ''' <param name="tpdoc"></param>
    ''' <param name="numdoc"></param>
    ''' <param name="serie"></param>
    ''' <param name="ano"></param>
    ''' <param name="numlin"></param>
    ''' <param name="artigo"></param>
    Public Shared Sub SatisfazDocumentosLinhaOrigem(ByVal qnt As Double, ByVal tpdoc As String, ByVal numdoc As Integer,
                                                  ByVal serie As String, ByVal ano As Integer, ByVal numlin As Integer,
                                                  ByVal artigo As String, ByVal armazem As String)
        ' Subtracts a prepared quantity from the source document line. For a REQ document it
        ' updates isi_LOG_Requisicoes_Lin, provided that table exists. Otherwise it updates
        ' DOCGCLIN and also lowers the TOTENCCL total in ARTIGOS and ARMENCCL in ARTARM by the
        ' same amount.
        Dim sSQL As String = String.Empty
        Dim iRet As Integer = 0
        ' Sent as a '.' decimal so it can be subtracted in SQL.
        Dim sQuant As String = qnt.ToString.Replace(",", ".") '@ForcesOutputPtFormat

        '----------------------------------------------------------------------------------------
        ' Actualiza a quantidade satisfeita em [isi_LOG_Requisicoes_Lin] 
        '----------------------------------------------------------------------------------------
        Try
            ' tpdoc is upper-cased before the test, so "req" and "Req" also take this branch. This
            ' branch leaves DOCGCLIN, ARTIGOS and ARTARM untouched.
            If (TableExists("isi_LOG_Requisicoes_Lin") And tpdoc.ToUpper = "REQ") Then
                sSQL = sSQL + "UPDATE   isi_LOG_Requisicoes_Lin  " + vbCrLf
                ' The update is a subtraction with no lower bound: QUANT 10 with qnt 4 leaves 6,
                ' and qnt 12 leaves -2.
                sSQL = sSQL + "SET      QUANT = QUANT - " + sQuant + "  " + vbCrLf
                sSQL = sSQL & "WHERE    TPDOCUM='" & SqlStr(tpdoc) & "' AND NNUMDOC=" & numdoc & " AND SERIE ='" & SqlStr(serie) & "' AND ANO =" & ano & " AND NUMLINHA =" & numlin & " " & vbCrLf
            Else
                sSQL = sSQL + "UPDATE   DOCGCLIN  " + vbCrLf
                sSQL = sSQL + "SET      QUANT = QUANT - " + sQuant + "  " + vbCrLf
                sSQL = sSQL & "WHERE    TPDOCUM='" & SqlStr(tpdoc) & "' AND NNUMDOC=" & numdoc & " AND SERIE ='" & SqlStr(serie) & "' AND ANO =" & ano & " AND NUMLINHA =" & numlin & " " & vbCrLf

                'Incluido novo update para decrementar EncomendaClientes e respectivo Armazem 
                sSQL += ";  " + vbCrLf
                ' Lowers the article-wide TOTENCCL by the same quantity taken off the document
                ' line.
                sSQL = sSQL + "UPDATE   ARTIGOS  " + vbCrLf
                sSQL = sSQL + "SET      TOTENCCL = TOTENCCL - " + sQuant + "  " + vbCrLf
                sSQL = sSQL + "WHERE    CODIGO='" + SqlStr(artigo) + "' " + vbCrLf

                sSQL += ";  " + vbCrLf
                ' Lowers ARMENCCL for the article in the given warehouse. The three statements are
                ' joined with ';' and sent as one batch, so iRet receives the total number of rows
                ' changed across all three.
                sSQL = sSQL + "UPDATE   ARTARM  " + vbCrLf
                sSQL = sSQL + "SET      ARMENCCL = ARMENCCL - " + sQuant + "  " + vbCrLf
                sSQL = sSQL + "WHERE    ARTIGO='" + SqlStr(artigo) + "' AND ARMAZEM='" + SqlStr(armazem) + "'" + vbCrLf

            End If

            Using sqlConnA1 As New SqlConnection(DbSysBuildConnectionString())
                Using cmdA1 As New SqlCommand(sSQL)
                    cmdA1.Connection = sqlConnA1
                    sqlConnA1.Open()
                    iRet = cmdA1.ExecuteNonQuery()
                    sqlConnA1.Close()
                End Using
            End Using

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Actualizar o estado de documentos de origme quando completamente preparados. 
    ''' hanldes: picking5 PickingDOCSetLstCompleto
    ''' </summary>
    ''' <param name="tpdoc"></param>
    ''' <param name="numdoc"></param>
    ''' <param name="serie"></param>
    ''' <param name="ano"></param>
    Public Shared Sub SatisfazDocumentosHeaderOrigem(ByVal tpdoc As String, ByVal numdoc As Integer,
                                                  ByVal serie As String, ByVal ano As Integer)
        ' Runs a single T-SQL batch that sums QUANT over every line of the document and sets the
        ' header's CONVERT to -1 when that sum is zero. It is meant to run after
        ' SatisfazDocumentosLinhaOrigem has lowered the line quantities.
        Dim sSQL As String = String.Empty
        Dim iRet As Integer = 0

        '----------------------------------------------------------------------------------------
        ' Marca o documento como convertido quando todas as linhas estão satisfeitas
        '----------------------------------------------------------------------------------------
        Try

            sSQL += "DECLARE   @QTT FLOAT             " + vbCrLf
            sSQL += "                                 " + vbCrLf
            ' The sum covers every DOCGCLIN line of the key, with no LINANU filter. Lines left at
            ' 0, 0, 0 sum to 0 and mark the header; 0, 2, 0 sum to 2 and leave it unchanged.
            sSQL += "SELECT    @QTT=SUM(QUANT)        " + vbCrLf
            sSQL += "FROM      DOCGCLIN               " + vbCrLf
            sSQL = sSQL & "WHERE     TPDOCUM='" & SqlStr(tpdoc) & "' AND NNUMDOC=" & numdoc & " AND SERIE ='" & SqlStr(serie) & "' AND ANO =" & ano & " " & vbCrLf
            sSQL += "                                 " + vbCrLf
            ' SUM over no rows gives NULL. COALESCE turns that into 0, so a document with no lines
            ' is also marked with CONVERT -1.
            sSQL += "SELECT    @QTT=COALESCE(@QTT,0)  " + vbCrLf
            sSQL += "                                 " + vbCrLf
            sSQL += "IF (@QTT=0)                      " + vbCrLf
            sSQL += "BEGIN                            " + vbCrLf
            sSQL += " UPDATE  DOCGCCAB                " + vbCrLf
            sSQL += " SET [CONVERT] = -1              " + vbCrLf
            ' The header is matched on TPDOC with the same four values the line sum used under
            ' TPDOCUM.
            sSQL = sSQL & "WHERE    TPDOC ='" & SqlStr(tpdoc) & "' AND SERIE ='" & SqlStr(serie) & "' AND ANO =" & ano & " AND NNUMDOC=" & numdoc & " " & vbCrLf
            sSQL += "END                              " + vbCrLf
            sSQL += "                                 " + vbCrLf

            Using sqlConnA1 As New SqlConnection(DbSysBuildConnectionString())
                Using cmdA1 As New SqlCommand(sSQL)
                    cmdA1.Connection = sqlConnA1
                    sqlConnA1.Open()
                    iRet = cmdA1.ExecuteNonQuery()
                    sqlConnA1.Close()
                End Using
            End Using

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Actualiza o Estado do registo {isiPicking5_DocCab}. 
    ''' Handles : PickingCABSetEstado 
    ''' </summary>
    ''' <param name="PicId"></param>
    ''' <param name="Estado"></param>
    ''' <returns></returns>
    Public Shared Function Pick5DocCabEstadoSet(ByVal PicId As String, ByVal Estado As EstadoLeitura) As Result
        'Retorno da Function
        Dim rResult As New evbeVia.Result(Result.EnumResultType.gxOK, "")
        ' Sets the Estado of one picking header and reports failures through the returned Result
        ' instead of throwing.
        Dim dt As New DataTable
        Dim sSQL As String = String.Empty

        'dados do GCO_FAC
        sSQL = ""
        sSQL = sSQL + "UPDATE   isiPicking5_DocCab  " + vbCrLf
        ' The enum is converted to its number by &, so EmProcessamento writes 1000 and
        ' NaoImportadoComErro writes 9999.
        sSQL = sSQL & "SET      [Estado] = " & Estado & "  " & vbCrLf
        sSQL = sSQL + "WHERE    [Pic_Id]='" + SqlStr(PicId) + "' " + vbCrLf
        Try
            Using connection As New SqlConnection(DbSysBuildConnectionString())
                Using cmd As New SqlCommand(sSQL)
                    cmd.Connection = connection
                    connection.Open()
                    cmd.ExecuteNonQuery()
                    connection.Close()
                End Using
            End Using
        Catch ex As Exception
            rResult.Tipo = Result.EnumResultType.gxError
            rResult.Mensagem = ex.Message
            If Not IsNothing(ex.InnerException) Then rResult.Mensagem = rResult.Mensagem + vbCrLf + ex.InnerException.Message
        End Try
        Return rResult
    End Function

    ''' <summary>
    ''' Records the outcome of an integration on a picking header: state, destination number, year
    ''' and preparation id, plus a result code and text. Errors are rethrown to the caller.
    ''' </summary>
    Public Shared Sub Pick5DocCabEstadoIntegracaoUpdate(ByVal PicId As String, ByVal Estado As Integer, ByVal Numero As Integer, ByVal Ano As Integer, ByVal PrepId As Integer, ByVal ResCod As Integer, ByVal ResTxt As String)

        Dim dt As New DataTable
        Dim sSQL As String = String.Empty


        Try
            sSQL += "UPDATE    isiPicking5_DocCab " + vbCrLf
            sSQL = sSQL & "   SET    Estado = " & Estado & " " & vbCrLf
            ' Values that are not positive are stored as NULL. Numero 0 writes De_Numero = NULL,
            ' and Numero 57 writes De_Numero = 57. The same rule applies to Ano and PrepId.
            sSQL = sSQL & "         ,De_Numero = " & IIf(Numero > 0, Numero.ToString, "NULL") & " " & vbCrLf
            sSQL = sSQL & "         ,De_Ano = " & IIf(Ano > 0, Ano.ToString, "NULL") & " " & vbCrLf
            sSQL = sSQL & "         ,[Preparacao_Id] = " & IIf(PrepId > 0, PrepId.ToString, "NULL") & " " & vbCrLf
            ' ResCod is written as a number as given. ResTxt is quoted and escaped, so quotes in
            ' the message are preserved.
            sSQL = sSQL & "         ,IntegrResultCod = " & ResCod & " " & vbCrLf
            sSQL += "         ,IntegrResultTexto ='" + SqlStr(ResTxt) + "' " + vbCrLf
            sSQL += "WHERE Pic_Id='" + SqlStr(PicId) + "' " + vbCrLf

            Using connection As New SqlConnection(DbSysBuildConnectionString())
                Using cmd As New SqlCommand(sSQL)
                    cmd.Connection = connection
                    connection.Open()
                    cmd.ExecuteNonQuery()
                    connection.Close()
                End Using
            End Using
        Catch ex As Exception
            Throw ex
        End Try

    End Sub


#End Region
#Region "Picking V5"

    ''' <summary>
    ''' Lists the pending reading batches, one per terminal and sync stamp, with their third party,
    ''' origin document and state. Only rows with Estado 0 and a TipoMov in sTipoMov are included.
    ''' For the M5/M6 family of modules, destination type and series must also be filled.
    ''' </summary>
    Public Shared Function GenericBusinessLeiturasNotImportedGet(ByVal sTipoMov As String, ByVal iTipoTerc As Integer) As DataTable
        Dim dt As New DataTable

        Dim sSQL As String = String.Empty
        sSQL = ""
        ' DISTINCT applies to the whole selected row. Lines of one terminal/sync that point at two
        ' origin documents or third parties give two rows that share the same Id.
        sSQL = sSQL + " SELECT      DISTINCT " + vbCrLf
        ' Id joins TerminalId and DataSync with '|', so terminal T1 and sync S9 give "T1|S9". The
        ' result is sorted on this text.
        sSQL = sSQL + "             LT.[TerminalId] +'|'+LT.[DataSync]     AS Id            " + vbCrLf
        sSQL = sSQL + "            ,LT.[TerminalId]                        AS Terminal      " + vbCrLf
        sSQL = sSQL + "            ,LT.[DataSync]                          AS DataSync      " + vbCrLf
        sSQL = sSQL + "            ,LT.[Terceiro]                          AS Terceiro      " + vbCrLf
        ' Both joins use the same Terceiro code. Tpterc 1 takes the name from FORNEC and 2 from
        ' CLIENTES; any other value gives ''.
        sSQL = sSQL + "            ,CASE                                                    " + vbCrLf
        sSQL = sSQL + "                WHEN LT.[Tpterc]=1 THEN FO.[NOME]                    " + vbCrLf
        sSQL = sSQL + "                WHEN LT.[Tpterc]=2 THEN CL.[NOME]                    " + vbCrLf
        sSQL = sSQL + "                Else ''                                              " + vbCrLf
        sSQL = sSQL + "             END                                    As TerceiroNome  " + vbCrLf
        sSQL = sSQL + "            ,CASE                                                    " + vbCrLf
        sSQL = sSQL + "                WHEN LT.[TpDoc]='' THEN ''                           " + vbCrLf
        sSQL = sSQL + "                ELSE LT.[TpDoc]                                      " + vbCrLf
        sSQL = sSQL + "             END                                    As DocOrTipo     " + vbCrLf
        sSQL = sSQL + "            ,LT.[Serie]                              As DocOrSerie    " + vbCrLf
        sSQL = sSQL + "            ,CONVERT(NVARCHAR(6),LT.[Numero])       As DocOrNumero   " + vbCrLf
        sSQL = sSQL + "            ,CONVERT(NVARCHAR(6),LT.[Ano])          As DocOrAno      " + vbCrLf
        sSQL = sSQL + "            ,LT.[Estado]                            As Estado        " + vbCrLf
        sSQL = sSQL + "  FROM      [isi_ARM_Picking_Movimentos] AS LT                   " + vbCrLf
        sSQL = sSQL + "                LEFT OUTER JOIN CLIENTES AS CL                   " + vbCrLf
        sSQL = sSQL + "                    ON CL.CODIGO = LT.Terceiro                   " + vbCrLf
        sSQL = sSQL + "                LEFT OUTER JOIN FORNEC AS FO                     " + vbCrLf
        sSQL = sSQL + "                    ON FO.CODIGO = LT.Terceiro                   " + vbCrLf

        ' The result depends on the shared mModulo field, so that field must be set before the
        ' call.
        If (mModulo = ModuloM5 Or mModulo = ModuloM6 Or mModulo = ModuloM522 Or mModulo = ModuloM622 Or
            mModulo = ModuloM522S Or mModulo = ModuloM622S) Then
            ' sTipoMov is pasted into IN (...) as is, so it must be a valid SQL list: "1,2" gives
            ' IN (1,2). Estado 0 is the numeric value of NaoImportado.
            sSQL = sSQL + "  WHERE     (LT.[Estado]=0) AND (LT.[TipoMov] IN (" + sTipoMov + ") ) AND " + vbCrLf
            ' COALESCE also treats NULL as empty, so in these modules a row with either
            ' destination field NULL or '' is left out.
            sSQL = sSQL + "            (COALESCE(LT.Dest_TpDoc,'')<>'') AND (COALESCE(LT.Dest_Serie,'')<>'')  " + vbCrLf
        Else
            sSQL = sSQL + "  WHERE     (LT.[Estado]=0) AND (LT.[TipoMov] IN (" + sTipoMov + ") ) " + vbCrLf
        End If
        sSQL = sSQL + "  ORDER BY  Id    "
        Try
            Using connection As New SqlConnection(DbSysBuildConnectionString())
                connection.Open()
                Using daArmaz As New SqlDataAdapter(sSQL, connection)
                    daArmaz.Fill(dt)
                End Using
                connection.Close()
            End Using
        Catch ex As Exception
            Throw ex
        End Try
        Return dt

    End Function

    ''' <summary>
    ''' Retorna as Leituras de um Terminal & DataSync 
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GenericBusinessLeiturasGet(ByVal sTerminal As String, ByVal sDataSync As String) As DataTable
        ' Returns the lines of one reading batch, joined with stock and packaging data. Only rows
        ' whose Estado is EmProcessamento (1000) are returned. The batch must first be moved to
        ' that state with GenericBusinessLeiturasEstadoSet; rows still at 0 produce an empty
        ' result.
        Dim dt As New DataTable

        Dim sSQL As String = String.Empty
        sSQL = ""
        sSQL = sSQL + "SELECT MO.[NumeroLinha]                              " + vbCrLf
        sSQL = sSQL + "      ,MO.[TpDoc]                   AS DocOrigTipo   " + vbCrLf
        sSQL = sSQL + "      ,MO.[Serie]                   AS DocOrigSerie  " + vbCrLf
        sSQL = sSQL + "      ,MO.[Numero]                  AS DocOrigNumero " + vbCrLf
        sSQL = sSQL + "      ,MO.[Ano]                     AS DocOrigAno    " + vbCrLf
        sSQL = sSQL + "      ,MO.[TipoMov]                                  " + vbCrLf
        sSQL = sSQL + "      ,MO.[Tpterc]                                   " + vbCrLf
        sSQL = sSQL + "      ,MO.[Terceiro]                                 " + vbCrLf
        sSQL = sSQL + "      ,MO.[Artigo]                                   " + vbCrLf
        sSQL = sSQL + "      ,MO.[Unidade]                                  " + vbCrLf
        sSQL = sSQL + "      ,MO.[Armazem]                                  " + vbCrLf
        sSQL = sSQL + "      ,MO.[NumeroSerie]                              " + vbCrLf
        sSQL = sSQL + "      ,MO.[NossoLote]                                " + vbCrLf
        sSQL = sSQL + "      ,MO.[VossoLote]                                " + vbCrLf
        ' For the M5/M6 family, DataValidade comes back as a constant '' column, and the Dest_,
        ' Desc and Descricao columns are added. The column set of the returned table therefore
        ' depends on mModulo.
        If (mModulo = ModuloM5 Or mModulo = ModuloM6 Or mModulo = ModuloM522 Or mModulo = ModuloM622 Or
            mModulo = ModuloM522S Or mModulo = ModuloM622S) Then
            sSQL = sSQL + "      ,''                       AS DataValidade  " + vbCrLf
        Else
            sSQL = sSQL + "      ,MO.[DataValidade]                         " + vbCrLf
        End If
        sSQL = sSQL + "      ,MO.[Quantidade]                               " + vbCrLf
        sSQL = sSQL + "      ,MO.[Estado]                                   " + vbCrLf
        sSQL = sSQL + "      ,MO.[Ordenaca]                                 " + vbCrLf
        sSQL = sSQL + "      ,MO.[TpLinha]                                  " + vbCrLf
        sSQL = sSQL + "      ,MO.[PrecoUnitario]           AS PrecoUnitario " + vbCrLf
        If (mModulo = ModuloM5 Or mModulo = ModuloM6 Or mModulo = ModuloM522 Or mModulo = ModuloM622 Or
            mModulo = ModuloM522S Or mModulo = ModuloM622S) Then
            sSQL = sSQL + "      ,MO.[DescCab]                                  " + vbCrLf
            sSQL = sSQL + "      ,MO.[DescLin]                                  " + vbCrLf
            sSQL = sSQL + "      ,MO.[DescLinTxt]                               " + vbCrLf
            sSQL = sSQL + "      ,MO.[Dest_TpDoc]                               " + vbCrLf
            sSQL = sSQL + "      ,MO.[Dest_Serie]                               " + vbCrLf
            sSQL = sSQL + "      ,MO.[Dest_Sector]                              " + vbCrLf
            sSQL = sSQL + "      ,MO.[Dest_Finaliza]                            " + vbCrLf
            sSQL = sSQL + "      ,MO.[Dest_Imprime]                             " + vbCrLf
            sSQL = sSQL + "      ,MO.[Dest_GeraCtb]                             " + vbCrLf
            sSQL = sSQL + "      ,MO.[Descricao]                                " + vbCrLf
        End If
        ' ISNULL gives StockArm 0 and ArtAssoc '' when the LEFT JOINs find no row; the other AR
        ' columns stay NULL.
        sSQL = sSQL + "      ,ISNULL(AM.[EXISTENC],0)      AS StockArm      " + vbCrLf
        sSQL = sSQL + "      ,AR.[UNEMB]                   AS UnEmbalagem   " + vbCrLf
        sSQL = sSQL + "      ,AR.[UNTRANS]                 AS UnTransporte  " + vbCrLf
        sSQL = sSQL + "      ,AR.[FACTEMB]                 AS FactorEmb     " + vbCrLf
        sSQL = sSQL + "      ,AR.[FACTTRA]                 AS FactorTrp     " + vbCrLf
        sSQL = sSQL + "      ,AR.[CTRSTOCK]                AS CtrlStock     " + vbCrLf
        sSQL = sSQL + "      ,AR.[ARTOUDES]                AS ArtOuDesc     " + vbCrLf
        sSQL = sSQL + "      ,ISNULL(AR.[ARTASSOC],'')     AS ArtAssoc      " + vbCrLf
        sSQL = sSQL + "FROM  [isi_ARM_Picking_Movimentos] AS MO             " + vbCrLf
        sSQL = sSQL + "        LEFT OUTER JOIN [ARTARM] AS AM               " + vbCrLf
        sSQL = sSQL + "            ON AM.ARMAZEM = MO.Armazem AND AM.ARTIGO = MO.Artigo " + vbCrLf
        sSQL = sSQL + "        LEFT OUTER JOIN [ARTIGOS] AS AR " + vbCrLf
        sSQL = sSQL + "            ON AR.CODIGO = MO.Artigo " + vbCrLf
        ' EmProcessamento is concatenated as its number, so this clause reads Estado =1000.
        sSQL = sSQL & "WHERE TerminalId='" & SqlStr(sTerminal) & "' AND DataSync='" & SqlStr(sDataSync) & "' AND Estado =" & EstadoLeitura.EmProcessamento & " " & vbCrLf
        ' Lines come back in NumeroLinha order, so callers can process them in the sequence they
        ' were read.
        sSQL = sSQL + "ORDER BY  MO.[NumeroLinha] " + vbCrLf
        Try
            Using connection As New SqlConnection(DbSysBuildConnectionString())
                connection.Open()
                Using daArmaz As New SqlDataAdapter(sSQL, connection)
                    daArmaz.Fill(dt)
                End Using
                connection.Close()
            End Using
        Catch ex As Exception
            Throw ex
        End Try
        Return dt
    End Function

    ''' <summary>
    ''' Moves every row of one terminal/sync batch to Estado in a single UPDATE, whatever state each
    ''' row had. Errors come back in the Result and are not thrown.
    ''' </summary>
    Public Shared Function GenericBusinessLeiturasEstadoSet(ByVal sTerminal As String, ByVal sDataSync As String, ByVal Estado As EstadoLeitura) As Result
        'Retorno da Function
        Dim rResult As New evbeVia.Result(Result.EnumResultType.gxOK, "")
        Dim dt As New DataTable
        Dim sSQL As String = String.Empty

        'dados do GCO_FAC
        sSQL = ""
        sSQL = sSQL + "UPDATE   isi_ARM_Picking_Movimentos  " + vbCrLf
        ' The enum is written as its number: EmProcessamento gives 1000 and Importado gives 1.
        sSQL = sSQL & "SET      [Estado] = " & Estado & "  " & vbCrLf
        sSQL = sSQL + "WHERE    TerminalId='" + SqlStr(sTerminal) + "' AND DataSync='" + SqlStr(sDataSync) + "' " + vbCrLf
        Try
            Using connection As New SqlConnection(DbSysBuildConnectionString())
                Using cmd As New SqlCommand(sSQL)
                    cmd.Connection = connection
                    connection.Open()
                    cmd.ExecuteNonQuery()
                    connection.Close()
                End Using
            End Using
        Catch ex As Exception
            rResult.Tipo = Result.EnumResultType.gxError
            rResult.Mensagem = ex.Message
            If Not IsNothing(ex.InnerException) Then rResult.Mensagem = rResult.Mensagem + vbCrLf + ex.InnerException.Message
        End Try
        Return rResult
    End Function

#End Region
#Region "BackEnd Tellelio information "

    ''' <summary>
    ''' Checks the main database's sys.objects for a user table (type U) named
    ''' dbo.isi_XGC_HistImportacao. A view or another object with that name does not count.
    ''' </summary>
    Public Shared Function TellelioExisteHistoricoDocumentos() As Boolean
        Dim sSQL As String = String.Empty
        Dim bRet As Boolean = False
        Dim dt As New DataTable

        Try
            sSQL = sSQL + "SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[isi_XGC_HistImportacao]') AND type in (N'U') " + vbCrLf
            Using connection As New SqlConnection(DbSysBuildConnectionString())
                connection.Open()
                Using daArmaz As New SqlDataAdapter(sSQL, connection)
                    daArmaz.Fill(dt)
                End Using
                connection.Close()
            End Using
            If dt.Rows.Count > 0 Then bRet = True

        Catch ex As Exception
            Throw ex
        End Try
        Return bRet
    End Function

#Region "Historico de Documentos Transferidos"
    ''' <summary>
    ''' Creates the import history table only when TellelioExisteHistoricoDocumentos reports it
    ''' missing. The check and the CREATE are separate round trips.
    ''' </summary>
    Public Shared Sub TellelioCriarHistoricoDocumentos()
        Dim sSQL As String = String.Empty
        Try
            If (Not TellelioExisteHistoricoDocumentos()) Then
                ' Id is an IDENTITY primary key, so each insert gets a new Id. DtTpDoc allows only
                ' three characters, while OrTpDoc allows ten; a longer destination type is
                ' rejected by the server on insert.
                sSQL += "CREATE TABLE [dbo].[isi_XGC_HistImportacao](  " + vbCrLf
                sSQL += "	[Id] [int] IDENTITY(1,1) Not NULL, " + vbCrLf
                sSQL += "	[OrTpDoc] [nvarchar](10) Not NULL, " + vbCrLf
                sSQL += "	[OrSerie] [nvarchar](10) Not NULL, " + vbCrLf
                sSQL += "	[OrNumero] [int] Not NULL, " + vbCrLf
                sSQL += "	[Estado] [int] Not NULL, " + vbCrLf
                sSQL += "	[DtTpDoc] [nvarchar](3) Not NULL, " + vbCrLf
                sSQL += "	[DtSerie] [nvarchar](10) Not NULL, " + vbCrLf
                sSQL += "	[DtAno] [int] Not NULL, " + vbCrLf
                sSQL += "	[DtNumero] [int] Not NULL, " + vbCrLf
                sSQL += " CONSTRAINT [PK_isi_XGC_HistImportacao] PRIMARY KEY CLUSTERED  " + vbCrLf
                sSQL += "( " + vbCrLf
                sSQL += "	[Id] ASC " + vbCrLf
                sSQL += ")WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY] " + vbCrLf
                sSQL += ") ON [PRIMARY]" + vbCrLf

                Using connection As New SqlConnection(DbSysBuildConnectionString())
                    Using cmd As New SqlCommand(sSQL)
                        cmd.Connection = connection
                        connection.Open()
                        cmd.ExecuteNonQuery()
                        connection.Close()
                    End Using
                End Using
            End If

        Catch ex As Exception
            Throw ex
        End Try

    End Sub
    ''' <summary>
    ''' Adds one history row per call and never updates an existing one, so several calls for the
    ''' same origin document leave several rows. OrNumero, DtAno and DtNumero arrive as strings and
    ''' are sent as parameters, which the server must convert to the int columns. Non-numeric text
    ''' fails at ExecuteNonQuery.
    ''' </summary>
    Public Shared Sub TellelioDocumentoSetEstado(ByVal OrTpDoc As String, ByVal OrSerie As String, ByVal OrNumero As String,
                                     ByVal Estado As Integer, ByVal DtTpDoc As String, ByVal DtSerie As String, ByVal DtAno As String, ByVal DtNumero As String)
        Dim sSQL As String = String.Empty
        Try

            sSQL += "INSERT INTO isi_XGC_HistImportacao " + vbCrLf
            sSQL += "           ([OrTpDoc] " + vbCrLf
            sSQL += "           ,[OrSerie] " + vbCrLf
            sSQL += "           ,[OrNumero] " + vbCrLf
            sSQL += "           ,[Estado] " + vbCrLf
            sSQL += "           ,[DtTpDoc] " + vbCrLf
            sSQL += "           ,[DtSerie] " + vbCrLf
            sSQL += "           ,[DtAno] " + vbCrLf
            sSQL += "           ,[DtNumero]) " + vbCrLf
            sSQL += "     VALUES " + vbCrLf
            sSQL += "           ( " + vbCrLf
            sSQL += "            '" + SqlStr(OrTpDoc) + "' " + vbCrLf
            sSQL += "           ,'" + SqlStr(OrSerie) + "' " + vbCrLf
            ' The numeric columns use parameter placeholders, while the text columns are escaped
            ' inline with SqlStr.
            sSQL += "           , @OrNumero " + vbCrLf
            sSQL = sSQL & "           , " & Estado & " " & vbCrLf
            sSQL += "           ,'" + SqlStr(DtTpDoc) + "' " + vbCrLf
            sSQL += "           ,'" + SqlStr(DtSerie) + "' " + vbCrLf
            sSQL += "           , @DtAno " + vbCrLf
            sSQL += "           , @DtNumero " + vbCrLf
            sSQL += "           )  " + vbCrLf

            Using connection As New SqlConnection(DbSysBuildConnectionString())
                Using cmd As New SqlCommand(sSQL)
                    ' AddWithValue with String values creates nvarchar parameters. Conversion to
                    ' int happens on the server at insert time.
                    cmd.Parameters.AddWithValue("@OrNumero", OrNumero)
                    cmd.Parameters.AddWithValue("@DtAno", DtAno)
                    cmd.Parameters.AddWithValue("@DtNumero", DtNumero)
                    cmd.Connection = connection
                    connection.Open()
                    cmd.ExecuteNonQuery()
                    connection.Close()
                End Using
            End Using
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Builds the list of source documents newer than the highest number already recorded in the
    ''' history for each configured document type and series. For each type/series pair it reads the
    ''' source docs whose number is above that maximum, and adds one row per document to a table
    ''' shaped by TellelioBuildDocumentsList.
    ''' </summary>
    Public Shared Function TellelioDocumentosParaImportarXX(ByVal docsVenda() As String, ByVal docsCompra() As String, ByVal datainicial As String) As DataTable
        Dim dt As New DataTable
        Dim sSQL As String = String.Empty
        Dim docsV_Filtro As String = String.Empty
        Dim docsC_Filtro As String = String.Empty
        Dim Valores(-1) As String
        Dim sDataInicial As String = String.Empty
        ' dtHist starts empty with the fixed column set and is the only table returned.
        Dim dtHist As DataTable = TellelioBuildDocumentsList()

        ' Keeps the first ten characters of datainicial and appends midnight. CONVERT style 102
        ' reads yyyy.mm.dd, so datainicial must begin with a year-first, ten-character date. Any
        ' string IsDate rejects disables the date filter.
        If IsDate(datainicial) Then sDataInicial = datainicial.Substring(0, 10) + " 00:00:00"

        'RecordSets de Documentos de Vendas ainda não transferidos
        '---------------------------------------------------------
        For i As Int32 = 0 To docsVenda.Length() - 1
            ' Each entry is "code,series". Only the trimmed code goes into the filter, and empty
            ' entries are skipped. {"FT,A", "", "NC,B"} gives 'FT','NC'.
            If docsVenda(i).Length > 0 Then
                Valores = docsVenda(i).Split(",")
                docsV_Filtro = docsV_Filtro + "'" + SqlStr(Valores(0).Trim) + "',"
            End If
        Next
        ' Drops the trailing comma left by the last appended code.
        If docsV_Filtro.Length > 0 Then docsV_Filtro = docsV_Filtro.Substring(0, docsV_Filtro.Length - 1)

        'RecordSets de Documentos de Compras ainda não transferidos
        '---------------------------------------------------------
        For i As Int32 = 0 To docsCompra.Length() - 1
            If docsCompra(i).Length > 0 Then
                Valores = docsCompra(i).Split(",")
                docsC_Filtro = docsC_Filtro + "'" + SqlStr(Valores(0).Trim) + "',"
            End If
        Next
        If docsC_Filtro.Length > 0 Then docsC_Filtro = docsC_Filtro.Substring(0, docsC_Filtro.Length - 1)

        Dim dtMax As New DataTable
        '­---------------------------------------------------------------------------------
        '   Open 'Tellelio Source DataBase' and get Max DocOrigemSerie for each DocOrigem
        '­---------------------------------------------------------------------------------
        Try
            ' For each origin type, the history rows with Estado 1 give the highest OrSerie and
            ' the highest OrNumero. Each maximum is computed on its own over all series of that
            ' type.
            sSQL += "SELECT   [OrTpDoc], MAX([OrSerie]) AS MXORSERIE, MAX([OrNumero]) AS MXORNUMERO  " + vbCrLf
            sSQL += "FROM     [isi_XGC_HistImportacao] " + vbCrLf
            ' The sales and purchase code lists are joined with a comma into one IN list.
            sSQL += "WHERE    Estado = 1 And (OrTpDoc IN (" + docsV_Filtro + "," + docsC_Filtro + " )) " + vbCrLf
            sSQL += "GROUP BY [OrTpDoc] " + vbCrLf
            Using connection As New SqlConnection(DbSysBuildConnectionString())
                connection.Open()
                Using daArmaz As New SqlDataAdapter(sSQL, connection)
                    daArmaz.Fill(dtMax)
                End Using
                connection.Close()
            End Using
        Catch ex As Exception
            Throw ex
        End Try

        Dim drsMxOrigemSerie() As DataRow = New DataRow() {}

        '­-------------------------------------------------------------------------------------------
        'Cicle all Vendas detail Lines to check if Max OrigemSerie has a DataRowExists lines
        ' if not add a "false line" to assure returned new Tellelio DocsVendas or Compras
        '­-------------------------------------------------------------------------------------------
        Dim MxOrigSerie As String = String.Empty
        For i As Int32 = 0 To docsVenda.Length() - 1
            If docsVenda(i).Length > 0 Then
                Valores = docsVenda(i).Split(",")

                MxOrigSerie = ""
                ' The second part of the entry is the series. An entry without a comma has no
                ' Valores(1) and throws IndexOutOfRangeException. The series is used without
                ' trimming, so "FT, A" looks for the series " A".
                MxOrigSerie = Valores(1)
                ' When the history has no row for this type with exactly this series, a row with
                ' MXORNUMERO 0 is added. The later source query then returns every document of
                ' that series, because every num_doc is greater than 0.
                drsMxOrigemSerie = dtMax.Select("OrTpDoc='" + Valores(0).Trim + "' AND MXORSERIE = '" + MxOrigSerie + "' ")
                If (drsMxOrigemSerie.Length = 0) Then
                    Dim drMac As DataRow = dtMax.NewRow
                    drMac("OrTpDoc") = Valores(0).Trim
                    drMac("MXORSERIE") = MxOrigSerie
                    drMac("MXORNUMERO") = 0
                    dtMax.Rows.Add(drMac)
                End If
            End If
        Next
        'RecordSets de Documentos de Compras ainda não transferidos
        '---------------------------------------------------------
        For i As Int32 = 0 To docsCompra.Length() - 1
            If docsCompra(i).Length > 0 Then
                Valores = docsCompra(i).Split(",")
                MxOrigSerie = ""
                MxOrigSerie = Valores(1)
                drsMxOrigemSerie = dtMax.Select("OrTpDoc='" + Valores(0).Trim + "' AND MXORSERIE = '" + MxOrigSerie + "' ")
                If (drsMxOrigemSerie.Length = 0) Then
                    Dim drMac As DataRow = dtMax.NewRow
                    drMac("OrTpDoc") = Valores(0).Trim
                    drMac("MXORSERIE") = MxOrigSerie
                    drMac("MXORNUMERO") = 0
                    dtMax.Rows.Add(drMac)
                End If

            End If
        Next
        ' NewID counts across all types and series, so the returned rows are numbered 1, 2, 3 and
        ' so on without repeats.
        Dim NewID As Int64 = 0
        '­-------------------------------------------------------------------------------------------
        'Cicle all Vendas detail Lines 
        ' for each DocVendas  with ESTADO=1 retrieve Detail Lines from
        '­-------------------------------------------------------------------------------------------
        Dim bIsV As Boolean
        For Each mxorgsrow As DataRow In dtMax.Rows
            ' A type counts as a sale when its quoted code appears in the sales filter: "'FT'" is
            ' found in "'FT','NC'". That decides whether the source query requires terceiro 'C' or
            ' 'F'.
            bIsV = (docsV_Filtro.IndexOf("'" + mxorgsrow("OrTpDoc").ToString + "'") >= 0)

            'Tellelio Source DataBase
            '------------------------------------------------------------
            Dim dtVendasSource As New DataTable
            Try
                sSQL = String.Empty

                sSQL += "SELECT   dbo.docs.doc, dbo.docs.data, dbo.docs.serie, dbo.docs.num_doc, dbo.docs.txdesc1, dbo.docs.txdesc2  " + vbCrLf
                sSQL += "FROM     dbo.docs INNER JOIN dbo.conf_docs ON dbo.docs.doc = dbo.conf_docs.cod " + vbCrLf
                If (bIsV) Then
                    sSQL += "WHERE    (dbo.conf_docs.act_cc = 1)  AND (dbo.conf_docs.terceiro = 'C') AND (dbo.docs.serie <> 'RASCUNHO') AND (dbo.docs.estado <> 'X') " + vbCrLf
                Else
                    sSQL += "WHERE    (dbo.conf_docs.act_cc = 1) AND  (dbo.conf_docs.terceiro = 'F') AND (dbo.docs.serie <> 'RASCUNHO') AND (dbo.docs.estado <> 'X') " + vbCrLf
                End If
                ' The document type is an escaped literal, while the series and the last known
                ' number are bound as parameters. Only documents numbered above MXORNUMERO are
                ' returned: with a maximum of 120, numbers 121 and higher.
                sSQL += "         AND (dbo.docs.doc='" + SqlStr(mxorgsrow("OrTpDoc").ToString) + "' AND dbo.docs.serie = @serie AND dbo.docs.num_doc > @numdoc) " + vbCrLf
                ' The optional date filter is added as a literal with CONVERT style 102.
                If sDataInicial.Length > 0 Then sSQL += "         AND (docs.data >= CONVERT(DATETIME, '" + sDataInicial + "', 102)) " + vbCrLf
                sSQL += "ORDER BY dbo.docs.data, dbo.docs.doc, dbo.docs.serie, dbo.docs.num_doc "

                ' This query runs against the source database, not the main one.
                Using connection As New SqlConnection(DbSysBuildConnectionStringSource())
                    connection.Open()
                    Using daArmaz As New SqlDataAdapter(sSQL, connection)
                        daArmaz.SelectCommand.Parameters.AddWithValue("@serie", mxorgsrow("MXORSERIE").ToString)
                        daArmaz.SelectCommand.Parameters.AddWithValue("@numdoc", mxorgsrow("MXORNUMERO"))
                        daArmaz.Fill(dtVendasSource)
                    End Using
                    connection.Close()
                End Using
            Catch ex As Exception
                Throw ex
            End Try

            '­-------------------------------------------------------------------------------------------
            ' Para todos os documentos retornados pela leitura no serveidor origem verifica se
            ' o mesmo já foi ou não importado para o servidor destino
            '­-------------------------------------------------------------------------------------------
            For Each rsrow As DataRow In dtVendasSource.Rows
                ' Every document returned by the source query becomes a row. This method does not
                ' check each document against the history table, unlike
                ' TellelioDocumentosParaImportar.
                NewID = NewID + 1
                Dim drnew As DataRow = dtHist.NewRow
                drnew("ID") = NewID
                drnew("FileName") = ""
                drnew("Terminal") = ""
                drnew("DataSync") = rsrow("data").ToString
                drnew("Terceiro") = ""
                drnew("TerceiroNome") = ""
                Dim dbl As Double = 0

                ' TryParse leaves dbl at 0 when the text cannot be parsed, so a NULL or malformed
                ' discount is stored as 0. Parsing uses the current culture.
                Double.TryParse(rsrow("txdesc1").ToString, dbl)
                drnew("DescontoCab") = dbl
                dbl = 0
                Double.TryParse(rsrow("txdesc2").ToString, dbl)
                drnew("DescontoLinhas") = dbl

                drnew("DocOrTipo") = rsrow("doc").ToString
                drnew("DocOrSerie") = rsrow("serie").ToString
                drnew("DocOrNumero") = rsrow("num_doc").ToString
                drnew("DocOrAno") = rsrow("serie").ToString
                drnew("Estado") = 0
                dtHist.Rows.Add(drnew)

            Next


        Next


        Return dtHist
    End Function

    ''' <summary>
    ''' Lists the source sales documents (terceiro 'C', type in the sales list) that have no row at
    ''' all in the main database's import history. Each document is checked individually, and only
    ''' unseen ones are added to a table shaped by TellelioBuildDocumentsList.
    ''' </summary>
    Public Shared Function TellelioDocumentosParaImportar(ByVal docsVenda() As String, ByVal docsCompra() As String, ByVal datainicial As String) As DataTable
        Dim dt As New DataTable
        Dim sSQL As String = String.Empty
        Dim docsV_Filtro As String = String.Empty
        Dim docsC_Filtro As String = String.Empty
        Dim Valores(-1) As String
        Dim sDataInicial As String = String.Empty
        Dim dtHist As DataTable = TellelioBuildDocumentsList()

        If IsDate(datainicial) Then sDataInicial = datainicial.Substring(0, 10) + " 00:00:00"

        'RecordSets de Documentos de Vendas ainda não transferidos
        '---------------------------------------------------------
        For i As Int32 = 0 To docsVenda.Length() - 1
            If docsVenda(i).Length > 0 Then
                Valores = docsVenda(i).Split(",")
                docsV_Filtro = docsV_Filtro + "'" + SqlStr(Valores(0).Trim) + "',"
            End If
        Next
        If docsV_Filtro.Length > 0 Then docsV_Filtro = docsV_Filtro.Substring(0, docsV_Filtro.Length - 1)

        'RecordSets de Documentos de Compras ainda não transferidos
        '---------------------------------------------------------
        For i As Int32 = 0 To docsCompra.Length() - 1
            If docsCompra(i).Length > 0 Then
                Valores = docsCompra(i).Split(",")
                docsC_Filtro = docsC_Filtro + "'" + SqlStr(Valores(0).Trim) + "',"
            End If
        Next
        If docsC_Filtro.Length > 0 Then docsC_Filtro = docsC_Filtro.Substring(0, docsC_Filtro.Length - 1)

        'Tellelio Source DataBase
        '------------------------------------------------------------
        Dim dtPrincipal As New DataTable
        Try
            sSQL = String.Empty

            sSQL += "SELECT   dbo.docs.doc, dbo.docs.data, dbo.docs.serie, dbo.docs.num_doc, dbo.docs.txdesc1, dbo.docs.txdesc2  " + vbCrLf
            sSQL += "FROM     dbo.docs  " + vbCrLf
            sSQL += "             INNER JOIN dbo.conf_docs  " + vbCrLf
            sSQL += "                 ON dbo.docs.doc = dbo.conf_docs.cod " + vbCrLf
            sSQL += "WHERE    (dbo.conf_docs.act_cc = 1)  AND (dbo.docs.serie <> 'RASCUNHO') AND (dbo.docs.estado <> 'X') " + vbCrLf
            ' Only sales types are used here. The purchase codes in docsC_Filtro are not part of
            ' this query.
            sSQL += "          AND  (dbo.conf_docs.terceiro = 'C' ) AND (dbo.docs.doc IN (" + docsV_Filtro + ") )  " + vbCrLf
            If sDataInicial.Length > 0 Then sSQL += "         AND (docs.data >= CONVERT(DATETIME, '" + sDataInicial + "', 102)) " + vbCrLf
            sSQL += "ORDER BY dbo.docs.data, dbo.docs.doc, dbo.docs.serie, dbo.docs.num_doc "

            ' The full query text is appended to the log file in mLogFile before it runs, so the
            ' log shows exactly what was sent even when execution fails.
            Log(mLogFile, "Vai executar 1: " + sSQL)
            Using connection As New SqlConnection(DbSysBuildConnectionStringSource())
                connection.Open()
                Using daArmaz As New SqlDataAdapter(sSQL, connection)
                    daArmaz.Fill(dtPrincipal)
                End Using
                connection.Close()
            End Using
        Catch ex As Exception
            Throw ex
        End Try

        Dim dtHistImportacao As New DataTable
        Dim NewID As Int64 = 0
        '­-------------------------------------------------------------------------------------------
        ' Para todos os documentos retornados pela leitura no serveidor origem verifica se
        ' o mesmo já foi ou não importado para o servidor destino
        '­-------------------------------------------------------------------------------------------

        For Each rsrow As DataRow In dtPrincipal.Rows
            ' Reset removes both the rows and the columns, so each Fill below rebuilds the table
            ' from its own result.
            dtHistImportacao.Reset()
            sSQL = String.Empty
            sSQL += "SELECT    [OrTpDoc], [OrSerie], [OrNumero] " + vbCrLf
            sSQL += "FROM      [isi_XGC_HistImportacao] " + vbCrLf
            ' One history lookup per source document. A history row with any Estado, not only 1,
            ' marks the document as already handled.
            sSQL += "WHERE     (OrTpDoc='" + SqlStr(rsrow("doc").ToString) + "' AND OrSerie='" + SqlStr(rsrow("serie").ToString) + "' AND OrNumero=@numdoc  ) " + vbCrLf
            Using connection As New SqlConnection(DbSysBuildConnectionString())
                connection.Open()
                Using daArmaz As New SqlDataAdapter(sSQL, connection)
                    ' num_doc is bound with its source type, so the number comparison happens on
                    ' the server without text formatting.
                    daArmaz.SelectCommand.Parameters.AddWithValue("@numdoc", rsrow("num_doc"))
                    daArmaz.Fill(dtHistImportacao)
                End Using
                connection.Close()
            End Using
            'Se Count= OK para preencher  records dtHist(DataTableMain)
            If dtHistImportacao.Rows.Count() = 0 Then
                ' Only documents with no history row are added. NewID counts only those, giving
                ' IDs 1 to n over the documents actually returned.
                NewID = NewID + 1
                Dim drnew As DataRow = dtHist.NewRow
                drnew("ID") = NewID
                drnew("FileName") = ""
                drnew("Terminal") = ""
                drnew("DataSync") = rsrow("data").ToString
                drnew("Terceiro") = ""
                drnew("TerceiroNome") = ""
                Dim dbl As Double = 0
                Double.TryParse(rsrow("txdesc1").ToString, dbl)
                drnew("DescontoCab") = dbl
                dbl = 0
                Double.TryParse(rsrow("txdesc2").ToString, dbl)
                drnew("DescontoLinhas") = dbl
                drnew("DocOrTipo") = rsrow("doc").ToString
                drnew("DocOrSerie") = rsrow("serie").ToString
                drnew("DocOrNumero") = rsrow("num_doc").ToString
                drnew("DocOrAno") = rsrow("serie").ToString
                drnew("Estado") = 0
                dtHist.Rows.Add(drnew)
            End If

        Next
        Return dtHist
    End Function

    ''' <summary>
    ''' Defines the 17 columns shared by both document list builders. ID is a String column, so the
    ''' Int64 counter is stored as text. The builders shown here never fill the DocDt columns, which
    ''' stay DBNull.
    ''' </summary>
    Private Shared Function TellelioBuildDocumentsList() As DataTable
        Dim dt As New DataTable
        dt.Columns.Add("ID", GetType(String))
        dt.Columns.Add("FileName", GetType(String))
        dt.Columns.Add("Terminal", GetType(String))
        dt.Columns.Add("DataSync", GetType(String))
        dt.Columns.Add("Terceiro", GetType(String))
        dt.Columns.Add("TerceiroNome", GetType(String))
        dt.Columns.Add("DescontoCab", GetType(Double))
        dt.Columns.Add("DescontoLinhas", GetType(Double))
        dt.Columns.Add("DocOrTipo", GetType(String))
        dt.Columns.Add("DocOrSerie", GetType(String))
        dt.Columns.Add("DocOrNumero", GetType(String))
        dt.Columns.Add("DocOrAno", GetType(String))
        dt.Columns.Add("DocDtTipo", GetType(String))
        dt.Columns.Add("DocDtSerie", GetType(String))
        dt.Columns.Add("DocDtNumero", GetType(String))
        dt.Columns.Add("DocDtAno", GetType(String))
        dt.Columns.Add("Estado", GetType(Integer))

        Return dt
    End Function

    ''' <summary>
    ''' Leitura de dados na base de dados. 
    ''' </summary>
    ''' <returns>As linhas do documento.</returns>
    Public Shared Function TellelioLeiturasGet(ByVal tpdoc As String, ByVal serie As String, ByVal numdoc As String) As DataTable
        ' Reads the lines of one source document, identified by type, series and num_doc, together
        ' with header currency fields and optional article details.
        Dim dt As New DataTable

        Dim sSQL As String = String.Empty
        sSQL = ""
        sSQL += "SELECT dbo.docs.doc                                      " + vbCrLf
        sSQL += "      ,dbo.docs.serie                                    " + vbCrLf
        sSQL += "      ,dbo.docs.num_doc                                  " + vbCrLf
        sSQL += "      ,dbo.docs.cliente                                  " + vbCrLf
        sSQL += "      ,dbo.docs.Moeda                                    " + vbCrLf
        sSQL += "      ,dbo.docs.Cambio                                   " + vbCrLf
        sSQL += "      ,dbo.linhas_docs.ref                               " + vbCrLf
        sSQL += "      ,dbo.linhas_docs.descritivo                        " + vbCrLf
        sSQL += "      ,dbo.linhas_docs.quant                             " + vbCrLf
        sSQL += "      ,dbo.linhas_docs.pr_unit                           " + vbCrLf
        sSQL += "      ,dbo.linhas_docs.txdesc                            " + vbCrLf
        sSQL += "      ,dbo.linhas_docs.txiva                             " + vbCrLf
        sSQL += "      ,dbo.linhas_docs.estacao                           " + vbCrLf
        sSQL += "      ,A.coleccao                                        " + vbCrLf
        sSQL += "      ,A.cor                                             " + vbCrLf
        sSQL += "      ,A.ref_fabricante                                  " + vbCrLf
        sSQL += "      ,A.codIntrastat                                    " + vbCrLf
        sSQL += "      ,A.iniEstacao                                      " + vbCrLf
        sSQL += "FROM  dbo.docs                                           " + vbCrLf
        sSQL += "        INNER JOIN  dbo.linhas_docs                      " + vbCrLf
        ' Lines are linked to the header through docs.numero against linhas_docs.num_doc, while
        ' the document itself is selected by docs.num_doc below, so the two number columns play
        ' different roles.
        sSQL += "          ON dbo.docs.numero = dbo.linhas_docs.num_doc   " + vbCrLf
        sSQL += "        INNER JOIN dbo.conf_docs                         " + vbCrLf
        sSQL += "          ON dbo.docs.doc = dbo.conf_docs.cod            " + vbCrLf
        ' The article details are joined on both season (estacao against iniEstacao) and ref. If
        ' no sample matches, the line is still returned with these columns NULL.
        sSQL += "        LEFT OUTER JOIN dbo.amostrasTodasEstacoes AS A   " + vbCrLf
        sSQL += "          ON A.iniEstacao = dbo.linhas_docs.estacao AND  " + vbCrLf
        sSQL += "             A.ref = dbo.linhas_docs.ref  " + vbCrLf
        ' Lines with a quantity of 0, documents in the RASCUNHO series, and documents whose estado
        ' is 'X' are excluded.
        sSQL += "WHERE (dbo.conf_docs.act_cc = 1) AND (dbo.linhas_docs.quant <> 0) AND (dbo.docs.serie <> 'RASCUNHO') AND (dbo.docs.estado <> 'X') " + vbCrLf
        sSQL = sSQL + "      AND (dbo.docs.doc='" + SqlStr(tpdoc) + "' AND dbo.docs.serie = '" + SqlStr(serie) + "' AND dbo.docs.num_doc = @numdoc ) " + vbCrLf
        Try
            Using connection As New SqlConnection(DbSysBuildConnectionStringSource())
                connection.Open()
                Using daArmaz As New SqlDataAdapter(sSQL, connection)
                    daArmaz.SelectCommand.Parameters.AddWithValue("@numdoc", numdoc)
                    daArmaz.Fill(dt)
                End Using
                connection.Close()
            End Using
        Catch ex As Exception
            Throw ex
        End Try
        Return dt
    End Function
    ''' <summary>
    ''' Returns one row of article details for a reference. TOP(1) has no ORDER BY, so when the
    ''' reference appears in several seasons the server chooses which one comes back.
    ''' </summary>
    Public Shared Function TellelioArtigoExGet(ByVal refart As String) As DataTable
        Dim dt As New DataTable
        Dim sSQL As String = String.Empty
        sSQL = ""
        sSQL += "SELECT Top(1)                                            " + vbCrLf
        sSQL += "       A.coleccao                                        " + vbCrLf
        sSQL += "      ,A.cor                                             " + vbCrLf
        sSQL += "      ,A.ref_fabricante                                  " + vbCrLf
        sSQL += "      ,A.codIntrastat                                    " + vbCrLf
        sSQL += "      ,A.iniEstacao                                      " + vbCrLf
        sSQL += "FROM  dbo.amostrasTodasEstacoes AS A                     " + vbCrLf
        sSQL = sSQL + "WHERE (A.ref ='" + SqlStr(refart) + "')" + vbCrLf
        Try
            Using connection As New SqlConnection(DbSysBuildConnectionStringSource())
                connection.Open()
                Using daArmaz As New SqlDataAdapter(sSQL, connection)
                    daArmaz.Fill(dt)
                End Using
                connection.Close()
            End Using
        Catch ex As Exception
            Throw ex
        End Try
        Return dt
    End Function

    ''' <summary>
    ''' Get Terceiro From Tellelio Source.DB 
    ''' Handles:TellelioTerceiroGet 
    ''' </summary>
    ''' <param name="sCodigo"></param>
    ''' <returns></returns>
    Public Shared Function TellelioTerceiroGet(ByVal sCodigo As String) As DataTable
        ' Reads third-party rows from the source clientes table by COD. No row means the code is
        ' unknown on the source side.
        Dim dt As New DataTable

        '----------------------------------------------
        'Gets the SQL where sentence 
        '----------------------------------------------
        Dim sSQL As String = String.Empty
        'Todos os atributos 
        sSQL = sSQL + "SELECT * FROM [clientes] WHERE COD ='" + SqlStr(sCodigo) + "' " + vbCrLf

        Try
            Using connection As New SqlConnection(DbSysBuildConnectionStringSource())
                connection.Open()
                Using daArmaz As New SqlDataAdapter(sSQL, connection)
                    daArmaz.Fill(dt)
                End Using
                connection.Close()
            End Using
        Catch ex As Exception
            Throw ex
        End Try
        Return dt
    End Function

    ''' <summary>
    ''' Returns ref_fabricante for every source row with this ref, possibly several; callers reading
    ''' Rows(0) get the first one the server returned.
    ''' </summary>
    Public Shared Function TellelioArtigoVendaNext(ByVal sCodigo As String) As DataTable
        Dim dt As New DataTable

        '----------------------------------------------
        'Gets the SQL where sentence 
        '----------------------------------------------
        Dim sSQL As String = String.Empty
        'Todos os atributos 
        sSQL = sSQL + "SELECT [ref_fabricante] FROM [amostrasTodasEstacoes] where ref ='" + SqlStr(sCodigo) + "' " + vbCrLf

        Try
            Using connection As New SqlConnection(DbSysBuildConnectionStringSource())
                connection.Open()
                Using daArmaz As New SqlDataAdapter(sSQL, connection)
                    daArmaz.Fill(dt)
                End Using
                connection.Close()
            End Using
        Catch ex As Exception
            Throw ex
        End Try
        Return dt
    End Function

#End Region

#End Region
#Region "XX_Tellelio Sales"

    ''' <summary>
    ''' Inserts one U_ISI_VNDCAB row that links a document key (type, number, series, year) to a
    ''' CONTRAMARCA value.
    ''' </summary>
    Public Shared Sub RondaDocGcCabExtInsert(ByVal sTpDoc As String, ByVal lNumDoc As Long, ByVal sSerie As String, ByVal iAno As Integer, ByVal Contramarca As String)
        Dim sSQL, sFLDS, sVALS, sCampo, sValor As String

        sSQL = String.Empty
        sFLDS = String.Empty
        sVALS = String.Empty
        sCampo = String.Empty
        sValor = String.Empty

        sFLDS = sFLDS + "[TPDOC],[NNUMDOC],[SERIE],[ANO],[CONTRAMARCA]"
        ' The numeric key parts are unquoted, while the type, series and CONTRAMARCA are quoted
        ' and escaped.
        sVALS = sVALS & "'" & SqlStr(sTpDoc) & "'," & lNumDoc & ",'" & SqlStr(sSerie) & "'," & iAno & ",'" & SqlStr(Contramarca) & "' "

        sSQL = sSQL + "INSERT INTO  [U_ISI_VNDCAB] " + vbCrLf
        sSQL = sSQL + "             ( " + vbCrLf
        sSQL = sSQL + "             " + sFLDS + " " + vbCrLf
        sSQL = sSQL + "             ) " + vbCrLf
        sSQL = sSQL + "             VALUES " + vbCrLf
        sSQL = sSQL + "             ( " + vbCrLf
        sSQL = sSQL + "             " + sVALS + " " + vbCrLf
        sSQL = sSQL + "             ) " + vbCrLf
        Try
            Using connectionA1 As New SqlConnection(DbSysBuildConnectionString())
                Using cmd As New SqlCommand(sSQL)
                    cmd.Connection = connectionA1
                    connectionA1.Open()
                    cmd.ExecuteNonQuery()
                    connectionA1.Close()
                End Using
            End Using
        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Inserts one U_ISI_VNDLIN row for a document line. The row must contain every CDU_ column
    ''' read below, plus DataEntrega, CONTRAMARCA and IntrastatPautal; a missing column throws from
    ''' the DataRow indexer before any SQL is sent.
    ''' </summary>
    Public Shared Sub RondaDocGcLinExtInsert(ByVal sTpDoc As String, ByVal lNumDoc As Long, ByVal sSerie As String, ByVal iAno As Integer, ByVal iNumLinha As Integer, ByVal row As DataRow)
        Dim sSQL, sFLDS, sVALS, sCampo, sTPOPER As String

        sSQL = String.Empty
        sFLDS = String.Empty
        sVALS = String.Empty
        sCampo = String.Empty
        sTPOPER = String.Empty

        ' A DBNull or the literal text "NULL" both become "". IIf evaluates both branches, but
        ' DBNull.ToString returns "", so that evaluation cannot throw.
        Dim bcod As String = IIf(IsDBNull(row("CDU_CodCategoriaAcabamento")) Or row("CDU_CodCategoriaAcabamento").ToString = "NULL", "", row("CDU_CodCategoriaAcabamento").ToString)
        ' ALTERACAO is always inserted as 0.
        Dim iFlag As Integer = 0
        sFLDS = sFLDS + "[TPDOCUM],[NNUMDOC],[NUMLINHA],[SERIE],[ANO],[ACABAMENTO],[CATEGORIA],[ALTERACAO],[OBSPT],[OBSIDIOMA],[DATAENTREGA],[COLIS],[VOLUME],[TRATAMENTO],[CONTRAMARCA],[INTRASTAT],[ACABAMENTONOME],[TRATAMENTONOME]"
        ' CDU_IdAcabamento is written unquoted from ToString. It must hold a number, because
        ' DBNull prints as "" and leaves an empty slot in VALUES.
        sVALS = sVALS & "'" & SqlStr(sTpDoc) & "'," & lNumDoc & "," & iNumLinha & ",'" & SqlStr(sSerie) & "'," & iAno & "," & row("CDU_IdAcabamento").ToString
        sVALS = sVALS & ",'" & SqlStr(bcod) & "'," & iFlag & ",'" & SqlStr(row("CDU_Obs").ToString) & "','" & SqlStr(row("CDU_ObsIdioma").ToString)
        ' CDU_NumColis and CDU_Volume have commas turned into dots, so 1,5 becomes 1.5.
        ' CDU_IdTratamento is written unquoted like CDU_IdAcabamento, and DataEntrega is sent as
        ' quoted ToString text.
        sVALS = sVALS + "','" + SqlStr(row("DataEntrega").ToString) + "'," + row("CDU_NumColis").ToString.Replace(",", ".") + "," + row("CDU_Volume").ToString.Replace(",", ".") + "," + row("CDU_IdTratamento").ToString + ",'" + SqlStr(row("CONTRAMARCA").ToString)
        sVALS = sVALS + "','" + SqlStr(row("IntrastatPautal").ToString) + "','" + SqlStr(row("CDU_Acabamento").ToString) + "','" + SqlStr(row("CDU_Tratamento").ToString) + "' "

        sSQL = sSQL + "INSERT INTO  [U_ISI_VNDLIN] " + vbCrLf
        sSQL = sSQL + "             ( " + vbCrLf
        sSQL = sSQL + "             " + sFLDS + " " + vbCrLf
        sSQL = sSQL + "             ) " + vbCrLf
        sSQL = sSQL + "             VALUES " + vbCrLf
        sSQL = sSQL + "             ( " + vbCrLf
        sSQL = sSQL + "             " + sVALS + " " + vbCrLf
        sSQL = sSQL + "             ) " + vbCrLf
        Try
            Using connectionA1 As New SqlConnection(DbSysBuildConnectionString())
                Using cmd As New SqlCommand(sSQL)
                    cmd.Connection = connectionA1
                    connectionA1.Open()
                    cmd.ExecuteNonQuery()
                    connectionA1.Close()
                End Using
            End Using
        Catch ex As Exception
            Throw ex
        End Try

    End Sub


#End Region
#Region "COMMON FUNCTIONS"
    ''' <summary>
    ''' Returns DefaultValue for Nothing or DBNull and Value otherwise. NotNull(row("X"), CObj(0))
    ''' gives 0 for a NULL column.
    ''' </summary>
    Public Shared Function NotNull(Of T)(ByVal Value As T, ByVal DefaultValue As T) As T
        If Value Is Nothing OrElse IsDBNull(Value) Then
            Return DefaultValue
        Else
            Return Value
        End If
    End Function

    ''' <summary>
    ''' Finds an Icons folder relative to the folder of the running assembly.
    ''' </summary>
    Public Shared Function IconsPath() As String
        Dim thisPath As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
        ' The parent folders are tried from the nearest upward, and the first folder that exists
        ' wins; each result ends with a backslash.
        If (IO.Directory.Exists(thisPath + "\..\Icons")) Then Return thisPath + "\..\Icons\"
        If (IO.Directory.Exists(thisPath + "\..\..\Icons")) Then Return thisPath + "\..\..\Icons\"
        If (IO.Directory.Exists(thisPath + "\..\..\..\Icons")) Then Return thisPath + "\..\..\..\Icons\"

        ' The fallback is the Icons subfolder of the assembly folder, returned without checking
        ' that it exists.
        Return thisPath + "\Icons\"

    End Function

    ''' <summary>
    ''' Builds the main connection string from the current shared fields on every call, so changes
    ''' to them affect the next connection that is opened.
    ''' </summary>
    Public Shared Function DbSysBuildConnectionString() As String
        Return String.Format(mConnstr, mDbServer, mDbDataBase, mDbUserId, mDbPassword)
    End Function

    ''' <summary>
    ''' Same format as the main connection string, filled from the Source fields. It is private, so
    ''' only methods of this class can reach the source database.
    ''' </summary>
    Private Shared Function DbSysBuildConnectionStringSource() As String
        Return String.Format(mConnstr, mDbServerSource, mDbDataBaseSource, mDbUserIdSource, mDbPasswordSource)
    End Function

    ''' <summary>
    ''' Duplica as plicas de um valor de texto a incluir entre plicas numa instrução SQL.
    ''' </summary>
    ''' <param name="sValor"></param>
    ''' <returns></returns>
    Private Shared Function SqlStr(ByVal sValor As String) As String
        ' Nothing is passed through unchanged and then concatenates as empty text, giving ''. Any
        ' other value has each quote doubled, so O'Brien becomes O''Brien.
        If sValor Is Nothing Then Return sValor
        Return sValor.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Appends one line to sFile, creating the file when it does not exist. The writer is disposed
    ''' after each line, so the text is flushed right away.
    ''' </summary>
    Private Shared Sub Log(ByVal sFile As String, ByVal sTxt As String)
        Using w As IO.StreamWriter = IO.File.AppendText(sFile)

            ' Line format: "dd-MM-yyyy HH:mm:ss :text", with the date and the time read from two
            ' separate clock calls.
            w.WriteLine("{0} {1} :{2}", DateTime.Now.ToString("dd-MM-yyyy"), DateTime.Now.ToString("HH:mm:ss"), sTxt)
        End Using

    End Sub

    ''' <summary>
    ''' Generic  function to return  dataclass contents as a string 
    ''' Handles View ust to look at data resuls in Debug Mode
    ''' </summary>
    ''' <param name="c"></param>
    ''' <param name="o"></param>
    ''' <returns></returns>
    Public Shared Function DataClassToString(ByVal c As Type, ByVal o As Object) As String
        ' Lists each public property of type c with its value read from o, one per line. o must be
        ' an instance of c or of a type derived from it, because GetValue is called on each
        ' property.
        Dim sTemp As String = String.Empty
        For Each Info As System.Reflection.PropertyInfo In c.GetProperties()
            ' Each entry is "Name = value " followed by CRLF. A property Id holding 5 gives "Id =
            ' 5 ".
            sTemp += String.Format("{0} = {1} ", Info.Name, Info.GetValue(o)) + vbCrLf
        Next
        Return sTemp
    End Function

#End Region
#Region "Officials Tables"

#Region "isiRequisicoes"
    ''' <summary>
    ''' All isi_LOG_Requisicoes_Lin columns, filtered and sorted by raw caller fragments.
    ''' </summary>
    Public Shared Function RequisicoesLinGenericQuery(ByVal where As String, ByVal order As String) As DataTable
        Dim dt As New DataTable

        '---------------------------------------------------------------
        ' Obtem o Documento se existir!
        '---------------------------------------------------------------
        Dim sSQL As String = String.Empty
        sSQL = sSQL + " Select      * FROM [isi_LOG_Requisicoes_Lin]  " + vbCrLf

        sSQL = sSQL & IIf(where = "", "", "WHERE " + where) & vbCrLf
        sSQL = sSQL & IIf(order = "", "", "ORDER BY " + order) & vbCrLf

        Try
            Using connection As New SqlConnection(DbSysBuildConnectionString())
                connection.Open()
                Using daArmaz As New SqlDataAdapter(sSQL, connection)
                    daArmaz.Fill(dt)
                End Using
                connection.Close()
            End Using
        Catch ex As Exception
            Throw ex
        End Try
        Return dt
    End Function

    ''' <summary>
    ''' All isi_LOG_Requisicoes_Cab columns, using the same raw where/order pattern.
    ''' </summary>
    Public Shared Function RequisicoesCabGenericQuery(ByVal where As String, ByVal order As String) As DataTable
        Dim dt As New DataTable

        '---------------------------------------------------------------
        ' Obtem o Documento se existir!
        '---------------------------------------------------------------
        Dim sSQL As String = String.Empty
        sSQL = sSQL + " Select      * FROM [isi_LOG_Requisicoes_Cab]  " + vbCrLf

        sSQL = sSQL & IIf(where = "", "", "WHERE " + where) & vbCrLf
        sSQL = sSQL & IIf(order = "", "", "ORDER BY " + order) & vbCrLf

        Try
            Using connection As New SqlConnection(DbSysBuildConnectionString())
                connection.Open()
                Using daArmaz As New SqlDataAdapter(sSQL, connection)
                    daArmaz.Fill(dt)
                End Using
                connection.Close()
            End Using
        Catch ex As Exception
            Throw ex
        End Try
        Return dt
    End Function

#End Region

#End Region

#Region "BASIC ADDs"

    ''' <summary>
    ''' Returns Boolean logic value to signal the existence or not of a Table
    ''' </summary>
    ''' <param name="tablename"></param>
    ''' <returns></returns>
    Public Shared Function TableExists(ByVal tablename As String) As Boolean
        ' Checks the main database schema for a table with this name, in any schema.
        Dim ret As Boolean = False

        Dim dt As DataTable = Nothing
        ' The four restriction slots are catalog, owner, table name and table type. Only the name
        ' is set, so a match in any schema, or a view with that name, also counts.
        Dim restrictions(3) As String
        Try
            Using cn As New SqlConnection(GcHlpDb.DbSysBuildConnectionString())
                cn.Open()
                'Defining a restriction by specifying each       
                'value by position in the string array         

                'Restriction for tables   See: http://msdn.microsoft.com/pt-pt/library/system.data.sqlclient.sqlconnection.getschema(vs.100).aspx
                restrictions(2) = tablename

                'Retrieve the table information      
                dt = cn.GetSchema("Tables", restrictions)
                ' Any returned row means the name was found.
                If (dt.Rows.Count = 0) Then
                    ret = False
                Else
                    ret = True
                End If
                cn.Close()
                dt.Dispose()
            End Using
        Catch ex As Exception

        End Try
        ' Exceptions are swallowed, so a failed connection also returns False and cannot be told
        ' apart from a missing table.
        Return ret
    End Function

#End Region

End Class

'EOF
