#Region " Options "

Option Explicit On
Option Strict On

#End Region 'Options

#Region " Imports "


#End Region 'Imports

#Region " Namespace Api "
#Region " Comentários "

' <COMMENT> begin
'
' *****************************************************************************************************************
' Operação my Code: isiSage100CSdkWrapper.VELVANO.SdkSolution.Teste
' *****************************************************************************************************************
'
' Para verificar se o método está corretamente ligado ao leitor é possível usar o avisador do Visual basic 6.
' Uma vez que este exemplo foi editado na VBA, sair do mesmo e usar o atalho F5.
'
' <EXAMPLE LANG="VB">
' '-- </COMMENT>
' Dim  lRet As SdkResult
' Private SdkInstance As Object
' Private Sub botaoEngrenagem_Click()
'
'   '-- eventualmente aqui colocar:
'   Form_Load
'
'   '-- Ligação ao dll.
'   Set SdkInstance = CreateObject("isiSage100CSdkWrapper.VELVANO.SdkSolution")
'
'   '## Start Execução
'   Set lRet = SdkInstance.Teste()
'
' End Sub
' '-- <COMMENT>
' </EXAMPLE>
'-- </COMMENT>




#End Region 'Comentários

#Region " Comandos "

''' <summary>
''' COM-visible class. The host binds by ProgId, as in the CreateObject example, and by these
''' GUIDs. Changing any of them breaks existing registrations until the class is registered
''' again.
''' </summary>
<ComClass(SdkSolution.ClassId, SdkSolution.InterfaceId, SdkSolution.EventsId)>
Public Class SdkSolution

#Region " IsiSageCSdkROI "

    ' --+---------------------------------------------------------------------------------------
    ' --| ROI (Repository of Interface) Isi -- CLASSE EXTERNAL ACESSIBLE FROM COM
    ' --+---------------------------------------------------------------------------------------
    Public Const ClassId As String = "cb925556-bb88-4300-94e6-a85e1402f2d8"
    ''' <summary>
    ''' InterfaceId and EventsId must stay distinct from ClassId and from each other.
    ''' </summary>
    Public Const InterfaceId As String = "a1574739-4c57-4ebf-b49b-65512cec56b3"
    Public Const EventsId As String = "a7fab879-cef4-49be-9ec4-82dec53b4e9e"

#End Region 'IsiSageCSdkROI

#Region " Member Variables "

    ' ----------------------------------------------------------------------
    ' @ Encapsular Execução de Comandos 
    ' @ SdkSolution sera a classe a qual o Sage100RegimeEspecial
    ' @ reconhecera para a execução dos métodos especificos aqui
    ' @ Declarados em Command_Sdk.vb, ou outros. 
    ' @ (está associada ao programa via ProgId)
    ' ----------------------------------------------------------------------
    Dim mCWConn As SolutionConnector

#End Region 'Member Variables

#Region " Constructor "

    ''' <summary>
    ''' COM creation needs a public parameterless constructor. Each SdkSolution has its own
    ''' connector, so parameters set through one instance are not seen by another.
    ''' </summary>
    Public Sub New()

        ' ----------------------------------------------------------------------
        ' @ Instanciar o objeto Connector que contem
        ' @ o método a ser executado. 
        ' ----------------------------------------------------------------------
        mCWConn = New SolutionConnector()

    End Sub

#End Region 'Constructor

#Region " Public Methods "

    ''' <summary>
    ''' Call this first on the same instance: the guide and return methods read FichConf from
    ''' the parameters stored here.
    ''' </summary>
    Public Function AppDefineParameters(pIn As SdkInAplicacao) As SdkResult

        AppDefineParameters = mCWConn.AppDefineParameters(pIn)

    End Function

    ''' <summary>
    ''' Currently returns success for every operation.
    ''' </summary>
    Public Function AppOnOperacao(pIn As SdkInAppOperacao) As SdkResult

        AppOnOperacao = mCWConn.AppOnOperacao(pIn)

    End Function


    ' --+-----------------------------------------------------------------------------------------------------
    ' --| GTA
    ' --| Documento : Guia de Transporte de Fornecedor
    ' --| OBS: Não se pode usar o GenericPut pelo facto de não ter chave de versão.
    ' --+-----------------------------------------------------------------------------------------------------
    Public Function AppOnGuiaTransporteFornecedor(pIn As SdkInGuiaTransporteFornecedor) As SdkOutGuiaTransporteFornecedor

        ' Pure delegation: errors come back inside the result object, not as a COM exception.
        AppOnGuiaTransporteFornecedor = mCWConn.AppOnGuiaTransporteFornecedor(pIn)

    End Function

    ' --+-----------------------------------------------------------------------------------------------------
    ' --| GTA
    ' --| Documento : Devolução da Guia de Transporte de Fornecedor
    ' --| OBS: Não se pode usar o GenericPut pelo facto de não ter chave de versão.
    ' --+-----------------------------------------------------------------------------------------------------
    Public Function AppOnDevolucaoGuiaTransporteFornecedor(pIn As SdkInDevGuiaTransporteFornecedor) As SdkOutDevGuiaTransporteFornecedor

        AppOnDevolucaoGuiaTransporteFornecedor = mCWConn.AppOnDevolucaoGuiaTransporteFornecedor(pIn)

    End Function

    ' ----------------------------------------------------------------------
    ' @ Testar ligação.
    ' ----------------------------------------------------------------------
    Public Function Teste() As SdkResult

        ' Touches no database and needs no prior AppDefineParameters, so it only checks the
        ' COM binding.
        Teste = mCWConn.Teste

    End Function

#End Region 'Public Methods

#Region " Private Methods "

#End Region 'Private Methods

End Class

#End Region 'Comandos
#End Region 'Namespace Api
