' Stand-in for the ERP's COM API, written from 010_brileVex's calls: the accounting document
' (DocumentoContabilistico) built from a commercial document, and the receipt (DocumentoFinanceiro
' with its lines, DocumentosCcLin). The accounting document writes one MOVCTB row under the
' commercial document's key; the receipt is numbered by type, series and year and written to
' DOCCCCAB/DOCCCLIN, and what it pays comes off the settled documents' Pendente rows (a row paid in
' full is removed). No accounting engine.
Imports System.Data.SqlClient

Public Class CabDocCtb
    Public Property TipoDocumento As String = String.Empty
    Public Property Serie As String = String.Empty
    Public Property Numero As Long = 0
    Public Property Ano As Integer = 0
    Public Property TotalCredito As Double = 0
End Class

Public Class DocumentoContabilistico

    Public ReadOnly Property Cab As New CabDocCtb
    Public Property UltimaMensagem As String = String.Empty
    Private mDoc As Object = Nothing

    ''' <summary>
    ''' The commercial document the entry is made from.
    ''' </summary>
    Public Sub DocumentoComercial(ByVal oDoc As Object)
        mDoc = oDoc
    End Sub

    ''' <summary>
    ''' The commercial document must be given and already inserted.
    ''' </summary>
    Public Function Validar() As Integer
        If Ligacao = "" Then Return Erro(10, "Sessão da API não iniciada.")
        If IsNothing(mDoc) OrElse mDoc.Cab.NossoNoDocumento = 0 Then Return Erro(40, "Documento comercial não indicado ou ainda não inserido.")
        Return Erro(0, String.Empty)
    End Function

    Public Function Inserir() As Integer
        Dim iRet As Integer = Validar()
        If iRet <> 0 Then Return iRet

        Cab.TipoDocumento = mDoc.Cab.TipoDocumento
        Cab.Serie = mDoc.Cab.Serie
        Cab.Numero = mDoc.Cab.NossoNoDocumento
        Cab.Ano = mDoc.Cab.Ano
        Cab.TotalCredito = mDoc.TotalDocumentoComIVA

        Using cn As New SqlConnection(Ligacao)
            cn.Open()
            InserirLinha(cn, Nothing, "MOVCTB", New Dictionary(Of String, Object) From {
                {"TPDOC", Cab.TipoDocumento}, {"SERIE", Cab.Serie}, {"NUMDOC", Cab.Numero}, {"ANO", Cab.Ano}, {"NUMLINHA", 1},
                {"VALOR", Cab.TotalCredito}})
        End Using
        Return Erro(0, "Movimento contabilístico criado.")
    End Function

    Private Function Erro(ByVal iNum As Integer, ByVal sMsg As String) As Integer
        UltimaMensagem = sMsg
        Return iNum
    End Function

End Class

Public Class CabDocCc
    Public Property TipoDocumento As String = String.Empty
    Public Property Sector As String = String.Empty
    Public Property Serie As String = String.Empty
    Public Property Data As String = String.Empty
    Public Property TipoTerceiro As Integer = 0
    Public Property Terceiro As String = String.Empty
    Public Property ModoDePagamento As String = String.Empty
    Public Property BancoEmpresa As String = String.Empty
    Public Property AgenciaEmpresa As String = String.Empty
    Public Property ContaBncEmpresa As String = String.Empty
    Public Property NumeroDocumento As Long = 0
    Public Property Ano As Integer = 0
End Class

''' <summary>
''' One settled document of a receipt.
''' </summary>
Public Class DocumentosCcLin
    Public Property TipoDocumentoLiq As String = String.Empty
    Public Property SerieDoLiquidado As String = String.Empty
    Public Property NumeroDocumentoLiq As Long = 0
    Public Property AnoDoLiquidado As Integer = 0
    Public Property ValorPago As Double = 0
    Public Property ValorDesconto As Double = 0
End Class

Public Class DocumentoFinanceiro

    Public ReadOnly Property Cab As New CabDocCc
    Public ReadOnly Property Linhas As New Collection
    Public Property UltimaMensagem As String = String.Empty

    Public Function AdicionaLinha(ByVal lin As DocumentosCcLin) As Integer
        Linhas.Add(lin)
        Return 0
    End Function

    ''' <summary>
    ''' Type, series, date and third party must be given, with at least one line, and each settled
    ''' document must be in DOCGCCAB.
    ''' </summary>
    Public Function Validar() As Integer
        If Ligacao = "" Then Return Erro(10, "Sessão da API não iniciada.")
        If Cab.TipoDocumento = "" OrElse Cab.Serie = "" Then Return Erro(11, "Tipo de documento ou série não indicados.")
        If Cab.Terceiro = "" Then Return Erro(16, "Terceiro não indicado.")
        Try
            DataDe(Cab.Data)
        Catch ex As Exception
            Return Erro(13, "Data do documento inválida: " & Cab.Data)
        End Try
        If Linhas.Count = 0 Then Return Erro(50, "O recibo não tem linhas.")

        Using cn As New SqlConnection(Ligacao)
            cn.Open()
            For Each lin As DocumentosCcLin In Linhas
                If Ler(cn, Nothing, "SELECT NNUMDOC FROM DOCGCCAB WHERE TPDOC=@p0 AND SERIE=@p1 AND NNUMDOC=@p2 AND ANO=@p3",
                       lin.TipoDocumentoLiq, lin.SerieDoLiquidado, lin.NumeroDocumentoLiq, lin.AnoDoLiquidado).Rows.Count = 0 Then
                    Return Erro(51, "O documento liquidado " & lin.TipoDocumentoLiq & " " & lin.SerieDoLiquidado & "/" & lin.NumeroDocumentoLiq & "/" & lin.AnoDoLiquidado & " não existe.")
                End If
            Next
        End Using
        Return Erro(0, String.Empty)
    End Function

    Public Function Inserir() As Integer
        Dim iRet As Integer = Validar()
        If iRet <> 0 Then Return iRet

        Dim dData As Date = DataDe(Cab.Data)
        Cab.Ano = dData.Year
        Using cn As New SqlConnection(Ligacao)
            cn.Open()
            Using tr As SqlTransaction = cn.BeginTransaction()
                Dim oMax As Object = Ler(cn, tr, "SELECT MAX(NNUMDOC) FROM DOCCCCAB WHERE TPDOC=@p0 AND SERIE=@p1 AND ANO=@p2", Cab.TipoDocumento, Cab.Serie, Cab.Ano).Rows(0)(0)
                Cab.NumeroDocumento = IIf(IsDBNull(oMax), 0, oMax) + 1

                Dim dTotal As Double = 0
                Dim dDescontos As Double = 0
                Dim iLinha As Integer = 0
                For Each lin As DocumentosCcLin In Linhas
                    iLinha += 1
                    dTotal += lin.ValorPago
                    dDescontos += lin.ValorDesconto
                    InserirLinha(cn, tr, "DOCCCLIN", New Dictionary(Of String, Object) From {
                        {"TPDOCUM", Cab.TipoDocumento}, {"SERIE", Cab.Serie}, {"NNUMDOC", Cab.NumeroDocumento}, {"ANO", Cab.Ano}, {"NUMLINHA", iLinha},
                        {"TPDOCLIQ", lin.TipoDocumentoLiq}, {"SERIELIQ", lin.SerieDoLiquidado}, {"NNUMDOCLIQ", lin.NumeroDocumentoLiq},
                        {"ANOLIQ", lin.AnoDoLiquidado}, {"VALORPAGO", lin.ValorPago}, {"VALORDESC", lin.ValorDesconto}})
                    Executar(cn, tr, "UPDATE PENDENTE SET VALORPEND=VALORPEND-@p4 WHERE TPDOC=@p0 AND SERIE=@p1 AND NNUMDOC=@p2 AND ANO=@p3",
                             lin.TipoDocumentoLiq, lin.SerieDoLiquidado, lin.NumeroDocumentoLiq, lin.AnoDoLiquidado, lin.ValorPago + lin.ValorDesconto)
                    Executar(cn, tr, "DELETE FROM PENDENTE WHERE TPDOC=@p0 AND SERIE=@p1 AND NNUMDOC=@p2 AND ANO=@p3 AND VALORPEND<=0",
                             lin.TipoDocumentoLiq, lin.SerieDoLiquidado, lin.NumeroDocumentoLiq, lin.AnoDoLiquidado)
                Next

                InserirLinha(cn, tr, "DOCCCCAB", New Dictionary(Of String, Object) From {
                    {"TPDOC", Cab.TipoDocumento}, {"SERIE", Cab.Serie}, {"NNUMDOC", Cab.NumeroDocumento}, {"ANO", Cab.Ano}, {"DATA", dData},
                    {"SECTOR", Cab.Sector}, {"TPTERC", Cab.TipoTerceiro}, {"TERCEIRO", Cab.Terceiro}, {"MODOPAG", Cab.ModoDePagamento},
                    {"BANCOEMP", Cab.BancoEmpresa}, {"AGENCIAEMP", Cab.AgenciaEmpresa}, {"CONTABNCEMP", Cab.ContaBncEmpresa},
                    {"VALOR", dTotal}, {"VALORDESC", dDescontos}, {"NVIAS", 0}})
                tr.Commit()
            End Using
        End Using
        Return 0
    End Function

    Private Function Erro(ByVal iNum As Integer, ByVal sMsg As String) As Integer
        UltimaMensagem = sMsg
        Return iNum
    End Function

End Class
