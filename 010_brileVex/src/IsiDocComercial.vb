' Holds one commercial document in memory: a header, its lines, lot and serial-number rows, and
' keys of source and created documents. It also holds a result that starts as success with an
' empty message. The constructor creates every list, so only LotsNumSer starts as Nothing. Callers
' fill the lists through the read-only properties, which return the live lists, and can reorder
' the lines with Ordena.
Imports System.Data.SqlClient
Imports evbeVia

Public Class IsiDocComercial
    Private mRes As New evbeVia.Result(evbeVia.Result.EnumResultType.Sucesso, "")
    Private mHdr As IsiDocComHeader
    Private mLns As List(Of IsiDocComLine)
    Private mDocsOriginais As List(Of IsiDocComKey)
    Private mDocsCriados As List(Of IsiDocComKey)
    Private mLotNumSer As DataTable = Nothing
    Private mLotes As List(Of IsiLoteLinha)
    Private mNumerosSerie As List(Of IsiNumSerieLinha)

    Public Sub New()
        mHdr = New IsiDocComHeader
        mLns = New List(Of IsiDocComLine)
        mDocsOriginais = New List(Of IsiDocComKey)
        mDocsCriados = New List(Of IsiDocComKey)
        mLotes = New List(Of IsiLoteLinha)
        mNumerosSerie = New List(Of IsiNumSerieLinha)

        mLotNumSer = Nothing
    End Sub

    Property LotsNumSer As DataTable
        Set(ByVal value As DataTable)
            mLotNumSer = value
        End Set
        Get
            Return mLotNumSer
        End Get
    End Property
    ReadOnly Property Header As IsiDocComHeader
        Get
            Return mHdr
        End Get
    End Property

    ''' <summary>
    ''' Returns whichever list mLns currently holds, so after Ordena it is a different list from one
    ''' fetched earlier.
    ''' </summary>
    ReadOnly Property Lines As List(Of IsiDocComLine)
        Get
            Return mLns
        End Get
    End Property

    ReadOnly Property Lotes As List(Of IsiLoteLinha)
        Get
            Return mLotes
        End Get
    End Property

    ReadOnly Property NumerosSerie As List(Of IsiNumSerieLinha)
        Get
            Return mNumerosSerie
        End Get
    End Property

    ReadOnly Property DocsOriginais As List(Of IsiDocComKey)
        Get
            Return mDocsOriginais
        End Get
    End Property

    ReadOnly Property DocsCriados As List(Of IsiDocComKey)
        Get
            Return mDocsCriados
        End Get
    End Property


    ReadOnly Property Res As evbeVia.Result
        Get
            Return mRes
        End Get
    End Property
    Public Sub Ordena(por As String)
        If por = "NumeroOriginal" Then
        ElseIf por = "NumeroLinha" Then
            ' The sorted result replaces mLns, and OrderBy keeps lines with equal NumeroDaLinha in
            ' their existing order. Any other value of por leaves the lines unchanged.
            mLns = mLns.OrderBy(Function(x) x.NumeroDaLinha).ToList
        End If

    End Sub
End Class
