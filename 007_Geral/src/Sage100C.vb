Option Explicit On
''' <summary>
''' ERP API settings dialog: edits section [Api 100C] of the INI file in FicheiroIni through
''' cl_Sage100c. Confirmar writes the five values (the password encrypted); Cancelar writes nothing.
''' </summary>
Public Class Sage100C

    Private myFicheiroIni As String = String.Empty

    Public Property FicheiroIni As String
        Get
            Return myFicheiroIni
        End Get
        Set(ByVal value As String)
            myFicheiroIni = value
        End Set
    End Property

    ''' <summary>
    ''' Load fills the boxes from what cl_Sage100c.Ler gives for the file in myFicheiroIni, so
    ''' FicheiroIni has to be set before the form is shown; with it empty the form reads from no
    ''' file.
    ''' </summary>
    Private Sub Sage100C_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim oSage As New cl_Sage100c
        oSage.FicheiroIni = myFicheiroIni
        oSage.Ler()
        tb_PercursoSage.Text = oSage.PercursoSage
        tb_PercursoLog.Text = oSage.PercursoLog
        tb_Empresa.Text = oSage.Empresa
        tb_User.Text = oSage.User
        tb_Password.Text = oSage.Password
        oSage = Nothing
    End Sub

    ''' <summary>
    ''' The four text values are trimmed but the password is not, so its spaces are kept. OK and
    ''' Close run only if Escrever returns without throwing; otherwise the message is shown and the
    ''' form stays open with what was typed.
    ''' </summary>
    Private Sub bt_Confirmar_Click(sender As Object, e As EventArgs) Handles bt_Confirmar.Click
        Try
            Dim oSage As New cl_Sage100c
            With oSage
                .FicheiroIni = myFicheiroIni
                .PercursoSage = tb_PercursoSage.Text.Trim
                .PercursoLog = tb_PercursoLog.Text.Trim
                .Empresa = tb_Empresa.Text.Trim
                .User = tb_User.Text.Trim
                .Password = tb_Password.Text
                .Escrever()
            End With
            oSage = Nothing
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        Catch ex As Exception
            MsgBox(ex.Message.ToString, MsgBoxStyle.Critical, "Configuração da API")
        End Try
    End Sub

    ''' <summary>
    ''' Close without a DialogResult gives Cancel to a ShowDialog caller, which can tell it apart
    ''' from Confirmar's OK.
    ''' </summary>
    Private Sub bt_Cancelar_Click(sender As Object, e As EventArgs) Handles bt_Cancelar.Click
        Me.Close()
    End Sub

End Class
