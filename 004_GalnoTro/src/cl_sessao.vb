''' <summary>
''' Holds the values of one running session as plain read/write properties over private fields: the
''' logged-in user, database connection settings, licence state, company in use, version, modules
''' and label printer. No property validates or derives anything, so each getter returns exactly
''' what its setter last stored. String fields start as String.Empty rather than Nothing.
''' </summary>
Public Class cl_sessao

    Private myUserId As String = String.Empty
    Private myUserName As String = String.Empty
    ''' <summary>
    ''' An Integer, the same type as the level that Utilizador_ValidarPassword hands back through
    ''' iNivel. It starts at 0.
    ''' </summary>
    Private myUserNivel As Integer = 0
    ''' <summary>
    ''' Cl_Utilizadores reads mySession's ConnectionString before each query, so a value must be
    ''' present before any user lookup.
    ''' </summary>
    Private myConnectionString As String = String.Empty

    ''' <summary>
    ''' A new session starts unlicensed and in demo mode until both flags are set otherwise.
    ''' </summary>
    Private myLicenciado As Boolean = False
    Private myVersaoDemo As Boolean = True

    ''' <summary>
    ''' Server, SQL login and database name are kept apart from myConnectionString, and setting them
    ''' does not rebuild the connection string.
    ''' </summary>
    Private myServidor As String = String.Empty
    Private mySqlUser As String = String.Empty
    Private mySqlPassword As String = String.Empty
    Private myNomeBaseDados As String = String.Empty

    Private myFicheiroIni As String = String.Empty
    Private myAcessoSectores As String = String.Empty
    ''' <summary>
    ''' Backs Empresa_Uso, while myEmpresa_Nome backs Empresa_Uso_Nome. The property names differ
    ''' from the field names.
    ''' </summary>
    Private myEmpresa As String = String.Empty
    Private myEmpresa_Nome As String = String.Empty

    Private myVersao As String = String.Empty
    Private myModulos As String = String.Empty

    Private _ImpressoraEtiq As String = String.Empty

    Private myUserMail As String = String.Empty

    Property ImpressoraEtiq() As String
        Get
            Return _ImpressoraEtiq
        End Get
        Set(ByVal Value As String)
            _ImpressoraEtiq = Value
        End Set
    End Property

    Property User_Id() As String
        Get
            Return myUserId
        End Get
        Set(ByVal Value As String)
            myUserId = Value
        End Set
    End Property

    Property User_Name() As String
        Get
            Return myUserName
        End Get
        Set(ByVal Value As String)
            myUserName = Value
        End Set
    End Property

    Property User_Mail() As String
        Get
            Return myUserMail
        End Get
        Set(ByVal Value As String)
            myUserMail = Value
        End Set
    End Property

    Property User_Nivel() As Integer
        Get
            Return myUserNivel
        End Get
        Set(ByVal Value As Integer)
            myUserNivel = Value
        End Set
    End Property

    Property ConnectionString() As String
        Get
            Return myConnectionString
        End Get
        Set(ByVal Value As String)
            myConnectionString = Value
        End Set
    End Property

    Property Licenciado() As Boolean
        Get
            Return myLicenciado
        End Get
        Set(ByVal Value As Boolean)
            myLicenciado = Value
        End Set
    End Property

    Property VersaoDemo() As Boolean
        Get
            Return myVersaoDemo
        End Get
        Set(ByVal Value As Boolean)
            myVersaoDemo = Value
        End Set
    End Property

    Property Servidor() As String
        Get
            Return myServidor
        End Get
        Set(ByVal Value As String)
            myServidor = Value
        End Set
    End Property

    Property NomeBaseDados() As String
        Get
            Return myNomeBaseDados
        End Get
        Set(ByVal Value As String)
            myNomeBaseDados = Value
        End Set
    End Property

    Property SqlUser() As String
        Get
            Return mySqlUser
        End Get
        Set(ByVal Value As String)
            mySqlUser = Value
        End Set
    End Property

    Property SqlPassword() As String
        Get
            Return mySqlPassword
        End Get
        Set(ByVal Value As String)
            mySqlPassword = Value
        End Set
    End Property

    Property FicheiroIni() As String
        Get
            Return myFicheiroIni
        End Get
        Set(ByVal Value As String)
            myFicheiroIni = Value
        End Set
    End Property

    Property AcessoSectores() As String
        Get
            Return myAcessoSectores
        End Get
        Set(ByVal Value As String)
            myAcessoSectores = Value
        End Set
    End Property

    Property Empresa_Uso() As String
        Get
            Return myEmpresa
        End Get
        Set(ByVal Value As String)
            myEmpresa = Value
        End Set
    End Property

    Property Empresa_Uso_Nome() As String
        Get
            Return myEmpresa_Nome
        End Get
        Set(ByVal Value As String)
            myEmpresa_Nome = Value
        End Set
    End Property

    Property Versao() As String
        Get
            Return myVersao
        End Get
        Set(ByVal Value As String)
            myVersao = Value
        End Set
    End Property

    Property Modulos() As String
        Get
            Return myModulos
        End Get
        Set(ByVal Value As String)
            myModulos = Value
        End Set
    End Property

End Class
