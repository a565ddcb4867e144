Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

''' <summary>
''' A tiny SMTP server on 127.0.0.1 for the mail tests: it accepts every message (no AUTH, no TLS)
''' and keeps the envelope recipients and the data of each.
''' </summary>
Friend Class SmtpSink
    Implements IDisposable

    Friend Class Mensagem
        Public Property De As String
        Public Property Para As New List(Of String)
        Public Property Dados As String
    End Class

    ''' <summary>
    ''' Port 0 lets the system choose a free port. Porta reads the chosen one from LocalEndpoint
    ''' after Start.
    ''' </summary>
    Private ReadOnly oEscuta As New TcpListener(IPAddress.Loopback, 0)
    Public ReadOnly Property Mensagens As New List(Of Mensagem)

    Public Sub New()
        oEscuta.Start()
        ' A background thread, so a listener that stays blocked never keeps the test process
        ' alive.
        Dim t As New Thread(AddressOf Aceitar) With {.IsBackground = True}
        t.Start()
    End Sub

    Public ReadOnly Property Porta As Integer
        Get
            Return CType(oEscuta.LocalEndpoint, IPEndPoint).Port
        End Get
    End Property

    Private Sub Aceitar()
        Try
            Do
                ' One client at a time: the next connection is accepted only after the previous
                ' session ends.
                Using oCliente As TcpClient = oEscuta.AcceptTcpClient()
                    Sessao(oCliente.GetStream())
                End Using
            Loop
        Catch ex As Exception
            ' Stopped by Dispose.
        End Try
    End Sub

    Private Sub Sessao(ByVal oFluxo As NetworkStream)
        Dim oLer As New StreamReader(oFluxo)
        ' AutoFlush sends each reply at once, with the CRLF line ends that SMTP needs.
        Dim oEscrever As New StreamWriter(oFluxo) With {.AutoFlush = True, .NewLine = vbCrLf}
        Dim oMsg As New Mensagem
        oEscrever.WriteLine("220 sink")
        Do
            Dim sLinha As String = oLer.ReadLine()
            If sLinha Is Nothing Then Exit Do
            ' Only the first word counts, and it is upper-cased, so the arguments and the
            ' command's case do not matter.
            Dim sComando As String = sLinha.Split(" "c)(0).ToUpperInvariant
            Select Case sComando
                Case "EHLO", "HELO", "RSET", "NOOP"
                    oEscrever.WriteLine("250 sink")
                Case "MAIL"
                    ' Each MAIL starts a new Mensagem, so recipients from an earlier message in
                    ' the same session are not carried over.
                    oMsg = New Mensagem With {.De = Endereco(sLinha)}
                    oEscrever.WriteLine("250 OK")
                Case "RCPT"
                    oMsg.Para.Add(Endereco(sLinha))
                    oEscrever.WriteLine("250 OK")
                Case "DATA"
                    oEscrever.WriteLine("354 fim com .")
                    Dim sb As New Text.StringBuilder
                    Do
                        Dim s As String = oLer.ReadLine()
                        If s Is Nothing OrElse s = "." Then Exit Do
                        sb.AppendLine(s)
                    Loop
                    oMsg.Dados = sb.ToString
                    ' The test thread reads Mensagens while this thread adds to it.
                    SyncLock Mensagens
                        Mensagens.Add(oMsg)
                    End SyncLock
                    oEscrever.WriteLine("250 OK")
                Case "QUIT"
                    oEscrever.WriteLine("221 adeus")
                    Exit Do
                Case Else
                    ' Every other command, AUTH and STARTTLS included, is answered with 502.
                    oEscrever.WriteLine("502 nao suportado")
            End Select
        Loop
    End Sub

    Private Shared Function Endereco(ByVal sLinha As String) As String
        ' Returns the text between the first < and the first >, so "RCPT TO:<x>" gives x.
        Dim i As Integer = sLinha.IndexOf("<"c)
        Return sLinha.Substring(i + 1, sLinha.IndexOf(">"c) - i - 1)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Stop makes the blocked AcceptTcpClient throw, which ends the loop in Aceitar.
        oEscuta.Stop()
    End Sub

End Class
