Imports System.Data.SqlClient

''' <summary>
''' Data access of the opening documents. The reads without a connection argument go to the old
''' database (mySession.ConnectionString, section [SQL]); the others go to the new database on the
''' connection string they are given (section [SQLBDNOVA]). Values go in as parameters.
''' </summary>
Public Class Cl_Dados

#Region "BD antiga"

    ''' <summary>
    ''' Pending current-account documents of clients: one row per document, its pending value in
    ''' Prunit. Ordered by the key, as ProcessaPendentes groups consecutive rows.
    ''' </summary>
    Public Function LerPendentesCli() As DataTable
        Return LerPendentes(2)
    End Function

    ''' <summary>
    ''' Pending current-account documents of suppliers, as LerPendentesCli.
    ''' </summary>
    Public Function LerPendentesForn() As DataTable
        Return LerPendentes(1)
    End Function

    Private Function LerPendentes(ByVal iTpTerc As Short) As DataTable
        Dim sSql As String = String.Empty

        sSql = "SELECT p.TpDoc, p.NNumDoc, p.Serie, p.Ano, p.ValorPend AS Prunit, p.Terceiro, "
        sSql += " ISNULL(p.VNumDoc, '') AS VNum, p.Data AS DataDoc "
        sSql += " FROM Pendente AS p "
        sSql += " WHERE p.TpTerc = @TpTerc AND p.ValorPend <> 0 "
        sSql += " ORDER BY p.TpDoc, p.NNumDoc, p.Serie, p.Ano "

        Return LerBdAntiga(sSql, New SqlParameter("@TpTerc", iTpTerc))
    End Function

    ''' <summary>
    ''' Lines of the internal documents (area 0) that are neither annulled nor converted.
    ''' </summary>
    Public Function LerDocsInternos() As DataTable
        Return LerDocs(" t.AreaG = 0 ")
    End Function

    ''' <summary>
    ''' Lines of the supplier orders (area 2, supplier) that are neither annulled nor converted.
    ''' </summary>
    Public Function LerEnfs() As DataTable
        Return LerDocs(" t.AreaG = 2 AND t.Entidade = 1 ")
    End Function

    ''' <summary>
    ''' Document lines with their header fields repeated, ordered by the document key and then the
    ''' line, as ProcessaDocs groups consecutive rows.
    ''' </summary>
    Private Function LerDocs(ByVal sFiltroTipo As String) As DataTable
        Dim sSql As String = String.Empty

        sSql = "SELECT l.TpDocum, l.NNumDoc, l.Serie, l.Ano, l.Artigo, l.Descr, l.Quant, l.PrUnit AS Prunit, "
        sSql += " l.Armazem, l.TpLinha, l.TxDesc, ISNULL(l.Desconto, '') AS Desconto, ISNULL(c.VNumDoc, '') AS VNum, "
        sSql += " c.Terceiro, c.Data "
        sSql += " FROM DocGcCab AS c "
        sSql += " INNER JOIN DocGcLin AS l ON l.TpDocum = c.TpDoc AND l.Serie = c.Serie AND l.NNumDoc = c.NNumDoc AND l.Ano = c.Ano "
        sSql += " INNER JOIN TpDoc AS t ON t.Codigo = c.TpDoc "
        sSql += " WHERE " & sFiltroTipo & " AND c.NVias <> -1 AND c.[Convert] <> -1 AND l.LinAnu = 0 "
        sSql += " ORDER BY l.TpDocum, l.NNumDoc, l.Serie, l.Ano, l.NumLinha "

        Return LerBdAntiga(sSql)
    End Function

    ''' <summary>
    ''' Stock of each article in each warehouse (positive only) at its last average cost, ordered
    ''' by warehouse, as ProcessaInventario makes one document per warehouse.
    ''' </summary>
    Public Function LerExistencias() As DataTable
        Dim sSql As String = String.Empty

        sSql = "SELECT a.Artigo, r.Nome, a.Existenc AS Quant, a.UltPCM AS Prunit, a.Armazem, 0 AS TxDesc, '' AS Desconto "
        sSql += " FROM ArtArm AS a "
        sSql += " INNER JOIN Artigos AS r ON r.Codigo = a.Artigo "
        sSql += " WHERE a.Existenc > 0 "
        sSql += " ORDER BY a.Armazem, a.Artigo "

        Return LerBdAntiga(sSql)
    End Function

    ''' <summary>
    ''' Types, series and years of the clients' pending documents: the values TiposDocs of
    ''' [PENDENTESCLI] is written from.
    ''' </summary>
    Public Function LerDocsCli() As DataTable
        Return LerTiposPendentes(2)
    End Function

    ''' <summary>
    ''' Types, series and years of the suppliers' pending documents ([PENDENTESFORN]).
    ''' </summary>
    Public Function LerDocsForn() As DataTable
        Return LerTiposPendentes(1)
    End Function

    Private Function LerTiposPendentes(ByVal iTpTerc As Short) As DataTable
        Dim sSql As String = String.Empty

        sSql = "SELECT DISTINCT TpDoc, Serie, Ano FROM Pendente "
        sSql += " WHERE TpTerc = @TpTerc AND ValorPend <> 0 "
        sSql += " ORDER BY TpDoc, Serie, Ano "

        Return LerBdAntiga(sSql, New SqlParameter("@TpTerc", iTpTerc))
    End Function

    Private Function LerBdAntiga(ByVal sSql As String, ByVal ParamArray aParametros() As SqlParameter) As DataTable
        Return LerBdNova(sSql, mySession.ConnectionString.ToString, aParametros)
    End Function

#End Region

#Region "BD nova"

    ''' <summary>
    ''' The document type's SAF-T kind (TpdSaft) in the new database.
    ''' </summary>
    Public Function LerDocumento(ByVal sTpDoc As String, ByVal sConnectionString As String) As DataTable
        Return LerBdNova("SELECT TpdSaft FROM TpDoc WHERE Codigo = @Codigo", sConnectionString, New SqlParameter("@Codigo", sTpDoc))
    End Function

    ''' <summary>
    ''' The client's credit type and inactive flag in the new database.
    ''' </summary>
    Public Function LerCliente(ByVal sCodigo As String, ByVal sConnectionString As String) As DataTable
        Return LerBdNova("SELECT TpCred, Inactivo FROM Clientes WHERE Codigo = @Codigo", sConnectionString, New SqlParameter("@Codigo", sCodigo))
    End Function

    ''' <summary>
    ''' Lets a document be made for the client whatever its credit: no credit control (TpCred 0)
    ''' and active. DesMartelaCredito writes back what LerCliente read.
    ''' </summary>
    Public Function MartelaCredito(ByVal sCodigo As String, ByVal sConnectionString As String) As Boolean
        Return ExecutaBdNova("UPDATE Clientes SET TpCred = 0, Inactivo = 0 WHERE Codigo = @Codigo", sConnectionString, New SqlParameter("@Codigo", sCodigo))
    End Function

    Public Function DesMartelaCredito(ByVal sCodigo As String, ByVal iTpCred As Short, ByVal iInactivo As Short, ByVal sConnectionString As String) As Boolean
        Return ExecutaBdNova("UPDATE Clientes SET TpCred = @TpCred, Inactivo = @Inactivo WHERE Codigo = @Codigo", sConnectionString,
                             New SqlParameter("@TpCred", iTpCred), New SqlParameter("@Inactivo", iInactivo), New SqlParameter("@Codigo", sCodigo))
    End Function

    ''' <summary>
    ''' The client's opening document keeps the number it had in the old company, where it was
    ''' already issued: it stands as issued (one copy printed) in the new one too.
    ''' </summary>
    Public Function Atualizadoc(ByVal sTpDoc As String, ByVal iAno As Short, ByVal sSerie As String, ByVal lNumDoc As Long, ByVal sConnectionString As String) As Boolean
        Return ExecutaBdNova("UPDATE DocGcCab SET NVias = 1 WHERE TpDoc = @TpDoc AND Ano = @Ano AND Serie = @Serie AND NNumDoc = @NNumDoc", sConnectionString,
                             New SqlParameter("@TpDoc", sTpDoc), New SqlParameter("@Ano", iAno), New SqlParameter("@Serie", sSerie), New SqlParameter("@NNumDoc", lNumDoc))
    End Function

    Private Function LerBdNova(ByVal sSql As String, ByVal sConnectionString As String, ByVal ParamArray aParametros() As SqlParameter) As DataTable
        Dim dTabela As New DataTable
        Try
            Using cn As New SqlConnection(sConnectionString)
                Using cmd As New SqlCommand(sSql, cn)
                    cmd.Parameters.AddRange(aParametros)
                    Using da As New SqlDataAdapter(cmd)
                        da.Fill(dTabela)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            MsgBox(ex.Message.ToString, MsgBoxStyle.Critical, "Documentos Iniciais")
        End Try
        Return dTabela
    End Function

    Private Function ExecutaBdNova(ByVal sSql As String, ByVal sConnectionString As String, ByVal ParamArray aParametros() As SqlParameter) As Boolean
        Try
            Using cn As New SqlConnection(sConnectionString)
                cn.Open()
                Using cmd As New SqlCommand(sSql, cn)
                    cmd.Parameters.AddRange(aParametros)
                    cmd.ExecuteNonQuery()
                End Using
            End Using
            Return True
        Catch ex As Exception
            MsgBox(ex.Message.ToString, MsgBoxStyle.Critical, "Documentos Iniciais")
            Return False
        End Try
    End Function

#End Region

End Class
