''' <summary>
''' Holds the state of one session: the user, the user's level, the database connection settings,
''' the licence flags, the working company and a sectors-access string. Every member is a plain
''' get/set pair with no validation and no derived values. Setting one property never changes
''' another. An instance that has not been configured has empty strings, a level of 0, Licenciado
''' False and VersaoDemo True, so it reads as an unlicensed demo session until a caller sets these.
''' </summary>
Public Class cl_sessao

    Private myUserId As String = String.Empty
    Private myUserName As String = String.Empty
    ''' <summary>
    ''' Zero is the default level until User_Nivel is assigned.
    ''' </summary>
    Private myUserNivel As Integer = 0
    Private myConnectionString As String = String.Empty
    ''' <summary>
    ''' The two licence flags start opposed (False, True), but nothing here keeps them consistent
    ''' once either is set.
    ''' </summary>
    Private myLicenciado As Boolean = False
    Private myVersaoDemo As Boolean = True
    Private myServidor As String = String.Empty
    Private mySqlUser As String = String.Empty
    Private mySqlPassword As String = String.Empty
    Private myNomeBaseDados As String = String.Empty
    Private myFicheiroIni As String = String.Empty
    ''' <summary>
    ''' The value is stored exactly as received; this class neither parses nor checks its format.
    ''' </summary>
    Private myAcessoSectores As String = String.Empty

    ''' <summary>
    ''' This field holds the value of Empresa_Uso, and the next one holds Empresa_Uso_Nome.
    ''' </summary>
    Private myEmpresa As String = String.Empty
    Private myEmpresa_Nome As String = String.Empty

    Property User_Id() As String
        Get
            Return myUserId
        End Get
        Set(ByVal value As String)
            myUserId = value
        End Set
    End Property

    Property User_Name() As String
        Get
            Return myUserName
        End Get
        Set(ByVal value As String)
            myUserName = value
        End Set
    End Property

    Property User_Nivel() As Integer
        Get
            Return myUserNivel
        End Get
        Set(ByVal value As Integer)
            myUserNivel = value
        End Set
    End Property

    ''' <summary>
    ''' This value is kept separately from Servidor, NomeBaseDados, SqlUser and SqlPassword.
    ''' Changing those does not rebuild it, so callers must keep them in step.
    ''' </summary>
    Property ConnectionString() As String
        Get
            Return myConnectionString
        End Get
        Set(ByVal value As String)
            myConnectionString = value
        End Set
    End Property

    Property Licenciado() As Boolean
        Get
            Return myLicenciado
        End Get
        Set(ByVal value As Boolean)
            myLicenciado = value
        End Set
    End Property

    Property VersaoDemo() As Boolean
        Get
            Return myVersaoDemo
        End Get
        Set(ByVal value As Boolean)
            myVersaoDemo = value
        End Set
    End Property

    Property Servidor() As String
        Get
            Return myServidor
        End Get
        Set(ByVal value As String)
            myServidor = value
        End Set
    End Property

    Property NomeBaseDados() As String
        Get
            Return myNomeBaseDados
        End Get
        Set(ByVal value As String)
            myNomeBaseDados = value
        End Set
    End Property

    Property SqlUser() As String
        Get
            Return mySqlUser
        End Get
        Set(ByVal value As String)
            mySqlUser = value
        End Set
    End Property
    Property SqlPassword() As String
        Get
            Return mySqlPassword
        End Get
        Set(ByVal value As String)
            mySqlPassword = value
        End Set
    End Property

    Property FicheiroIni() As String
        Get
            Return myFicheiroIni
        End Get
        Set(ByVal value As String)
            myFicheiroIni = value
        End Set
    End Property

    Property AcessoSectores() As String
        Get
            Return myAcessoSectores
        End Get
        Set(ByVal value As String)
            myAcessoSectores = value
        End Set
    End Property

    ''' <summary>
    ''' The company code and its display name are set independently, so a caller that changes one
    ''' must also change the other.
    ''' </summary>
    Property Empresa_Uso() As String
        Get
            Return myEmpresa
        End Get
        Set(ByVal value As String)
            myEmpresa = value
        End Set
    End Property

    Property Empresa_Uso_Nome() As String
        Get
            Return myEmpresa_Nome
        End Get
        Set(ByVal value As String)
            myEmpresa_Nome = value
        End Set
    End Property

End Class
