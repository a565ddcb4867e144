' Supplies Portuguese text to the Syncfusion Windows Forms controls through ILocalizationProvider;
' the library passes a resource name, and the matching label comes back.
Imports Syncfusion.Windows.Forms

Public Class Localizer

  Implements ILocalizationProvider

  Function GetLocalizedString(ByVal culture As Globalization.CultureInfo, ByVal name As String, ByVal ctrl As Object) As String Implements Syncfusion.Windows.Forms.ILocalizationProvider.GetLocalizedString

    Dim sResult As String = String.Empty

    ' Only the name is examined; culture and ctrl are ignored, so every control and culture gets
    ' the same text.
    Select Case name

      Case "RecordNavigatorOF"
        Return "de"

      Case "StartsWith"
        Return "Começa com"

      Case "EndsWith"
        Return "Termina em"

      Case "Equals"
        Return "Igual a"

      Case "GreaterThan"
        Return "Maior que"

      Case "GreaterThanOrEqualTo"
        Return "Maior ou igual que"

      Case "LessThan"
        Return "Menor que"

      Case "LessThanOrEqualTo"
        Return "Menor ou igual que"

      Case "Like"
        Return "Semelhante"

      Case "Match"
        Return "Contêm"

      Case "NotEquals"
        Return "Diferente"

      Case "ExpressionMATCH"
        Return "Expressões regulares"

      Case "All"
        Return "(todos)"

      Case "Custom"
        Return "(personalizar...)"

      Case "Empty"
        Return "(vazio)"

    End Select

    ' Any name not listed returns an empty string rather than Nothing.
    Return sResult

  End Function

End Class
