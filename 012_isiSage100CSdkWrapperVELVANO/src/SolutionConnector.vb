' Carries out the work behind the COM-facing calls. AppDefineParameters copies the host
' application's parameters into mAppParameters. Both guide handlers later read FichConf from that
' copy to build their document object, make sure the isi_DOCSCRIADOS table exists, and dispatch on
' Operacao to ExecutePut or ExecuteDelete. AppDefineParameters therefore has to be called first;
' without it mAppParameters is Nothing and the handlers end in an error result. Failures inside
' the handlers' Try blocks are turned into an error type and message on the returned object
' instead of propagating.
Imports System.Data.SqlClient

Imports isiGco2022S.DocumentosBi

#Region " Namespace isiSage100CSdkConnector "
Friend Class SolutionConnector

#Region " Variaveis Privadas "

    ''' <summary>
    ''' Created on the first AppDefineParameters call and reused afterwards; each call overwrites
    ''' all six copied fields, so the last call wins.
    ''' </summary>
    Private mAppParameters As SdkInAplicacao

#End Region 'Variaveis Privadas

#Region " Metodos Friend "

    ''' <summary>
    ''' Metodo chamado ao entrar na aplicação para inicializar parametros
    ''' </summary>
    ''' <param name="pIn"></param>
    ''' <returns></returns>
    Friend Function AppDefineParameters(pIn As SdkInAplicacao) As SdkResult

        Dim CrwResult As New SdkResult(SdkResult.EnumResultType.success)

        If IsNothing(mAppParameters) Then
            mAppParameters = New SdkInAplicacao
        End If

        ' pIn is read without a null check, so a Nothing argument throws here. Unlike in the guide
        ' handlers, that exception leaves this method.
        mAppParameters.EmpName = pIn.EmpName
        mAppParameters.EmpSigla = pIn.EmpSigla
        mAppParameters.FichConf = pIn.FichConf
        mAppParameters.UserLogin = pIn.UserLogin
        mAppParameters.UserName = pIn.UserName
        mAppParameters.WndPai = pIn.WndPai

        Return CrwResult

    End Function

    Friend Function AppOnOperacao(pIn As SdkInAppOperacao) As SdkResult

        Dim CrwResult As New SdkResult(SdkResult.EnumResultType.success)

        Select Case pIn.Operacao

            Case EnumOperacao.DocAntes
            Case EnumOperacao.DocDepois

        End Select


        Return CrwResult

    End Function

    ''' <summary>
    ''' Guia de Transporte de Fornecedor
    ''' </summary>
    ''' <param name="pIn">Documento de Transporte de Fornecedor</param>
    ''' <returns></returns>
    Friend Function AppOnGuiaTransporteFornecedor(pIn As SdkInGuiaTransporteFornecedor) As SdkOutGuiaTransporteFornecedor

        ' Built up front so the unsupported-operation branch and the Catch have an object to fill;
        ' a successful Put or Delete replaces it with the object the document class returns.
        Dim Result As New SdkOutGuiaTransporteFornecedor

        Try

            ' ----------------------------------------------------------------------------------------------------
            ' -- Integração isiGco
            ' ----------------------------------------------------------------------------------------------------
            Dim DocRecTransporte As New GuiaTransporteFornecedor(mAppParameters.FichConf)

            ' ----------------------------------------------------------------------------------------------------
            ' -- Cria tabela de criação de documentos se não existir.
            ' -- Esta tabela tem o objetivo de guardar documentos criados em origem.
            ' ----------------------------------------------------------------------------------------------------
            HelpDb.DocsCriadosCriarTabelaSeNaoExistir()

            ' ----------------------------------------------------------------------------------------------------
            ' -- Integração isiGco
            ' ----------------------------------------------------------------------------------------------------
            Select Case pIn.Operacao

                ' Only Put and Delete are handled. Any other Operacao value falls to Case Else and
                ' returns an error result without calling the document object.
                Case EnumOperacao.Put
                    Result = DocRecTransporte.ExecutePut(pIn)

                Case EnumOperacao.Delete
                    Result = DocRecTransporte.ExecuteDelete(pIn)

                Case Else
                    Result.Result.ResTipo = SdkResult.EnumResultType.error
                    Result.Result.ResMensagem = "A operação indicada não é suportada."

            End Select

        Catch ex As Exception

            ' Joins the exception message with one level of inner message when present. For
            ' example, an outer "Falha" with inner "Timeout" gives Falha, a newline, then Timeout;
            ' deeper inner exceptions are not included.
            Dim msg As String = ex.Message & vbNewLine
            If Not IsNothing(ex.InnerException) Then
                msg += ex.InnerException.Message
            End If

            Result.Result.ResTipo = SdkResult.EnumResultType.error
            Result.Result.ResMensagem = msg

        End Try

        Return Result

    End Function

    ''' <summary>
    ''' Same sequence as AppOnGuiaTransporteFornecedor, but with the DevGuiaTransporteFornecedor
    ''' document class: build from FichConf, ensure the table, dispatch Put or Delete, and convert
    ''' failures to an error result.
    ''' </summary>
    Friend Function AppOnDevolucaoGuiaTransporteFornecedor(pIn As SdkInDevGuiaTransporteFornecedor) As SdkOutDevGuiaTransporteFornecedor

        Dim Result As New SdkOutDevGuiaTransporteFornecedor

        Try

            ' ----------------------------------------------------------------------------------------------------
            ' -- Integração isiGco
            ' ----------------------------------------------------------------------------------------------------
            Dim DocRecTransporte As New DevGuiaTransporteFornecedor(mAppParameters.FichConf)

            ' ----------------------------------------------------------------------------------------------------
            ' -- Cria tabela de criação de documentos se não existir.
            ' -- Esta tabela tem o objetivo de guardar documentos criados em origem.
            ' ----------------------------------------------------------------------------------------------------
            HelpDb.DocsCriadosCriarTabelaSeNaoExistir()

            ' ----------------------------------------------------------------------------------------------------
            ' -- Integração isiGco
            ' ----------------------------------------------------------------------------------------------------
            Select Case pIn.Operacao

                Case EnumOperacao.Put
                    Result = DocRecTransporte.ExecutePut(pIn)

                Case EnumOperacao.Delete
                    Result = DocRecTransporte.ExecuteDelete(pIn)

                Case Else
                    Result.Result.ResTipo = SdkResult.EnumResultType.error
                    Result.Result.ResMensagem = "A operação indicada não é suportada."

            End Select

        Catch ex As Exception

            Dim msg As String = ex.Message & vbNewLine
            If Not IsNothing(ex.InnerException) Then
                msg += ex.InnerException.Message
            End If

            Result.Result.ResTipo = SdkResult.EnumResultType.error
            Result.Result.ResMensagem = msg

        End Try

        Return Result

    End Function


    ''' <summary>
    ''' Teste de DEbug para análise de ligação com sucesso.
    ''' </summary>
    ''' <returns></returns>
    Friend Function Teste() As SdkResult

        ' Returns a fixed success result without reading mAppParameters or the database, so it
        ' succeeds even before AppDefineParameters.
        Dim CrwResult As New SdkResult(SdkResult.EnumResultType.success, "O teste Correu bem!")

        Return CrwResult

    End Function


#End Region 'Metodos Friend

End Class
#End Region 'Membros isiSage100CSdkWrapper
