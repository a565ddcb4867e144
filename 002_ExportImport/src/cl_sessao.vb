''' <summary>
''' Holds session values in auto-properties with defaults: user identity and level, licence and demo
''' flags, the connection string and the server, SQL login, database and ini file values, sector
''' access, and the company in use. ConnectionString is not built here from the other properties.
''' </summary>
Public Class cl_sessao

    Public Property User_Id As String = String.Empty
    Public Property User_Name As String = String.Empty
    Public Property User_Nivel As Integer = 0

    Public Property ConnectionString As String = String.Empty
    Public Property Licenciado As Boolean = False
    Public Property VersaoDemo As Boolean = True

    Public Property Servidor As String = String.Empty
    Public Property SqlUser As String = String.Empty
    Public Property SqlPassword As String = String.Empty
    Public Property NomeBaseDados As String = String.Empty
    Public Property FicheiroIni As String = String.Empty

    Public Property AcessoSectores As String = String.Empty

    Public Property Empresa_Uso As String = String.Empty
    Public Property Empresa_Uso_Nome As String = String.Empty

End Class
