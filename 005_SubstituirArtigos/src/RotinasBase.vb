''' <summary>
''' Conversion helpers that turn any object into an integer, double or string, catching every
''' exception and returning zero or empty text instead.
''' </summary>
Module RotinasBase
    Public Function TransformaEmInteiro(ByRef anything As Object) As Integer

        Dim iRetorno As Integer = 0

        Try

            ' A double 2.5 rounds to even, giving 2, while failure or overflow keeps 0.
            iRetorno = Convert.ToInt32(anything)

        Catch ex As Exception

        End Try

        Return iRetorno

    End Function

    Public Function TransformaEmDouble(ByRef anything As Object) As Double

        Dim rRetorno As Double = 0

        Try

            rRetorno = Convert.ToDouble(anything)

        Catch ex As Exception
            rRetorno = 0
        End Try

        Return rRetorno

    End Function

    Public Function transformaEmString(ByVal valor As Object) As String

        Dim retorno As String = String.Empty

        Try

            ' A Nothing value throws here and yields empty text.
            retorno = valor.ToString

        Catch ex As Exception

            retorno = ""

        End Try

        Return retorno

    End Function
End Module
