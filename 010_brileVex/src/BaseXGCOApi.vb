' Wraps a late-bound COM business-management API whose library is picked from mVersao, and reports
' each outcome through the shared mResult that Estado returns. Set VersaoGestaoEmpresarial and
' ApiDebug first, then call Inicializar: it creates and logs in the base object, trying the
' fallback credentials if the first login fails, and then creates the application-parameters
' object. Document helpers allocate fresh COM objects through GenericCreateApiObject, run their
' Ler, Validar, Inserir, Finalizar, Alterar or Remover calls, and release them. Terminar, also
' reached through Dispose, releases both long-lived objects. The Semaforo functions lock a file in
' the log folder so that separate processes can take turns.
Imports evbeVia
Imports evbeVia.Result
Imports System.Xml.Linq
Imports System.Threading
Imports System.IO

Public Class BaseXGCOApi
    Implements IDisposable

#Region "CONSTANTES"
    Private Const cSageAPINameV1 As String = "SageApiNextPlus"
    Private Const cSageAPINameV2 As String = "SAGENGCOAPI"
    Private Const cSageAPINameV2016 As String = "SAGEBGCOAPI10"
    Private Const cSageAPINameV100C As String = "SAGE1GCOAPI10"
    Private Const cSageAPINameV100C2022 As String = "SAGE1GCOAPI30"
    Private Const cSageAPINameV100C2240 As String = "SAGE1GCOAPI40"

    ''' <summary>
    ''' File name appended to the log folder in Inicializar to form mFileName, the shared lock file
    ''' used by the Semaforo functions.
    ''' </summary>
    Private Const cFileName As String = "velvovoNxtTransito.VELVOVO"
#End Region

#Region "VARIÁVEIS"
    Private mFileName As String = ""
    ''' <summary>
    ''' VB file number opened by Semaforo_SetRed and closed by Semaforo_SetGreen or Semaforo_Close,
    ''' so these calls must run in pairs on the same instance.
    ''' </summary>
    Private mFileHndl As Integer
    ''' <summary>
    ''' Long-lived base API object, set only while initialized; it and mNxtParAplicacao are released
    ''' together in Terminar.
    ''' </summary>
    Private mNxtApi As Object = Nothing
    Private mNxtParAplicacao As Object = Nothing
    ''' <summary>
    ''' True only after both the base object and the parameters object were created and the login
    ''' succeeded; Inicializar and Terminar both check it first.
    ''' </summary>
    Private mInitialized As Boolean = False
    Private disposed As Boolean = False
    Private mPercNxtLog As String = ""
    ''' <summary>
    ''' Outcome of the last operation. ClearResult resets it at the start of most methods, and
    ''' nested helpers such as AlocarComObject reset it again, so it reflects the innermost call
    ''' that last wrote to it.
    ''' </summary>
    Private mResult As Result = New Result(EnumResultType.Sucess)
    ''' <summary>
    ''' Chooses the COM library in GenericCreateApiObject and the diagnostics file in
    ''' LoadNextErrorFromDiagnostico; with no setter call the business edition is used.
    ''' </summary>
    Private mVersao As VersoesGestaoEmpresarial = VersoesGestaoEmpresarial.GE_BUSINESS
#End Region

#Region "Enumerados"

	''' <summary>
	''' Identifica a versão da Gestão Empresarial
	''' </summary>
	Public Enum VersoesGestaoEmpresarial
        ''' <summary>
        ''' These five members take the values 0 to 4 in order, and the aliases below share them, so
        ''' Select Case on mVersao matches an alias as its base version.
        ''' </summary>
        GE_Next
        GE_BUSINESS
        GE_CEM
        GE_CEM2022
        GE_CEM2022_40
        ' Names the programs pass; each is one of the versions above. All programs read the
        ' "Api 100C" settings, so each is a 100C version: 2022 names take the 2022 library (vg130c:
        ' SAGE1GCOAPI30), 2023 takes the 40 library, the others the first one.
        Motor00 = GE_CEM
        Sage_100C = GE_CEM
        VSAGE100c = GE_CEM
        GCP = GE_CEM
        GCP_2020_R2 = GE_CEM
        VersaoC = GE_CEM
        PRIMAVERA2022S = GE_CEM2022
        SGE2022 = GE_CEM2022
        vg130c = GE_CEM2022
        XGestaoComercialSql2022S = GE_CEM2022
        S2023 = GE_CEM2022_40
    End Enum


	''' <summary>
	''' Origem Documento
	''' </summary>
	Public Enum NextOrigemDocumento
        ''' <summary>
        ''' Values 0 to 3 in order; DocComercialFinalizar receives one of them as an Integer and
        ''' assigns it to the document's Origem.
        ''' </summary>
        NaoIndicado
        NaoAplicavel
        Finalizado
        Preparacao
        ' Names the programs pass. Those that go with external numbering mean Finalizado, the
        ' others Preparacao, as InsertFromIsiDoc decides for certified documents.
        EXTERNA = Finalizado
        Integracao = Finalizado
        Integrado = Finalizado
        NORMAL = Preparacao
        PREVISTA = Preparacao
        Manual = Preparacao
        Conta_Corrente = Preparacao
        OutroModulo = Preparacao
        UserInput = Preparacao
        _GCM_ORIGEM_COMPRAS = Preparacao
    End Enum

	''' <summary>
	''' Tipo de Linha Documento
	''' </summary>
	Public Enum NextTiposLinha
        Movimento = 1
        Despesa = 2
        Abatimento = 3
        Informativo = 4
    End Enum

    Public Enum NextTiposPrecos
        tpDefault = 0
        tpUltimaEntrada
        tpCustoMedioFixo
        tpStandard
        tpManual
        tpFichaComposicao
        tpCustoMedioFlutuante
    End Enum

    ' The names 012 uses for NextTiposLinha and NextTiposPrecos.
    Public Enum NextTipoDeLinha
        ''' <summary>
        ''' Aliases carry the same numbers, so Produto is 1 and Comentario is 4, the same as
        ''' Movimento and Informativo.
        ''' </summary>
        Produto = NextTiposLinha.Movimento
        Comentario = NextTiposLinha.Informativo
    End Enum

    Public Enum TiposPreco
        VendaNIva = NextTiposPrecos.tpDefault
    End Enum

#End Region

#Region "Destrutor"
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        If disposed Then Exit Sub

        ' Only the Dispose() path passes True, and the disposed flag stops a second Terminar on
        ' repeated Dispose calls.
        If disposing Then
            'free managed-objects
            Terminar()

        Else
            'free unmanaged objects
        End If
        disposed = True
    End Sub

    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

    ''' <summary>
    ''' Read on every object allocation, so change it before Inicializar; a later change makes new
    ''' objects come from a different library than the base object.
    ''' </summary>
    Public Property VersaoGestaoEmpresarial As VersoesGestaoEmpresarial
        Get
            Return mVersao
        End Get
        Set(value As VersoesGestaoEmpresarial)
            mVersao = value
        End Set
    End Property


#Region "Propriedades para debug"
	''' <summary>
	''' objeto para logs por parte da aplicação.
	''' </summary>
	Private mSysLog As evbeVia.Logger = Nothing
    Private mSysLogId As String = String.Empty
    Private mSysLogWrite As Boolean = False
    ''' <summary>
    ''' Until this is called mSysLog stays Nothing and DocComercialFinalizar writes no log entries;
    ''' the debug flag is passed as the third argument of each WriteEntry.
    ''' </summary>
    Public Sub DefineSysLog(lg As evbeVia.Logger, id As String, debug As Boolean)
        mSysLog = lg
        mSysLogId = id
        mSysLogWrite = debug
    End Sub

    Private mApiDebug As Boolean = False
    ''' <summary>
    ''' Copied to the base object's Api_Debug only inside Inicializar, so it must be set beforehand
    ''' to take effect.
    ''' </summary>
    Public Property ApiDebug() As Boolean
        Get
            Return mApiDebug
        End Get
        Set(ByVal value As Boolean)
            mApiDebug = value
        End Set
    End Property

#End Region

#Region "Propriedades"

    ''' <summary>
    ''' Late-bound read on mNxtParAplicacao, which is Nothing until Inicializar succeeds, so calling
    ''' this earlier raises an exception.
    ''' </summary>
    Public ReadOnly Property ParAplMoedaNacional() As String
        Get
            Return mNxtParAplicacao.MoedaNacional
        End Get
    End Property

    Public ReadOnly Property ParAplRegIvaNacional() As String
        Get
            Return mNxtParAplicacao.RegIvaNacional
        End Get
    End Property

#End Region

#Region "FUNÇÕES PUBLICAS"

    ''' <summary>
    ''' Returns the result and also stores it in mResult. On success the instance is initialized and
    ''' the login used is named in the message. On failure every object created here is released and
    ''' mInitialized stays False, so Inicializar can be called again.
    ''' </summary>
    Public Function Inicializar(sPercWin As String, sFlLog As String, sEmp As String, sLogin As String, sPassword As String,
                                sLoginAlt As String, sPasswordAlt As String) As Result

        Dim iError As Long = 0
        Dim sErrorTxt As String = String.Empty
        Dim res As New Result

        ' Limpar resultado
        ClearResult()

        ' A second call does not log in again; it returns a Warning and leaves the current session
        ' untouched.
        If mInitialized = True Then
            res.Tipo = EnumResultType.Warning
            res.Mensagem = "BaseXGCOApi::Inicializar: Api já instanciada."
            mResult = res
            Return res
        End If

        ' Define nome de ficheiro para contolo de acessos simultaneos
        mFileName = sFlLog
        ' This avoids a doubled separator. "Logs" and "Logs\" both become
        ' "Logs\velvovoNxtTransito.VELVOVO".
        If Right(mFileName, 1) = "\" Then
            mFileName = mFileName + cFileName
        Else
            mFileName = mFileName + "\velvovoNxtTransito.VELVOVO"
        End If

        mPercNxtLog = sFlLog

        ' Alocar objecto API NOVO
        mNxtApi = GenericCreateApiObject("SageNGCOApi.BaseNext")

        ' When creation fails, GenericCreateApiObject has already written the reason to mResult,
        ' and the Else branch below copies it into res.
        If Not (IsNothing(mNxtApi)) Then

            ' Inicialir API
            mNxtApi.PercLOG = sFlLog
            mNxtApi.PercIni = sPercWin
            mNxtApi.Empresa = sEmp
            mNxtApi.Login = sLogin
            mNxtApi.Password = sPassword
            mNxtApi.Api_Debug = mApiDebug

            Dim iRet As Long = mNxtApi.Iniciar()

            If iRet = 0 Then
                res.Tipo = EnumResultType.Sucess
                res.Mensagem = "BaseXGCOApi::Inicializar. OK 1ª tentativa : para o utilizador " + sLogin + " na empresa " + sEmp
            Else

                ' The alternate credentials are tried only when sLoginAlt is non-empty. Example: a
                ' first Iniciar returning nonzero with sLoginAlt "" goes straight to reading the
                ' diagnostics file and returns the first-attempt error.
                If sLoginAlt <> "" Then
                    ' Inicialir API
                    mNxtApi.PercLOG = sFlLog
                    mNxtApi.PercIni = sPercWin
                    mNxtApi.Empresa = sEmp
                    mNxtApi.Login = sLoginAlt
                    mNxtApi.Password = sPasswordAlt
                    mNxtApi.Api_Debug = mApiDebug

                    iRet = mNxtApi.Iniciar()
                    If iRet = 0 Then
                        res.Tipo = EnumResultType.Sucess
                        res.Mensagem = "BaseXGCOApi::Inicializar. OK 2ª tentativa : para o utilizador " + sLoginAlt + " na empresa " + sEmp
                    Else
                        ' Ler erro do ficheiro Log diagnósticos
                        LoadNextErrorFromDiagnostico(iError, sErrorTxt)
                        res.Tipo = EnumResultType.Error
                        res.Mensagem = "BaseXGCOApi::Inicializar. Erro na 2ª tentativa : para o utilizador " + sLoginAlt + " na empresa " + sEmp + vbNewLine + sErrorTxt
                    End If

                Else
                    ' Ler erro do ficheiro Log diagnósticos
                    LoadNextErrorFromDiagnostico(iError, sErrorTxt)
                    res.Tipo = EnumResultType.Error
                    res.Mensagem = "BaseXGCOApi::Inicializar. Erro na 1ª tentativa : para o utilizador " + sLogin + " na empresa " + sEmp + vbNewLine + sErrorTxt

                End If
            End If

            ' Verificar se foi possivel a abertura
            If iRet <> 0 Then
                ' The message is appended with += and no separator, so it follows the attempt
                ' error and the diagnostics text on the same line.
                If Not IsNothing(mNxtApi) Then ReleaseComObject(mNxtApi)
                mNxtApi = Nothing
                mInitialized = False

                res.Tipo = EnumResultType.Error
                res.Mensagem += "BaseXGCOApi::Inicializar: Não foi possivel iniciar a API."
                mResult = res
                Return res

            Else
                ' Alocar Objecto Parametros Aplicação
                mNxtParAplicacao = GenericCreateApiObject("SageNGCOApi.ParametrosAplicacao")

                ' Once the parameters object fails, the base object has already logged in, so it
                ' is ended with Terminar before release; any exception from that call is ignored.
                If IsNothing(mNxtParAplicacao) = True Then
                    Try
                        mNxtApi.Terminar()
                    Catch ex As Exception
                    End Try
                    ReleaseComObject(mNxtApi)
                    mNxtApi = Nothing
                    res.Tipo = EnumResultType.Error
                    res.Mensagem = "BaseXGCOApi::Inicializar: Não foi possivel inicializar Parametros da Aplicãção da API."
                    mResult = res
                    Return res
                End If

                ' mInitialized is set only here, after both objects exist, which is what Terminar
                ' and Dispose rely on.
                mInitialized = True

            End If

        Else
            ' Devolver o resultado do erro da criação do objecto
            res.Tipo = mResult.Tipo
            res.Mensagem = mResult.Mensagem

        End If

        Inicializar = res

        mResult = res

        Return res

    End Function

    ''' <summary>
    ''' Writes a Warning into mResult and does nothing else when not initialized. The return code of
    ''' the API's Terminar is not checked. If that call throws, neither object is released and
    ''' mInitialized stays True, so a later Terminar runs the same steps again.
    ''' </summary>
    Public Sub Terminar()

        ClearResult()


        If Not mInitialized Then
            mResult.Tipo = EnumResultType.Warning
            mResult.Mensagem = "BaseXGCOApi::Terminar: Terminar com Initialized=false."
            Exit Sub
        End If

        If IsNothing(mNxtApi) Then
            mResult.Tipo = EnumResultType.Warning
            mResult.Mensagem = "BaseXGCOApi::Terminar: Terminar com mNxtApi=nothing."
            Exit Sub
        End If

        Try

            ' The parameters object is released before the base object, and both fields are
            ' cleared so that the property getters cannot reach released objects.
            Dim iRet As Long = mNxtApi.Terminar()

            ReleaseComObject(mNxtParAplicacao)
            ReleaseComObject(mNxtApi)
            mNxtApi = Nothing
            mNxtParAplicacao = Nothing
            mInitialized = False

        Catch ex As Exception
            mResult.Tipo = EnumResultType.Error
            mResult.Mensagem = "BaseXGCOApi::Terminar: Terminar com erro; " + ex.Message
        End Try

    End Sub

    Public Function Estado() As Result
        Estado = mResult
    End Function

#End Region

#Region "Funções Privadas"

    ''' <summary>
    ''' Fills the two ByRef outputs with the number and text from the first ERRO element of the
    ''' diagnostics file. A missing file, a missing ERRO element or any read or parse error leaves
    ''' them as 0 and "", and no exception reaches the caller.
    ''' </summary>
    Private Sub LoadNextErrorFromDiagnostico(ByRef lErrNum As Long, ByRef sErrTxt As String)

        Dim percDiagFich As String = ""
        Dim xmlDoc As New XDocument

        Try
            Dim eles As IEnumerable(Of XElement) = Nothing

            ' Every VersoesGestaoEmpresarial value maps to one of these three files, so
            ' percDiagFich is never left empty for a valid enum value.
            If mVersao = VersoesGestaoEmpresarial.GE_Next Then
                percDiagFich = mPercNxtLog + "\" + "SageNGCOApi.xml"
            ElseIf mVersao = VersoesGestaoEmpresarial.GE_BUSINESS Then
                percDiagFich = mPercNxtLog + "\" + "SageBGCOApi.xml"
            ElseIf (mVersao = VersoesGestaoEmpresarial.GE_CEM Or mVersao = VersoesGestaoEmpresarial.GE_CEM2022 Or mVersao = VersoesGestaoEmpresarial.GE_CEM2022_40) Then
                percDiagFich = mPercNxtLog + "\" + "Sage1GCOApi.xml"
            End If

            sErrTxt = ""
            lErrNum = 0

            If System.IO.File.Exists(percDiagFich) Then

                xmlDoc = XDocument.Load(percDiagFich)

                eles = From t As XElement In xmlDoc.Descendants("ERRO") Select t

                If eles.Count > 0 Then

                    Dim ele As XElement = eles.First()
                    ' Value on the Descendants sequence takes the first matching element, and a
                    ' missing NUM gives Nothing, which Convert.ToInt64 turns into 0.
                    lErrNum = Convert.ToInt64(ele.Descendants("NUM").Value)
                    sErrTxt = ele.Descendants("MSG").Value

                Else
                End If

            End If

        Catch ex As Exception

        Finally

        End Try

    End Sub

#End Region

#Region " OTHER OBJECTS GET"

#Region "DocumentoComercial"

    ''' <summary>
    ''' Returns a loaded document that the caller owns and must release with
    ''' GenericReleaseApiObject, or Nothing on failure. On a failed allocation mResult holds the
    ''' creation error; on a failed Ler it holds the API's UltimaMensagem.
    ''' </summary>
    Public Function DocComercialLer(sTpDoc As String, lNumDoc As Long, Serie As String, iAno As Integer) As Object
        Dim objDoc As Object = Nothing
        Dim iResult As Long = 0

        ClearResult()

        Try

            objDoc = DocComercialAlocar()
            If Not IsNothing(objDoc) Then

                iResult = objDoc.Ler(sTpDoc, lNumDoc, Serie, iAno)
                If iResult <> 0 Then
                    mResult.Tipo = EnumResultType.Error
                    mResult.Mensagem = "BaseXGCOApi::DocComercialLer Erro: " & objDoc.UltimaMensagem
                    GenericReleaseApiObject(objDoc)
                    objDoc = Nothing
                End If

            End If

        Catch ex As Exception

            mResult.Tipo = EnumResultType.Error
            mResult.Mensagem = "BaseXGCOApi::DocComercialLer Erro: " + ex.Message

            GenericReleaseApiObject(objDoc)
            objDoc = Nothing

        End Try

        Return objDoc

    End Function

    ''' <summary>
    ''' Reads the document by its key and then removes it. Exit Try still runs the Finally block, so
    ''' the COM object is released on every path, including success.
    ''' </summary>
    Public Function DocComercialDelete(ByVal sTpDoc As String, ByVal lNumDoc As Long, ByVal Serie As String, ByVal iAno As Integer) As Result
        Dim res As New Result
        Dim objDoc As Object = Nothing
        Dim iResult As Long = 0
        Dim JaExistiaDoc As Boolean = False

        ClearResult()

        Try

            objDoc = DocComercialAlocar()

            If IsNothing(objDoc) Then
                res = mResult
                Exit Try
            End If

            iResult = objDoc.Ler(sTpDoc, lNumDoc, Serie, iAno)
            If iResult <> 0 Then
                res.Tipo = EnumResultType.Error
                res.Mensagem = "BaseXGCOApi::DocComercialDelete Erro: " & objDoc.UltimaMensagem
                Exit Try
            End If

            iResult = objDoc.Remover()
            If iResult <> 0 Then
                res.Tipo = EnumResultType.Error
                res.Mensagem = "BaseXGCOApi::DocComercialDelete Erro: " & objDoc.UltimaMensagem
                Exit Try
            End If

        Catch ex As Exception
            res.Tipo = EnumResultType.Error
            res.Mensagem = "BaseXGCOApi::DocComercialDelete Erro: " + ex.Message
        Finally

            GenericReleaseApiObject(objDoc)

        End Try

        mResult = res

        Return res

    End Function

    ''' <summary>
    ''' With bCriar the document is validated and inserted, and bFinalizar then finalizes it.
    ''' Without bCriar it is validated and updated with Alterar, and bFinalizar is ignored. Because
    ''' oDoc is ByRef, the finalize path hands the caller a different object than it passed in, and
    ''' the caller still owns and must release it.
    ''' </summary>
    Public Function DocComercialFinalizar(ByRef oDoc As Object,
                                                 ByVal iOrigem As Integer,
                                                 ByVal bCriar As Boolean,
                                                 ByVal bFinalizar As Boolean) As Result
        Dim res As New Result
        Dim iResult As Long
        Dim objDoc As Object = Nothing           ' Documento utilizabo
        Dim TpDoc As String = ""
        Dim NumDoc As Long = 0
        Dim Serie As String = "0"
        Dim Ano As Short = 0

        ClearResult()

        Try

            oDoc.Origem = iOrigem

            If Not IsNothing(mSysLog) Then
                mSysLog.WriteEntry(mSysLogId + " DocComercialFinalizar Validar", Logger.LogEntryType.Information, mSysLogWrite)
            End If

            ' Validation runs before either Inserir or Alterar, so neither is attempted when it
            ' returns nonzero.
            iResult = oDoc.Validar()
            If iResult <> 0 Then
                res.Tipo = EnumResultType.Error
                res.Mensagem = "BaseXGCOApi::DocComercialFinalizar Erro ao validar: " & oDoc.AllLogFileMessages & vbNewLine & vbNewLine & oDoc.UltimaMensagem
                Exit Try
            End If

            If bCriar Then

                If Not IsNothing(mSysLog) Then
                    mSysLog.WriteEntry(mSysLogId + " DocComercialFinalizar Inserir", Logger.LogEntryType.Information, mSysLogWrite)
                End If
                iResult = oDoc.Inserir()
                If iResult <> 0 Then
                    res.Tipo = EnumResultType.Error
                    res.Mensagem = "BaseXGCOApi::DocComercialFinalizar Erro ao Inserir: " & oDoc.AllLogFileMessages & vbNewLine & oDoc.UltimaMensagem
                    Exit Try
                Else

                    If bFinalizar Then
                        ' The key fields are copied out before the inserted object is released,
                        ' since the fresh object used for Finalizar is located only by these four
                        ' values. Note that the argument order differs from Ler: year, type,
                        ' series, number.
                        TpDoc = oDoc.cab.TipoDocumento
                        NumDoc = oDoc.cab.NossoNoDocumento
                        Serie = oDoc.cab.Serie
                        Ano = oDoc.cab.Ano

                        If Not IsNothing(mSysLog) Then
                            mSysLog.WriteEntry(mSysLogId + " DocComercialFinalizar Antes Finalizar", Logger.LogEntryType.Information, mSysLogWrite)
                        End If
                        GenericReleaseApiObject(oDoc)
                        ' If allocation returns Nothing, the Finalizar call below throws, and the
                        ' Catch reports the exception message instead of the API's messages.
                        oDoc = DocComercialAlocar()
                        iResult = oDoc.Finalizar(Ano, TpDoc, Serie, NumDoc)
                        If iResult <> 0 Then
                            res.Tipo = EnumResultType.Error
                            res.Mensagem = "BaseXGCOApi::DocComercialFinalizar: " & oDoc.AllLogFileMessages & vbNewLine & oDoc.UltimaMensagem
                            Exit Try
                        End If

                    End If

                End If

            Else
                iResult = oDoc.Alterar()
                If iResult <> 0 Then
                    res.Tipo = EnumResultType.Error
                    res.Mensagem = "BaseXGCOApi::DocComercialFinalizar Erro ao Alterar: " & oDoc.AllLogFileMessages & vbNewLine & oDoc.UltimaMensagem
                    Exit Try
                End If

            End If

        Catch ex As Exception

            res.Tipo = EnumResultType.Error
            res.Mensagem = "BaseXGCOApi::DocComercialFinalizar Erro: " + ex.Message

        End Try

        mResult = res

        If Not IsNothing(mSysLog) Then
            mSysLog.WriteEntry(mSysLogId + " DocComercialFinalizar Sair", Logger.LogEntryType.Information, mSysLogWrite)
        End If
        Return res

    End Function


#End Region

#Region "DocumentoContabilistico"

    ''' <summary>
    ''' Builds an accounting document from the given commercial document, then validates and inserts
    ''' it. On success the message reads type-series-number-total credit followed by the API's last
    ''' message; on failure it holds the API's last message. The accounting object is always
    ''' released, but oDoc remains the caller's.
    ''' </summary>
    Public Function DocumentoContabilisticoCriar(ByRef oDoc As Object) As Result
        Dim res = New Result
        Dim iResult As Long = 0
        Dim objDoc As Object = Nothing

        ClearResult()

        Try

            objDoc = DocContabilisticoAlocar()
            If IsNothing(objDoc) Then
                res.Tipo = EnumResultType.Error
                res.Mensagem = "DocumentoContabilisticoCriar. Erro: Não foi possivel alocar documento contabilistico."
                Exit Try
            End If

            objDoc.DocumentoComercial(oDoc)

            iResult = objDoc.Validar()
            If iResult = 0 Then
                iResult = objDoc.Inserir()
                If iResult <> 0 Then
                    res.Tipo = EnumResultType.Error
                    res.Mensagem = objDoc.UltimaMensagem
                Else
                    res.Mensagem = objDoc.Cab.TipoDocumento & "-" & objDoc.Cab.Serie & "-" & objDoc.Cab.Numero & "-" & objDoc.Cab.TotalCredito.ToString() & vbNewLine & objDoc.UltimaMensagem
                End If
            Else
                res.Tipo = EnumResultType.Error
                res.Mensagem = objDoc.UltimaMensagem
            End If

        Catch ex As Exception
            res.Tipo = EnumResultType.Error
            res.Mensagem = ex.Message
            If Not (IsNothing(ex.InnerException)) Then
                res.Mensagem += vbNewLine + ex.InnerException.Message
            End If
        Finally
            GenericReleaseApiObject(objDoc)
        End Try

        mResult = res

        Return res

    End Function


#End Region

    ''' <summary>
    ''' Every allocator below returns a new COM object owned by the caller, or Nothing with the
    ''' reason in mResult. The prefix before the dot is replaced by the library chosen from mVersao.
    ''' </summary>
    Public Function DocComercialAlocar() As Object
        Dim objDoc As Object = Nothing

        Try
            objDoc = GenericCreateApiObject("SageNGCOApi.DocumentoComercial")
        Catch ex As Exception
            mResult.Tipo = EnumResultType.Error
            mResult.Mensagem = "BaseXGCOApi::DocComercialAlocar Erro: " + ex.Message
            GenericReleaseApiObject(objDoc)

        End Try

        Return objDoc
    End Function

    Public Function DocComercialLinhaAlocar() As Object
        Dim objDocLin As Object = Nothing

        Try
            objDocLin = GenericCreateApiObject("SageNGCOApi.DocumentosGcLin")
        Catch ex As Exception
            mResult.Tipo = EnumResultType.Error
            mResult.Mensagem = "BaseXGCOApi::DocComercialLinhaAlocar Erro: " + ex.Message
            GenericReleaseApiObject(objDocLin)

        End Try

        Return objDocLin
    End Function

    Public Function DocComercialLinhaLotesAlocar() As Object
        Dim objDocLin As Object = Nothing

        Try
            objDocLin = GenericCreateApiObject("SageNGCOApi.LotesLinha")
        Catch ex As Exception
            mResult.Tipo = EnumResultType.Error
            mResult.Mensagem = "BaseXGCOApi::DocComercialLinhaLotesAlocar Erro: " + ex.Message
            GenericReleaseApiObject(objDocLin)
        End Try

        Return objDocLin

    End Function

    Public Function DocComercialLinhaNumSeriesAlocar() As Object
        Dim objDocLin As Object = Nothing

        Try
            objDocLin = GenericCreateApiObject("SageNGCOApi.NumSerieLinha")
        Catch ex As Exception
            mResult.Tipo = EnumResultType.Error
            mResult.Mensagem = "BaseXGCOApi::DocComercialLinhaNumSeriesAlocar Erro: " + ex.Message
            GenericReleaseApiObject(objDocLin)
        End Try

        Return objDocLin

    End Function

    Public Function DocContabilisticoAlocar() As Object
        Dim objDoc As Object = Nothing

        Try
            objDoc = GenericCreateApiObject("SageNGCOApi.DocumentoContabilistico")
        Catch ex As Exception
            mResult.Tipo = EnumResultType.Error
            mResult.Mensagem = "BaseXGCOApi::DocContabilisticoAlocar Erro: " + ex.Message
            GenericReleaseApiObject(objDoc)
        End Try

        Return objDoc

    End Function

    Public Function DocFinanceiroAlocar() As Object
        Dim objDoc As Object = Nothing

        Try
            objDoc = GenericCreateApiObject("SageNGCOApi.DocumentoFinanceiro")
        Catch ex As Exception
            mResult.Tipo = EnumResultType.Error
            mResult.Mensagem = "BaseXGCOApi::DocFinanceiroAlocar Erro: " + ex.Message
            GenericReleaseApiObject(objDoc)
        End Try

        Return objDoc

    End Function

    Public Function DocFinanceiroLinhaAlocar() As Object
        Dim objDocLin As Object = Nothing

        Try
            objDocLin = GenericCreateApiObject("SageNGCOApi.DocumentosCcLin")
        Catch ex As Exception
            mResult.Tipo = EnumResultType.Error
            mResult.Mensagem = "BaseXGCOApi::DocFinanceiroLinhaAlocar Erro: " + ex.Message
            GenericReleaseApiObject(objDocLin)
        End Try

        Return objDocLin

    End Function

#End Region

#Region "GENERIC"

    ''' <summary>
    ''' The text after the first dot names the class, and the text before it is not used. Example:
    ''' "SageNGCOApi.BaseNext" with GE_CEM2022 becomes the GE_CEM2022 library name followed by
    ''' ".Base100C". A name with no dot yields Nothing and an error.
    ''' </summary>
    Public Function GenericCreateApiObject(sObjectName As String) As Object

        Dim obj As Object = Nothing
        Dim ObjectFinalName As String = String.Empty
        Dim ObjectbaseName As String
        Dim i As Integer

        Dim ApiName As String = String.Empty

        ClearResult()

        ' generic
        i = InStr(sObjectName, ".")
        If i > 0 Then
            Try
                ObjectFinalName = Mid(sObjectName, i + 1)
                ObjectbaseName = Left(sObjectName, i - 1)

                ' Alocador para diferentes vêrsões de dll da nossa API
                Select Case mVersao
                    Case VersoesGestaoEmpresarial.GE_BUSINESS
                        ApiName = cSageAPINameV2016
                        ' UCase makes the match case-insensitive. GE_Next keeps the name BaseNext,
                        ' while the business and 100C editions rename it; other class names pass
                        ' through unchanged.
                        ObjectFinalName = IIf(UCase(ObjectFinalName) = "BASENEXT", "BaseBusiness", ObjectFinalName)
                    Case VersoesGestaoEmpresarial.GE_CEM
                        ApiName = cSageAPINameV100C
                        ObjectFinalName = IIf(UCase(ObjectFinalName) = "BASENEXT", "Base100C", ObjectFinalName)
                    Case VersoesGestaoEmpresarial.GE_CEM2022
                        ApiName = cSageAPINameV100C2022
                        ObjectFinalName = IIf(UCase(ObjectFinalName) = "BASENEXT", "Base100C", ObjectFinalName)
                    Case VersoesGestaoEmpresarial.GE_CEM2022_40
                        ApiName = cSageAPINameV100C2240
                        ObjectFinalName = IIf(UCase(ObjectFinalName) = "BASENEXT", "Base100C", ObjectFinalName)
                    Case VersoesGestaoEmpresarial.GE_Next
                        ApiName = cSageAPINameV2
                    Case Else
                        ApiName = cSageAPINameV2016
                        ObjectFinalName = IIf(UCase(ObjectFinalName) = "BASENEXT", "BaseBusiness", ObjectFinalName)
                End Select

                ' Objecto criado
                obj = AlocarComObject(ApiName + "." + ObjectFinalName)
                ' Up to three attempts with a one-second pause before each retry, so a failing
                ' name costs about two seconds of waiting before Nothing is returned.
                If IsNothing(obj) Then
                    Thread.Sleep(1000)
                    obj = AlocarComObject(ApiName + "." + ObjectFinalName)
                End If
                If IsNothing(obj) Then
                    Thread.Sleep(1000)
                    obj = AlocarComObject(ApiName + "." + ObjectFinalName)
                End If
                If IsNothing(obj) Then
                    mResult.Tipo = EnumResultType.Error
                    ' Each AlocarComObject call clears mResult first, so only the last attempt's
                    ' exception text remains, followed by this line.
                    mResult.Mensagem += vbNewLine + "BaseXGCOApi::GenericCreateApiObject : Objecto" + ApiName + "." + ObjectFinalName + " Não foi possivel alocar."
                End If

            Catch ex As Exception
                mResult.Tipo = EnumResultType.Error
                mResult.Mensagem = "BaseXGCOApi::GenericCreateApiObject : Erro ao criar objecto Base" + sObjectName +
                                                " objecto final " + ApiName + "." + ObjectFinalName +
                                                " . " + ex.Message

            End Try
        Else
            mResult.Tipo = EnumResultType.Error
            mResult.Mensagem = "BaseXGCOApi::GenericCreateApiObject : Objecto" + sObjectName + " Inválido ou desconhecido."
        End If

        Return obj

    End Function

    ''' <summary>
    ''' Calls ReleaseComObject but does not set the caller's variable to Nothing, which is why
    ''' callers such as DocComercialLer clear it themselves.
    ''' </summary>
    Public Sub GenericReleaseApiObject(ByRef obj As Object)
        ReleaseComObject(obj)
    End Sub

#End Region

#Region "SEMAFOROS"

    ' Semaforo para evitar acessos concorrentes de processos
    Public Function Semaforo_SetRed() As Boolean
        ' Returns True once record 1 of the lock file is held. When the file cannot be created or
        ' opened it returns False. When all ten lock attempts fail it also returns False, but the
        ' file stays open, so Semaforo_Close is needed in that case.
        Dim retVal As Boolean = False
        ' Cria o ficheiro se não existir
        If Semaforo_Create() = True Then
            'Abre o ficheiro
            Try
                mFileHndl = FreeFile()
                ' Shared open mode lets several processes open the file at once; the exclusion
                ' comes only from the byte lock below.
                FileOpen(mFileHndl, mFileName, OpenMode.Binary, OpenAccess.ReadWrite, OpenShare.Shared)

                ' Tenta bloquear o ficheiro até 10 vezes, com 1000msec de espera entre tentativas
                For i = 1 To 10

                    ' Tenta bloquear ficheiro
                    Try
                        ' In Binary mode, record 1 is the first byte, and Semaforo_SetGreen
                        ' unlocks that same record. A failed Lock throws, and the loop waits one
                        ' second, for at most about ten seconds in all.
                        Lock(mFileHndl, 1)
                        retVal = True
                        Exit For

                    Catch ex As Exception
                        Thread.Sleep(1000)
                    End Try

                Next

            Catch ex As Exception
            End Try
        End If

        Return retVal

    End Function

    ''' <summary>
    ''' Always returns True. Calling it without a prior successful Semaforo_SetRed makes Unlock or
    ''' FileClose throw, and that exception is swallowed.
    ''' </summary>
    Public Function Semaforo_SetGreen() As Boolean
        Dim retVal As Boolean = True

        Try

            ' Desbloqueia acesso
            Unlock(mFileHndl, 1)
            FileClose(mFileHndl)

        Catch ex As Exception
            ' Ignorar erro "já está fechado"
        End Try

        Return retVal

    End Function

    ''' <summary>
    ''' Creates an empty lock file only when none exists. Before Inicializar, mFileName is empty, so
    ''' File.Create throws and this returns False.
    ''' </summary>
    Private Function Semaforo_Create() As Boolean
        Dim Ficheiro As System.IO.FileStream = Nothing  ' Objecto FileStream
        Dim SemErros As Boolean = True

        Try
            If Not (File.Exists(mFileName)) Then
                Ficheiro = File.Create(mFileName)
                Ficheiro.Close()
            End If

        Catch Ex As Exception
            SemErros = False

        End Try

        Return SemErros

    End Function

    ''' <summary>
    ''' Closes the file number without calling Unlock; use it after Semaforo_SetRed returned False.
    ''' </summary>
    Public Function Semaforo_Close() As Boolean
        Dim retVal As Boolean = True

        Try

            FileClose(mFileHndl)

        Catch ex As Exception
            ' Ignorar erro "já está fechado"
        End Try

        Return retVal

    End Function

#End Region

#Region "TOOLS"

    ''' <summary>
    ''' Mutates the shared mResult object in place instead of replacing it.
    ''' </summary>
    Private Sub ClearResult()
        mResult.Tipo = EnumResultType.Sucess
        mResult.Mensagem = ""
        mResult.Erro = 0
    End Sub

    ''' <summary>
    ''' Marshal.ReleaseComObject lowers the runtime wrapper's reference count. Setting obj to
    ''' Nothing affects only this ByVal copy. Every call, even with Nothing, also forces a garbage
    ''' collection.
    ''' </summary>
    Private Sub ReleaseComObject(obj As Object)
        Try

            If Not IsNothing(obj) Then
                Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            End If

            obj = Nothing

        Catch ex As Exception
            obj = Nothing
        Finally
            GC.Collect()
        End Try
    End Sub

    ''' <summary>
    ''' Clears mResult and then creates the object by its ProgID with CreateObject. A failure
    ''' returns Nothing, and mResult records the exception message and its HResult.
    ''' </summary>
    Private Function AlocarComObject(sObjName As String) As Object
        Dim objName As Object = Nothing

        ClearResult()

        Try
            objName = CreateObject(sObjName)
        Catch ex As Exception
            ' Mensagem de erro
            mResult.Tipo = EnumResultType.Error
            mResult.Mensagem = "BaseXGCOApi::AlocarComObject : " + sObjName + " Mensagem " + ex.Message + " Erro Nº " + ex.HResult.ToString()
            objName = Nothing
        End Try

        Return objName
    End Function

#End Region

End Class
