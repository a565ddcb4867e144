Imports System.IO
Imports System.Text

''' <summary>
''' Reads values from an INI file ([Secção] and Chave=Valor lines). Section and key names compare
''' case-insensitively; lines starting with ';' are comments. The file is read as UTF-8, or as
''' Windows-1252 when it is not valid UTF-8.
''' </summary>
Public Class IniFile

    Private mPath As String = String.Empty

    Public Sub New(ByVal sPath As String)
        mPath = sPath
    End Sub

    ''' <summary>
    ''' Value of key in section, trimmed; Nothing when the file, the section or the key is absent.
    ''' </summary>
    Public Function Read(ByVal sKey As String, ByVal sSection As String) As String

        If Not File.Exists(mPath) Then Return Nothing

        Dim bytes() As Byte = File.ReadAllBytes(mPath)
        Dim sTexto As String
        Try
            sTexto = New UTF8Encoding(False, True).GetString(bytes).TrimStart(ChrW(&HFEFF))
        Catch ex As DecoderFallbackException
            sTexto = Encoding.GetEncoding(1252).GetString(bytes)
        End Try

        Dim bNaSeccao As Boolean = False
        For Each sLinha As String In sTexto.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            sLinha = sLinha.Trim
            If sLinha.StartsWith("[") AndAlso sLinha.EndsWith("]") Then
                bNaSeccao = String.Equals(sLinha.Substring(1, sLinha.Length - 2).Trim, sSection, StringComparison.OrdinalIgnoreCase)
            ElseIf bNaSeccao AndAlso Not sLinha.StartsWith(";") Then
                Dim i As Integer = sLinha.IndexOf("="c)
                If i > 0 AndAlso String.Equals(sLinha.Substring(0, i).Trim, sKey, StringComparison.OrdinalIgnoreCase) Then
                    Return sLinha.Substring(i + 1).Trim
                End If
            End If
        Next

        Return Nothing

    End Function

End Class
