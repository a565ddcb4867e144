' Sends one email over SMTP through System.Net.Mail, taking its settings either from the eMail
' section of an INI file (Enviar) or from this object's properties (Enviar_P). Both paths first
' copy the server, port, SSL flag, login, sender and extra Bcc into locals. They then build an
' SmtpClient and a MailMessage from those locals and call Send. Failures are shown in a message
' box and reported as a False return instead of being thrown. PercursoFicheiroConfiguracao must be
' set before Enviar or Configurar, since both use that INI path.
Imports System.Net
Imports System.Net.Mail
Imports Geral.Base
Public Class Mail
    Public Event Erro(nNumero As Long, sMensagem As String)
    ''' <summary>
    ''' Raised with a short stage text before reading settings, connecting, composing and sending in
    ''' Enviar; Enviar_P raises it only before connecting.
    ''' </summary>
    Public Event Progresso(sMensagem As String)
    ''' <summary>
    ''' Backing fields for the properties below; only Enviar_P reads them, while Enviar takes its
    ''' values from the INI file.
    ''' </summary>
    Private MyServer As String = String.Empty
    Private mySSL As Boolean = False
    Private myPorta As Integer = 0
    Private myAtenticacao As Boolean = False
    Private myUser As String = String.Empty
    ''' <summary>
    ''' Held exactly as assigned; Enviar_P passes it straight to NetworkCredential with no
    ''' Desencripta step, unlike the INI path.
    ''' </summary>
    Private myPassword As String = String.Empty
    Private myEmail_De As String = String.Empty
    ''' <summary>
    ''' Extra blind-copy address that Enviar_P adds to every message when it is not blank.
    ''' </summary>
    Private myEmail_bcc As String = String.Empty
    Public Property Server As String
        Get
            Return MyServer
        End Get
        Set(ByVal vNewValue As String)
            MyServer = vNewValue
        End Set
    End Property
    Public Property SSL As Boolean
        Get
            Return mySSL
        End Get
        Set(ByVal vNewValue As Boolean)
            mySSL = vNewValue
        End Set
    End Property
    Public Property Porta As Integer
        Get
            Return myPorta
        End Get
        Set(ByVal vNewValue As Integer)
            myPorta = vNewValue
        End Set
    End Property
    Public Property Autenticacao As Boolean
        Get
            Return myAtenticacao
        End Get
        Set(ByVal vNewValue As Boolean)
            myAtenticacao = vNewValue
        End Set
    End Property
    Public Property User As String
        Get
            Return myUser
        End Get
        Set(ByVal vNewValue As String)
            myUser = vNewValue
        End Set
    End Property
    Public Property Password As String
        Get
            Return myPassword
        End Get
        Set(ByVal vNewValue As String)
            myPassword = vNewValue
        End Set
    End Property
    Public Property Email_De As String
        Get
            Return myEmail_De
        End Get
        Set(ByVal vNewValue As String)
            myEmail_De = vNewValue
        End Set
    End Property
    Public Property Email_bcc As String
        Get
            Return myEmail_bcc
        End Get
        Set(ByVal vNewValue As String)
            myEmail_bcc = vNewValue
        End Set
    End Property
    ''' <summary>
    ''' Path of the INI file that Enviar reads and that Configurar hands to the configuration form;
    ''' nothing is read until one of them runs.
    ''' </summary>
    Dim myFicheiroIni As String
    Public Property PercursoFicheiroConfiguracao() As String
        Get
            Return myFicheiroIni
        End Get
        Set(ByVal vNewValue As String)
            myFicheiroIni = vNewValue
        End Set
    End Property
    ''' <summary>
    ''' Reads the SMTP settings from the INI file, then sends one message. Returns True only after
    ''' Send completes, and False when either reading or sending throws. sPara, sCC and sBcc are
    ''' each added only when not blank, and MailAddressCollection.Add accepts a comma-separated list
    ''' in each.
    ''' </summary>
    Public Function Enviar(ByVal sPara As String, ByVal sCC As String, ByVal sBcc As String, ByVal sAssunto As String, _
    ByVal sMensagem As String, ByVal bHtml As Boolean) As Boolean
        Dim my_password = String.Empty
        Dim sServidor As String = String.Empty
        Dim bSSL As Boolean
        Dim nPorta As Integer
        Dim bAutenticacao As Boolean
        Dim sUtilizador As String = String.Empty
        Dim sPassword As String = String.Empty
        Dim sEmail_De As String = String.Empty
        Dim sEmail_Bcc As String = String.Empty
        Try
            RaiseEvent Progresso("Ler configurações")
            Dim ficheiro_ini As New ini
            Dim EncryptDecrypt As New Base
            With ficheiro_ini
                .FicheiroIni = myFicheiroIni
                sServidor = .Ler("eMail", "Servidor")
                ' Only an ssl value of exactly "1" turns SSL on; any other text, including an
                ' empty one, leaves it off. The 1 or 0 is converted to Boolean.
                bSSL = If(.Ler("eMail", "ssl") = "1", 1, 0)
                ' The Porta text is converted to Integer implicitly; non-numeric text throws into
                ' the Catch below, so the method returns False before connecting.
                nPorta = .Ler("eMail", "Porta")
                If .Ler("eMail", "Autenticacao") = "1" Then
                    bAutenticacao = True
                    sUtilizador = .Ler("eMail", "Utilizador")
                    my_password = .Ler("eMail", "Password")
                    ' A blank stored password leaves sPassword empty instead of calling
                    ' Desencripta.
                    If my_password.Trim > "" Then sPassword = EncryptDecrypt.Desencripta(my_password)
                Else
                    ' Nothing assigned to a Boolean gives False, so the client later falls back to
                    ' default credentials.
                    bAutenticacao = Nothing
                    sUtilizador = ""
                    sPassword = ""
                End If
                sEmail_De = .Ler("eMail", "De")
                sEmail_Bcc = .Ler("eMail", "Bcc")
            End With
            ficheiro_ini = Nothing
        Catch ex As Exception
            ' Shows only the message text; the sending block below shows the full exception.
            MsgBox(ex.Message.ToString)
            Return False
        End Try
        Try
            Dim client As New SmtpClient()
            Dim oMail As New MailMessage()
            RaiseEvent Progresso("Ligar ao servidor")
            client.Host = sServidor
            ' With authentication on, the explicit user and password replace the default
            ' credentials; otherwise the process's default credentials are sent.
            If bAutenticacao = True Then
                client.UseDefaultCredentials = False
                client.Credentials = New NetworkCredential(sUtilizador, sPassword)
            Else
                client.UseDefaultCredentials = True
            End If
            client.Port = nPorta
            client.EnableSsl = bSSL
            RaiseEvent Progresso("Compor Mensagem")
            ' Replaces the MailMessage created a few lines above; only this second instance is
            ' filled and sent.
            oMail = New MailMessage()
            'rementente
            oMail.From = New MailAddress(sEmail_De)
            'destinatario
            If sPara.Trim > "" Then oMail.To.Add(sPara.ToString)
            If sCC.Trim > "" Then oMail.CC.Add(sCC.ToString)
            If sBcc.Trim > "" Then oMail.Bcc.Add(sBcc.ToString)
            ' The configured Bcc is added after any Bcc from the caller, so both receive a blind
            ' copy.
            If sEmail_Bcc.Trim > "" Then oMail.Bcc.Add(sEmail_Bcc.ToString)
            'assunto
            oMail.Subject = sAssunto.ToString
            'corpo do email
            oMail.IsBodyHtml = bHtml
            oMail.Body = sMensagem.ToString
            RaiseEvent Progresso("Enviar mensagem")
            ' Send is synchronous. A rejected address, an unreachable host or an authentication
            ' failure throws here and is handled by the Catch below.
            client.Send(oMail)
            Return True
        Catch ex As Exception
            MsgBox(ex.ToString)
            Return False
        Finally

        End Try
    End Function
    ''' <summary>
    ''' Opens the configuration form modally, pointed at the same INI path that Enviar reads, and
    ''' returns when the form closes.
    ''' </summary>
    Public Sub Configurar()
        Dim f As New frmMailConfig
        f.Percurso = myFicheiroIni
        f.ShowDialog()
        f = Nothing
    End Sub
    ''' <summary>
    ''' Same sending steps as Enviar, but every setting comes from this object's properties instead
    ''' of the INI file. Server, Porta and Email_De, plus User and Password when Autenticacao is
    ''' True, must be set first. An empty Email_De makes the MailAddress constructor throw, so the
    ''' method returns False.
    ''' </summary>
    Public Function Enviar_P(ByVal sPara As String, ByVal sCC As String, ByVal sBcc As String, ByVal sAssunto As String, _
    ByVal sMensagem As String, ByVal bHtml As Boolean) As Boolean
        Dim my_password = String.Empty
        Dim sServidor As String = String.Empty
        Dim bSSL As Boolean
        Dim nPorta As Integer
        Dim bAutenticacao As Boolean
        Dim sUtilizador As String = String.Empty
        Dim sPassword As String = String.Empty
        Dim sEmail_De As String = String.Empty
        Dim sEmail_Bcc As String = String.Empty
        Try
            sServidor = MyServer
            bSSL = mySSL
            nPorta = myPorta
            If myAtenticacao = True Then
                bAutenticacao = True
                sUtilizador = myUser
                sPassword = myPassword
            Else
                ' As in Enviar, this gives False, so default credentials are used below.
                bAutenticacao = Nothing
                sUtilizador = ""
                sPassword = ""
            End If
            sEmail_De = myEmail_De
            sEmail_Bcc = myEmail_bcc
        Catch ex As Exception
            MsgBox(ex.Message.ToString)
            Return False
        End Try
        Try
            Dim client As New SmtpClient()
            Dim oMail As New MailMessage()
            RaiseEvent Progresso("Ligar ao servidor")
            client.Host = sServidor
            If bAutenticacao = True Then
                client.UseDefaultCredentials = False
                client.Credentials = New NetworkCredential(sUtilizador, sPassword)
            Else
                client.UseDefaultCredentials = True
            End If
            client.Port = nPorta
            client.EnableSsl = bSSL
            oMail = New MailMessage()
            'rementente
            oMail.From = New MailAddress(sEmail_De)
            'destinatario
            If sPara.Trim > "" Then oMail.To.Add(sPara.ToString)
            If sCC.Trim > "" Then oMail.CC.Add(sCC.ToString)
            If sBcc.Trim > "" Then oMail.Bcc.Add(sBcc.ToString)
            If sEmail_Bcc.Trim > "" Then oMail.Bcc.Add(sEmail_Bcc.ToString)
            'assunto
            oMail.Subject = sAssunto.ToString
            'corpo do email
            oMail.IsBodyHtml = bHtml
            oMail.Body = sMensagem.ToString
            ' Unlike Enviar, no Progresso is raised for composing or sending.
            client.Send(oMail)
            Return True
        Catch ex As Exception
            MsgBox(ex.ToString)
            Return False
        Finally

        End Try
    End Function
End Class
