Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text

''' <summary>
''' A local SMTP sink for the tests: listens on 127.0.0.1 (free port), answers the plain SMTP dialogue
''' (no TLS, no AUTH offered) and keeps each message received: its recipients, subject and body.
''' </summary>
Public Class CaixaSmtp
    Implements IDisposable

    ''' <summary>
    ''' One received message; Para gets one address per RCPT TO, in the order the commands were
    ''' sent.
    ''' </summary>
    Public Class Mensagem
        Public Para As New List(Of String)
        Public Assunto As String = ""
        Public Corpo As String = ""
    End Class

    Private ReadOnly mEscuta As TcpListener
    Private ReadOnly mMensagens As New List(Of Mensagem)

    Public ReadOnly Property Porta As Integer

    Public Sub New()
        ' Port 0 lets the system pick a free port, which Porta reads back after Start.
        mEscuta = New TcpListener(IPAddress.Loopback, 0)
        mEscuta.Start()
        Porta = CType(mEscuta.LocalEndpoint, IPEndPoint).Port
        ' The thread runs in the background, so it does not keep the test process alive.
        Dim t As New Threading.Thread(AddressOf Atender) With {.IsBackground = True}
        t.Start()
    End Sub

    ''' <summary>
    ''' Returns a copy taken under the lock, because the listening thread adds messages while the
    ''' tests read them.
    ''' </summary>
    Public ReadOnly Property Mensagens As List(Of Mensagem)
        Get
            SyncLock mMensagens
                Return mMensagens.ToList()
            End SyncLock
        End Get
    End Property

    ''' <summary>
    ''' Serves one connection at a time; once Stop is called, AcceptTcpClient throws and the thread
    ''' ends.
    ''' </summary>
    Private Sub Atender()
        Do
            Dim c As TcpClient
            Try
                c = mEscuta.AcceptTcpClient()
            Catch ex As Exception
                Exit Sub
            End Try
            ' A failure on one connection drops that connection, and the loop goes back to waiting
            ' for the next one.
            Try
                Using c
                    Dim s As NetworkStream = c.GetStream()
                    Dim r As New StreamReader(s, Encoding.ASCII)
                    Dim w As New StreamWriter(s, Encoding.ASCII) With {.AutoFlush = True, .NewLine = vbCrLf}
                    ' A new Mensagem after each DATA lets one connection deliver several messages.
                    Dim m As New Mensagem
                    w.WriteLine("220 caixa")
                    Do
                        Dim l As String = r.ReadLine()
                        If l Is Nothing Then Exit Do
                        Dim sCmd As String = l.ToUpperInvariant()
                        If sCmd.StartsWith("RCPT TO:") Then
                            m.Para.Add(l.Substring(8).Split(">"c)(0).Trim(" "c, "<"c))
                            w.WriteLine("250 OK")
                        ElseIf sCmd = "DATA" Then
                            w.WriteLine("354 fim com .")
                            Dim sb As New StringBuilder
                            Do
                                Dim d As String = r.ReadLine()
                                If d Is Nothing OrElse d = "." Then Exit Do
                                ' A line that starts with two dots loses one of them, which undoes
                                ' the sender's dot-stuffing; a line holding a lone dot ends the
                                ' data.
                                sb.Append(If(d.StartsWith(".."), d.Substring(1), d) & vbCrLf)
                            Loop
                            Ler(m, sb.ToString())
                            SyncLock mMensagens
                                mMensagens.Add(m)
                            End SyncLock
                            m = New Mensagem
                            w.WriteLine("250 OK")
                        ElseIf sCmd = "QUIT" Then
                            w.WriteLine("221 adeus")
                            Exit Do
                        Else
                            ' EHLO, MAIL FROM and every other command just get 250, so no
                            ' extension such as STARTTLS or AUTH is ever announced.
                            w.WriteLine("250 OK")
                        End If
                    Loop
                End Using
            Catch ex As Exception
            End Try
        Loop
    End Sub

    ''' <summary>Subject (encoded words decoded) and body (base64 or quoted-printable decoded).</summary>
    Private Shared Sub Ler(ByVal m As Mensagem, ByVal sTexto As String)
        Dim iFim As Integer = sTexto.IndexOf(vbCrLf & vbCrLf)
        ' With no blank line, all the text except its final CRLF is header and the body comes out
        ' empty: for 10 characters iFim is 8, and 8 + 4 > 10.
        If iFim < 0 Then iFim = sTexto.Length - 2
        ' Folded header lines are joined into one before the prefixes are matched.
        Dim sCab As String = Text.RegularExpressions.Regex.Replace(sTexto.Substring(0, iFim), "\r\n[ \t]+", " ")
        Dim sCorpo As String = If(iFim + 4 <= sTexto.Length, sTexto.Substring(iFim + 4), "")
        Dim sCodif As String = ""
        For Each l As String In sCab.Split({vbCrLf}, StringSplitOptions.None)
            If l.StartsWith("Subject:", StringComparison.OrdinalIgnoreCase) Then m.Assunto = Descodificar(l.Substring(8).Trim())
            If l.StartsWith("Content-Transfer-Encoding:", StringComparison.OrdinalIgnoreCase) Then sCodif = l.Substring(26).Trim().ToLowerInvariant()
        Next
        If sCodif = "base64" Then
            ' The decoded base64 body is always read as UTF-8, whatever charset the headers name.
            sCorpo = Encoding.UTF8.GetString(Convert.FromBase64String(sCorpo.Replace(vbCrLf, "")))
        ElseIf sCodif = "quoted-printable" Then
            ' Soft line breaks (an = at the end of a line) are removed before the =XX codes are
            ' turned into bytes.
            sCorpo = QP(sCorpo.Replace("=" & vbCrLf, ""))
        End If
        m.Corpo = sCorpo
    End Sub

    Private Shared Function Descodificar(ByVal s As String) As String
        ' Each encoded word =?charset?B|Q?text?= is replaced by its text, and the whitespace after
        ' it is consumed too, so adjacent words join without a space.
        Return Text.RegularExpressions.Regex.Replace(s, "=\?([^?]+)\?([BbQq])\?([^?]*)\?=\s*",
            Function(x) If(x.Groups(2).Value.ToUpperInvariant() = "B",
                           Encoding.GetEncoding(x.Groups(1).Value).GetString(Convert.FromBase64String(x.Groups(3).Value)),
                           QP(x.Groups(3).Value.Replace("_", " "))))
    End Function

    Private Shared Function QP(ByVal s As String) As String
        Dim b As New List(Of Byte)
        Dim i As Integer = 0
        While i < s.Length
            ' An = followed by two hex digits, as in =3D, becomes that single byte; an = without
            ' them is kept as an ordinary character.
            If s(i) = "="c AndAlso i + 2 < s.Length + 0 AndAlso Uri.IsHexDigit(s(i + 1)) AndAlso Uri.IsHexDigit(s(i + 2)) Then
                b.Add(Convert.ToByte(s.Substring(i + 1, 2), 16))
                i += 3
            Else
                b.AddRange(Encoding.UTF8.GetBytes(s(i)))
                i += 1
            End If
        End While
        ' All the bytes are read as UTF-8, so Q-encoded subjects are decoded as UTF-8 whatever
        ' charset they name.
        Return Encoding.UTF8.GetString(b.ToArray())
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        mEscuta.Stop()
    End Sub

End Class
