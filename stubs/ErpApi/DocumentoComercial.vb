' Stand-in for the ERP's COM API, written from 010_brileVex's calls: the commercial document
' (DocumentoComercial) with its header (Cab), lines (DocumentosGcLin), lots (LotesLinha) and serial
' numbers (NumSerieLinha). Inserir numbers the document by type, series and year and writes it to
' DocGcCab/DocGcLin, its lots to LoteMovs; the serial numbers of an entry document are added to
' NSerExis and those of an exit document taken out. Ler, Alterar, Remover and Finalizar read,
' rewrite and delete those rows. Every method returns 0 when it succeeds, otherwise
' an error number with the text in UltimaMensagem. No accounting, stock or tax engine.
Imports System.Data.SqlClient

Public Class CabDocGc
    Public Property TipoDocumento As String = String.Empty
    Public Property Sector As String = String.Empty
    Public Property Serie As String = String.Empty
    Public Property Data As String = String.Empty
    Public Property NossoNoDocumento As Long = 0
    Public Property Ano As Integer = 0
    Public Property TipoTerceiro As Integer = 0
    Public Property Terceiro As String = String.Empty
    Public Property NumeroContribuinte As String = String.Empty
    Public Property VossoNoDocumento As String = String.Empty
    Public Property Processo As String = String.Empty
    Public Property Observacoes As String = String.Empty
    Public Property Moeda As String = String.Empty
    Public Property Cambio As Double = 1
    Public Property RegimeIva As String = String.Empty
    Public Property IvaIncluido As Integer = 0
    Public Property DescontoCabecalho As Double = 0
    Public Property Vendedor As String = String.Empty
    Public Property TipoPreco As Integer = 0
    Public Property PrazoDePagamento As String = String.Empty
    Public Property ModoDePagamento As String = String.Empty
    Public Property MoradaDescarga As String = String.Empty
    Public Property LocalDescarga As String = String.Empty
    Public Property CodigoPostalDescarga As String = String.Empty
    Public Property PaisDescarga As String = String.Empty
    Public Property OndeCobrar As String = String.Empty
    Public Property OndeEntregarDoc As String = String.Empty
    Public Property OndeEnviarDoc As String = String.Empty
    Public Property DataCarga As String = String.Empty
    Public Property HoraCarga As String = String.Empty
    Public Property Matricula As String = String.Empty
    Public Property MatriculaReboque As String = String.Empty
    Public Property MeioDeTransporte As String = String.Empty
    Public Property ModoExpedicao As String = String.Empty
    Public Property DocRefNumberCodeOriginal As Object = 0
    Public Property DocRefNumberOriginal As String = String.Empty
    Public Property FEGLNEmpresa As String = String.Empty
    Public Property FEIdDepTerceiro As String = String.Empty
    Public Property FETpDocOutro As String = String.Empty
    Public Property DtPrestacao As String = String.Empty
    Public Property Reference As String = String.Empty
    Public Property Reason As String = String.Empty
End Class

Public Class DocumentosGcLin
    Public Property NumeroDaLinha As Integer = 0
    Public Property TipoDeLinha As Integer = 1
    Public Property Artigo As String = String.Empty
    Public Property Descricao As String = String.Empty
    Public Property Armazem As String = String.Empty
    Public Property Quantidade As Double = 0
    Public Property QuantidadeOrigem As Double = 0
    Public Property Unidade As String = String.Empty
    Public Property PrecoUnitario As Double = 0
    Public Property PrecoUnitarioIntroduzido As Double = 0
    Public Property TaxaIva As Double = 0
    Public Property IvaLinhas As Double = 0
    Public Property MotivoIsencao As String = String.Empty
    Public Property TaxaDesconto As Double = 0
    Public Property Desconto As String = String.Empty
    Public Property Factor As Double = 1
    Public Property TaxaRetencao As Double = 0
    Public Property CCusto As String = String.Empty
    Public Property Vendedor As String = String.Empty
    Public Property LinhaRelacionada As Integer = 0
    Public Property Ordenacao As Integer = 0
    Public Property EcotaxaProcessada As Boolean = False
    Public Property DataMvStock As String = String.Empty
    Public Property Orano As Integer = 0
    Public Property Ordoc As String = String.Empty
    Public Property Orserie As String = String.Empty
    Public Property Ornum As Long = 0
    Public Property LinhaOriginal As Long = 0

    ''' <summary>
    ''' Quantity times price, before the line discount.
    ''' </summary>
    Friend ReadOnly Property ValorBruto As Double
        Get
            Return Quantidade * PrecoUnitario
        End Get
    End Property

    Public ReadOnly Property ValorDescontoLinha As Double
        Get
            Return Math.Round(ValorBruto * TaxaDesconto / 100, 2)
        End Get
    End Property

    Public ReadOnly Property ValorRetencao As Double
        Get
            Return Math.Round((ValorBruto - ValorDescontoLinha) * TaxaRetencao / 100, 2)
        End Get
    End Property
End Class

''' <summary>
''' The fields of a lot or serial number row, by name or through campos("Name").
''' </summary>
Public Class CamposLinha
    Private mValores As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

    Default Public Property Item(ByVal sNome As String) As Object
        Get
            Dim v As Object = Nothing
            If mValores.TryGetValue(sNome, v) Then Return v
            Return String.Empty
        End Get
        Set(ByVal value As Object)
            mValores(sNome) = value
        End Set
    End Property

    Public Property Artigo As Object
        Get
            Return Item("Artigo")
        End Get
        Set(value As Object)
            Item("Artigo") = value
        End Set
    End Property
    Public Property Armazem As Object
        Get
            Return Item("Armazem")
        End Get
        Set(value As Object)
            Item("Armazem") = value
        End Set
    End Property
    Public Property CodigoLote As Object
        Get
            Return Item("CodigoLote")
        End Get
        Set(value As Object)
            Item("CodigoLote") = value
        End Set
    End Property
    Public Property VossoLote As Object
        Get
            Return Item("VossoLote")
        End Get
        Set(value As Object)
            Item("VossoLote") = value
        End Set
    End Property
    Public Property DataEntrada As Object
        Get
            Return Item("DataEntrada")
        End Get
        Set(value As Object)
            Item("DataEntrada") = value
        End Set
    End Property
    Public Property DataValidade As Object
        Get
            Return Item("DataValidade")
        End Get
        Set(value As Object)
            Item("DataValidade") = value
        End Set
    End Property
    Public Property Fornecedor As Object
        Get
            Return Item("Fornecedor")
        End Get
        Set(value As Object)
            Item("Fornecedor") = value
        End Set
    End Property
    Public Property Noserie As Object
        Get
            Return Item("Noserie")
        End Get
        Set(value As Object)
            Item("Noserie") = value
        End Set
    End Property
End Class

Public Class LotesLinha
    Public ReadOnly Property campos As New CamposLinha
    Public Property QuantidadeMovimentada As Double = 0
    Public Property NumeroLinhaDocComercial As Integer = 0
End Class

Public Class NumSerieLinha
    Public ReadOnly Property campos As New CamposLinha
    Public Property NumeroLinhaDocComercial As Integer = 0
    Public Property TipoDeLinha As Integer = 1
End Class

Public Class DocumentoComercial

    Public Property Cab As New CabDocGc
    Public Property Origem As Integer = 0
    Public Property UltimaMensagem As String = String.Empty
    Public Property AllLogFileMessages As String = String.Empty

    ''' <summary>
    ''' Collections are 1-based, as the API's: Count, Remove(i) and (i). A line's number is its
    ''' place in Linhas.
    ''' </summary>
    Public ReadOnly Property Linhas As New Collection
    Public ReadOnly Property Lotes As New Collection
    Public ReadOnly Property NumerosSerie As New Collection

    ''' <summary>
    ''' The stand-in has no certification and no credit-note types.
    ''' </summary>
    Public ReadOnly Property IsDocumentoCertificacao As Boolean = False
    Public ReadOnly Property IsNotaCredito As Boolean = False

    ''' <summary>
    ''' Sum of the lines less their discounts, plus VAT unless prices include it, less the header
    ''' discount.
    ''' </summary>
    Public ReadOnly Property TotalDocumentoComIVA As Double
        Get
            Dim dTotal As Double = 0
            For Each lin As DocumentosGcLin In Linhas
                Dim dLiquido As Double = lin.ValorBruto - lin.ValorDescontoLinha
                dTotal += IIf(Cab.IvaIncluido <> 0, dLiquido, dLiquido * (1 + lin.TaxaIva / 100))
            Next
            Return Math.Round(dTotal * (1 - Cab.DescontoCabecalho / 100), 2)
        End Get
    End Property

#Region "Linhas, lotes e números de série"

    ''' <summary>
    ''' Fills description, unit and price from the article (ARTIGOS, PRECOS) when any suggestion is
    ''' asked for. No tax engine: the VAT rate stays as given.
    ''' </summary>
    Public Sub SugereValoresLin(ByVal lin As DocumentosGcLin, ByVal b1 As Boolean, ByVal b2 As Boolean, ByVal b3 As Boolean, ByVal b4 As Boolean,
                                ByVal b5 As Boolean, ByVal b6 As Boolean, ByVal b7 As Boolean)
        If Not (b1 Or b2 Or b3 Or b4 Or b5 Or b6 Or b7) OrElse lin.Artigo = "" OrElse Ligacao = "" Then Exit Sub
        Using cn As New SqlConnection(Ligacao)
            cn.Open()
            Dim dt As DataTable = BaseDados.Ler(cn, Nothing, "SELECT * FROM ARTIGOS WHERE CODIGO=@p0", lin.Artigo)
            If dt.Rows.Count = 0 Then Exit Sub
            Dim rw As DataRow = dt.Rows(0)
            lin.Descricao = Campo(rw, "NOME", lin.Descricao).ToString()
            lin.Unidade = Campo(rw, "UNBASE", lin.Unidade).ToString()
            ' The price of the first price line in the document's currency.
            dt = BaseDados.Ler(cn, Nothing, "SELECT PVP FROM PRECOS WHERE ARTIGO=@p0 AND MOEDA=@p1 ORDER BY LINPRC", lin.Artigo, Cab.Moeda)
            If dt.Rows.Count > 0 Then lin.PrecoUnitario = CDbl(Campo(dt.Rows(0), "PVP", 0))
            lin.PrecoUnitarioIntroduzido = lin.PrecoUnitario
        End Using
    End Sub

    Public Function AdicionaLinha(ByVal lin As DocumentosGcLin) As Integer
        Linhas.Add(lin)
        lin.NumeroDaLinha = Linhas.Count
        Return 0
    End Function

    Public Function AdicionaLote(ByVal lote As LotesLinha) As Integer
        Lotes.Add(lote)
        Return Lotes.Count
    End Function

    Public Function AdicionaNumeroSerie(ByVal ns As NumSerieLinha) As Integer
        NumerosSerie.Add(ns)
        Return NumerosSerie.Count
    End Function

#End Region

#Region "Validar, Inserir, Alterar"

    ''' <summary>
    ''' Type, series and date must be given, the type must be in TPDOC and each article in ARTIGOS.
    ''' </summary>
    Public Function Validar() As Integer
        If Ligacao = "" Then Return Erro(10, "Sessão da API não iniciada.")
        If Cab.TipoDocumento = "" Then Return Erro(11, "Tipo de documento não indicado.")
        If Cab.Serie = "" Then Return Erro(12, "Série não indicada.")
        Try
            DataDe(Cab.Data)
        Catch ex As Exception
            Return Erro(13, "Data do documento inválida: " & Cab.Data)
        End Try

        Using cn As New SqlConnection(Ligacao)
            cn.Open()
            If BaseDados.Ler(cn, Nothing, "SELECT CODIGO FROM TPDOC WHERE CODIGO=@p0", Cab.TipoDocumento).Rows.Count = 0 Then
                Return Erro(14, "Tipo de documento " & Cab.TipoDocumento & " não existe.")
            End If
            For Each lin As DocumentosGcLin In Linhas
                If lin.Artigo <> "" AndAlso BaseDados.Ler(cn, Nothing, "SELECT CODIGO FROM ARTIGOS WHERE CODIGO=@p0", lin.Artigo).Rows.Count = 0 Then
                    Return Erro(15, "Linha " & lin.NumeroDaLinha & ": o artigo " & lin.Artigo & " não existe.")
                End If
            Next
        End Using
        Return Erro(0, String.Empty)
    End Function

    ''' <summary>
    ''' A document without a number gets the next one for its type, series and year; a number given
    ''' (external numbering) must still be free.
    ''' </summary>
    Public Function Inserir() As Integer
        Dim iRet As Integer = Validar()
        If iRet <> 0 Then Return iRet

        Cab.Ano = DataDe(Cab.Data).Year
        Using cn As New SqlConnection(Ligacao)
            cn.Open()
            Using tr As SqlTransaction = cn.BeginTransaction()
                If Cab.NossoNoDocumento = 0 Then
                    Dim oMax As Object = BaseDados.Ler(cn, tr, "SELECT MAX(NNUMDOC) FROM DOCGCCAB WHERE TPDOC=@p0 AND SERIE=@p1 AND ANO=@p2", Cab.TipoDocumento, Cab.Serie, Cab.Ano).Rows(0)(0)
                    Cab.NossoNoDocumento = IIf(IsDBNull(oMax), 0, oMax) + 1
                ElseIf Existe(cn, tr) Then
                    Return Erro(20, "O documento " & Chave() & " já existe.")
                End If
                Escrever(cn, tr)
                tr.Commit()
            End Using
        End Using
        Return 0
    End Function

    ''' <summary>
    ''' Writes the document read with Ler again: its rows are replaced by the current ones.
    ''' </summary>
    Public Function Alterar() As Integer
        Dim iRet As Integer = Validar()
        If iRet <> 0 Then Return iRet

        Using cn As New SqlConnection(Ligacao)
            cn.Open()
            Using tr As SqlTransaction = cn.BeginTransaction()
                If Not Existe(cn, tr) Then Return Erro(21, "O documento " & Chave() & " não existe.")
                Apagar(cn, tr)
                Escrever(cn, tr)
                tr.Commit()
            End Using
        End Using
        Return 0
    End Function

#End Region

#Region "Ler, Remover, Finalizar"

    Public Function Ler(ByVal sTpDoc As String, ByVal lNumDoc As Long, ByVal sSerie As String, ByVal iAno As Integer) As Integer
        If Ligacao = "" Then Return Erro(10, "Sessão da API não iniciada.")

        Using cn As New SqlConnection(Ligacao)
            cn.Open()
            Dim dt As DataTable = BaseDados.Ler(cn, Nothing, "SELECT * FROM DOCGCCAB WHERE TPDOC=@p0 AND SERIE=@p1 AND NNUMDOC=@p2 AND ANO=@p3", sTpDoc, sSerie, lNumDoc, iAno)
            If dt.Rows.Count = 0 Then Return Erro(30, "O documento " & sTpDoc & " " & sSerie & "/" & lNumDoc & "/" & iAno & " não existe.")

            Cab = New CabDocGc
            Linhas.Clear()
            Lotes.Clear()
            NumerosSerie.Clear()

            Dim rw As DataRow = dt.Rows(0)
            For Each kv In CamposCab()
                If dt.Columns.Contains(kv.Key) AndAlso Not IsDBNull(rw(kv.Key)) Then CallByName(Cab, kv.Value, CallType.Let, rw(kv.Key))
            Next
            Cab.Data = CDate(Campo(rw, "DATA", Date.Today)).ToString("dd-MM-yyyy")

            For Each rl As DataRow In LerLinhas(cn, "DOCGCLIN", "NUMLINHA").Rows
                Dim lin As New DocumentosGcLin
                For Each kv In CamposLin(lin)
                    If rl.Table.Columns.Contains(kv.Key) AndAlso Not IsDBNull(rl(kv.Key)) Then CallByName(lin, kv.Value, CallType.Let, rl(kv.Key))
                Next
                Linhas.Add(lin)
                lin.NumeroDaLinha = Linhas.Count
            Next

            For Each rl As DataRow In LerLinhas(cn, "LOTEMOVS", "NUMLINHA").Rows
                Dim lote As New LotesLinha
                lote.NumeroLinhaDocComercial = CInt(Campo(rl, "NUMLINHA", 0))
                lote.QuantidadeMovimentada = CDbl(Campo(rl, "QUANT", 0))
                lote.campos.CodigoLote = Campo(rl, "CODLOT", "")
                lote.campos.VossoLote = Campo(rl, "VOSSLOTE", "")
                lote.campos.Artigo = Campo(rl, "ARTIGO", "")
                lote.campos.Armazem = Campo(rl, "ARMAZEM", "")
                Lotes.Add(lote)
            Next
        End Using
        Return Erro(0, String.Empty)
    End Function

    ''' <summary>
    ''' Deletes the document read with Ler, with its lines, lots and serial numbers.
    ''' </summary>
    Public Function Remover() As Integer
        If Ligacao = "" Then Return Erro(10, "Sessão da API não iniciada.")
        Using cn As New SqlConnection(Ligacao)
            cn.Open()
            Using tr As SqlTransaction = cn.BeginTransaction()
                If Not Existe(cn, tr) Then Return Erro(21, "O documento " & Chave() & " não existe.")
                Apagar(cn, tr)
                tr.Commit()
            End Using
        End Using
        Return 0
    End Function

    ''' <summary>
    ''' Loads the inserted document, so its header can be read after finalising. Arguments come
    ''' year first and number last.
    ''' </summary>
    Public Function Finalizar(ByVal iAno As Integer, ByVal sTpDoc As String, ByVal sSerie As String, ByVal lNumDoc As Long) As Integer
        Return Ler(sTpDoc, lNumDoc, sSerie, iAno)
    End Function

#End Region

#Region "Tabelas"

    ''' <summary>
    ''' DOCGCCAB column and Cab property of each header field kept.
    ''' </summary>
    Private Shared Function CamposCab() As Dictionary(Of String, String)
        Return New Dictionary(Of String, String) From {
            {"TPDOC", "TipoDocumento"}, {"SERIE", "Serie"}, {"NNUMDOC", "NossoNoDocumento"}, {"ANO", "Ano"},
            {"SECTOR", "Sector"}, {"TPTERC", "TipoTerceiro"}, {"TERCEIRO", "Terceiro"}, {"VNUMDOC", "VossoNoDocumento"},
            {"PROCESSO", "Processo"}, {"OBSERV", "Observacoes"}, {"MOEDA", "Moeda"}, {"IVAINC", "IvaIncluido"}}
    End Function

    ''' <summary>
    ''' DOCGCLIN column and line property of each line field kept.
    ''' </summary>
    Private Shared Function CamposLin(ByVal lin As DocumentosGcLin) As Dictionary(Of String, String)
        Return New Dictionary(Of String, String) From {
            {"TPLINHA", "TipoDeLinha"}, {"ARTIGO", "Artigo"}, {"DESCR", "Descricao"}, {"ARMAZEM", "Armazem"},
            {"QUANT", "Quantidade"}, {"QTDORIG", "QuantidadeOrigem"}, {"UNIDADE", "Unidade"}, {"PRUNIT", "PrecoUnitario"},
            {"IVA", "TaxaIva"}, {"TXDESC", "TaxaDesconto"}, {"DESCONTO", "Desconto"}, {"VENDEDOR", "Vendedor"},
            {"CCUSTO", "CCusto"}, {"FACTOR", "Factor"}, {"ORDOC", "Ordoc"}, {"ORSERIE", "Orserie"}, {"ORNUM", "Ornum"},
            {"ORANO", "Orano"}, {"ORLIN", "LinhaOriginal"}}
    End Function

    Private Function Chave() As String
        Return Cab.TipoDocumento & " " & Cab.Serie & "/" & Cab.NossoNoDocumento & "/" & Cab.Ano
    End Function

    Private Function Existe(ByVal cn As SqlConnection, ByVal tr As SqlTransaction) As Boolean
        Return BaseDados.Ler(cn, tr, "SELECT NNUMDOC FROM DOCGCCAB WHERE TPDOC=@p0 AND SERIE=@p1 AND NNUMDOC=@p2 AND ANO=@p3",
                             Cab.TipoDocumento, Cab.Serie, Cab.NossoNoDocumento, Cab.Ano).Rows.Count > 0
    End Function

    Private Function LerLinhas(ByVal cn As SqlConnection, ByVal sTabela As String, ByVal sOrdem As String) As DataTable
        If Colunas(cn, Nothing, sTabela).Count = 0 Then Return New DataTable
        Return BaseDados.Ler(cn, Nothing, "SELECT * FROM " & sTabela & " WHERE TPDOCUM=@p0 AND SERIE=@p1 AND NNUMDOC=@p2 AND ANO=@p3 ORDER BY " & sOrdem,
                             Cab.TipoDocumento, Cab.Serie, Cab.NossoNoDocumento, Cab.Ano)
    End Function

    Private Sub Apagar(ByVal cn As SqlConnection, ByVal tr As SqlTransaction)
        For Each sTabela As String In {"DOCGCLIN", "LOTEMOVS"}
            Executar(cn, tr, "DELETE FROM " & sTabela & " WHERE TPDOCUM=@p0 AND SERIE=@p1 AND NNUMDOC=@p2 AND ANO=@p3", Cab.TipoDocumento, Cab.Serie, Cab.NossoNoDocumento, Cab.Ano)
        Next
        Executar(cn, tr, "DELETE FROM DOCGCCAB WHERE TPDOC=@p0 AND SERIE=@p1 AND NNUMDOC=@p2 AND ANO=@p3", Cab.TipoDocumento, Cab.Serie, Cab.NossoNoDocumento, Cab.Ano)
        If Colunas(cn, tr, "MOVCTB").Count > 0 Then Executar(cn, tr, "DELETE FROM MOVCTB WHERE TPDOC=@p0 AND SERIE=@p1 AND NUMDOC=@p2 AND ANO=@p3", Cab.TipoDocumento, Cab.Serie, Cab.NossoNoDocumento, Cab.Ano)
    End Sub

    ''' <summary>
    ''' One DOCGCCAB row, with the type's fields from TPDOC, one DOCGCLIN row per line and one
    ''' LOTEMOVS row per lot. Serial numbers go into NSerExis on an entry document (TPFSTC 1) and
    ''' out of it on an exit document (TPFSTC 2).
    ''' </summary>
    Private Sub Escrever(ByVal cn As SqlConnection, ByVal tr As SqlTransaction)
        Dim dData As Date = DataDe(Cab.Data)
        Dim rTipo As DataRow = BaseDados.Ler(cn, tr, "SELECT * FROM TPDOC WHERE CODIGO=@p0", Cab.TipoDocumento).Rows(0)
        Dim iFluxo As Integer = CInt(Campo(rTipo, "TPFSTC", 0))

        Dim linCab As New Dictionary(Of String, Object)
        For Each kv In CamposCab()
            linCab(kv.Key) = CallByName(Cab, kv.Value, CallType.Get)
        Next
        For Each sColuna As String In {"AREAG", "NATCONTA", "TPOPER", "TPFSTC", "SINALCT"}
            linCab(sColuna) = Campo(rTipo, sColuna, 0)
        Next
        linCab("DATA") = dData
        linCab("CONVERT") = 0
        linCab("JALIQ") = 0
        linCab("NVIAS") = 0
        InserirLinha(cn, tr, "DOCGCCAB", linCab)

        For Each lin As DocumentosGcLin In Linhas
            Dim campos As Dictionary(Of String, Object) = Chaves(lin.NumeroDaLinha)
            For Each kv In CamposLin(lin)
                campos(kv.Key) = CallByName(lin, kv.Value, CallType.Get)
            Next
            campos("DATA") = dData
            campos("VALOR") = lin.ValorBruto - lin.ValorDescontoLinha
            campos("MOVSTC") = IIf(lin.Artigo = "", 0, iFluxo)
            campos("LINANU") = 0
            InserirLinha(cn, tr, "DOCGCLIN", campos)
        Next

        For Each lote As LotesLinha In Lotes
            Dim campos As Dictionary(Of String, Object) = Chaves(lote.NumeroLinhaDocComercial)
            campos("ARTIGO") = lote.campos.Artigo
            campos("ARMAZEM") = lote.campos.Armazem
            campos("CODLOT") = lote.campos.CodigoLote
            campos("VOSSLOTE") = lote.campos.VossoLote
            campos("QUANT") = lote.QuantidadeMovimentada
            InserirLinha(cn, tr, "LOTEMOVS", campos)
        Next

        For Each ns As NumSerieLinha In NumerosSerie
            Executar(cn, tr, "DELETE FROM NSEREXIS WHERE ARTIGO=@p0 AND NUMSER=@p1", ns.campos.Artigo, ns.campos.Noserie)
            If iFluxo = 1 Then
                InserirLinha(cn, tr, "NSEREXIS", New Dictionary(Of String, Object) From {
                    {"ARTIGO", ns.campos.Artigo}, {"ARMAZEM", ns.campos.Armazem}, {"NUMSER", ns.campos.Noserie}})
            End If
        Next
    End Sub

    Private Function Chaves(ByVal iLinha As Integer) As Dictionary(Of String, Object)
        Return New Dictionary(Of String, Object) From {
            {"TPDOCUM", Cab.TipoDocumento}, {"SERIE", Cab.Serie}, {"NNUMDOC", Cab.NossoNoDocumento}, {"ANO", Cab.Ano}, {"NUMLINHA", iLinha}}
    End Function

    ''' <summary>
    ''' Keeps the message of the last call and returns its number (0 = no error).
    ''' </summary>
    Private Function Erro(ByVal iNum As Integer, ByVal sMsg As String) As Integer
        UltimaMensagem = sMsg
        If sMsg <> "" Then AllLogFileMessages &= sMsg & vbNewLine
        Return iNum
    End Function

#End Region

End Class
