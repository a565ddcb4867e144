Option Explicit On
Imports System.Data.SqlClient

Public Class cl_SqlConnection


    ''' <summary>
    ''' Opens the SQL settings dialog filled with the values already in the ini file, with the
    ''' password decrypted for display. Unless the dialog closes with Saida = -1, it writes the
    ''' edited values back with the password re-encrypted. It returns True in both cases.
    ''' </summary>
    Public Function Connection_Show(ByVal sFicheiroIni As String) As Boolean
        Dim sServidor As String = String.Empty
        Dim sBaseDados As String = String.Empty
        Dim sUser As String = String.Empty
        Dim sPassword As String = String.Empty
        Dim sPasswordEncriptada As String = String.Empty

        'Ler Ficheiro SQL
        Dim cIni As New ini
        Dim cBase As New Base

        cIni.FicheiroIni = sFicheiroIni
        sServidor = cIni.Ler("SQL", "Servidor")
        sBaseDados = cIni.Ler("SQL", "Empresa")
        sUser = cIni.Ler("SQL", "Username")
        sPassword = cIni.Ler("SQL", "Password")
        sPassword = cBase.Desencripta(sPassword)

        ' The form is not in a Using block, so it is disposed explicitly below, after its fields
        ' have been read.
        Dim ficheiroSQL As New frmSql
        ficheiroSQL.sServidor = sServidor
        ficheiroSQL.sUser = sUser
        ficheiroSQL.sPassword = sPassword
        ficheiroSQL.sBaseDados = sBaseDados

        ficheiroSQL.ShowDialog()


        Select Case ficheiroSQL.Saida
            Case -1
            Case Else
                'Guardar dados no ficheiro
                cIni.Escrever("SQL", "Servidor", ficheiroSQL.cb_Servidor.Text.ToString)
                cIni.Escrever("SQL", "Empresa", ficheiroSQL.cb_BaseDeDados.Text.ToString)
                cIni.Escrever("SQL", "Username", ficheiroSQL.campo_username.Text.ToString)
                cIni.Escrever("SQL", "Password", cBase.Encripta(ficheiroSQL.campo_password.Text.ToString))
        End Select

        cIni = Nothing
        ficheiroSQL.Dispose()
        ficheiroSQL = Nothing
        cBase = Nothing
        Return True
    End Function

End Class
