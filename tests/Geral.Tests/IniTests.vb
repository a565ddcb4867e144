Imports Xunit

Public Class IniTests

    <Fact>
    Public Sub Ini_EscreveELeSemDistinguirMaiusculas()
        Dim sFicheiro As String = FicheiroTemp(".isi")
        Try
            Dim oIni As New Geral.ini With {.FicheiroIni = sFicheiro}
            ' The file does not exist yet, and reading any key then gives an empty string.
            Assert.Equal("", oIni.Ler("SQL", "Servidor", False))
            oIni.Escrever("SQL", "Servidor", "127.0.0.1,1433")
            oIni.Escrever("Diversos", "Armazem", "A1", False)
            oIni.Escrever("Sql", "Username", "sa")
            ' Section and key differ from the first write only in case, so this replaces that
            ' value. The file keeps the first spellings, [SQL] and Servidor.
            oIni.Escrever("sql", "SERVIDOR", "outro")

            Dim oLer As New Geral.ini With {.FicheiroIni = sFicheiro}
            Assert.Equal("outro", oLer.Ler("Sql", "servidor"))
            Assert.Equal("sa", oLer.Ler("SQL", "Username", False))
            Assert.Equal("A1", oLer.Ler("DIVERSOS", "armazem"))
            ' Username exists only under SQL, so asking for it under Diversos gives an empty
            ' string.
            Assert.Equal("", oLer.Ler("Diversos", "Username"))
            ' Sections appear in order of first write, and keys appear in order of first write
            ' within each section.
            Assert.Equal({"[SQL]", "Servidor=outro", "Username=sa", "[Diversos]", "Armazem=A1"}, IO.File.ReadAllLines(sFicheiro))
        Finally
            IO.File.Delete(sFicheiro)
        End Try
    End Sub

    <Fact>
    Public Sub Sage100c_EscreveELeComPasswordEncriptada()
        Dim sFicheiro As String = FicheiroTemp(".isi")
        Try
            Dim oSage As New Geral.cl_Sage100c With {.FicheiroIni = sFicheiro, .PercursoSage = "C:\ERP", .PercursoLog = "C:\Log",
                                                     .Empresa = "DEMO", .User = "admin", .Password = "segredo"}
            oSage.Escrever()
            Dim oIni As New Geral.ini With {.FicheiroIni = sFicheiro}
            ' The stored password differs from the plain text, yet cl_Sage100c.Ler below gives
            ' back segredo, so Ler reverses what Escrever stored.
            Assert.NotEqual("segredo", oIni.Ler("Api 100C", "Password"))

            Dim oLer As New Geral.cl_Sage100c With {.FicheiroIni = sFicheiro}
            ' Only FicheiroIni is set here, and every other property is expected to come from the
            ' file.
            oLer.Ler()
            Assert.Equal({"C:\ERP", "C:\Log", "DEMO", "admin", "segredo"}, {oLer.PercursoSage, oLer.PercursoLog, oLer.Empresa, oLer.User, oLer.Password})
        Finally
            IO.File.Delete(sFicheiro)
        End Try
    End Sub

    <Fact>
    Public Sub Sage100C_FormularioGravaAoConfirmarENaoAoCancelar()
        Dim sFicheiro As String = FicheiroTemp(".isi")
        Try
            ' Registered before ShowDialog because ShowDialog blocks until the form closes.
            ' Cancelling must create no file.
            AoAbrir(Of Geral.Sage100C)(Sub(f) Carregar(f, "bt_Cancelar"))
            Dim oForm As New Geral.Sage100C With {.FicheiroIni = sFicheiro}
            oForm.ShowDialog()
            Assert.False(IO.File.Exists(sFicheiro))

            AoAbrir(Of Geral.Sage100C)(Sub(f)
                                           Preencher(f, "tb_PercursoSage", "C:\ERP", "tb_PercursoLog", "C:\Log", "tb_Empresa", "DEMO",
                                                     "tb_User", "admin", "tb_Password", "pw")
                                           Carregar(f, "bt_Confirmar")
                                       End Sub)
            ' A new form is used for the second run, as the first one was closed.
            oForm = New Geral.Sage100C With {.FicheiroIni = sFicheiro}
            oForm.ShowDialog()
            Dim oLer As New Geral.cl_Sage100c With {.FicheiroIni = sFicheiro}
            oLer.Ler()
            Assert.Equal({"C:\ERP", "DEMO", "admin", "pw"}, {oLer.PercursoSage, oLer.Empresa, oLer.User, oLer.Password})
        Finally
            IO.File.Delete(sFicheiro)
        End Try
    End Sub

    <Fact>
    Public Sub SqlConnection_MostraValoresDoIniEGuardaAlteracao()
        Dim sFicheiro As String = FicheiroTemp(".isi")
        Try
            Dim oBase As New Geral.Base
            Dim oIni As New Geral.ini With {.FicheiroIni = sFicheiro}
            oIni.Escrever("SQL", "Servidor", "127.0.0.1,1433")
            oIni.Escrever("SQL", "Empresa", "DEMO")
            oIni.Escrever("SQL", "Username", "sa")
            oIni.Escrever("SQL", "Password", oBase.Encripta("pw"))

            Dim aMostrados() As String = Nothing
            AoAbrir(Of Windows.Forms.Form)(Sub(f)
                                               ' Read before any change: the form is expected to
                                               ' show the server, the user and the password already
                                               ' decrypted.
                                               aMostrados = {Campo(f, "cb_Servidor").Text, Campo(f, "campo_username").Text, Campo(f, "campo_password").Text}
                                               Preencher(f, "cb_BaseDeDados", "DEMONOVA")
                                               Carregar(f, "bt_Confirmar")
                                           End Sub, Function(f) f.Name = "frmSql")
            Assert.True(New Geral.cl_SqlConnection().Connection_Show(sFicheiro))
            Assert.Equal({"127.0.0.1,1433", "sa", "pw"}, aMostrados)
            ' The section is read as Sql although it was written as SQL. Empresa holds the name
            ' typed into cb_BaseDeDados.
            Assert.Equal("DEMONOVA", oIni.Ler("Sql", "Empresa"))
            Assert.Equal("pw", oBase.Desencripta(oIni.Ler("Sql", "Password")))
        Finally
            IO.File.Delete(sFicheiro)
        End Try
    End Sub

End Class
