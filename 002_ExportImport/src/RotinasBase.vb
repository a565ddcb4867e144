''' <summary>
''' Converts any value to Integer, Double or Long through the Convert class, catching any conversion
''' exception so the caller gets 0 instead of an error. The argument is passed ByRef but is never
''' written back.
''' </summary>
Module RotinasBase

    Public Function TransformaEmInteiro(ByRef anything As Object) As Integer
        Dim iRetorno As Integer = 0

        Try
            ' A fractional input is rounded to the nearest even integer, so 2.5 gives 2.
            iRetorno = Convert.ToInt32(anything)
        Catch ex As Exception

        End Try

        Return iRetorno
    End Function

    Public Function TransformaEmDouble(ByRef anything As Object) As Double
        Dim iRetorno As Double = 0

        Try
            iRetorno = Convert.ToDouble(anything)
        Catch ex As Exception
            iRetorno = 0
        End Try

        Return iRetorno
    End Function

    Public Function TransformaEmLong(ByRef anything As Object) As Long
        Dim iRetorno As Long = 0

        Try
            iRetorno = Convert.ToInt64(anything)
        Catch ex As Exception

        End Try

        Return iRetorno
    End Function
End Module
