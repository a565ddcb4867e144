''' <summary>
''' Converts any value to a string or an integer, falling back to an empty string or zero when
''' conversion throws, and tests whether a typed character belongs in a numeric field.
''' </summary>
Module Rotinas
    ''' <summary>
    ''' Digits plus both decimal separators; minus and plus signs are not included.
    ''' </summary>
    Const SoNumeros = "0123456789.,"
    Public Function transformaEmString(ByVal valor As Object) As String
        Dim myvar As String = String.Empty
        Try
            ' A Nothing value throws on ToString and yields an empty string.
            myvar = valor.ToString
        Catch ex As Exception
            myvar = ""
        End Try
        Return myvar
    End Function
    Public Function transformaEmInteiro(ByVal valor As Object) As Integer
        Dim myvar As String = String.Empty
        Try
            ' Non-numeric text or a Nothing value falls back to 0.
            myvar = CInt(valor.ToString)
        Catch ex As Exception
            myvar = CInt(0)
        End Try
        Return myvar
    End Function
    ''' <summary>
    ''' True for control characters below 32 such as backspace, for Delete (127), and for any
    ''' character in SoNumeros.
    ''' </summary>
    Public Function SoAceitaNumeros(ByVal cCaracter As Char) As Boolean
        SoAceitaNumeros = False
        If Asc(cCaracter) < 32 Then SoAceitaNumeros = True
        If Asc(cCaracter) = 127 Then SoAceitaNumeros = True
        If InStr(SoNumeros, cCaracter) > 0 Then SoAceitaNumeros = True
    End Function
End Module
