' Sends one e-mail through SMTP and reports the outcome through a Boolean result and the ByRef
' error text sErro. Enviar builds the message with System.Net.Mail and sends it without SSL. When
' UsaTls reads as 1, Enviar instead hands every argument to EnviarTLS, which builds the same
' message with the EASendMail library. Both methods split the To, CC and BCC strings on
' semicolons, accept one attachment path, send the body as HTML, and leave sErro empty only after
' a send that threw nothing.
Imports System.Net.Mail


Public Class Cl_EnviarMail
    ''' <summary>
    ''' Returns True and clears sErro after a send that threw nothing. Any exception is caught, its
    ''' message goes to sErro and the result is False; causes include a bad address, an unreadable
    ''' attachment path, a non-numeric port or a server error.
    ''' </summary>
    Public Function Enviar(ByVal sRemete As String, ByVal sPara As String, ByVal sAssunto As String, ByVal sTexto As String, ByVal sCC As String, ByVal sBCC As String, ByRef sErro As String, ByVal sEmailEmissorSMTP As String, ByVal sPasswordSMTP As String, ByVal sPortaSMTP As String, ByVal sServidorSMTP As String, ByVal sAttach As String, ByVal UsaTls As String) As Boolean

        Dim MyMailMessage As MailMessage
        Dim sArray() As String
        Dim i As Int16
        Dim Attachment As Attachment
        Dim SmtpClient As SmtpClient

        ' UsaTls is the INI text ("1" = TLS); Val reads an empty or other value as 0 (no TLS).
        If Val(UsaTls) = 1 Then
            EnviarTLS(sRemete, sPara, sAssunto, sTexto, sCC, sBCC, sErro, sEmailEmissorSMTP, sPasswordSMTP, sPortaSMTP, sServidorSMTP, sAttach)
            ' EnviarTLS leaves sErro as "" only after a send that raised no exception.
            Return sErro = ""
        End If

        Try

            MyMailMessage = New MailMessage()

            MyMailMessage.From = New MailAddress(sRemete)

            ' Each semicolon-separated piece becomes one recipient, so "a@x;b@y" gives two. An
            ' empty piece, as from a trailing semicolon in "a@x;", makes MailAddress throw, and
            ' the whole send ends in the Catch.
            sArray = Split(sPara, ";")
            For i = 0 To UBound(sArray)
                MyMailMessage.To.Add(New MailAddress((sArray(i))))
            Next


            MyMailMessage.Subject = sAssunto
            MyMailMessage.Body = sTexto

            ' Comparing with "" skips the CC block for an empty or Nothing value, because Visual
            ' Basic treats Nothing as an empty string in this comparison.
            If sCC > "" Then
                sArray = Split(sCC, ";")
                For i = 0 To UBound(sArray)
                    MyMailMessage.CC.Add(sArray(i))
                Next
            End If

            If sBCC > "" Then
                sArray = Split(sBCC, ";")
                For i = 0 To UBound(sArray)
                    MyMailMessage.Bcc.Add(sArray(i))
                Next
            End If

            MyMailMessage.Priority = MailPriority.High


            If sAttach > "" Then
                ' The attachment opens the file at this path. MailMessage.Dispose in the Finally
                ' block also disposes its attachments and so releases the file.
                Attachment = New Attachment(sAttach)
                MyMailMessage.Attachments.Add(Attachment)
            End If

            ' Para notificações:
            MyMailMessage.DeliveryNotificationOptions = Net.Mail.DeliveryNotificationOptions.OnFailure
            SmtpClient = New SmtpClient

            With SmtpClient
                .Credentials = New System.Net.NetworkCredential(sEmailEmissorSMTP, sPasswordSMTP)
                ' The port string is converted implicitly, so a non-numeric value throws here,
                ' before anything is sent.
                .Port = sPortaSMTP
                .EnableSsl = False
                .Host = sServidorSMTP
            End With

            ' The body always goes out as HTML, the same as HtmlBody in EnviarTLS.
            MyMailMessage.IsBodyHtml = True
            SmtpClient.Send(MyMailMessage)

            sErro = ""

            Enviar = True
        Catch ex As Exception
            ' Inside a Catch, Err is filled from the caught exception, so this is the same text as
            ' ex.Message.
            sErro = Err.Description.ToString

            Enviar = False
        Finally
            ' Locals start as Nothing, so these checks also cover a failure that happened before
            ' either object was created.
            If MyMailMessage IsNot Nothing Then MyMailMessage.Dispose()
            If SmtpClient IsNot Nothing Then SmtpClient.Dispose()
        End Try


    End Function

    ''' <summary>
    ''' Mirrors Enviar but sends with EASendMail through the server configured below. The result is
    ''' True on both the success and the Catch path, so a direct caller must read sErro to learn
    ''' whether the send worked.
    ''' </summary>
    Public Function EnviarTLS(ByVal sRemete As String, ByVal sPara As String, ByVal sAssunto As String, ByVal sTexto As String, ByVal sCC As String, ByVal sBCC As String, ByRef sErro As String, ByVal sEmailEmissorSMTP As String, ByVal sPasswordSMTP As String, ByVal sPortaSMTP As String, ByVal sServidorSMTP As String, ByVal sAttach As String) As Boolean

        Dim MyMailMessage As EASendMail.SmtpMail
        Dim sArray() As String
        Dim i As Int16
        Dim SmtpClient As EASendMail.SmtpClient
        Dim oServer As EASendMail.SmtpServer

        Try

            MyMailMessage = New EASendMail.SmtpMail("YOUR-EASENDMAIL-LICENSE-CODE")
            SmtpClient = New EASendMail.SmtpClient

            MyMailMessage.From = New EASendMail.MailAddress(sRemete)

            sArray = Split(sPara, ";")
            For i = 0 To UBound(sArray)
                MyMailMessage.To.Add(New EASendMail.MailAddress((sArray(i))))
            Next

            MyMailMessage.Subject = sAssunto
            MyMailMessage.HtmlBody = sTexto

            If sCC > "" Then
                sArray = Split(sCC, ";")
                For i = 0 To UBound(sArray)
                    MyMailMessage.Cc.Add(New EASendMail.MailAddress(sArray(i)))
                Next
            End If

            If sBCC > "" Then
                sArray = Split(sBCC, ";")
                For i = 0 To UBound(sArray)
                    MyMailMessage.Bcc.Add(New EASendMail.MailAddress(sArray(i)))
                Next
            End If

            MyMailMessage.Priority = 1


            If sAttach > "" Then
                MyMailMessage.AddAttachment(sAttach)
            End If


            ' Configure SMTP Server
            oServer = New EASendMail.SmtpServer(sServidorSMTP)
            oServer.UseDefaultCredentials = False
            oServer.User = sEmailEmissorSMTP
            oServer.Password = sPasswordSMTP
            ' As in Enviar, the port string is converted implicitly, and a non-numeric value ends
            ' in the Catch.
            oServer.Port = sPortaSMTP
            oServer.ConnectType = 1


            ' do send the email via specified SMTP server 
            SmtpClient.SendMail(oServer, MyMailMessage)
            sErro = ""


        Catch ex As Exception
            ' The exception text in sErro is the only sign of failure the caller receives.
            sErro = ex.Message
        End Try
        Return True
    End Function

End Class
