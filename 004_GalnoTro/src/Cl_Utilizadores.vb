''' <summary>
''' Reads, lists, saves, deletes and checks the passwords of application users. Each user is spread
''' over two tables joined on CodUtil: isi_Utilizadores holds the code, name, encrypted password and
''' e-mail, and isi_Utilizadores_EXT holds the level and the permission flags. Every method opens
''' its own Geral.AcessoDados with the connection string from mySession and builds SQL text with any
''' single quotes in the code doubled. Escrever stores the password through Geral.Base.Encripta, and
''' Utilizador_ValidarPassword reads it back through Desencripta. Failures come back as False or
''' Nothing rather than as exceptions, except in Ler.
''' </summary>
Public Class Cl_Utilizadores

#Region "Variaveis"

    Public Event Mensagem(ByVal sTitulo As String, ByVal sMensagem As String, ByVal iNivel As Integer)

#End Region


#Region "Apagar"

    ''' <summary>
    ''' Deletes the main row and then the extension row, and returns True only when both ExecutaSql
    ''' calls report True. VB's And evaluates both sides, so the second delete still runs after the
    ''' first one fails.
    ''' </summary>
    Public Function Apagar(sCodigo As String) As Boolean

        Dim sSql As String = String.Empty
        Apagar = False
        Try

            Dim oDp As New Geral.AcessoDados
            oDp.ConectionString = mySession.ConnectionString.ToString

            ' Doubling quotes keeps the code inside the literal, so a code AB'C is sent as
            ' 'AB''C'.
            sSql = "DELETE FROM isi_Utilizadores WHERE (CodUtil = '" & Replace(sCodigo, "'", "''") & "')"

            Apagar = oDp.ExecutaSql(sSql)

            sSql = "DELETE FROM isi_Utilizadores_EXT Where (CodUtil = '" & Replace(sCodigo, "'", "''") & "')"

            Apagar = Apagar And oDp.ExecutaSql(sSql)


        Catch ex As Exception

            Apagar = False

        End Try

    End Function

#End Region


#Region "Gravar Registo"

    ''' <summary>
    ''' Saves by replacing: both rows for sCodigo are deleted first, then new rows are built from
    ''' the first row of dtIn and written back. dtIn must hold at least one row with every column
    ''' read below. Otherwise the exception ends the method with False, and the deletes may already
    ''' have run.
    ''' </summary>
    Public Function Escrever(dtIn As DataTable, sCodigo As String) As Boolean

        Dim sSql As String = String.Empty
        Dim oDp As New Geral.AcessoDados
        oDp.ConectionString = mySession.ConnectionString.ToString
        Escrever = False
        Dim dtTemp As DataTable

        Try

            sSql = "DELETE FROM isi_Utilizadores WHERE (CodUtil = '" & Replace(sCodigo, "'", "''") & "')"
            Escrever = oDp.ExecutaSql(sSql)
            sSql = " delete from isi_Utilizadores_EXT WHERE(CodUtil = '" & Replace(sCodigo, "'", "''") & "')"
            Escrever = Escrever And oDp.ExecutaSql(sSql)

            ' Reading the emptied selection gives a table with the right schema for NewRow. A row
            ' is added only when the delete left none.
            sSql = "SELECT  CodUtil, Nome, Password,eMail FROM   isi_Utilizadores WHERE  (CodUtil = '" & Replace(sCodigo, "'", "''") & "')"
            dtTemp = oDp.DataTable_Get(sSql)
            If dtTemp.Rows.Count = 0 Then
                Dim drow As DataRow = dtTemp.NewRow

                drow("CodUtil") = dtIn.Rows(0).Item("CodUtil")
                drow("Nome") = dtIn.Rows(0).Item("Nome")

                Dim oBase As New Geral.Base
                ' The password is the only value that is transformed. The stored text is what
                ' Utilizador_ValidarPassword later decrypts and compares.
                drow("Password") = oBase.Encripta(CStr(dtIn.Rows(0).Item("Password")))
                drow("eMail") = dtIn.Rows(0).Item("eMail")
                oBase = Nothing

                dtTemp.Rows.Add(drow)
                Escrever = Escrever And oDp.DataTable_Set(dtTemp, sSql)
            End If

            ' SELECT * lets the extension table's schema, including the permission columns copied
            ' below, come from the database.
            sSql = "SELECT * FROM isi_Utilizadores_EXT WHERE  (CodUtil = '" & Replace(sCodigo, "'", "''") & "')"
            dtTemp = oDp.DataTable_Get(sSql)
            If dtTemp.Rows.Count = 0 Then
                Dim drow1 As DataRow = dtTemp.NewRow

                drow1("CodUtil") = dtIn.Rows(0).Item("CodUtil")
                drow1("Nivel") = dtIn.Rows(0).Item("Nivel")
                drow1("PedidoInterno") = dtIn.Rows(0).Item("PedidoInterno")
                drow1("AprovarPedInterno") = dtIn.Rows(0).Item("AprovarPedInterno")
                drow1("GerarOrcamento") = dtIn.Rows(0).Item("GerarOrcamento")
                drow1("PedidoEncomenda") = dtIn.Rows(0).Item("PedidoEncomenda")
                drow1("AprovarPedEncomenda") = dtIn.Rows(0).Item("AprovarPedEncomenda")
                drow1("GerarEncomenda") = dtIn.Rows(0).Item("GerarEncomenda")

                dtTemp.Rows.Add(drow1)
                Escrever = Escrever And oDp.DataTable_Set(dtTemp, sSql)
            End If


        Catch ex As Exception
            Escrever = False
        End Try

        oDp = Nothing
        dtTemp = Nothing

    End Function

#End Region

#Region "Ler Registo"

    ''' <summary>
    ''' Returns one user's full record from both tables. Because of the INNER JOIN, a user with no
    ''' isi_Utilizadores_EXT row yields an empty table. There is no Try here, so data errors reach
    ''' the caller.
    ''' </summary>
    Public Function Ler(sCodigo As String) As DataTable

        Dim dt As New DataTable
        Dim sSql As String = String.Empty

        sSql = "SELECT u.CodUtil, "
        sSql += " u.Nome, "
        sSql += " u.Password, "
        sSql += " ua.Nivel,u.eMail,ua.PedidoInterno,ua.AprovarPedInterno,ua.GerarOrcamento,ua.PedidoEncomenda,ua.AprovarPedEncomenda,ua.GerarEncomenda "
        sSql += " From isi_Utilizadores as u INNER JOIN isi_Utilizadores_EXT as ua ON u.CodUtil = ua.CodUtil "
        sSql += " WHERE  (u.CodUtil = '" & Replace(sCodigo, "'", "''") & "')"

        Dim oDp As New Geral.AcessoDados
        oDp.ConectionString = mySession.ConnectionString.ToString
        dt = oDp.DataTable_Get(sSql)

        oDp = Nothing

        Return dt

    End Function

#End Region

#Region "Lista"

    ''' <summary>
    ''' Returns every user's code (renamed Código) and name, or Nothing on error.
    ''' </summary>
    Public Function Lista(Optional bInactivos As Boolean = False) As DataTable

        Dim dt As New DataTable
        Dim sSql As String = String.Empty

        sSql = "SELECT CodUtil AS Código, Nome FROM isi_Utilizadores "

        Try

            Dim oDp As New Geral.AcessoDados
            oDp.ConectionString = mySession.ConnectionString.ToString

            dt = oDp.DataTable_Get(sSql)

            oDp = Nothing

        Catch ex As Exception

            dt = Nothing

        End Try

        Return dt

    End Function

#End Region

#Region "Ler Registo Codigo / Nome"

    ''' <summary>
    ''' Reads the main table only, with the code column named Codigo. The N prefix makes the literal
    ''' Unicode, and an error returns Nothing.
    ''' </summary>
    Public Function Utilizador_Get_Light(sCodigo As String) As DataTable

        Dim dt As New DataTable

        Dim sSql As String = String.Empty


        sSql = "SELECT CodUtil as Codigo, "
        sSql += " Nome, "
        sSql += " Password,eMail"
        sSql += " From  isi_Utilizadores "
        sSql += " WHERE  (CodUtil = N'" & Replace(sCodigo, "'", "''") & "')"

        Try

            Dim oDp As New Geral.AcessoDados
            oDp.ConectionString = mySession.ConnectionString.ToString
            dt = oDp.DataTable_Get(sSql)


            oDp = Nothing

        Catch ex As Exception

            dt = Nothing

        End Try

        Return dt

    End Function

#End Region

#Region "ValidarPassword"

    ''' <summary>
    ''' Compares sPassword with the decrypted stored password of sUser. sNome, iNivel and sMail are
    ''' filled whenever the user row exists, even when the password does not match, so callers must
    ''' check the result before using them.
    ''' </summary>
    Public Function Utilizador_ValidarPassword(sUser As String, sPassword As String, ByRef sNome As String, ByRef iNivel As Integer, ByRef sEmpresa As String, ByRef sEmpresa_Nome As String, ByRef sMail As String) As Boolean

        Dim dt As New DataTable
        Dim sSql As String = String.Empty
        Dim oFrm As New Geral.Base

        sSql = "SELECT u.CodUtil, "
        sSql += " u.Nome, "
        sSql += "u.Password, u.eMail,"
        sSql += " afo.Nivel"
        sSql += " From isi_Utilizadores as u INNER JOIN isi_Utilizadores_EXT as afo ON u.CodUtil = afo.CodUtil "
        sSql += " WHERE        (u.CodUtil = N'" & Replace(sUser, "'", "''") & "')"


        Try

            Dim oDp As New Geral.AcessoDados
            oDp.ConectionString = mySession.ConnectionString.ToString
            dt = oDp.DataTable_Get(sSql)

            If dt.Rows.Count > 0 Then

                sNome = dt.Rows(0).Item("Nome").ToString
                ' A NULL Nivel becomes an empty string, which makes CInt throw, and the Catch
                ' turns that into False.
                iNivel = CInt(dt.Rows(0).Item("Nivel").ToString)
                sMail = dt.Rows(0).Item("eMail").ToString
                Dim sPass As String = oFrm.Desencripta(dt.Rows(0).Item("Password").ToString)

                If sPass = sPassword Then
                    Utilizador_ValidarPassword = True
                Else
                    Utilizador_ValidarPassword = False
                End If

            Else
                Utilizador_ValidarPassword = False
            End If

        Catch ex As Exception
            Utilizador_ValidarPassword = False
        End Try


    End Function

#End Region


End Class
