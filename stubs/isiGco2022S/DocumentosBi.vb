' Stand-in for the ERP SDK types (isiGco2022S.DocumentosBi) that the host passes to and gets back from
' 012_isiSage100CSdkWrapperVELVANO (SdkSolution). Plain data classes with only the members 012 uses,
' written from 012's callers.

Namespace DocumentosBi

#Region " Enumerados "

    ''' <summary>
    ''' Operação pedida pelo anfitrião.
    ''' </summary>
    Public Enum EnumOperacao
        DocAntes
        DocDepois
        Put
        Delete
    End Enum

#End Region

#Region " Resultado "

    Public Class SdkResult

        Public Enum EnumResultType
            success
            [error]
        End Enum

        Public Property ResTipo As EnumResultType
        Public Property ResMensagem As String = String.Empty

        Public Sub New(Tipo As EnumResultType)
            ResTipo = Tipo
        End Sub

        Public Sub New(Tipo As EnumResultType, Mensagem As String)
            ResTipo = Tipo
            ResMensagem = Mensagem
        End Sub

    End Class

#End Region

#Region " Aplicação "

    Public Class SdkInAplicacao
        Public Property EmpName As String
        Public Property EmpSigla As String
        Public Property FichConf As String
        Public Property UserLogin As String
        Public Property UserName As String
        Public Property WndPai As Integer
    End Class

    Public Class SdkInAppOperacao
        Public Property Operacao As EnumOperacao
    End Class

#End Region

#Region " Documentos "

    ''' <summary>
    ''' Chave de um documento: tipo, série, número e ano.
    ''' </summary>
    Public Class SdkChaveDocumento
        Public Property TipoDoc As String = String.Empty
        Public Property Serie As String = String.Empty
        Public Property NumDoc As Long
        Public Property Ano As Long
    End Class

    ''' <summary>
    ''' Guia de transporte de fornecedor a tratar.
    ''' </summary>
    Public Class SdkInGuiaTransporteFornecedor
        Inherits SdkChaveDocumento
        Public Property Operacao As EnumOperacao
    End Class

    ''' <summary>
    ''' Resultado (sucesso por defeito) e documentos de consumo e de entrada de produção criados.
    ''' </summary>
    Public Class SdkOutGuiaTransporteFornecedor
        Public Property Result As New SdkResult(SdkResult.EnumResultType.success)
        Public Property Consumo As New SdkChaveDocumento
        Public Property EntProducao As New SdkChaveDocumento
    End Class

    ''' <summary>
    ''' Devolução da guia de transporte de fornecedor a tratar.
    ''' </summary>
    Public Class SdkInDevGuiaTransporteFornecedor
        Inherits SdkChaveDocumento
        Public Property Operacao As EnumOperacao
    End Class

    ''' <summary>
    ''' Resultado (sucesso por defeito) e documento de transferência criado.
    ''' </summary>
    Public Class SdkOutDevGuiaTransporteFornecedor
        Public Property Result As New SdkResult(SdkResult.EnumResultType.success)
        Public Property Transf As New SdkChaveDocumento
    End Class

#End Region

End Namespace
