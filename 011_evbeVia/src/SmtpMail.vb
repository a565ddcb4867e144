Imports System.Net.Mail

Public Class SmtpMail

    ''' <summary>
    ''' Builds a MailMessage from msg and sends it through srv. Failure is reported through the
    ''' returned Result instead of being thrown: any exception from an address, attachment,
    ''' connection or send ends up in the Catch below.
    ''' </summary>
    Public Function SendMail(msg As MensagemMail, srv As ServidorSmtp) As Result


        Dim Result As New Result()

        Try

            Using Mensagem As New System.Net.Mail.MailMessage()
            Mensagem.From = New MailAddress(msg.De)

            ' Para is split with no Nothing guard, so a null Para fails here and becomes an error
            ' Result. Empty segments, as from "a;;b" or a trailing ";", are skipped by the Length
            ' check.
            Dim destinatarios() As String = msg.Para.Split(";")

            For Each destinatario As String In destinatarios
                If destinatario.Length > 0 Then
                    Mensagem.To.Add(destinatario)
                End If
            Next


            ' Nothing becomes "", and splitting that gives one empty segment, which the loop
            ' skips, so no CC is added. Bcc and Anexos work the same way.
            Dim destinatarios_cc() As String = If(msg.CC, "").Split(";")

            For Each destinatario_cc As String In destinatarios_cc
                If destinatario_cc.Length > 0 Then
                    Mensagem.CC.Add(destinatario_cc)
                End If
            Next

            Dim destinatarios_bcc() As String = If(msg.Bcc, "").Split(";")

            For Each destinatario_bcc As String In destinatarios_bcc
                If destinatario_bcc.Length > 0 Then
                    Mensagem.Bcc.Add(destinatario_bcc)
                End If
            Next

            Mensagem.Subject = msg.Assunto
            Mensagem.Body = msg.Mensagem
            ' This assignment depends on PrioridadeMail keeping the numeric order of MailPriority
            ' (Normal 0, Low 1, High 2).
            Mensagem.Priority = msg.Prioridade
            Mensagem.IsBodyHtml = msg.IsMensagemHtml


            '-- anexos
            Dim arquivos_anexar() As String = If(msg.Anexos, "").Split(";")


            For Each arquivo_anexar In arquivos_anexar

                If arquivo_anexar.Length > 0 Then
                    ' A missing file is dropped without error, and the mail still goes out.
                    If FileExists(arquivo_anexar) Then
                        Mensagem.Attachments.Add(New Attachment(arquivo_anexar))
                    End If
                End If

            Next


            ' srv.Nome is used as the SMTP host name. The Using block disposes the client even
            ' when Send throws.
            Using Servidor As New SmtpClient(srv.Nome)
            ' Must come before Credentials: setting it afterwards replaces the explicit
            ' credentials.
            Servidor.UseDefaultCredentials = False
            Servidor.Credentials = New System.Net.NetworkCredential(srv.Utilizador, srv.Password)
            Servidor.EnableSsl = srv.EnableSSL
            Servidor.Port = srv.Port

            ' Send blocks until the server accepts the message or an exception is raised.
            Servidor.Send(Mensagem)

            '-- apos o envio proceder de imediato a libertacao dos anexos
            '--
            For Each att As Attachment In Mensagem.Attachments
                ' Each Attachment keeps its file open, so disposing frees the files for the
                ' caller.
                att.Dispose()
            Next
            End Using
            End Using

        Catch ex As Exception

            ' The message is prefixed with the method name so the caller can tell where the error
            ' came from.
            Result.Tipo = Result.EnumResultType.error
            Result.Mensagem = "SmtpMail::SendMail: " & ex.Message

            ' Only one level of inner exception is appended; deeper causes are dropped.
            If Not IsNothing(ex.InnerException) Then
                Result.Mensagem &= vbCrLf & "Inner : " & ex.InnerException.Message
            End If

        End Try


        Return Result


    End Function


    ''' <summary>
    ''' Returns True only for an existing file. FileInfo.Exists is False for a directory path.
    ''' </summary>
    Private Function FileExists(ByVal FileFullPath As String) As Boolean

        ' A blank or whitespace-only path counts as absent.
        If Trim(FileFullPath) = "" Then Return False

        Dim f As New System.IO.FileInfo(FileFullPath)

        Return f.Exists

    End Function


End Class

''' <summary>
''' Holds the SMTP connection settings that SendMail reads. Port and EnableSSL are applied as given.
''' </summary>
Public Class ServidorSmtp

    Public Property Nome As String
    Public Property Utilizador As String
    Public Property Password As String
    Public Property EnableSSL As Boolean
    Public Property Port As Integer

    Public Sub New()

    End Sub

End Class

''' <summary>
''' Holds one outgoing mail. Para, CC, Bcc and Anexos each hold semicolon-separated lists in one
''' string.
''' </summary>
Public Class MensagemMail

    Public Property De As String
    Public Property Para As String
    Public Property CC As String
    Public Property Bcc As String
    Public Property Assunto As String
    Public Property Mensagem As String
    Public Property IsMensagemHtml As Boolean = False
    Public Property Anexos As String
    ''' <summary>
    ''' Member order sets the underlying values Normal 0, Low 1, High 2, which are passed straight
    ''' to Priority.
    ''' </summary>
    Public Enum PrioridadeMail
        Normal
        Low
        High
    End Enum
    Public Property Prioridade As PrioridadeMail = PrioridadeMail.Normal

    Public Sub New()

    End Sub


End Class
