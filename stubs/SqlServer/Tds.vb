' Stand-in for SQL Server's network side: the TDS 7.4 protocol as Mono's System.Data.SqlClient speaks
' it. Pre-login (no encryption), SQL login, SQL batches, RPC (sp_executesql with parameters, sp_databases),
' transaction manager requests, result sets (COLMETADATA, TABNAME/COLINFO for KeyInfo, ROW, DONE) and
' errors as ERROR tokens.

Imports System.IO
Imports System.Net.Sockets
Imports System.Numerics
Imports System.Text

''' <summary>A column type on the wire, from a declared T-SQL type.</summary>
Friend Class TipoTds
    Public Const INTN As Byte = &H26
    Public Const BITN As Byte = &H68
    Public Const FLTN As Byte = &H6D
    Public Const MONEYN As Byte = &H6E
    Public Const DATETIMN As Byte = &H6F
    Public Const DECIMALN As Byte = &H6A
    Public Const NVARCHAR As Byte = &HE7
    Public Const VARBINARY As Byte = &HA5

    Public Codigo As Byte
    Public Tamanho As Integer       ' bytes for numbers; characters (text) or bytes (binary), -1 = max
    Public Precisao As Byte
    Public Escala As Byte

    Public Shared Function DoDeclarado(decl As String) As TipoTds
        If String.IsNullOrEmpty(decl) Then Return Nothing
        Dim s = decl.ToLowerInvariant().Trim()
        Dim i = s.IndexOf("("c)
        Dim baseT = If(i >= 0, s.Substring(0, i), s).Trim()
        Dim args As String() = If(i >= 0, s.Substring(i + 1).TrimEnd(")"c).Split(","c), New String() {})
        Dim n1 As Integer = -2, n2 As Integer = 0
        If args.Length > 0 AndAlso Not Integer.TryParse(args(0).Trim(), n1) Then n1 = -1
        If args.Length > 1 Then Integer.TryParse(args(1).Trim(), n2)
        ' Unlike SQL Server, which sends date, datetime2, time, datetimeoffset and
        ' uniqueidentifier columns with their own wire types, this stub sends date and datetime2
        ' as 8-byte datetime and the other three as nvarchar text. Smallmoney and smalldatetime go
        ' out in the 8-byte money and datetime forms rather than their 4-byte ones.
        Select Case baseT
            Case "int", "integer" : Return New TipoTds With {.Codigo = INTN, .Tamanho = 4, .Precisao = 10}
            Case "smallint" : Return New TipoTds With {.Codigo = INTN, .Tamanho = 2, .Precisao = 5}
            Case "tinyint" : Return New TipoTds With {.Codigo = INTN, .Tamanho = 1, .Precisao = 3}
            Case "bigint" : Return New TipoTds With {.Codigo = INTN, .Tamanho = 8, .Precisao = 19}
            Case "bit" : Return New TipoTds With {.Codigo = BITN, .Tamanho = 1, .Precisao = 1}
            Case "float", "double", "double precision" : Return New TipoTds With {.Codigo = FLTN, .Tamanho = 8, .Precisao = 53}
            Case "real" : Return New TipoTds With {.Codigo = FLTN, .Tamanho = 4, .Precisao = 24}
            Case "money", "smallmoney" : Return New TipoTds With {.Codigo = MONEYN, .Tamanho = 8, .Precisao = 19, .Escala = 4}
            Case "decimal", "numeric" : Return New TipoTds With {.Codigo = DECIMALN, .Tamanho = 17, .Precisao = CByte(If(n1 > 0, Math.Min(n1, 38), 18)), .Escala = CByte(Math.Max(0, n2))}
            Case "datetime", "smalldatetime", "date", "datetime2" : Return New TipoTds With {.Codigo = DATETIMN, .Tamanho = 8, .Precisao = 23, .Escala = 3}
            ' Timestamp and rowversion go out as varbinary here, while SQL Server sends them as
            ' binary(8).
            Case "binary", "varbinary", "image", "timestamp", "rowversion"
                Return New TipoTds With {.Codigo = VARBINARY, .Tamanho = If(baseT = "image" OrElse n1 = -1 OrElse n1 > 8000, -1, If(n1 > 0, n1, 8000))}
        End Select
        If Tradutor.EhTipoTexto(baseT) OrElse baseT = "time" OrElse baseT = "datetimeoffset" Then
            Dim n = n1
            ' Text, ntext and xml go out as nvarchar(max) here, while SQL Server sends each of
            ' them with its own type code.
            If baseT.Contains("text") OrElse baseT = "xml" OrElse n = -1 OrElse n > 4000 Then n = -1
            If n = -2 Then n = If(baseT = "sysname", 128, If(baseT = "uniqueidentifier", 36, If(baseT.StartsWith("time") OrElse baseT.StartsWith("datetime"), 34, 1)))
            Return New TipoTds With {.Codigo = NVARCHAR, .Tamanho = n}
        End If
        Return Nothing
    End Function
End Class

''' <summary>Writes TDS tokens into a buffer.</summary>
Friend Class Escritor
    Public ReadOnly B As New MemoryStream

    Public Sub U8(v As Integer)
        B.WriteByte(CByte(v And &HFF))
    End Sub
    Public Sub U16(v As Integer)
        U8(v) : U8(v >> 8)
    End Sub
    Public Sub I32(v As Integer)
        Dim x = BitConverter.GetBytes(v)
        B.Write(x, 0, 4)
    End Sub
    Public Sub I64(v As Long)
        Dim x = BitConverter.GetBytes(v)
        B.Write(x, 0, 8)
    End Sub
    Public Sub Bytes(x As Byte())
        B.Write(x, 0, x.Length)
    End Sub
    ''' <summary>B_VARCHAR: byte length in characters, UTF-16.</summary>
    Public Sub BTexto(s As String)
        U8(s.Length)
        Bytes(Encoding.Unicode.GetBytes(s))
    End Sub
    ''' <summary>US_VARCHAR: ushort length in characters, UTF-16.</summary>
    Public Sub USTexto(s As String)
        U16(s.Length)
        Bytes(Encoding.Unicode.GetBytes(s))
    End Sub
End Class

Friend Class SessaoTds

    Private Shared ReadOnly sColacao As Byte() = {&H9, &H4, &HD0, &H0, &H34}     ' Latin1_General_CI_AS
    Private Const DONE_MORE As Integer = 1, DONE_ERROR As Integer = 2, DONE_COUNT As Integer = &H10, DONE_ATTN As Integer = &H20

    Private ReadOnly mCliente As TcpClient
    Private ReadOnly mRede As NetworkStream
    Private ReadOnly mMotor As Motor
    Private ReadOnly mUtilizador As String
    Private ReadOnly mPassword As String
    Private mTamPacote As Integer = 4096
    Private ReadOnly mSpid As Integer
    Private Shared mProximoSpid As Integer = 51
    Private ReadOnly bLog As Boolean = Environment.GetEnvironmentVariable("SQLSTANDIN_LOG") = "1"

    Public Sub New(cliente As TcpClient, pasta As String, utilizador As String, password As String)
        mCliente = cliente
        mCliente.NoDelay = True
        mRede = cliente.GetStream()
        mMotor = New Motor(pasta)
        mUtilizador = utilizador
        mPassword = password
        mSpid = Threading.Interlocked.Increment(mProximoSpid)
    End Sub

    Public Sub Corre()
        Try
            Dim tipo As Byte, estado As Byte
            Do
                Dim msg = LeMensagem(tipo, estado)
                If msg Is Nothing Then Exit Do
                If (estado And &H8) <> 0 Then mMotor.Reinicia()
                Select Case tipo
                    Case &H12 : PreLogin()
                    Case &H10 : If Not Login(msg) Then Exit Do
                    Case &H1 : Lote(msg)
                    Case &H3 : Rpc(msg)
                    Case &HE : Transacao(msg)
                    Case &H6
                        Dim e As New Escritor
                        Feito(e, &HFD, DONE_ATTN, 0, 0)
                        Envia(e)
                    Case Else : Exit Do
                End Select
            Loop
        Catch ex As IOException
        Catch ex As ObjectDisposedException
        Catch ex As Exception
            Console.Error.WriteLine("SqlServer: " & ex.ToString())
        Finally
            mMotor.Fecha()
            mCliente.Close()
        End Try
    End Sub

#Region "Packets"

    Private Function LeTudo(n As Integer) As Byte()
        Dim b(n - 1) As Byte
        Dim lidos = 0
        While lidos < n
            Dim k = mRede.Read(b, lidos, n - lidos)
            If k <= 0 Then Return Nothing
            lidos += k
        End While
        Return b
    End Function

    ''' <summary>One message (all its packets up to end-of-message).</summary>
    Private Function LeMensagem(ByRef tipo As Byte, ByRef estado As Byte) As Byte()
        Dim ms As New MemoryStream
        Dim bPrimeiro = True
        Do
            Dim h = LeTudo(8)
            If h Is Nothing Then Return Nothing
            If bPrimeiro Then
                tipo = h(0)
                estado = h(1)
                bPrimeiro = False
            End If
            Dim n = (CInt(h(2)) << 8) Or h(3)
            Dim corpo = LeTudo(n - 8)
            If corpo Is Nothing Then Return Nothing
            ms.Write(corpo, 0, corpo.Length)
            If (h(1) And 1) <> 0 Then Exit Do
        Loop
        Return ms.ToArray()
    End Function

    Private Sub Envia(e As Escritor, Optional tipo As Byte = 4)
        Dim dados = e.B.ToArray()
        If Environment.GetEnvironmentVariable("SQLSTANDIN_LOG") = "2" Then Console.Error.WriteLine("out> " & BitConverter.ToString(dados))
        Dim max = mTamPacote - 8
        Dim pos = 0
        Dim id = 1
        Do
            Dim n = Math.Min(max, dados.Length - pos)
            Dim h(7) As Byte
            h(0) = tipo
            h(1) = CByte(If(pos + n >= dados.Length, 1, 0))
            h(2) = CByte((n + 8) >> 8)
            h(3) = CByte((n + 8) And &HFF)
            h(4) = CByte(mSpid >> 8)
            h(5) = CByte(mSpid And &HFF)
            h(6) = CByte(id And &HFF)
            mRede.Write(h, 0, 8)
            mRede.Write(dados, pos, n)
            pos += n
            id += 1
        Loop While pos < dados.Length
        mRede.Flush()
    End Sub

#End Region

#Region "Login"

    Private Sub PreLogin()
        Dim e As New Escritor
        ' VERSION, ENCRYPTION (not supported), INSTOPT, THREADID, MARS; data after 5*5+1 bytes
        Dim opcoes = {New Byte() {0, 6}, New Byte() {1, 1}, New Byte() {2, 1}, New Byte() {3, 0}, New Byte() {4, 1}}
        Dim pos = 26
        For Each o In opcoes
            e.U8(o(0))
            e.U8(pos >> 8) : e.U8(pos And &HFF)
            e.U8(0) : e.U8(o(1))
            pos += o(1)
        Next
        e.U8(&HFF)
        e.Bytes(New Byte() {11, 0, &HB, &HB8, 0, 0})
        ' The ENCRYPTION answer is always "not supported", whatever the client asks, so the
        ' session runs without TLS. SQL Server can offer or require encryption instead.
        e.U8(2)
        e.U8(0)
        e.U8(0)
        Envia(e)
    End Sub

    Private Shared Function TextoLogin(msg As Byte(), pos As Integer) As String
        Dim ib = BitConverter.ToUInt16(msg, pos)
        Dim cch = BitConverter.ToUInt16(msg, pos + 2)
        Return Encoding.Unicode.GetString(msg, ib, cch * 2)
    End Function

    Private Function Login(msg As Byte()) As Boolean
        Dim e As New Escritor
        mTamPacote = Math.Max(512, Math.Min(32767, BitConverter.ToInt32(msg, 8)))
        Dim sUser = TextoLogin(msg, 40)
        Dim ib = BitConverter.ToUInt16(msg, 44)
        Dim cch = BitConverter.ToUInt16(msg, 46)
        Dim pw(cch * 2 - 1) As Byte
        For k = 0 To cch * 2 - 1
            Dim b = msg(ib + k) Xor &HA5
            pw(k) = CByte(((b And &HF) << 4) Or (b >> 4))
        Next
        Dim sPassword = Encoding.Unicode.GetString(pw)
        Dim sBase = TextoLogin(msg, 68)
        Dim bExtensao = (msg(27) And &H10) <> 0
        ' Only one login exists: the user name is compared ignoring case and the password exactly,
        ' against the values given to the constructor. SQL Server checks its own logins instead.
        If Not sUser.Equals(mUtilizador, StringComparison.OrdinalIgnoreCase) OrElse sPassword <> mPassword Then
            EscreveErro(e, 18456, 14, "Login failed for user '" & sUser & "'.")
            Feito(e, &HFD, DONE_ERROR, 0, 0)
            Envia(e)
            Return False
        End If
        If Not mMotor.Existe(sBase) Then
            EscreveErro(e, 4060, 11, "Cannot open database """ & sBase & """ requested by the login. The login failed.")
            EscreveErro(e, 18456, 14, "Login failed for user '" & sUser & "'.")
            Feito(e, &HFD, DONE_ERROR, 0, 0)
            Envia(e)
            Return False
        End If
        mMotor.Abre(sBase)
        EnvTexto(e, 1, mMotor.BaseAtual, "master")
        ' collation
        e.U8(&HE3) : e.U16(3 + sColacao.Length) : e.U8(7) : e.U8(sColacao.Length) : e.Bytes(sColacao) : e.U8(0)
        EnvTexto(e, 2, "us_english", "")
        Dim nome = "Microsoft SQL Server"
        e.U8(&HAD)
        e.U16(1 + 4 + 1 + nome.Length * 2 + 4)
        e.U8(1)
        e.Bytes(New Byte() {&H74, 0, 0, 4})
        e.BTexto(nome)
        e.Bytes(New Byte() {11, 0, &HB, &HB8})
        EnvTexto(e, 4, mTamPacote.ToString(), "4096")
        If bExtensao Then
            e.U8(&HAE) : e.U8(&HFF)
        End If
        Feito(e, &HFD, 0, 0, 0)
        Envia(e)
        Return True
    End Function

#End Region

#Region "Requests"

    Private Shared Function SaltaCabecalhos(msg As Byte()) As Integer
        Dim total = BitConverter.ToInt32(msg, 0)
        Return If(total >= 4 AndAlso total <= msg.Length, total, 0)
    End Function

    Private Sub Lote(msg As Byte())
        Dim p = SaltaCabecalhos(msg)
        Dim sql = Encoding.Unicode.GetString(msg, p, msg.Length - p)
        If bLog Then Console.Error.WriteLine("batch> " & sql)
        Dim e As New Escritor
        Dim saida As New List(Of Object)
        Dim erro As ErroSql = Nothing
        Try
            mMotor.Executa(sql, New Dictionary(Of String, Object), New Dictionary(Of String, String), saida)
        Catch ex As ErroSql
            erro = ex
        Catch ex As Exception
            ' Any exception other than ErroSql is reported as error 50000 with the exception's
            ' message, here and in Rpc and Transacao. SQL Server would raise its own numbered
            ' error.
            erro = New ErroSql(50000, ex.Message)
        End Try
        Escreve(e, saida, erro, False)
        Envia(e)
    End Sub

    Private Class Leitor
        Public M As Byte()
        Public P As Integer
        Public Function U8() As Integer
            P += 1
            Return M(P - 1)
        End Function
        Public Function U16() As Integer
            P += 2
            Return BitConverter.ToUInt16(M, P - 2)
        End Function
        Public Function I32() As Integer
            P += 4
            Return BitConverter.ToInt32(M, P - 4)
        End Function
        Public Function Bytes(n As Integer) As Byte()
            Dim b(n - 1) As Byte
            Array.Copy(M, P, b, 0, n)
            P += n
            Return b
        End Function
        Public Function Texto(nChars As Integer) As String
            P += nChars * 2
            Return Encoding.Unicode.GetString(M, P - nChars * 2, nChars * 2)
        End Function
    End Class

    ''' <summary>Reads one RPC parameter value (TYPE_INFO then data); sTipo gets a T-SQL type name.</summary>
    Private Shared Function LeValor(l As Leitor, ByRef sTipo As String) As Object
        Dim t = l.U8()
        Select Case t
            Case &H1F : sTipo = "int" : Return DBNull.Value
            Case &H30 : sTipo = "tinyint" : Return CLng(l.U8())
            Case &H32 : sTipo = "bit" : Return l.U8() <> 0
            Case &H34 : sTipo = "smallint" : Return CLng(CShort(l.U16()))
            Case &H38 : sTipo = "int" : Return CLng(l.I32())
            Case &H7F : sTipo = "bigint" : Dim b = l.Bytes(8) : Return BitConverter.ToInt64(b, 0)
            Case &H3E : sTipo = "float" : Dim b = l.Bytes(8) : Return BitConverter.ToDouble(b, 0)
            Case &H3B : sTipo = "real" : Dim b = l.Bytes(4) : Return CDbl(BitConverter.ToSingle(b, 0))
            Case &H3D : sTipo = "datetime" : Return DataTds(l.Bytes(8))
            Case &H3C : sTipo = "money" : Return Dinheiro(l.Bytes(8))
            Case &H26, &H68, &H6D, &H6E, &H6F, &H24
                Dim tam = l.U8()
                Dim n = l.U8()
                If n = 0 Then sTipo = "int" : Return DBNull.Value
                Dim b = l.Bytes(n)
                Select Case t
                    Case &H26
                        sTipo = "bigint"
                        Select Case n
                            Case 1 : Return CLng(b(0))
                            Case 2 : Return CLng(BitConverter.ToInt16(b, 0))
                            Case 4 : Return CLng(BitConverter.ToInt32(b, 0))
                            Case Else : Return BitConverter.ToInt64(b, 0)
                        End Select
                    Case &H68 : sTipo = "bit" : Return b(0) <> 0
                    Case &H6D : sTipo = "float" : Return If(n = 4, CDbl(BitConverter.ToSingle(b, 0)), BitConverter.ToDouble(b, 0))
                    Case &H6E : sTipo = "money" : Return If(n = 4, BitConverter.ToInt32(b, 0) / 10000.0, Dinheiro(b))
                    Case &H6F
                        sTipo = "datetime"
                        If n = 4 Then Return New DateTime(1900, 1, 1).AddDays(BitConverter.ToUInt16(b, 0)).AddMinutes(BitConverter.ToUInt16(b, 2))
                        Return DataTds(b)
                    Case Else : sTipo = "uniqueidentifier" : Return New Guid(b)
                End Select
            Case &H6A, &H6C
                l.U8()
                Dim iPrec = l.U8()
                Dim iEsc = l.U8()
                sTipo = "decimal(" & iPrec & "," & iEsc & ")"
                Dim n = l.U8()
                If n = 0 Then Return DBNull.Value
                Dim sinal = l.U8()
                Dim mag = l.Bytes(n - 1)
                Dim bi As New BigInteger(mag.Concat(New Byte() {0}).ToArray())
                Dim d = CDec(bi) / CDec(Math.Pow(10, iEsc))
                Return If(sinal = 1, d, -d)
            Case &H28
                sTipo = "date"
                Dim n = l.U8()
                If n = 0 Then Return DBNull.Value
                Dim b = l.Bytes(3)
                Return New DateTime(1, 1, 1).AddDays(b(0) Or (CInt(b(1)) << 8) Or (CInt(b(2)) << 16))
            Case &H2A
                sTipo = "datetime2"
                Dim escala = l.U8()
                Dim n = l.U8()
                If n = 0 Then Return DBNull.Value
                Dim b = l.Bytes(n)
                Dim tb = New Byte(7) {}
                Array.Copy(b, 0, tb, 0, n - 3)
                Dim ticks = BitConverter.ToInt64(tb, 0) * CLng(Math.Pow(10, 7 - escala))
                Return New DateTime(1, 1, 1).AddDays(b(n - 3) Or (CInt(b(n - 2)) << 8) Or (CInt(b(n - 1)) << 16)).AddTicks(ticks)
            Case &HE7, &HEF, &HA7, &HAF, &HA5, &HAD
                Dim max = l.U16()
                Dim bTexto = (t = &HE7 OrElse t = &HEF OrElse t = &HA7 OrElse t = &HAF)
                If bTexto Then l.Bytes(5)
                sTipo = If(bTexto, "nvarchar(" & If(max = &HFFFF, "max", CStr(max)) & ")", "varbinary(max)")
                Dim b As Byte()
                If max = &HFFFF Then
                    Dim total = BitConverter.ToUInt64(l.Bytes(8), 0)
                    If total = UInt64.MaxValue Then Return DBNull.Value
                    Dim ms As New MemoryStream
                    Do
                        Dim c = l.I32()
                        If c = 0 Then Exit Do
                        ms.Write(l.Bytes(c), 0, c)
                    Loop
                    b = ms.ToArray()
                Else
                    Dim n = l.U16()
                    If n = &HFFFF Then Return DBNull.Value
                    b = l.Bytes(n)
                End If
                If t = &HE7 OrElse t = &HEF Then Return Encoding.Unicode.GetString(b)
                ' Non-Unicode values are decoded with code page 1252, ignoring the collation bytes
                ' skipped above. SQL Server decodes them with the collation sent with the value.
                If bTexto Then Return Encoding.GetEncoding(1252).GetString(b)
                Return b
            Case &H63, &H23, &H22
                Dim max = l.I32()
                If t <> &H22 Then l.Bytes(5)
                sTipo = If(t = &H22, "image", "ntext")
                Dim n = l.I32()
                If n = -1 Then Return DBNull.Value
                Dim b = l.Bytes(n)
                If t = &H63 Then Return Encoding.Unicode.GetString(b)
                If t = &H23 Then Return Encoding.GetEncoding(1252).GetString(b)
                Return b
        End Select
        Throw New ErroSql(8016, "The incoming RPC parameter type 0x" & t.ToString("X2") & " is not supported by this server.")
    End Function

    Private Shared Function DataTds(b As Byte()) As DateTime
        Return New DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(b, 0)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(b, 4) / 0.3))
    End Function

    Private Shared Function Dinheiro(b As Byte()) As Decimal
        Dim v = (CLng(BitConverter.ToInt32(b, 0)) << 32) Or BitConverter.ToUInt32(b, 4)
        Return CDec(v) / 10000D
    End Function

    Private Sub Rpc(msg As Byte())
        Dim l As New Leitor With {.M = msg, .P = SaltaCabecalhos(msg)}
        Dim e As New Escritor
        While l.P < msg.Length
            Dim saida As New List(Of Object)
            Dim erro As ErroSql = Nothing
            Try
                Dim n = l.U16()
                Dim sProc As String
                If n = &HFFFF Then
                    Dim id = l.U16()
                    ' SQL Server recognises a set of well-known procedure ids. Here only id 10
                    ' maps to sp_executesql, and any other id becomes a name such as #11 that is
                    ' passed on as it is.
                    sProc = If(id = 10, "sp_executesql", "#" & id)
                Else
                    sProc = l.Texto(n)
                End If
                l.U16()
                Dim valores As New List(Of Object)
                Dim nomes As New List(Of String)
                Dim tipos As New List(Of String)
                While l.P < msg.Length AndAlso msg(l.P) <> &HFF AndAlso msg(l.P) <> &H80
                    Dim sNome = l.Texto(l.U8())
                    ' The parameter status flags are skipped, so output parameters are read as
                    ' plain input and never sent back as RETURNVALUE tokens, as SQL Server would
                    ' send them.
                    l.U8()
                    Dim sTipo As String = Nothing
                    valores.Add(LeValor(l, sTipo))
                    nomes.Add(sNome.ToLowerInvariant())
                    tipos.Add(sTipo)
                End While
                If l.P < msg.Length Then l.P += 1
                Dim sNomeProc = sProc.Split("."c).Last().Trim("["c, "]"c)
                If bLog Then Console.Error.WriteLine("rpc> " & sNomeProc & " " & If(valores.Count > 0, Convert.ToString(valores(0)), "") & " | " & String.Join(", ", Enumerable.Range(0, nomes.Count).Select(Function(k) nomes(k) & "=" & Convert.ToString(valores(k)))))
                If sNomeProc.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase) Then
                    Dim pars As New Dictionary(Of String, Object)
                    Dim tps As New Dictionary(Of String, String)
                    ' The first two values are the statement and its parameter declaration string.
                    ' Each remaining parameter keeps the type of its wire value, whereas SQL
                    ' Server converts it to the type named in that declaration.
                    For k = 2 To valores.Count - 1
                        pars(nomes(k)) = valores(k)
                        tps(nomes(k)) = tipos(k)
                    Next
                    mMotor.Executa(Convert.ToString(valores(0)), pars, tps, saida)
                ElseIf Not mMotor.Procedimento(sNomeProc, saida) Then
                    Throw New ErroSql(2812, "Could not find stored procedure '" & sNomeProc & "'.")
                End If
            Catch ex As ErroSql
                erro = ex
            Catch ex As Exception
                erro = New ErroSql(50000, ex.Message)
            End Try
            Escreve(e, saida, erro, True)
            If erro IsNot Nothing Then Exit While
        End While
        Envia(e)
    End Sub

    Private Sub Transacao(msg As Byte())
        Dim l As New Leitor With {.M = msg, .P = SaltaCabecalhos(msg)}
        Dim pedido = l.U16()
        Dim e As New Escritor
        Dim saida As New List(Of Object)
        Dim erro As ErroSql = Nothing
        Try
            ' Any other request type, such as the distributed-transaction ones, is answered with a
            ' plain DONE and no error. SQL Server carries such requests out or refuses them.
            Select Case pedido
                Case 5
                    ' The isolation-level byte of a begin request is read and ignored, whereas SQL
                    ' Server applies it to the new transaction.
                    l.U8()
                    mMotor.IniciaTransacao(saida)
                Case 7, 8
                    Dim sNome = If(l.P < msg.Length, l.Texto(l.U8()), "")
                    Dim bNova = l.P < msg.Length AndAlso l.U8() <> 0
                    If pedido = 7 Then mMotor.Confirma(saida) Else mMotor.Reverte(sNome, saida)
                    If bNova Then mMotor.IniciaTransacao(saida)
                Case 9
                    mMotor.Guarda(l.Texto(l.U8()))
            End Select
        Catch ex As ErroSql
            erro = ex
        Catch ex As Exception
            erro = New ErroSql(50000, ex.Message)
        End Try
        If bLog Then Console.Error.WriteLine("tm> " & pedido)
        Escreve(e, saida, erro, False)
        Envia(e)
    End Sub

#End Region

#Region "Tokens"

    Private Sub Feito(e As Escritor, token As Byte, estado As Integer, comando As Integer, linhas As Long)
        e.U8(token)
        e.U16(estado)
        e.U16(comando)
        e.I64(linhas)
    End Sub

    Private Sub EscreveErro(e As Escritor, numero As Integer, classe As Byte, mensagem As String)
        Dim servidor = "localhost"
        e.U8(&HAA)
        e.U16(4 + 1 + 1 + 2 + mensagem.Length * 2 + 1 + servidor.Length * 2 + 1 + 4)
        e.I32(numero)
        e.U8(1)
        e.U8(classe)
        e.USTexto(mensagem)
        e.BTexto(servidor)
        e.BTexto("")
        e.I32(1)
    End Sub

    Private Sub EnvTexto(e As Escritor, tipo As Byte, nova As String, antiga As String)
        e.U8(&HE3)
        e.U16(1 + 1 + nova.Length * 2 + 1 + antiga.Length * 2)
        e.U8(tipo)
        e.BTexto(nova)
        e.BTexto(antiga)
    End Sub

    ''' <summary>Writes the outcome of one batch or RPC.</summary>
    Private Sub Escreve(e As Escritor, saida As List(Of Object), erro As ErroSql, bRpc As Boolean)
        Dim tokFeito As Byte = If(bRpc, CByte(&HFF), CByte(&HFD))
        For Each o In saida
            If TypeOf o Is Conjunto Then
                Dim c = CType(o, Conjunto)
                Metadados(e, c)
                If Not c.SoEsquema Then
                    For Each linha In c.Linhas
                        e.U8(&HD1)
                        For i = 0 To c.Colunas.Count - 1
                            Valor(e, c.Colunas(i).Tipo, linha(i), c.Colunas(i).Nulavel)
                        Next
                    Next
                End If
                Feito(e, tokFeito, DONE_MORE Or If(c.SoEsquema, 0, DONE_COUNT), &HC1, c.Linhas.Count)
            ElseIf TypeOf o Is Contagem Then
                Dim c = CType(o, Contagem)
                Feito(e, tokFeito, DONE_MORE Or If(mMotor.NoCount OrElse c.Comando = 0, 0, DONE_COUNT), c.Comando, c.Linhas)
            ElseIf TypeOf o Is MudaTransacao Then
                Dim m = CType(o, MudaTransacao)
                Dim d = BitConverter.GetBytes(m.Descritor)
                e.U8(&HE3)
                e.U16(1 + 1 + 8 + 1)
                e.U8(m.Tipo)
                If m.Tipo = 8 Then
                    e.U8(8) : e.Bytes(d) : e.U8(0)
                Else
                    e.U8(0) : e.U8(8) : e.Bytes(d)
                End If
            ElseIf TypeOf o Is MudaBase Then
                Dim m = CType(o, MudaBase)
                EnvTexto(e, 1, m.Nova, m.Antiga)
            End If
        Next
        If erro IsNot Nothing Then
            If bLog Then Console.Error.WriteLine("error> " & erro.Numero & " " & erro.Message)
            EscreveErro(e, erro.Numero, erro.Classe, erro.Message)
        End If
        If bRpc Then
            ' The return status is fixed at 0, or at -6 after an error, rather than being the
            ' procedure's own return value as SQL Server sends it.
            e.U8(&H79) : e.I32(If(erro Is Nothing, 0, -6))
            Feito(e, &HFE, If(erro Is Nothing, 0, DONE_ERROR), 0, 0)
        Else
            Feito(e, &HFD, If(erro Is Nothing, 0, DONE_ERROR), 0, 0)
        End If
    End Sub

    Private Sub Metadados(e As Escritor, c As Conjunto)
        e.U8(&H81)
        e.U16(c.Colunas.Count)
        For Each col In c.Colunas
            e.I32(0)
            Dim flags = If(col.Nulavel, 1, 0) Or If(col.Identidade, &H10, &H8)
            e.U16(flags)
            Dim t = col.Tipo
            e.U8(t.Codigo)
            Select Case t.Codigo
                Case TipoTds.NVARCHAR
                    e.U16(If(t.Tamanho = -1, &HFFFF, t.Tamanho * 2))
                    e.Bytes(sColacao)
                Case TipoTds.VARBINARY
                    e.U16(If(t.Tamanho = -1, &HFFFF, t.Tamanho))
                Case TipoTds.DECIMALN
                    ' Decimal columns always announce the 17-byte maximum here, whereas SQL Server
                    ' announces 5, 9, 13 or 17 bytes depending on the precision.
                    e.U8(17) : e.U8(t.Precisao) : e.U8(t.Escala)
                Case Else
                    e.U8(t.Tamanho)
            End Select
            e.BTexto(col.Nome)
        Next
        If Not c.ComChave Then Return
        ' KeyInfo: the base tables and, per column, its table, key and base name
        Dim tabelas = c.Colunas.Where(Function(x) x.TabelaBase <> "").Select(Function(x) x.TabelaBase).Distinct(StringComparer.OrdinalIgnoreCase).ToList()
        Dim t2 As New Escritor
        For Each tb In tabelas
            t2.U8(1)
            t2.USTexto(tb)
        Next
        e.U8(&HA4) : e.U16(CInt(t2.B.Length)) : e.Bytes(t2.B.ToArray())
        Dim t3 As New Escritor
        For i = 0 To c.Colunas.Count - 1
            Dim col = c.Colunas(i)
            Dim iTab = If(col.TabelaBase = "", 0, tabelas.FindIndex(Function(x) x.Equals(col.TabelaBase, StringComparison.OrdinalIgnoreCase)) + 1)
            Dim bOutroNome = iTab > 0 AndAlso col.ColunaBase <> "" AndAlso col.ColunaBase <> col.Nome
            t3.U8(i + 1)
            t3.U8(iTab)
            t3.U8(If(iTab = 0, 4, 0) Or If(col.Chave, 8, 0) Or If(bOutroNome, &H20, 0))
            If bOutroNome Then t3.BTexto(col.ColunaBase)
        Next
        e.U8(&HA5) : e.U16(CInt(t3.B.Length)) : e.Bytes(t3.B.ToArray())
    End Sub

    Private Shared Function ParaDouble(v As Object) As Double
        If TypeOf v Is String Then
            Dim s = CStr(v).Trim()
            If s = "" Then Return 0
            Return Double.Parse(s, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture)
        End If
        If TypeOf v Is Boolean Then Return If(CBool(v), 1, 0)
        Return Convert.ToDouble(v, Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>One value in a ROW, converted to the column's type (NULL when it cannot be). A column not nullable of a fixed-size type goes without its length byte, as SqlClient then reads it.</summary>
    Private Shared Sub Valor(e As Escritor, t As TipoTds, v As Object, bNulavel As Boolean)
        Dim bNulo = v Is Nothing OrElse IsDBNull(v)
        Try
            Select Case t.Codigo
                Case TipoTds.NVARCHAR
                    If bNulo Then
                        If t.Tamanho = -1 Then e.I64(-1) Else e.U16(&HFFFF)
                        Return
                    End If
                    Dim s As String
                    If TypeOf v Is DateTime Then
                        s = TextoData(CType(v, DateTime))
                    ElseIf TypeOf v Is Double Then
                        s = CDbl(v).ToString("0.###############", Globalization.CultureInfo.InvariantCulture)
                    ElseIf TypeOf v Is Byte() Then
                        s = Encoding.UTF8.GetString(CType(v, Byte()))
                    Else
                        s = Convert.ToString(v, Globalization.CultureInfo.InvariantCulture)
                    End If
                    ' Text longer than a declared length under 4000 is cut short here when sent.
                    ' SQL Server checks the length when the value is stored instead.
                    If t.Tamanho > 0 AndAlso s.Length > t.Tamanho AndAlso t.Tamanho < 4000 Then s = s.Substring(0, t.Tamanho)
                    Dim b = Encoding.Unicode.GetBytes(s)
                    If t.Tamanho = -1 Then
                        e.I64(b.Length)
                        If b.Length > 0 Then e.I32(b.Length) : e.Bytes(b)
                        e.I32(0)
                    Else
                        e.U16(b.Length) : e.Bytes(b)
                    End If
                    Return
                Case TipoTds.VARBINARY
                    If bNulo Then
                        If t.Tamanho = -1 Then e.I64(-1) Else e.U16(&HFFFF)
                        Return
                    End If
                    Dim b = If(TypeOf v Is Byte(), CType(v, Byte()), Encoding.UTF8.GetBytes(Convert.ToString(v)))
                    If t.Tamanho = -1 Then
                        e.I64(b.Length)
                        If b.Length > 0 Then e.I32(b.Length) : e.Bytes(b)
                        e.I32(0)
                    Else
                        e.U16(b.Length) : e.Bytes(b)
                    End If
                    Return
            End Select
            Dim bFixo = Not bNulavel AndAlso t.Codigo <> TipoTds.DECIMALN
            If bNulo AndAlso Not bFixo Then
                e.U8(0)
                Return
            End If
            ' A NULL in a column not marked nullable is sent as 0 or as 1900-01-01. SQL Server
            ' never holds NULL in such a column.
            If bNulo Then v = If(t.Codigo = TipoTds.DATETIMN, CObj(New DateTime(1900, 1, 1)), CObj(0))
            Dim x As New Escritor
            Select Case t.Codigo
                Case TipoTds.INTN
                    Dim n = CLng(Math.Truncate(ParaDouble(v)))
                    Select Case t.Tamanho
                        Case 1 : x.U8(CInt(n))
                        Case 2 : x.U16(CInt(n))
                        Case 4 : x.I32(CInt(n))
                        Case Else : x.I64(n)
                    End Select
                Case TipoTds.BITN
                    x.U8(If(ParaDouble(v) <> 0, 1, 0))
                Case TipoTds.FLTN
                    If t.Tamanho = 4 Then x.Bytes(BitConverter.GetBytes(CSng(ParaDouble(v)))) Else x.Bytes(BitConverter.GetBytes(ParaDouble(v)))
                Case TipoTds.MONEYN
                    Dim m = CLng(Math.Round(CDec(ParaDouble(v)) * 10000D))
                    x.I32(CInt(m >> 32))
                    x.I32(CInt(m And &HFFFFFFFFL))
                Case TipoTds.DECIMALN
                    Dim d = If(TypeOf v Is Decimal, CDec(v), CDec(ParaDouble(v)))
                    d = Math.Round(d, t.Escala, MidpointRounding.AwayFromZero)
                    Dim bi = New BigInteger(Math.Abs(d) * CDec(Math.Pow(10, t.Escala)))
                    x.U8(If(d < 0, 0, 1))
                    Dim mag = bi.ToByteArray()
                    Dim m16(15) As Byte
                    Array.Copy(mag, m16, Math.Min(16, mag.Length))
                    x.Bytes(m16)
                Case TipoTds.DATETIMN
                    Dim d As DateTime
                    If Not LeData(v, d) Then d = New DateTime(1900, 1, 1)
                    Dim dias = (d.Date - New DateTime(1900, 1, 1)).Days
                    Dim ticks = CInt(Math.Round(d.TimeOfDay.TotalMilliseconds * 0.3))
                    If ticks >= 25920000 Then
                        dias += 1
                        ticks = 0
                    End If
                    x.I32(dias)
                    x.I32(ticks)
            End Select
            If Not bFixo Then e.U8(CInt(x.B.Length))
            e.Bytes(x.B.ToArray())
        Catch ex As Exception
            If t.Codigo = TipoTds.NVARCHAR OrElse t.Codigo = TipoTds.VARBINARY OrElse (Not bNulavel AndAlso t.Codigo <> TipoTds.DECIMALN) Then Throw
            ' A value that cannot be converted for a nullable fixed-size column, or for any
            ' decimal column, goes out as NULL (length 0). SQL Server would fail with a conversion
            ' error instead.
            e.U8(0)
        End Try
    End Sub

#End Region

End Class
