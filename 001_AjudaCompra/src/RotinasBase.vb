''' <summary>
''' Converts arbitrary values to numbers or text, returning a zero or empty default whenever
''' conversion throws, and combines chained percentage discounts such as "10+5" into one equivalent
''' percentage. The routines are independent and keep no state.
''' </summary>
Module RotinasBase
    Public Function TransformaEmInteiro(ByRef anything As Object) As Integer

        Dim dVal As Integer = 0
        Try
            ' Non-numeric text or an out-of-range value leaves the 0 default; a Double like 2.5
            ' rounds to even, giving 2.
            dVal = Convert.ToInt32(anything)
        Catch ex As Exception
        End Try

        Return dVal
    End Function
    Public Function TransformaEmDouble(ByRef anything As Object) As Double

        Dim dVal As Double = 0
        Try
            dVal = Convert.ToDouble(anything)
        Catch ex As Exception
            dVal = 0
        End Try

        Return dVal
    End Function
    Public Function TransformaEmLong(ByRef anything As Object) As Long

        Dim lVal As Long = 0
        Try
            lVal = Convert.ToInt64(anything)
        Catch ex As Exception

        End Try

        Return lVal
    End Function
    Public Function TransformaEmDecimal(ByRef anything As Object) As Decimal

        Dim dVal As Decimal = 0

        Try
            dVal = Convert.ToDecimal(anything)
        Catch ex As Exception
        End Try

        Return dVal
    End Function
    Public Function TransformaEmString(ByRef anything As Object) As String

        Dim sVal As String = ""
        Try
            sVal = Convert.ToString(anything)
        Catch ex As Exception
        End Try

        Return sVal
    End Function
    ''' <summary>
    ''' Each discount applies to what the earlier ones left, and the method returns the total
    ''' percentage taken off; invalid input gives 0.
    ''' </summary>
    Public Function CalcularDescontoComposto(ByVal sDesconto As String, ByVal sSeparador As String)

        On Error Resume Next
        Dim dResultado As Decimal = 0
        Dim dValorBase, dValorDesconto As Decimal
        Dim iCounter1, iCounter2 As Short
        Dim delta() As String

        If sDesconto > "" Then

            ' A comma separator turns dots into commas, so "7.5" and "7,5" convert alike.
            If sSeparador = "," Then
                sDesconto = Replace(sDesconto, ".", ",")
            End If


            For iCounter1 = 1 To Len(sDesconto)
                ' Any other character marks the input invalid with -1, which skips parsing and is
                ' clamped to 0 below.
                If InStr("0123456789.,+", Mid(sDesconto, iCounter1, 1)) = 0 Then
                    dResultado = -1
                    Exit For
                End If
            Next iCounter1

            If dResultado <> -1 Then
                iCounter2 = 1
                dValorBase = 100
                dResultado = 0

                delta = Split(sDesconto, "+")

                For iCounter1 = 0 To UBound(delta)
                    ' An empty part, as in "10++5", counts as 0%.
                    If delta(iCounter1) = "" Then delta(iCounter1) = 0
                    Err.Clear()
                    dValorDesconto = CDec(delta(iCounter1))
                    If Err.Number <> 0 Then
                        ' A part that does not convert makes the whole input invalid.
                        dValorBase = 100
                        Exit For
                    End If
                    dValorDesconto = dValorDesconto / 100
                    ' For "10+5": 100 loses 10 to reach 90, then loses 4.5 to reach 85.5, so the
                    ' result is 14.5.
                    dValorDesconto = dValorBase * dValorDesconto
                    dValorBase = dValorBase - dValorDesconto
                    iCounter2 = iCounter2 + 1
                Next iCounter1

                dResultado = 100 - dValorBase

            End If

        End If

        If dResultado < 0 Then dResultado = 0

        Return dResultado

    End Function

End Module
