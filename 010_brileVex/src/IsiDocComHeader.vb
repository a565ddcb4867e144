''' <summary>
''' Holds the header values of one document as auto-implemented properties, with no methods,
''' validation or events. Every value is read and written directly by callers, and nothing in the
''' class keeps fields consistent with each other. Most strings start as String.Empty, numbers as 0
''' and flags as False, so a newly constructed header needs no null checks except where noted below.
''' Dates, times and codes kept as text are stored verbatim, so any format rule belongs to the code
''' that fills or reads them.
''' </summary>
Public Class IsiDocComHeader
    Public Property ExternalId As String = String.Empty
    Public Property Alterado As Boolean = False
    ''' <summary>
    ''' Amounts are Double, which is binary floating point: 0.1 + 0.2 does not equal 0.3 exactly, so
    ''' totals built from these fields should be rounded before they are compared.
    ''' </summary>
    Public Property Abatimentos As Double = 0
    Public Property Ano As Integer = 0
    Public Property BlNotasTerceiro As String = String.Empty
    Public Property CodigoPostalDescarga As String = String.Empty
    ''' <summary>
    ''' Dates and hours in this class are plain strings, so comparing or sorting them compares text
    ''' unless the caller parses them first.
    ''' </summary>
    Public Property Data As String = String.Empty
    Public Property DataAprovacao As String = String.Empty
    Public Property DataCarga As String = String.Empty
    Public Property DataDescarga As String = String.Empty
    Public Property DescontoCabecalho As Double = 0
    Public Property DescontoCabValor As Double = 0
    Public Property DocRefNumberCodeOriginal As Integer = 0
    Public Property DocRefNumberOriginal As String = 0
    Public Property EncAprovada As Integer = 0
    Public Property Finaliza As Boolean = False
    Public Property HoraCarga As String = String.Empty
    Public Property HoraDescarga As String = String.Empty
    Public Property IVAIncluido As Integer = 0
    Public Property LocalCarga As String = String.Empty
    Public Property LocalDescarga As String = String.Empty
    Public Property Matricula As String = String.Empty
    Public Property MatriculaReboque As String = String.Empty
    Public Property MeioDeTransporte As String = String.Empty
    Public Property ModoDePagamento As String = String.Empty
    Public Property PrazoPagamento As String = String.Empty
    Public Property ModoExpedicao As String = String.Empty
    Public Property Moeda As String = String.Empty
    ''' <summary>
    ''' The only numeric property that starts at 1 instead of 0, so a header whose rate is never set
    ''' carries 1.
    ''' </summary>
    Public Property Cambio As Double = 1
    Public Property MoradaDescarga As String = String.Empty
    Public Property MotivoAnulacao As String = String.Empty
    ''' <summary>
    ''' NossoNoDocumento is a Long, while VossoNoDocumento further down is a String, so the two
    ''' numbers cannot be assigned to each other without conversion.
    ''' </summary>
    Public Property NossoNoDocumento As Long = 0
    Public Property NumeroContribuinte As String = String.Empty
    Public Property OndeCobrar As String = String.Empty
    Public Property OndeEntregarDoc As String = String.Empty
    Public Property OndeEnviarDoc As String = String.Empty
    Public Property Observacoes As String = String.Empty
    ''' <summary>
    ''' Starts at the NaoAplicavel member of the BaseXGCOApi.NextOrigemDocumento enumeration rather
    ''' than at the enumeration's zero value.
    ''' </summary>
    Public Property Origem As BaseXGCOApi.NextOrigemDocumento = BaseXGCOApi.NextOrigemDocumento.NaoAplicavel
    Public Property Pais As String = String.Empty
    Public Property PaisDescarga As String = String.Empty
    Public Property Processo As String = String.Empty
    Public Property RegimeIva As String = String.Empty
    Public Property Sector As String = String.Empty
    Public Property Serie As String = String.Empty
    Public Property Terceiro As String = String.Empty
    Public Property TipoDocumento As String = String.Empty
    ''' <summary>
    ''' The only string property initialised with a non-empty literal, so a new header already has
    ''' "S" here.
    ''' </summary>
    Public Property TipoMovimento As String = "S"
    Public Property TipoPreco As Integer = 0
    ''' <summary>
    ''' Has no initializer, but as an Integer it still starts at 0 like the other numeric fields.
    ''' </summary>
    Public Property TipoTerceiro As Integer
    Public Property Vendedor As String = String.Empty
    Public Property VossoNoDocumento As String = String.Empty
    Public Property NumeracaoExterna As Boolean = False
    Public Property SystemEntryDate As String = String.Empty
    Public Property CriouDocumento As Boolean = False
    Public Property GeraMovContabilistico As Boolean = False
    Public Property CriouDocContabilistico As Boolean = False
    Public Property ModeloImpressao As String = String.Empty
    ''' <summary>
    ''' The only Boolean that defaults to True, so callers must set it to False explicitly to switch
    ''' it off.
    ''' </summary>
    Public Property SaidaDeStock As Boolean = True
    Public Property Imprime As Boolean = False
    Public Property DocReference As String = String.Empty
    Public Property Reason As String = String.Empty
    ''' <summary>
    ''' This String property and the Integer DocRefNumberCodeOriginal are separate properties with
    ''' separate storage. Setting one never changes the other, and the same holds for
    ''' DOCREFNUMBER_ORIGINAL and DocRefNumberOriginal.
    ''' </summary>
    Public Property DOCREFNUMBERCODE_ORIGINAL As String = String.Empty
    Public Property DOCREFNUMBER_ORIGINAL As String = String.Empty
    Public Property FEGLNEMPRESA As String = String.Empty
    Public Property FEIDDEPTERCEIRO As String = String.Empty
    Public Property FETPDOCOUTRO As String = String.Empty
    Public Property DTPRESTACAO As String = String.Empty
    ''' <summary>
    ''' The SAF-T values have no initializers, so the flag starts False and the three totals start
    ''' at 0.
    ''' </summary>
    Public Property SaftAjustaTotais As Boolean
    ''' <summary>
    ''' Unlike the other strings, this one starts as Nothing, so code that reads it before it is set
    ''' must handle a null reference.
    ''' </summary>
    Public Property SaftInvoiceStatus As String
    Public Property SaftDocTotTaxPayable As Double
    Public Property SaftDocTotNetTotal As Double
    Public Property SaftDocTotGrossTotal As Double
    Public Property HashControl As String = String.Empty
    ''' <summary>
    ''' An Integer, while HashControl and HashSign are strings.
    ''' </summary>
    Public Property HashCertificate As Integer = 0
    Public Property HashSign As String = String.Empty
    Public Property InvoiceNo As String = String.Empty
    Public Property UseSimpleInsert As Boolean = False
    Public Property CodigoPostalVD As String = String.Empty
    Public Property Convertido As Boolean = False
    Public Property LocalidadeVD As String = String.Empty
    Public Property MoradaVD As String = String.Empty
    Public Property MoradaVD2 As String = String.Empty
    Public Property NomeVD As String = String.Empty
    ''' <summary>
    ''' The Ro_ values are independent settable fields that nothing in the class computes. If a
    ''' total such as Ro_TotalIva has to match Ro_TotalIva1 through Ro_TotalIva4, the code that
    ''' fills the header must ensure it.
    ''' </summary>
    Public Property Ro_AT_DOC_STATUS As Integer = 0
    Public Property Ro_ATCUD As String = String.Empty
    Public Property Ro_ATDocCodeID As String = String.Empty
    Public Property Ro_ATReturnCodeType As Integer = 0
    Public Property Ro_ATReturnError As String = String.Empty
    ''' <summary>
    ''' Bases come in four numbered groups, each with a plain, an Adiantamentos and an Original
    ''' value. The tax totals below pair each of TotalIva1 to TotalIva4 with an Original value.
    ''' </summary>
    Public Property Ro_Base1 As Double = 0
    Public Property Ro_Base1Adiantamentos As Double = 0
    Public Property Ro_Base1Original As Double = 0
    Public Property Ro_Base2 As Double = 0
    Public Property Ro_Base2Adiantamentos As Double = 0
    Public Property Ro_Base2Original As Double = 0
    Public Property Ro_Base3 As Double = 0
    Public Property Ro_Base3Adiantamentos As Double = 0
    Public Property Ro_Base3Original As Double = 0
    Public Property Ro_Base4 As Double = 0
    Public Property Ro_Base4Adiantamentos As Double = 0
    Public Property Ro_Base4Original As Double = 0
    Public Property Ro_DescontoFinanceiro As Double = 0
    Public Property Ro_DescontoLinhas As Double = 0
    Public Property Ro_DescontoPagamento As String = String.Empty
    Public Property Ro_DescontoValor As Double = 0
    Public Property Ro_DescontoValorTotal As Double = 0
    Public Property Ro_DescvalorOriginal As Double = 0
    Public Property Ro_TotalComissao As Double = 0
    Public Property Ro_TotalDescriptores As Double = 0
    Public Property Ro_TotalDocOri As Double = 0
    Public Property Ro_TotalDocumento As Double = 0
    Public Property Ro_TotalEcopneus As Double = 0
    Public Property Ro_TotalEmbalagens As Double = 0
    Public Property Ro_TotalEncargos As Double = 0
    Public Property Ro_TotalIva As Double = 0
    Public Property Ro_TotalIva1 As Double = 0
    Public Property Ro_TotalIva1Original As Double = 0
    Public Property Ro_TotalIva2 As Double = 0
    Public Property Ro_TotalIva2Original As Double = 0
    Public Property Ro_TotalIva3 As Double = 0
    Public Property Ro_TotalIva3Original As Double = 0
    Public Property Ro_TotalIva4 As Double = 0
    Public Property Ro_TotalIva4Original As Double = 0
    Public Property Ro_TotalLinhasDoc As Double = 0
    Public Property Ro_TotalMbOriginal As Double = 0
    Public Property Ro_TotalMercadoria As Double = 0
    Public Property Ro_TotalMercOri As Double = 0
    Public Property Ro_TotalOutros As Double = 0
    Public Property Ro_TotalOutros2 As Double = 0
    Public Property Ro_TotalOutrosOri As Double = 0
    Public Property Ro_TotalPilhas As Double = 0
    Public Property Ro_TotalReee As Double = 0
    Public Property Ro_TotalRetencao As Double = 0

End Class
