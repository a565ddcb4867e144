''' <summary>
''' Decrypts the passwords kept in the INI files: each character is shifted back by 13 in the ANSI
''' code page, the same scheme as Geral.Base.Desencripta.
''' </summary>
Public Class Encriptacao

    Public Sub New()
    End Sub

    Public Function Desencripta(ByVal Texto As String) As String

        Dim sRetorno As String = String.Empty

        For i As Integer = 1 To Len(Texto)
            sRetorno &= Chr(Asc(Mid(Texto, i, 1)) - 10 + 5 - 10 + 2)
        Next

        Return sRetorno

    End Function

End Class
