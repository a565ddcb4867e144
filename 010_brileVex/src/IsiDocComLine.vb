''' <summary>
''' Holds one commercial document line as a set of settable properties with default values, and
''' copies itself through Clone. Apart from the initializers and Clone, every member is a plain
''' auto-property with no checks. A copy made by Clone keeps the source's UniqueID and Linha, so
''' both objects point to the same lot and serial-number rows.
''' </summary>
Public Class IsiDocComLine



  Public Property Armazem As String = String.Empty
  Public Property Artigo As String = String.Empty
  Public Property CentroCusto As String = String.Empty
  Public Property Desconto As String = String.Empty

  Public Property DescontoValor As Double = 0

  Public Property Descricao As String = String.Empty
  ''' <summary>
  ''' Data de movimentação de stock a usar no cabeçalho de ficheiros de transporte.
  ''' </summary>
  Public Property DataMovStock As String = String.Empty

  Public Property Estado As Integer = 0

  Public Property UseDefaultDescricao As Boolean = False

  ''' <summary>
  ''' UseQuantidadeZero is the only flag that starts as True; every other Boolean here starts as
  ''' False.
  ''' </summary>
  Public Property UseQuantidadeZero As Boolean = True

  ''' <summary>
  ''' Factor starts at 1, while every other numeric property starts at 0, so a line whose factor is
  ''' never set keeps a neutral factor of one.
  ''' </summary>
  Public Property Factor As Double = 1

  Public Property LinhaOriginal As Integer = 0

  Public Property LinhaRelacionada As Integer = 0

  Public Property NumeroDaLinha As Integer = 0

  Public Property NumeroDaLinhaIns As Integer = 0

  Public Property NumeroOriginal As Long = 0

  Public Property OrLinha As Long = 0

  Public Property OrDoc As String = String.Empty

  Public Property OrAno As Integer = 0

  Public Property OrNum As Long = 0

  Public Property OrSerie As String = String.Empty

  Public Property PrecoUnitario As Double = 0

  Public Property UseDefaultPrecoUnitario As Boolean = False

  Public Property UseDefaultPCMporArmazem As Boolean = False

  Public Property Quantidade As Double = 0
  Public Property QuantidadeOriginal As Double = 0

  Public Property QuantidadeCopia As Double = 0

  Public Property QuantidadeNecessaria As Double = 0

  Public Property QuantidadeSatisfeita As Double = 0

  Public Property ArmazemSatisfacao As String = String.Empty

  Public Property TaxaRetencao As Double = 0

  Public Property ValorRetencao As Double = 0

  Public Property TaxaDesconto As Double = 0

  Public Property UseDefaultDesconto As Boolean = False

  Public Property TaxaIva As Double = 0

  Public Property UseDefaultTaxaIva As Boolean = False

  Public Property TipoDeLinha As Integer = 0

  Public Property Unidade As String = String.Empty

  Public Property UseDefaultUnidade As Boolean = False

  Public Property ValorDescontoLinha As Double = 0

  Public Property Vendedor As String = String.Empty

  Public Property NossoLote As String = String.Empty
  Public Property VossoLote As String = String.Empty
  Public Property DataValidadeLote As String = String.Empty


  Public Property NumeroSerie As String = String.Empty


  Public Property MotivoIsencao As String = String.Empty

  Public Property LinhaDeContagem As Integer = 0

  Public Property EcotaxaProcessada As Boolean = False

  ''' <summary>
  ''' These three strings have no initializer, so a new line holds Nothing in them rather than
  ''' String.Empty. Code that reads them must handle Nothing as well as an empty string.
  ''' </summary>
  Public Property LanlaniaComRolo As String
  Public Property LanlaniaComLocal As String
  Public Property LanlaniaComLocalDest As String


  Public Property StkUnEmbalagem As String = String.Empty
  Public Property StkUnTransporte As String = String.Empty
  Public Property StkFactorEmb As Double = 0
  Public Property StkFactorTrp As Double = 0
  Public Property StkArm As Double = 0

  Public Property StkCtrlStock As Integer = 0

  Public Property StkArtOuDesc As Integer = 0

  Public Property InvGeraMovim As Boolean = False

  Public Property InvMensagem As String = String.Empty

  Public Property IdLinhaPicagem As Integer = 0

  ''' <summary>
  ''' Linha ties the line to its rows in IsiDocComercial.Lotes, UniqueID to its rows in NumerosSerie.
  ''' </summary>
  Public Property Linha As Integer = 0
  ''' <summary>
  ''' Each construction draws a fresh GUID string, so separately created lines never share an
  ''' identifier. Clone does not run a constructor, so a copy keeps the source's value.
  ''' </summary>
  Public Property UniqueID As String = Guid.NewGuid().ToString()
  Public Property UseValoresDocOriginal As Boolean = False

  Public Function Clone() As VelvovoDocComLine


    ' MemberwiseClone copies each field value as it stands. Because strings are immutable, later
    ' assignments on the copy leave the source line unchanged.
    Dim c As VelvovoDocComLine = Me.MemberwiseClone() ' shallow copy

    Return c

  End Function

End Class
