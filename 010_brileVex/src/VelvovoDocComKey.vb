' Holds a document key made of TipoDocumento, Serie, Numero and Ano, plus extra state exposed
' through read-write properties: Sector, Data, DirecaoMovimento and three Boolean flags. Equals
' compares only the four key fields, so two instances whose extra state differs still compare
' equal. The parameterized constructor fills exactly those key fields, and the rest must be
' assigned afterwards through the setters.
Imports evbeVia

Public Class VelvovoDocComKey
    Inherits Result

    Private mTipoDocumento As String = String.Empty
    Private mSector As String = String.Empty
    Private mSerie As String = String.Empty
    ''' <summary>
    ''' Assigning Nothing to an Integer or Boolean field gives that type's default value, so mNumero
    ''' and mAno start at 0 and the flags start at False.
    ''' </summary>
    Private mNumero As Integer = Nothing
    Private mAno As Integer = Nothing
    Private mFinaliza As Boolean = Nothing
    Private mImprime As Boolean = Nothing
    Private mDirecaoMovimento As String = String.Empty
    Private mData As String = String.Empty
    Private mGeraMovContabilisticos As Boolean = Nothing

    Public Sub New()

    End Sub
    ''' <summary>
    ''' Sector, Data, DirecaoMovimento and the flags keep their initial values here until they are
    ''' assigned through their properties.
    ''' </summary>
    Public Sub New(ByVal tpdoc As String, ByVal serie As String, ByVal numero As Integer, ByVal ano As Integer)
        mTipoDocumento = tpdoc
        mSerie = serie
        mNumero = numero
        mAno = ano
    End Sub
    ''' <summary>
    ''' For example, two keys built with ("X", "A", 12, 5) are equal even when one has Data or
    ''' Imprime set and the other does not.
    ''' </summary>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean

        ' TryCast gives Nothing for a null argument or for an object that is neither this type nor
        ' a subclass, and the next line turns that into False.
        Dim _obj As VelvovoDocComKey = TryCast(obj, VelvovoDocComKey)
        If _obj Is Nothing Then Return False
        ' The string fields are compared with the VB = operator, so case sensitivity follows the
        ' project's Option Compare setting.
        If _obj.mTipoDocumento = mTipoDocumento _
            AndAlso _obj.mSerie = mSerie _
            AndAlso _obj.mNumero = mNumero _
            AndAlso _obj.mAno = mAno Then
            Return True
        Else
            Return False
        End If

    End Function
    Public Property Data As String
        Get
            Return mData
        End Get
        Set(ByVal value As String)
            mData = value
        End Set
    End Property
    Public Property TipoDocumento As String
        Get
            Return mTipoDocumento
        End Get
        Set(ByVal Value As String)
            mTipoDocumento = Value
        End Set
    End Property
    Public Property Serie As String
        Get
            Return mSerie
        End Get
        Set(ByVal Value As String)
            mSerie = Value
        End Set
    End Property
    Public Property Numero As Integer
        Get
            Return mNumero
        End Get
        Set(ByVal Value As Integer)
            mNumero = Value
        End Set
    End Property
    Public Property Ano As Integer
        Get
            Return mAno
        End Get
        Set(ByVal Value As Integer)
            mAno = Value
        End Set
    End Property
    Public Property Sector As String
        Get
            Return mSector
        End Get
        Set(ByVal Value As String)
            mSector = Value
        End Set
    End Property
    Public Property Finaliza As Boolean
        Get
            Return mFinaliza
        End Get
        Set(ByVal Value As Boolean)
            mFinaliza = Value
        End Set
    End Property
    Public Property GeraMovContabilisticos As Boolean
        Get
            Return mGeraMovContabilisticos
        End Get
        Set(ByVal Value As Boolean)
            mGeraMovContabilisticos = Value
        End Set
    End Property

    Public Property Imprime As Boolean
        Get
            Return mImprime
        End Get
        Set(ByVal Value As Boolean)
            mImprime = Value
        End Set
    End Property

    ''' <summary>
    ''' The setter stores any string as given, and nothing here limits the values DirecaoMovimento
    ''' can take.
    ''' </summary>
    Public Property DirecaoMovimento As String
        Get
            Return mDirecaoMovimento
        End Get
        Set(ByVal Value As String)
            mDirecaoMovimento = Value
        End Set
    End Property
End Class
