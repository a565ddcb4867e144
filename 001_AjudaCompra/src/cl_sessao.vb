''' <summary>
''' Holds the values of one running session in memory: the logged-in user, the database connection
''' details, the licence flags, a settings file path, a sector access text and the company in use.
''' Every property is a plain get/set over its private field, with no validation and no side
''' effects. The code that fills these values therefore decides what they mean.
''' </summary>
Public Class cl_sessao

    Private myUserId As String = String.Empty
    Private myUserName As String = String.Empty
    ''' <summary>
    ''' Starts at 0 until a caller sets the user's level, and nothing here limits its range.
    ''' </summary>
    Private myUserNivel As Integer = 0
    ''' <summary>
    ''' Stored separately from Servidor, NomeBaseDados, SqlUser and SqlPassword. Changing those
    ''' parts does not rebuild this string, so the caller must keep both in step.
    ''' </summary>
    Private myConnectionString As String = String.Empty
    ''' <summary>
    ''' A new session starts unlicensed and in demo mode (Licenciado False, VersaoDemo True). The
    ''' two flags are separate fields, so setting one does not change the other.
    ''' </summary>
    Private myLicenciado As Boolean = False
    Private myVersaoDemo As Boolean = True
    Private myServidor As String = String.Empty
    Private mySqlUser As String = String.Empty
    Private mySqlPassword As String = String.Empty
    Private myNomeBaseDados As String = String.Empty
    Private myFicheiroIni As String = String.Empty
    ''' <summary>
    ''' Kept as a single string, and its format is left to the code that sets and reads it.
    ''' </summary>
    Private myAcessoSectores As String = String.Empty
    ''' <summary>
    ''' Empresa_Uso exposes this field and Empresa_Uso_Nome exposes the next one. Both start empty,
    ''' so code that reads them before a company is set gets "".
    ''' </summary>
    Private myEmpresa As String = String.Empty
    Private myEmpresa_Nome As String = String.Empty

    Public Property User_Id() As String
        Get
            Return myUserId
        End Get
        Set(ByVal value As String)
            myUserId = value
        End Set
    End Property

    Public Property User_Name() As String
        Get
            Return myUserName
        End Get
        Set(ByVal value As String)
            myUserName = value
        End Set
    End Property

    Public Property User_Nivel() As Integer
        Get
            Return myUserNivel
        End Get
        Set(ByVal value As Integer)
            myUserNivel = value
        End Set
    End Property

    Public Property ConnectionString() As String
        Get
            Return myConnectionString
        End Get
        Set(ByVal value As String)
            myConnectionString = value
        End Set
    End Property

    Public Property Licenciado() As Boolean
        Get
            Return myLicenciado
        End Get
        Set(ByVal value As Boolean)
            myLicenciado = value
        End Set
    End Property

    Public Property VersaoDemo() As Boolean
        Get
            Return myVersaoDemo
        End Get
        Set(ByVal value As Boolean)
            myVersaoDemo = value
        End Set
    End Property

    Public Property Servidor() As String
        Get
            Return myServidor
        End Get
        Set(ByVal value As String)
            myServidor = value
        End Set
    End Property

    Public Property NomeBaseDados() As String
        Get
            Return myNomeBaseDados
        End Get
        Set(ByVal value As String)
            myNomeBaseDados = value
        End Set
    End Property

    Public Property SqlUser() As String
        Get
            Return mySqlUser
        End Get
        Set(ByVal value As String)
            mySqlUser = value
        End Set
    End Property

    Public Property SqlPassword() As String
        Get
            Return mySqlPassword
        End Get
        Set(ByVal value As String)
            mySqlPassword = value
        End Set
    End Property

    Public Property FicheiroIni() As String
        Get
            Return myFicheiroIni
        End Get
        Set(ByVal value As String)
            myFicheiroIni = value
        End Set
    End Property

    Public Property AcessoSectores() As String
        Get
            Return myAcessoSectores
        End Get
        Set(ByVal value As String)
            myAcessoSectores = value
        End Set
    End Property

    Public Property Empresa_Uso() As String
        Get
            Return myEmpresa
        End Get
        Set(ByVal value As String)
            myEmpresa = value
        End Set
    End Property

    Public Property Empresa_Uso_Nome() As String
        Get
            Return myEmpresa_Nome
        End Get
        Set(ByVal value As String)
            myEmpresa_Nome = value
        End Set
    End Property

End Class
