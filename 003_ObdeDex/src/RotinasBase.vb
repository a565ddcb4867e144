' Helpers that turn an arbitrary Object into Boolean, Date, Double, Integer, String or Long
' through System.Convert. Any conversion exception is swallowed and the type's default is returned
' instead. Callers therefore cannot tell a failed conversion from a genuine False, zero or empty
' result.
Imports evbeVia

Module RotinasBase

#Region " TRATAMENTO DE DADOS "

  '-------------------------------------------------------------------------------------------\\
  Public Function TransformaEmBoolean(ByRef Anything As Object) As Boolean
    '-------------------------------------------------------------------------------------------\\
    Dim bResul As Boolean = False

    '*
    Try
      ' A numeric 2 gives True, but the string "1" raises FormatException and ends as False.
      bResul = Convert.ToBoolean(Anything)
    Catch ex As Exception
    End Try

    Return bResul

  End Function

  '-------------------------------------------------------------------------------------------\\
  Public Function TransformaEmdata(ByVal dData As Object) As Date
    '-------------------------------------------------------------------------------------------\\

    '*
    Try
      TransformaEmdata = Convert.ToDateTime(dData)
    Catch ex As Exception
      ' CDate(Nothing) yields Date.MinValue, which is the only failure marker callers can test
      ' for.
      TransformaEmdata = CDate(Nothing)
    End Try

  End Function

  '-------------------------------------------------------------------------------------------\\
  Public Function TransformaEmDouble(ByRef anything As Object) As Double
    '-------------------------------------------------------------------------------------------\\
    Dim dResul As Double = 0.0

    '— Default
    Try
      dResul = Convert.ToDouble(anything)
    Catch ex As Exception
      dResul = 0.0
    End Try

    '*
    Return dResul

  End Function

  '-------------------------------------------------------------------------------------------\\
  Public Function TransformaEmInteiro(ByRef anything As Object) As Integer
    '-------------------------------------------------------------------------------------------\\
    Dim iResul As Integer = 0

    '*
    Try
      ' Convert.ToInt32 rounds halves to even, so 2.5 gives 2 and 3.5 gives 4. Values beyond Int32
      ' range throw OverflowException and return 0.
      iResul = Convert.ToInt32(anything)
    Catch ex As Exception
    End Try

    '*
    Return iResul

  End Function

  '-------------------------------------------------------------------------------------------\\
  Public Function TransformaEmString(ByRef anything As Object) As String
    '-------------------------------------------------------------------------------------------\\
    Dim sResul As String = System.String.Empty

    '*
    Try
      ' Numbers are formatted with the current culture, so 1.5 can come out as "1,5".
      sResul = Convert.ToString(anything)
    Catch ex As Exception
    End Try

    '*
    Return sResul

  End Function

  '-------------------------------------------------------------------------------------------\\
  Public Function TransformaEmLong(ByRef anything As Object) As Long
    '-------------------------------------------------------------------------------------------\\
    Dim lResul As Long = 0

    '*
    Try
      ' Like the Integer version, fractional input rounds to even and overflow returns 0.
      lResul = Convert.ToInt64(anything)
    Catch ex As Exception
    End Try

    '*
    Return lResul

  End Function


#End Region 

End Module
