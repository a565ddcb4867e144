''' <summary>
''' Holds the header fields of a financial document as auto-implemented properties with no logic,
''' validation or computed values, so every rule about their values is kept wherever instances are
''' filled or read.
''' </summary>
Public Class VelvovoDocFinancHeader
	Public Property AgenciaEmpresa As String
	Public Property AgenciaVossaConta As String
	''' <summary>
	''' As a Boolean this starts False on a new instance, and nothing in the class sets it when
	''' other properties change.
	''' </summary>
	Public Property Alterado As Boolean
	Public Property Ano As Integer
	Public Property AreaGestao As Integer
	Public Property ATCUD As String
	Public Property Banco As String
	Public Property BancoEmpresa As String
	Public Property BIC As String
	''' <summary>
	''' Cambio is a Double while amounts such as DiferencaCambial are Decimal, so combining them
	''' needs a conversion that can lose precision; for example, 0.1 stored as a Double is not
	''' exactly 0.1.
	''' </summary>
	Public Property Cambio As Double
	Public Property CarteiraDestino As Integer
	Public Property CarteiraOrigem As Integer
	Public Property Comiss As Integer
	Public Property ContaBncEmpresa As String
	Public Property Contacto As String
	Public Property ContactoCobranca As String
	Public Property ContaTesouraria As String
	''' <summary>
	''' Data and the other date and time fields (DataValor, Hora, SystemEntryDate, PaymentStatusDate
	''' and others) are plain strings, so their format is never checked and comparing them compares
	''' text, not points in time.
	''' </summary>
	Public Property Data As String
	Public Property DataMvBanco As String
	Public Property DataValor As String
	Public Property DataVossoDocumento As String
	Public Property Diario As String
	Public Property DiferencaCambial As Decimal
	Public Property DiferencasDeArred As Decimal
	Public Property Hora As String
	Public Property IBAN As String
	Public Property Integrac As String
	Public Property LigacaoCtb As Integer
	Public Property Livre As Long
	Public Property ModoDePagamento As String
	Public Property Moeda As String
	Public Property MotivoAnulacao As String
	Public Property NaoVencidos As Long
	Public Property Natconta As Integer
	Public Property NoDocBancario As String
	Public Property NodocMvBnc As Long
	Public Property NomeTerceiro As String
	Public Property NumeroDiario As Long
	Public Property NumeroDocumento As Long
	Public Property NumeroVias As Integer
	Public Property Observacoes As String
	Public Property OperadorAlteracao As String
	Public Property OperadorCriacao As String
	Public Property OrigemAlteracao As String
	Public Property OrigemCriacao As String
	Public Property PaymentStatusDate As String
	Public Property Plafond As Decimal
	Public Property PracaBanco As String
	Public Property QRCodeText As String
	Public Property RefExterna As String
	Public Property RegimeIva As String
	Public Property RegimeIvaCaixa As Integer
	Public Property Sector As String
	Public Property Serie As String
	Public Property SerieMvBnc As String
	Public Property SinalContab As Integer
	Public Property SystemEntryDate As String
	Public Property Telefone As String
	Public Property TelefoneCobranca As String
	Public Property Terceiro As String
	Public Property Tipo As Integer
	Public Property TipoDocumento As String
	Public Property TipoTerceiro As Integer
	Public Property Titulados As Long
	Public Property TpDocMvBnc As String
	Public Property Tpfstc As Integer
	Public Property Tpoper As Integer
	Public Property ValorDesconto As Decimal
	Public Property ValorRegularizado As Decimal
	''' <summary>
	''' The Base1 to Base4 and Iva1 to Iva4 amounts are independent numbered slots; the class
	''' neither sums them into ValorRegularizado nor checks that they agree.
	''' </summary>
	Public Property ValorRegularizadoBase1 As Decimal
	Public Property ValorRegularizadoBase2 As Decimal
	Public Property ValorRegularizadoBase3 As Decimal
	Public Property ValorRegularizadoBase4 As Decimal
	Public Property ValorRegularizadoIva1 As Decimal
	Public Property ValorRegularizadoIva2 As Decimal
	Public Property ValorRegularizadoIva3 As Decimal
	Public Property ValorRegularizadoIva4 As Decimal
	Public Property VContaBanco As String
	Public Property Vencidos As Long
	Public Property VossoNumero As String
	Public Property VRegContraValor As Decimal
	''' <summary>
	''' Numeric properties start at zero and string properties at Nothing, so a string that was
	''' never set must be checked for Nothing before use.
	''' </summary>
	Public Property VRegMoedaBase As Decimal
End Class
