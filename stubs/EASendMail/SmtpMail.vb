' Stand-in for the EASendMail mail component, written from 004_GalnoTro's Cl_EnviarMail.EnviarTLS: the
' message (SmtpMail), its addresses, the server settings (SmtpServer) and the sender (SmtpClient), which
' hands the message on to System.Net.Mail. ConnectType 0 sends in the clear; any other value asks the
' server for TLS (STARTTLS), which is what the caller's "TLS" path wants.
Imports System.Net
Imports System.Net.Mail

''' <summary>A mail address, as "name@host" or "Name &lt;name@host&gt;".</summary>
Public Class MailAddress

    Public ReadOnly Property Endereco As String

    Public Sub New(ByVal sEndereco As String)
        Endereco = sEndereco
    End Sub

End Class

''' <summary>One message. The licence code the caller passes is taken and not checked.</summary>
Public Class SmtpMail

    Public Property From As MailAddress
    Public ReadOnly Property [To] As New List(Of MailAddress)
    Public ReadOnly Property Cc As New List(Of MailAddress)
    Public ReadOnly Property Bcc As New List(Of MailAddress)
    Public Property Subject As String = String.Empty
    Public Property HtmlBody As String = String.Empty
    ''' <summary>1 = high, 3 = normal, 5 = low.</summary>
    Public Property Priority As Integer = 3
    Friend ReadOnly Anexos As New List(Of String)

    Public Sub New(ByVal sCodigoLicenca As String)
    End Sub

    Public Sub AddAttachment(ByVal sFicheiro As String)
        Anexos.Add(sFicheiro)
    End Sub

End Class

''' <summary>The SMTP server: host, port, login and connection type.</summary>
Public Class SmtpServer

    Public ReadOnly Property Server As String
    Public Property Port As Integer = 25
    Public Property User As String = String.Empty
    Public Property Password As String = String.Empty
    Public Property UseDefaultCredentials As Boolean
    ''' <summary>0 = plain connection; any other value = TLS through STARTTLS.</summary>
    Public Property ConnectType As Integer

    Public Sub New(ByVal sServidor As String)
        Server = sServidor
    End Sub

End Class

''' <summary>Sends a message through System.Net.Mail; a failure is thrown to the caller.</summary>
Public Class SmtpClient

    Public Sub SendMail(ByVal oServidor As SmtpServer, ByVal oMail As SmtpMail)
        Using oMensagem As New MailMessage()
            oMensagem.From = New Mail.MailAddress(oMail.From.Endereco)
            For Each a As MailAddress In oMail.To
                oMensagem.To.Add(a.Endereco)
            Next
            For Each a As MailAddress In oMail.Cc
                oMensagem.CC.Add(a.Endereco)
            Next
            For Each a As MailAddress In oMail.Bcc
                oMensagem.Bcc.Add(a.Endereco)
            Next
            oMensagem.Subject = oMail.Subject
            oMensagem.Body = oMail.HtmlBody
            oMensagem.IsBodyHtml = True
            If oMail.Priority < 3 Then
                oMensagem.Priority = MailPriority.High
            ElseIf oMail.Priority > 3 Then
                oMensagem.Priority = MailPriority.Low
            End If
            For Each sFicheiro As String In oMail.Anexos
                oMensagem.Attachments.Add(New Attachment(sFicheiro))
            Next
            Using oCliente As New Mail.SmtpClient(oServidor.Server, oServidor.Port)
                oCliente.EnableSsl = (oServidor.ConnectType <> 0)
                oCliente.UseDefaultCredentials = oServidor.UseDefaultCredentials
                If Not oServidor.UseDefaultCredentials AndAlso oServidor.User <> "" Then
                    oCliente.Credentials = New NetworkCredential(oServidor.User, oServidor.Password)
                End If
                oCliente.Send(oMensagem)
            End Using
        End Using
    End Sub

End Class
