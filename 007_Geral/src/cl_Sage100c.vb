' Holds connection settings (program path, log path, company, login and password) and loads or
' saves them in the "Api 100C" section of an INI file through the ini helper. FicheiroIni must be
' set before Ler or Escrever, because each creates a new ini instance pointed at that path. Ler
' passes the stored password through Base's Desencripta, and Escrever stores it after passing it
' through Encripta. An empty password skips both calls and is written and read back as empty.
Imports Geral.Base
Public Class cl_Sage100c
    Private myPercursoSage As String = String.Empty
    Private myPercursoLog As String = String.Empty
    Private myEmpresa As String = String.Empty
    Private myUser As String = String.Empty
    Private myPassword As String = String.Empty
    Private myFicheiroIni As String = String.Empty
    Public Property PercursoSage As String
        Get
            Return myPercursoSage
        End Get
        Set(ByVal value As String)
            myPercursoSage = value
        End Set
    End Property
    Public Property PercursoLog As String
        Get
            Return myPercursoLog
        End Get
        Set(ByVal value As String)
            myPercursoLog = value
        End Set
    End Property
    Public Property Empresa As String
        Get
            Return myEmpresa
        End Get
        Set(ByVal value As String)
            myEmpresa = value
        End Set
    End Property
    Public Property User As String
        Get
            Return myUser
        End Get
        Set(ByVal value As String)
            myUser = value
        End Set
    End Property
    Public Property Password As String
        Get
            Return myPassword
        End Get
        Set(ByVal value As String)
            myPassword = value
        End Set
    End Property
    ''' <summary>
    ''' Write-only, so the INI path can be set but not read back from this class.
    ''' </summary>
    Public WriteOnly Property FicheiroIni As String
        Set(ByVal value As String)
            myFicheiroIni = value
        End Set
    End Property
    ''' <summary>
    ''' Section and key names shared by Ler and Escrever; renaming one stops Ler from finding values
    ''' that Escrever saved under the old name.
    ''' </summary>
    Private Const Grupo As String = "Api 100C"
    Private Const Pw As String = "PercWindows"
    Private Const PL As String = "PercLog"
    Private Const Em As String = "Empresa"
    Private Const Lo As String = "Login"
    Private Const Pa As String = "Password"
    ''' <summary>
    ''' Overwrites every property from the INI file. It returns True whenever it finishes, since
    ''' nothing here catches exceptions and any error reaches the caller.
    ''' </summary>
    Public Function Ler() As Boolean
        Dim myconfini = New ini
        Dim sPasswordLida As String = String.Empty
        With myconfini
            .FicheiroIni = myFicheiroIni
            myPercursoSage = .Ler(Grupo, Pw)
            myPercursoLog = .Ler(Grupo, PL)
            myEmpresa = .Ler(Grupo, Em)
            myUser = .Ler(Grupo, Lo)
            sPasswordLida = .Ler(Grupo, Pa)
            ' Only a non-empty stored value goes through Desencripta; an empty one sets Password
            ' to an empty string.
            If sPasswordLida.Length > 0 Then
                Dim EncryptDecrypt As New Base
                myPassword = EncryptDecrypt.Desencripta(sPasswordLida)
                EncryptDecrypt = Nothing
            Else
                myPassword = ""
            End If
        End With
        myconfini = Nothing
        Return True
    End Function
    ''' <summary>
    ''' Writes every property to its key, replacing the previous contents. It returns True whenever
    ''' no exception escapes.
    ''' </summary>
    Public Function Escrever() As Boolean
        Dim myconfini = New ini
        Dim myencrypt As String = String.Empty
        With myconfini
            .FicheiroIni = myFicheiroIni
            .Escrever(Grupo, Pw, myPercursoSage)
            .Escrever(Grupo, Pw, myPercursoSage)
            .Escrever(Grupo, PL, myPercursoLog)
            .Escrever(Grupo, Em, myEmpresa)
            .Escrever(Grupo, Lo, myUser)
            ' A non-empty password is stored in its Encripta form, which Ler reverses with
            ' Desencripta; an empty one is written as is.
            If myPassword.Length > 0 Then
                Dim EncryptDecrypt As New Base
                myencrypt = EncryptDecrypt.Encripta(myPassword)
                EncryptDecrypt = Nothing
                .Escrever(Grupo, Pa, myencrypt)
            Else
                .Escrever(Grupo, Pa, myPassword)
            End If
        End With
        myconfini = Nothing
        Return True
    End Function
End Class
