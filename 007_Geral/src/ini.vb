Option Explicit On
Imports System.IO
Imports System.Text
''' <summary>
''' Reads and writes a Windows INI file ([Secção] lines, then Chave=Valor lines). Section and key
''' names compare without case, as Windows does ("SQL" and "Sql" are the same section). Ler gives ""
''' for a missing file, section or key. Escrever creates the file, the section or the key where
''' missing and keeps every other line as it was. The Boolean argument that callers pass (always
''' False in the suite) changes nothing; its meaning is not told by the code.
''' </summary>
Public Class ini

    Private myFicheiroIni As String = String.Empty

    Public Property FicheiroIni As String
        Get
            Return myFicheiroIni
        End Get
        Set(ByVal value As String)
            myFicheiroIni = value
        End Set
    End Property

    Public Function Ler(ByVal sSeccao As String, ByVal sChave As String, Optional ByVal bOpcao As Boolean = False) As String
        Dim lLinhas As List(Of String) = Linhas_Ler()
        Dim iLinha As Integer = Chave_Procurar(lLinhas, sSeccao, sChave)
        If iLinha < 0 Then Return ""
        Dim sValor As String = lLinhas(iLinha).Substring(lLinhas(iLinha).IndexOf("="c) + 1).Trim
        ' Windows drops one pair of surrounding quotes.
        If sValor.Length >= 2 AndAlso (sValor.StartsWith("""") AndAlso sValor.EndsWith("""")) Then sValor = sValor.Substring(1, sValor.Length - 2)
        Return sValor
    End Function

    Public Function Escrever(ByVal sSeccao As String, ByVal sChave As String, ByVal sValor As String, Optional ByVal bOpcao As Boolean = False) As Boolean
        Dim lLinhas As List(Of String) = Linhas_Ler()
        Dim sLinha As String = sChave & "=" & If(sValor, "")
        Dim iLinha As Integer = Chave_Procurar(lLinhas, sSeccao, sChave)
        If iLinha >= 0 Then
            ' The key keeps the name it was first written with.
            lLinhas(iLinha) = lLinhas(iLinha).Substring(0, lLinhas(iLinha).IndexOf("="c)) & "=" & If(sValor, "")
        Else
            Dim iSeccao As Integer = Seccao_Procurar(lLinhas, sSeccao)
            If iSeccao < 0 Then
                lLinhas.Add("[" & sSeccao & "]")
                lLinhas.Add(sLinha)
            Else
                ' After the section's last non-blank line.
                Dim iFim As Integer = iSeccao
                For i As Integer = iSeccao + 1 To lLinhas.Count - 1
                    If E_Seccao(lLinhas(i)) Then Exit For
                    If lLinhas(i).Trim <> "" Then iFim = i
                Next
                lLinhas.Insert(iFim + 1, sLinha)
            End If
        End If
        File.WriteAllLines(myFicheiroIni, lLinhas, New UTF8Encoding(False))
        Return True
    End Function

#Region "Rotinas internas"

    Private Function Linhas_Ler() As List(Of String)
        If myFicheiroIni = "" OrElse Not File.Exists(myFicheiroIni) Then Return New List(Of String)
        Return File.ReadAllLines(myFicheiroIni, Encoding.UTF8).ToList
    End Function

    Private Shared Function E_Seccao(ByVal sLinha As String) As Boolean
        Dim s As String = sLinha.Trim
        Return s.StartsWith("[") AndAlso s.Contains("]")
    End Function

    Private Shared Function Seccao_Procurar(ByVal lLinhas As List(Of String), ByVal sSeccao As String) As Integer
        For i As Integer = 0 To lLinhas.Count - 1
            If E_Seccao(lLinhas(i)) Then
                Dim s As String = lLinhas(i).Trim
                If String.Equals(s.Substring(1, s.IndexOf("]"c) - 1).Trim, sSeccao.Trim, StringComparison.OrdinalIgnoreCase) Then Return i
            End If
        Next
        Return -1
    End Function

    Private Shared Function Chave_Procurar(ByVal lLinhas As List(Of String), ByVal sSeccao As String, ByVal sChave As String) As Integer
        Dim iSeccao As Integer = Seccao_Procurar(lLinhas, sSeccao)
        If iSeccao < 0 Then Return -1
        For i As Integer = iSeccao + 1 To lLinhas.Count - 1
            If E_Seccao(lLinhas(i)) Then Exit For
            Dim iPos As Integer = lLinhas(i).IndexOf("="c)
            If iPos > 0 AndAlso Not lLinhas(i).TrimStart.StartsWith(";") AndAlso
                String.Equals(lLinhas(i).Substring(0, iPos).Trim, sChave.Trim, StringComparison.OrdinalIgnoreCase) Then Return i
        Next
        Return -1
    End Function

#End Region

End Class
