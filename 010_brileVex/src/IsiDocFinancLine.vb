''' <summary>
''' Carries the data of one line as mutable auto-implemented properties, with no methods, validation
''' or computation of its own. A new instance leaves every String as Nothing, every number as zero
''' and Alterado as False, so readers must handle unset text. Dates are held as plain strings and
''' are never parsed here. Amounts are Decimal apart from Cambio, a Double, and several come in
''' sibling forms with MB and CV suffixes. Nothing keeps those siblings consistent, so whoever fills
''' one must set the others.
''' </summary>
Public Class IsiDocFinancLine
    Property Alterado As Boolean
    Property Ano As Integer
    Property AnoDoLiquidado As Integer
    Property Banco As String
    Property Cambio As Double
    Property Comissao As Integer
    Property ComissaoVendedor As Decimal
    Property ContaResp As String
    Property ContaTerceiro As String
    Property DataDocumento As String
    Property DataPagamento As String
    Property DataVencimento As String
    Property Desconto As String
    Property MoedaDoPendente As String
    Property NumeroDeDias As Long
    Property NumeroDocumento As Long
    Property NumeroDocumentoLiq As Long
    Property NumeroLinha As Integer
    Property Presta As Integer
    Property RegimeIva As String
    Property RegimeIvaCaixa As Integer
    Property Sector As String
    Property SerieDocumento As String
    Property SerieDoLiquidado As String
    Property SinalContab As Integer
    Property Terceiro As String
    Property TipoContaTerceiro As Integer
    Property TipoDocumento As String
    Property TipoDocumentoLiq As String
    Property TipoSujeitoPassivo As Integer
    Property TipoTerceiro As Integer
    Property ValorDesconto As Decimal
    Property ValorDescontoCV As Decimal
    Property ValorDescontoMB As Decimal
    Property ValorOrigem As Decimal
    Property ValorPago As Decimal
    Property ValorPendente As Decimal
    Property ValorPendenteCV As Decimal
    Property ValorPendenteMB As Decimal
    Property ValorRemanescente As Decimal
    Property VDocContraValor As Decimal
    Property VDocMoedaBase As Decimal
    Property Vendedor As String
    Property VossoNumero As String
    Property VPagMoedaBase As Decimal
    Property VPagoContraValor As Decimal
    Property VRemContraValor As Decimal
    Property VRemMoedaBase As Decimal
End Class
