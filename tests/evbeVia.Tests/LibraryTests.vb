Imports Xunit

Public Class LibraryTests

    <Fact>
    Public Sub ReadCSV_LeTitulosELinhas()
        Dim sFicheiro As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString() & ".csv")
        ' Semicolon-separated with CRLF line ends, and the first line gives the column names. A
        ' plus sign and an accented letter must survive unchanged.
        IO.File.WriteAllText(sFicheiro, "Artigo;Qtd" & vbCrLf & "A1;2" & vbCrLf & "B2+C;5" & vbCrLf & "Peça;1" & vbCrLf)
        Try
            Dim oLeitor As New evbeVia.XclDataReader With {.FileName = sFicheiro}
            ' An empty name is passed because a CSV file holds only one table.
            Dim dt As DataTable = oLeitor.ReadDataFile("")
            Assert.Equal({"Artigo", "Qtd"}, dt.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName).ToArray())
            Assert.Equal(3, dt.Rows.Count)
            ' Values come back as text, so the quantity in the second data row is the string 5.
            Assert.Equal("5", dt.Rows(1)("Qtd"))
            Assert.Equal({"A1", "B2+C", "Peça"}, dt.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("Artigo"))).ToArray())
            ' A CSV file lists a single table, named after the file without its extension.
            Assert.Equal({IO.Path.GetFileNameWithoutExtension(sFicheiro)}, oLeitor.ReadDataTables().ToArray())
        Finally
            IO.File.Delete(sFicheiro)
        End Try
    End Sub

    <Fact>
    Public Sub ReadCSV_LinhaInicialSemTitulos()
        Dim sFicheiro As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString() & ".csv")
        ' LF line ends only, with no final newline. LinhaInicial 2 skips the first line, and
        ' without titles the columns are read by position.
        IO.File.WriteAllText(sFicheiro, "lixo" & vbLf & "A1;2" & vbLf & "B2;5")
        Try
            Dim oLeitor As New evbeVia.XclDataReader With {.FileName = sFicheiro, .HasTitles = False, .LinhaInicial = 2}
            Dim dt As DataTable = oLeitor.ReadCSV(sFicheiro)
            Assert.Equal(2, dt.Columns.Count)
            Assert.Equal({"A1", "B2"}, dt.Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))).ToArray())
        Finally
            IO.File.Delete(sFicheiro)
        End Try
    End Sub

    <Fact>
    Public Sub FicheiroDeTipoInvalidoRecusado()
        Dim oLeitor As New evbeVia.XclDataReader
        ' The extension is checked when FileName is assigned, so the setter itself throws.
        Dim ex = Assert.Throws(Of Exception)(Sub() oLeitor.FileName = "/tmp/x.txt")
        Assert.Equal("Tipo de ficheiro inválido", ex.Message)
    End Sub

    <Fact>
    Public Sub Registry_ExisteLeEApaga()
        Dim sChave As String = "SOFTWARE\evbeViaTeste" & Guid.NewGuid().ToString("N")
        Dim oReg As New evbeVia.Registry
        Assert.False(oReg.LocalMachineKeyExists(sChave))
        ' Writing under LocalMachine needs write rights on that hive. The GUID in the key name
        ' keeps runs apart.
        Microsoft.Win32.Registry.LocalMachine.CreateSubKey(sChave).Close()
        Microsoft.Win32.Registry.LocalMachine.OpenSubKey(sChave, True).SetValue("evbeViaValor", "abc")
        Assert.True(oReg.LocalMachineKeyExists(sChave))
        ' A value is addressed as the key path, a backslash, then the value name. A missing value
        ' returns the given default.
        Assert.Equal("abc", oReg.LocalMachineKeyGetValue(sChave & "\evbeViaValor", "x"))
        Assert.Equal("x", oReg.LocalMachineKeyGetValue(sChave & "\evbeViaNaoExiste", "x"))
        Assert.True(oReg.LocalMachineKeyDelete(sChave))
        Assert.False(oReg.LocalMachineKeyExists(sChave))
        ' Deleting a key that no longer exists returns False rather than throwing.
        Assert.False(oReg.LocalMachineKeyDelete(sChave))
    End Sub

    <Fact>
    Public Sub SmtpMail_EnviaSemCcBccNemAnexos()
        ' A local SMTP listener on its own port that records each message it receives.
        Using oSink As New SmtpSink
            Dim oMsg As New evbeVia.MensagemMail With {.De = "app@teste.pt", .Para = "cliente@teste.pt", .Assunto = "Aviso", .Mensagem = "Texto"}
            Dim oSrv As New evbeVia.ServidorSmtp With {.Nome = "127.0.0.1", .Port = oSink.Porta, .Utilizador = "app", .Password = "segredo"}
            Dim oRes As evbeVia.Result = New evbeVia.SmtpMail().SendMail(oMsg, oSrv)
            Assert.True(oRes.Tipo = evbeVia.Result.EnumResultType.success, oRes.Mensagem)
            ' Only the single To address is expected among the recipients, with no copies added.
            Assert.Equal({"cliente@teste.pt"}, oSink.Mensagens.Single().Para)
        End Using
    End Sub

End Class
