Option Explicit On
Imports System
Imports System.IO
Imports System.Drawing
Imports System.Windows.Forms
Imports CrystalDecisions
Imports CrystalDecisions.CrystalReports
Imports CrystalDecisions.Shared
Imports System.Environment

''' <summary>
''' Shared helpers for the program's SQL setup: a reversible character shift for the password kept
''' in the ini file, a NIF check-digit test, building and testing SQL Server connection strings from
''' that file, and folder creation.
''' </summary>
Public Class Base


#Region "Encriptar / Desencriptar"
    ''' <summary>
    ''' Reverses Encripta by lowering each character code by 13 in total, first by 5 and then by 8.
    ''' An empty or Nothing input gives an empty result, because Len returns 0 and the loop does not
    ''' run.
    ''' </summary>
    Public Function Desencripta(ByVal Texto As String) As String
        Dim Resultado As String
        Dim cod As String = String.Empty
        Dim valor As String = String.Empty
        Dim retorno As String = String.Empty
        Dim Tloop As Integer

        Resultado = ""
        cod = Texto
        Tloop = Len(Texto)

        Try
            For i As Integer = 1 To Tloop
                valor = Mid(cod, i, 1)

                ' valor is declared as String, so the code from Asc is stored as number text and
                ' converted back for the arithmetic. With 78 this gives 78 - 5 = 73, and the
                ' second step below gives 73 - 8 = 65, so 'N' becomes 'A'.
                valor = Asc(valor)
                valor = valor - 10 + 5

                valor = Chr(valor)


                valor = Asc(valor)
                valor = valor - 10 + 2
                valor = Chr(valor)

                retorno = retorno + valor
            Next

        Catch ex As Exception
            ' If Asc or Chr fails on a character, the message is shown and the function still
            ' returns the characters decoded before the failure.
            MsgBox(ex.Message.ToString, MsgBoxStyle.Critical, "Encripta")
        End Try

        Resultado = retorno
        Return Resultado
    End Function

    ''' <summary>
    ''' Raises each character code by 13 in total, first by 5 and then by 8, so 'A' (65) goes to 70
    ''' and then to 78, 'N'. Desencripta undoes exactly these two offsets, so both functions must
    ''' keep the same values or stored passwords stop decoding.
    ''' </summary>
    Public Function Encripta(ByVal Valor As String) As String
        Dim Tloop As Integer
        Dim Resultado, Resultado1, Resultado2, RET As String

        Tloop = Len(Valor)

        Resultado = ""
        Resultado2 = ""
        Resultado1 = Valor

        Try

            For i As Integer = 1 To Tloop

                Resultado = Mid(Resultado1, i, 1)

                Resultado = Asc(Resultado)
                Resultado = Resultado + 10 - 5

                Resultado = Chr(Resultado)

                Resultado = Asc(Resultado)
                Resultado = Resultado + 10 - 2
                Resultado = Chr(Resultado)

                Resultado2 = Resultado2 + Resultado

            Next

        Catch er As Exception
            MsgBox(er.Message.ToString, MsgBoxStyle.Critical, "Desencripta")
        End Try
        RET = Resultado2
        Return RET

    End Function

#End Region

#Region "Validar NIF"

    ''' <summary>
    ''' Returns True only for a 9-character value whose first character is one of 1, 2, 3, 5, 6, 8
    ''' or 9 and whose last digit matches the mod-11 check digit of the first eight.
    ''' </summary>
    Public Function VerificaNIF(ByVal sNIF As String) As Boolean
        Dim iDigito As Integer
        Dim soma As Integer = 0

        Dim bRet As Boolean = False
        'Verifica se o parametro foi utilizado
        If Len(sNIF) = 0 Then
            Return bRet
        End If

        'Verifica se o Campo tem 9 caracteres
        If sNIF.Length <> 9 Then
            Return bRet
        End If

        'Verifica se o nº inicial não é valido
        If InStr("1235689", Microsoft.VisualBasic.Left(sNIF.ToString, 1)) = 0 Then
            Return bRet
        End If


        For iDigito = 1 To 8
            ' Weights run from 9 for the first digit down to 2 for the eighth, and Val turns a
            ' non-digit into 0. For 123456789 the sum is 9+16+21+24+25+24+21+16 = 156.
            soma = soma + (Val(Mid(sNIF.ToString, iDigito, 1)) * (10 - iDigito))
        Next

        soma = soma Mod 11

        ' A remainder of 0 or 1 gives check digit 0, and any other remainder r gives 11 - r. For
        ' 156 mod 11 = 2 the check digit is 9, which matches the last character of 123456789, so
        ' it is accepted.
        If soma = 0 Or soma = 1 Then
            soma = 0
        Else
            soma = 11 - soma
        End If

        If soma = Microsoft.VisualBasic.Right(sNIF.ToString, 1) Then
            bRet = True
        End If

        Return bRet
    End Function

#End Region

#Region "SQL Connection Strings"
    ' Retorna a ConnectionString
    Public Function ConnectionString_Get(ByVal FicheiroIni As String) As String
        Dim Resultado As String = String.Empty
        Dim sServidor As String = String.Empty
        Dim sBaseDados As String = String.Empty
        Dim sUser As String = String.Empty
        Dim sPassword As String = String.Empty

        ' Reads server, database, user and the encrypted password from the SQL section of the
        ' given ini file, and decrypts the password before placing it in the string.
        Dim iniConfigSQL As New ini
        iniConfigSQL.FicheiroIni = FicheiroIni

        sServidor = iniConfigSQL.Ler("SQL", "Servidor")
        sBaseDados = iniConfigSQL.Ler("SQL", "Empresa")
        sUser = iniConfigSQL.Ler("SQL", "Username")
        sPassword = iniConfigSQL.Ler("SQL", "Password")
        sPassword = Desencripta(sPassword)

        ' Persist Security Info=True keeps the password readable in the connection's
        ' ConnectionString after it opens. Application Name takes the product name from the
        ' assembly info.
        Resultado = "Data Source=" & sServidor.ToString & ";" & _
                    "Initial Catalog=" & sBaseDados.Trim & ";Persist security info=True; " & _
                    "Application Name=" & My.Application.Info.ProductName & ";" & _
                    "User ID=" & sUser.Trim & ";" & _
                    "Password=" & sPassword.Trim
        Return Resultado
    End Function

#End Region

#Region "Metodos Públicos"


    ''' <summary>
    ''' Shows the SQL settings dialog and, unless it closes with Saida = -1, writes its four values
    ''' to the SQL section of the ini file. The password goes through Encripta, so the readers below
    ''' can decrypt it. The Using block disposes the form on every return path.
    ''' </summary>
    Public Function Ligacaodados_Criar(ByVal sFicheiroIni As String) As Boolean
        Using ficheiroSQL As New frmSql
        ficheiroSQL.ShowDialog()
        If ficheiroSQL.Saida = -1 Then Return False


        'Guardar dados no ficheiro
        Try
            Dim ConfigSql As New ini
            ConfigSql.FicheiroIni = sFicheiroIni
            ConfigSql.Escrever("SQL", "Servidor", ficheiroSQL.cb_Servidor.Text.ToString)
            ConfigSql.Escrever("SQL", "Empresa", ficheiroSQL.cb_BaseDeDados.Text.ToString)
            ConfigSql.Escrever("SQL", "Username", ficheiroSQL.campo_username.Text.ToString)
            ConfigSql.Escrever("SQL", "Password", Encripta(ficheiroSQL.campo_password.Text.ToString))
            ConfigSql = Nothing
            Return True
        Catch ex As Exception
            Return False
        End Try
        End Using

    End Function

    ''' <summary>
    ''' Returns True when the folder already exists or was created, including any missing parent
    ''' folders. Returns False on any exception, such as an invalid path or denied access.
    ''' </summary>
    Public Function Directoria_Criar(ByVal sPercurso As String) As Boolean

        Try
            If Not IO.Directory.Exists(sPercurso) Then
                IO.Directory.CreateDirectory(sPercurso)
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Reads the SQL settings from the ini file and builds the connection string. It hands the
    ''' string and the four values back through the ByRef arguments, then opens and closes a
    ''' connection to prove they work.
    ''' </summary>
    Public Function LigacaoBaseDados_Verificar(ByRef myConnectionString As String, _
                                               ByRef SqlServer As String, _
                                               ByRef SqlUser As String, _
                                               ByRef sqlPassword As String, _
                                               ByRef sqlDatabase As String, _
                                               Optional ByVal sPercursoIni As String = "") As Boolean

        Dim sServidor As String = String.Empty
        Dim sUtilizador As String = String.Empty
        Dim sPassword As String = String.Empty
        Dim sBaseDados As String = String.Empty
        Dim sPasswordEncriptada As String = String.Empty
        Dim iniSql As New ini
        iniSql.FicheiroIni = sPercursoIni

        'Ler Ficheiro SQL
        sServidor = iniSql.Ler("SQL", "Servidor")
        sUtilizador = iniSql.Ler("Sql", "Username")
        sPasswordEncriptada = iniSql.Ler("Sql", "Password")
        sPassword = Desencripta(sPasswordEncriptada)
        sBaseDados = iniSql.Ler("Sql", "Empresa")
        'Verificar se falta algum dado

        If sServidor = "" _
            Or sUtilizador = "" _
            Or sPassword = "" _
            Or sBaseDados = "" Then
            ' This throw is outside the Try below, so missing settings reach the caller as an
            ' exception rather than as False. A password that decrypts to an empty string also
            ' counts as missing.
            Throw New Exception("Erro no preenchimento da configuração de ligação ao SQL")
        End If

        ' Criar string de ligação SQL
        Dim AcdadosSql As New AcessoDados
        myConnectionString = ConstruirConnectionString(sServidor, sUtilizador, sPassword, sBaseDados)

        'Retornar parametros da ligação a base de dados
        SqlServer = sServidor
        ' The ByRef outputs are set before the connection test, so the caller receives them even
        ' when the test returns False.
        SqlUser = sUtilizador
        sqlPassword = sPassword
        sqlDatabase = sBaseDados

        'Testar ligação
        Try
            ' Open fails on a wrong server, database or login, and that exception becomes False.
            ' The Using block disposes the connection in either case.
            Using cn As New SqlClient.SqlConnection(myConnectionString)
                cn.Open()
                cn.Close()
            End Using

            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Same sequence as LigacaoBaseDados_Verificar, but the ini path is required.
    ''' </summary>
    Public Function LigacaoBaseDados(ByRef myConnectionString As String, _
                                     ByRef SqlServer As String, _
                                     ByRef SqlUser As String, _
                                     ByRef sqlPassword As String, _
                                     ByRef sqlDatabase As String, _
                                     ByVal sPercursoIni As String) As Boolean
        Dim sServidor As String = String.Empty
        Dim sUtilizador As String = String.Empty
        Dim sPassword As String = String.Empty
        Dim sBaseDados As String = String.Empty
        Dim sPasswordEncriptada As String = String.Empty

        'Ler Ficheiro SQL
        Dim iniSql As New ini
        iniSql.FicheiroIni = sPercursoIni
        sServidor = iniSql.Ler("SQL", "Servidor")
        sUtilizador = iniSql.Ler("Sql", "Username")
        sPasswordEncriptada = iniSql.Ler("Sql", "Password")
        sPassword = Desencripta(sPasswordEncriptada)
        sBaseDados = iniSql.Ler("Sql", "Empresa")
        iniSql = Nothing
        'Verificar se falta algum dado
        If sServidor = "" _
            Or sUtilizador = "" _
            Or sPassword = "" _
            Or sBaseDados = "" Then
            Throw New Exception("Erro no preenchimento da configuração de ligação ao SQL")
        End If


        ' Criar string de ligação SQL

        myConnectionString = ConstruirConnectionString(sServidor, sUtilizador, sPassword, sBaseDados)

        'Retornar parametros da ligação a base de dados
        SqlServer = sServidor
        SqlUser = sUtilizador
        sqlPassword = sPassword
        sqlDatabase = sBaseDados

        'Testar ligação
        Try
            Using cn As New SqlClient.SqlConnection(myConnectionString)
                cn.Open()
                cn.Close()
            End Using
            Return True

        Catch ex As Exception

            Return False
        End Try
    End Function

    ''' <summary>
    ''' Trims every part before joining them, so stray spaces typed in the settings dialog do not
    ''' reach the server name, catalog or login.
    ''' </summary>
    Private Function ConstruirConnectionString(ByVal sServidor As String, _
                                       ByVal sUser As String, _
                                       ByVal sPassword As String, _
                                       ByVal sEmpresa As String) As String
        Dim ConnectionString As String = String.Empty
        ConnectionString = "Data Source=" & sServidor.Trim & ";" & _
                           "Initial Catalog=" & sEmpresa.Trim & ";" & _
                           "persist security info=True; Application Name=" & My.Application.Info.ProductName & ";" & _
                           "User ID=" & sUser.Trim & ";" & _
                           "Password=" & sPassword.Trim
        Return ConnectionString

    End Function

#End Region

    ''' <summary>
    ''' Takes the parent of the all-users desktop, for example C:\Users\Public for
    ''' C:\Users\Public\Desktop, and returns its LorveNo subfolder, creating it when absent. Any
    ''' failure returns an empty string.
    ''' </summary>
    Public Function GetPublicLorvenoFolder() As String
        Dim dir_LorveNo As String = String.Empty

        Try
            Dim dirPublic As String = String.Empty
            dirPublic = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonDesktopDirectory)
            dir_LorveNo = IO.Path.GetDirectoryName(dirPublic) + "\LorveNo"

            If IO.Directory.Exists(dir_LorveNo) = True Then
                Return dir_LorveNo
            Else
                Dim di As IO.DirectoryInfo = IO.Directory.CreateDirectory(dir_LorveNo)
                Return dir_LorveNo
            End If
        Catch ex As Exception
            Return ""
        End Try

    End Function

End Class
