''' <summary>
''' Holds the state of one session: who the user is and their level, how to reach the database, the
''' licence and demo flags, the company in use and the sectors the user can reach. Every property is
''' a plain get/set over a private field, with no validation, conversion or link between fields.
''' Strings start empty, the level starts at 0, Licenciado starts False and VersaoDemo starts True.
''' </summary>
Public Class cl_sessao
    Dim myUserId As String = String.Empty
    Dim myUserName As String = String.Empty
    ''' <summary>
    ''' Stays 0 until User_Nivel is set, and no range is enforced here, so any Integer is accepted.
    ''' </summary>
    Dim myUserNivel As Integer = 0
    Dim myConnectionString As String = String.Empty
    Dim myLicenciado As Boolean = False
    ''' <summary>
    ''' Independent of myLicenciado: setting Licenciado to True leaves VersaoDemo True unless the
    ''' caller also changes it.
    ''' </summary>
    Dim myVersaoDemo As Boolean = True
    Dim myServidor As String = String.Empty
    Dim mySqlUser As String = String.Empty
    Dim mySqlPassword As String = String.Empty
    Dim myNomeBaseDados As String = String.Empty
    Dim myFicheiroIni As String = String.Empty
    Dim myAcessoSectores As String = String.Empty
    Dim myEmpresa As String = String.Empty
    Dim myEmpresa_Nome As String = String.Empty

    ''' <summary>
    ''' Setters store the value as given, so assigning Nothing to a string property makes its getter
    ''' return Nothing rather than the String.Empty the field held at construction.
    ''' </summary>
    Public Property User_Id As String
        Get
            Return myUserId
        End Get
        Set(ByVal Value As String)
            myUserId = Value
        End Set
    End Property

    Public Property User_Name As String
        Get
            Return myUserName
        End Get
        Set(ByVal Value As String)
            myUserName = Value
        End Set
    End Property

    Public Property User_Nivel As Integer
        Get
            Return myUserNivel
        End Get
        Set(ByVal Value As Integer)
            myUserNivel = Value
        End Set
    End Property
    ''' <summary>
    ''' Stored apart from Servidor, NomeBaseDados, SqlUser and SqlPassword; changing those parts
    ''' does not rebuild this string, so callers must keep them in step.
    ''' </summary>
    Public Property ConnectionString As String
        Get
            Return myConnectionString
        End Get
        Set(ByVal Value As String)
            myConnectionString = Value
        End Set
    End Property
    Public Property Licenciado As Boolean
        Get
            Return myLicenciado
        End Get
        Set(ByVal Value As Boolean)
            myLicenciado = Value
        End Set
    End Property
    Public Property VersaoDemo As Boolean
        Get
            Return myVersaoDemo
        End Get
        Set(ByVal Value As Boolean)
            myVersaoDemo = Value
        End Set
    End Property
    Public Property Servidor As String
        Get
            Return myServidor
        End Get
        Set(ByVal Value As String)
            myServidor = Value
        End Set
    End Property
    Public Property NomeBaseDados As String
        Get
            Return myNomeBaseDados
        End Get
        Set(ByVal Value As String)
            myNomeBaseDados = Value
        End Set
    End Property
    Public Property SqlUser As String
        Get
            Return mySqlUser
        End Get
        Set(ByVal Value As String)
            mySqlUser = Value
        End Set
    End Property
    Public Property SqlPassword As String
        Get
            Return mySqlPassword
        End Get
        Set(ByVal Value As String)
            mySqlPassword = Value
        End Set
    End Property
    Public Property FicheiroIni As String
        Get
            Return myFicheiroIni
        End Get
        Set(ByVal Value As String)
            myFicheiroIni = Value
        End Set
    End Property
    ''' <summary>
    ''' Kept as one string; no parsing or format check happens here.
    ''' </summary>
    Public Property AcessoSectores As String
        Get
            Return myAcessoSectores
        End Get
        Set(ByVal Value As String)
            myAcessoSectores = Value
        End Set
    End Property
    Public Property Empresa_Uso As String
        Get
            Return myEmpresa
        End Get
        Set(ByVal Value As String)
            myEmpresa = Value
        End Set
    End Property
    ''' <summary>
    ''' Not derived from Empresa_Uso, so changing the company leaves this name as it was until it is
    ''' set too.
    ''' </summary>
    Public Property Empresa_Uso_Nome As String
        Get
            Return myEmpresa_Nome
        End Get
        Set(ByVal Value As String)
            myEmpresa_Nome = Value
        End Set
    End Property
End Class
