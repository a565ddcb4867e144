Option Explicit On
Imports System.Data.SqlClient
''' <summary>
''' Keeps one row per program in table isi_sistema of the company database: Numero (the program's
''' number), Versao (the program version last started) and VersaoCatalogo (the version of the
''' program's own tables, which the program itself raises; a new row starts at 0). The table is
''' created where it is missing.
''' </summary>
Public Class Sistema

    Public Function sistema(ByVal iAplicacao As Integer, ByVal sVersao As String, ByVal sConnectionString As String) As Boolean
        Try
            Using cn As New SqlConnection(sConnectionString)
                cn.Open()
                Using cmd As New SqlCommand("SELECT COUNT(*) FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = @Tabela", cn)
                    cmd.Parameters.AddWithValue("@Tabela", "isi_sistema")
                    If CInt(cmd.ExecuteScalar()) = 0 Then
                        cmd.CommandText = "CREATE TABLE isi_sistema (Numero int NOT NULL PRIMARY KEY, Versao nvarchar(50) NULL, VersaoCatalogo int NOT NULL DEFAULT 0)"
                        cmd.ExecuteNonQuery()
                    End If
                End Using
                Using cmd As New SqlCommand("UPDATE isi_sistema SET Versao = @Versao WHERE Numero = @Numero", cn)
                    cmd.Parameters.AddWithValue("@Versao", sVersao)
                    cmd.Parameters.AddWithValue("@Numero", iAplicacao)
                    If cmd.ExecuteNonQuery() = 0 Then
                        cmd.CommandText = "INSERT INTO isi_sistema (Numero, Versao, VersaoCatalogo) VALUES (@Numero, @Versao, 0)"
                        cmd.ExecuteNonQuery()
                    End If
                End Using
            End Using
            Return True
        Catch ex As Exception
            MsgBox(ex.Message.ToString, MsgBoxStyle.Critical, "Sistema")
            Return False
        End Try
    End Function

End Class
