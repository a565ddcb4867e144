' Holds the fields of one log record, and LogEntrys pairs a list of them with the outcome fields
' it inherits from Result.
Imports System.Data.SqlClient

Public Class LogEntry
    Public Property Id As Long
    Public Property DataCriacao As DateTime
    Public Property Tipo As Integer
    Public Property Message As String
    Public Property Identificador As Long
    Public Property Origem As String
    Public Property Utilizador As String

End Class

Public Class LogEntrys
    Inherits Result
    Public Entrys As List(Of LogEntry)
End Class
