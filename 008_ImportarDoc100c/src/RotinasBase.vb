''' <summary>
''' Converts arbitrary values to numbers or text, swallowing every conversion error and returning
''' the starting default (zero, or "" for text) instead.
''' </summary>
Module RotinasBase
    Function TransformaEmInteiro(ByRef anything As Object) As Integer
        Dim iRetorno As Integer = 0
        Try
            ' Fractional numbers round to even, so 2.5 gives 2; text such as "abc" fails and
            ' yields 0.
            iRetorno = Convert.ToInt32(anything)
        Catch ex As Exception

        End Try
        Return iRetorno
    End Function
    Function TransformaEmDouble(ByRef anything As Object) As Double
        Dim iRetorno As Double = 0
        Try
            iRetorno = Convert.ToDouble(anything)
        Catch ex As Exception
            iRetorno = 0
        End Try
        Return iRetorno
    End Function

    Function TransformaEmLong(ByRef anything As Object) As Integer
        Dim iRetorno As Long = 0
        Try
            ' Values beyond Integer range, such as 3000000000, fail in CInt and return 0 despite
            ' the Int64 read.
            iRetorno = CInt(Convert.ToInt64(anything))
        Catch ex As Exception

        End Try
        Return iRetorno
    End Function

    Function TransformaEmDecimal(ByRef anything As Object) As Decimal
        ' A new Decimal starts at 0, so failures return 0.
        Dim iRetorno As New Decimal
        Try
            iRetorno = Convert.ToDecimal(anything)
        Catch ex As Exception

        End Try
        Return iRetorno
    End Function

    Function TransformaEmString(ByRef anything As Object) As String
        Dim sRetorno As String = ""
        Try
            sRetorno = Convert.ToString(anything)
        Catch ex As Exception

        End Try
        Return sRetorno
    End Function
End Module
