' Imports invoices and credit notes from a SAF-T style XML file as stock documents in the
' business-management API, after preparing the database connection, the API session and the
' licence. On load, LigaBD ensures the .isi ini file holds SQL and API settings, fills mySession
' and initialises the shared mApiXGCO, then LerDadosIni reads the import settings and
' Licenciamento checks the licence; each of these can end the process. Bt_Conf validates the
' settings and runs Processar, which classifies each Invoice by the prefix of its number, looks up
' its products, tests stock for invoices and calls CriaDOC to insert the document. Problems are
' appended to a timestamped log file. sFicheiroisi must be set before LigaBD and LerDadosIni,
' because both build the ini path from it.
Imports System.IO
Imports System.Xml
Imports brileVex
Imports evbeVia

Public Class FrmImportar
    ''' <summary>
    ''' Product name of the application, used as the base name of the .isi ini file under the PUBLIC
    ''' folder.
    ''' </summary>
    Private sFicheiroisi As String
    Private sPercurso As String

    Private oDados As New Cl_Dados
    Private sLicenciamento As String
    Private myQueroSair As Boolean = False

    ''' <summary>
    ''' Data access used by Processar for article lookups (LerArtigo) and by TestaStock for stock
    ''' lookups (LerStockArtigo).
    ''' </summary>
    Private oImportar As New Cl_Dados
    'Variaveis do ini
    Private sFacIni As String
    Private sNcIni As String
    Private sArmIni As String
    ''' <summary>
    ''' Split from the Consumo key; Bt_Conf_Click requires exactly three items: item 0 becomes the
    ''' document type, item 1 the series, and item 2 both the third party and the sector passed to
    ''' CriaDOC.
    ''' </summary>
    Private sCinIni() As String
    ''' <summary>
    ''' Same three-item layout as sCinIni, taken from the Entrada key and used for credit notes.
    ''' </summary>
    Private sEprIni() As String
    ''' <summary>
    ''' Log folder prefix; it is concatenated directly with "Erros_...", so it needs a trailing path
    ''' separator for the file to land inside the folder.
    ''' </summary>
    Private sErros As String

    ' Iniciar SDK Sage
    Private Const SageConf_Bisiness_win As String = "Business.win"
    Private Const SageConf_100c_win As String = "100c.win"
    ''' <summary>
    ''' Replaced by a new instance on every CriaDOC call.
    ''' </summary>
    Private mDocCom As brileVex.DocumentoComercial = Nothing

    ''' <summary>
    ''' The order matters: sFicheiroisi is set first because LigaBD and LerDadosIni build the ini
    ''' path from it. LigaBD and Licenciamento can terminate the process before the form is shown.
    ''' </summary>
    Private Sub FrmImportar_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        sFicheiroisi = Application.ProductName
        LigaBD()
        ' Centres the form with integer division; for example, a working area 1040 high and a form
        ' 400 high give Top = 520 - 200 = 320.
        Me.Top = My.Computer.Screen.WorkingArea.Height \ 2 - Me.Height \ 2
        Me.Left = My.Computer.Screen.WorkingArea.Width \ 2 - Me.Width \ 2
        Label3.Text = "Versão: " & My.Application.Info.Version.ToString
        KeyPreview = True
        Limpar()
        LerDadosIni()
        Licenciamento()
        Me.Label1.Text = "Licenciado a: " & sLicenciamento
    End Sub

    ''' <summary>
    ''' Prepares everything later calls rely on: the ini folder and file, mySession connection
    ''' details, the API settings and the initialised mApiXGCO. Any unrecoverable step ends the
    ''' process with End.
    ''' </summary>
    Private Sub LigaBD()
        Dim sPercurso As String = String.Empty

        KeyPreview = True
        Dim oBase As New Geral.Base
        oBase.Directoria_Criar(Environment.GetEnvironmentVariable("PUBLIC") & "\LORVENO")
        oBase = Nothing

        sPercurso = Environment.GetEnvironmentVariable("PUBLIC") & "\LORVENO\" & sFicheiroisi & ".isi"

        mySession = New cl_sessao
        With mySession
            .FicheiroIni = sPercurso
        End With

        Dim sConnectionString As String = String.Empty
        Dim sServer As String = String.Empty
        Dim sUser As String = String.Empty
        Dim sPass As String = String.Empty
        Dim sBase As String = String.Empty
        Dim oIni = New Geral.ini With {.FicheiroIni = sPercurso}
        ' A missing ini file, or any of the four SQL keys left empty, opens the creation routine;
        ' if it returns False, End stops the program at once.
        If Not System.IO.File.Exists(mySession.FicheiroIni.ToString) Then
            Dim oBaseCria As New Geral.Base
            If Not oBaseCria.Ligacaodados_Criar(mySession.FicheiroIni.ToString) Then
                oBaseCria = Nothing
                End
            End If
        Else
            If oIni.Ler("SQL", "Servidor", False) = "" Or oIni.Ler("Sql", "Username", False) = "" Or oIni.Ler("Sql", "Password", False) = "" Or oIni.Ler("Sql", "Empresa", False) = "" Then
                Dim oBaseCria As New Geral.Base
                If Not oBaseCria.Ligacaodados_Criar(mySession.FicheiroIni.ToString) Then
                    oBaseCria = Nothing
                    End
                End If
            End If
        End If

        Dim oBase1 As New Geral.Base
        ' On success, the values returned through the five string arguments go into mySession. On
        ' failure, mySession keeps only its ini path and loading continues.
        If oBase1.LigacaoBaseDados(sConnectionString, sServer, sUser, sPass, sBase, mySession.FicheiroIni.ToString) Then
            With mySession
                .ConnectionString = sConnectionString
                .Servidor = sServer.ToString
                .SqlUser = sUser.ToString
                .SqlPassword = sPass.ToString
                .NomeBaseDados = sBase
                .FicheiroIni = Environment.GetEnvironmentVariable("PUBLIC") & "\LORVENO\" & sFicheiroisi & ".isi"
            End With

        End If
        oBase1 = Nothing

        Dim oSistema As New Geral.Sistema
        oSistema = Nothing
        oBase1 = Nothing

        Me.sPercurso = sPercurso

        Dim oSage As New Geral.cl_Sage100c
        With oSage
            .FicheiroIni = mySession.FicheiroIni
            .Ler()
            ' If any of the five API settings is empty, the settings dialog is shown modally to
            ' capture them; ApiInicializar then reads them again from the same ini file.
            If .PercursoSage = "" Or .Password = "" Or .PercursoLog = "" Or .Empresa = "" Or .User = "" Then
                Dim o100c As New Geral.Sage100C
                With o100c
                    .FicheiroIni = mySession.FicheiroIni
                    .ShowDialog()
                End With
                o100c = Nothing
            End If

        End With
        oSage = Nothing
        Dim Res As evbeVia.Result

        ' A successful initialisation returns from LigaBD here. Any other result shows the API
        ' message and ends the program.
        Res = ApiInicializar()

        If Res.Tipo = Result.EnumResultType.ResultOK Then
            Return
        Else

            Dim mensagem As String = String.Empty

            mensagem = Res.Mensagem.ToString

            MsgBox(mensagem, MsgBoxStyle.Critical, "ImportarSAFT")
            End
        End If
        oSistema = Nothing
        oBase1 = Nothing
    End Sub

    ''' <summary>
    ''' Reads the five API settings from the ini file and initialises the shared API object, passing
    ''' the user and password twice.
    ''' </summary>
    Private Function ApiInicializar() As evbeVia.Result

        Dim sPercursoDados As String
        Dim sLogBso As String
        Dim sEmp As String
        Dim sUt As String
        Dim sPw As String

        Dim oSage As New Geral.cl_Sage100c
        With oSage
            .FicheiroIni = mySession.FicheiroIni
            .Ler()
            sPercursoDados = .PercursoSage
            sLogBso = .PercursoLog
            sEmp = .Empresa
            sUt = .User
            sPw = .Password
        End With
        oSage = Nothing

        ' Creates the shared API object only once, so later calls reuse the same instance. CriaDOC
        ' builds documents on it, so this must have run before any import.
        If IsNothing(mApiXGCO) Then
            mApiXGCO = New brileVex.BaseXGCOApi()
            mApiXGCO.VersaoGestaoEmpresarial = brileVex.BaseXGCOApi.VersoesGestaoEmpresarial.GCP
        End If

        Return mApiXGCO.Inicializar(sPercursoDados, sLogBso, sEmp, sUt, sPw, sUt, sPw)
    End Function
    ''' <summary>
    ''' Clears the chosen XML path and the label that shows the last imported document number.
    ''' </summary>
    Sub Limpar()
        Tb_Fic_Ar.Text = ""
        Label4.Text = ""
    End Sub

    Private Sub Bt_sair_Click(sender As Object, e As EventArgs) Handles Bt_sair.Click
        myQueroSair = True
        Me.Close()
    End Sub

    Private Sub Bt_Cancelar_Click(sender As Object, e As EventArgs) Handles Bt_Cancelar.Click
        Limpar()
        Bt_Fic_Ar.Select()
    End Sub

    ''' <summary>
    ''' Leaving Cancel False lets every close request proceed.
    ''' </summary>
    Private Sub FrmImportar_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        myQueroSair = True
        e.Cancel = False
    End Sub

    Private Sub Bt_Fic_Ar_Click(sender As Object, e As EventArgs) Handles Bt_Fic_Ar.Click
        EscolheFolder()
    End Sub

    ''' <summary>
    ''' OpenFile_Xml returns Nothing on cancel; in VB string comparison Nothing equals "", so the
    ''' text box keeps its previous value.
    ''' </summary>
    Sub EscolheFolder()
        Dim myfiche As String
        myfiche = OpenFile_Xml()
        Try
            If myfiche <> "" Then
                Tb_Fic_Ar.Text = myfiche
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "ImportarSAFT")
            Tb_Fic_Ar.Text = ""
            Bt_Fic_Ar.Select()
        End Try
    End Sub

    ''' <summary>
    ''' Returns the selected path, or Nothing when the dialog is not confirmed with OK.
    ''' </summary>
    Function OpenFile_Xml() As String
        Dim openFileDialog1 As New OpenFileDialog

        With openFileDialog1
            .AddExtension = True
            .Filter = "Saft |*.xml"
            .Multiselect = False
            .Title = "Selecione um Ficheiro"
            .CheckFileExists = False
            .CheckPathExists = True
            .FileName = ""
        End With

        If openFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            Return openFileDialog1.FileName
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Checks the settings in a fixed order and stops at the first one missing; only when all pass
    ''' does the import run.
    ''' </summary>
    Private Sub Bt_Conf_Click(sender As Object, e As EventArgs) Handles Bt_Conf.Click
        If sErros = "" Then
            MsgBox("Falta definir a localização do ficheiro de Log!", MsgBoxStyle.Critical, "ImportarSAFT")
            Return
        End If
        If Tb_Fic_Ar.Text = "" Then
            MsgBox("Falta selecionar o ficheiro XML!", MsgBoxStyle.Critical, "ImportarSAFT")
            Return
        End If
        If sArmIni = "" Then
            MsgBox("Falta definir o Armazém!", MsgBoxStyle.Critical, "ImportarSAFT")
            Return
        End If
        If sFacIni = "" Then
            MsgBox("Falta os Tipos de Documentos Fatura!", MsgBoxStyle.Critical, "ImportarSAFT")
            Return
        End If
        If sNcIni = "" Then
            MsgBox("Falta os Tipos de Documentos Notas de Crédito!", MsgBoxStyle.Critical, "ImportarSAFT")
            Return
        End If
        ' UBound 2 means exactly three items, e.g. "X,Y,Z"; more or fewer items are rejected.
        If UBound(sCinIni) <> 2 Then
            MsgBox("O tipo de documento Consumo erradamente definido!", MsgBoxStyle.Critical, "ImportarSAFT")
            Return

        End If
        If UBound(sEprIni) <> 2 Then
            MsgBox("O tipo de documento Entrada de Produção erradamente definido!", MsgBoxStyle.Critical, "ImportarSAFT")
            Return
        End If

        ' Processar shows its own error box, if any problem was logged, before this completion
        ' message appears.
        Processar()
        MsgBox("Importação concluída!", MsgBoxStyle.Information, "ImportarSAFT")
    End Sub

    ''' <summary>
    ''' Reads every Invoice element and creates one stock document per accepted invoice or credit
    ''' note. The log file is opened in append mode, so it is created even when no error is written.
    ''' </summary>
    Sub Processar()

        Dim doc As New XmlDocument
        Dim lista As XmlNodeList
        Dim cursor As XmlNode
        Dim sDoc As String
        '
        Dim lista_filha As XmlNodeList
        Dim elemento As XmlNode
        Dim sAnos As String
        Dim nTipo As Short

        Dim sTipoFT As String
        Dim sTipoNC As String
        Dim sModo As String
        Dim sFatura As String
        Dim sNotaContabilista As String
        'Ficheiro Origem
        Dim sOri As String = Tb_Fic_Ar.Text

        'Doc Motivo Cancelamento Parcial
        Dim sErroDocOper As String = String.Empty
        'Doc Status
        Dim sDocStatus As String
        Dim bCancelaParcial As Boolean
        Dim bErro As Boolean
        Dim sMsg As String
        Dim dtArtigo As DataTable
        Dim bErros As Boolean = False
        Dim dDtEntrada As Date
        Dim sMensagemErro As String = String.Empty

        Dim iContador As Short
        Dim sArtigos(0) As String
        Dim sDescr(0) As String
        Dim dQtd(0) As Decimal
        Dim dPreco(0) As Decimal
        Dim sUnid(0) As String
        Dim sArm(0) As String
        Dim iTipoLin(0) As Short
        Dim sDescontosymb(0) As String
        Dim dDescontos(0) As Decimal


        Dim sFicheiroLog As String = sErros & "Erros_" & Format(Now, "yyyyMMddHHmmss") & ".txt"

        Using oLogErros As New StreamWriter(sFicheiroLog, True)

        bErros = False

        ' Wraps the configured lists in commas, e.g. "FT,FR" becomes ",FT,FR,". The prefix, also
        ' wrapped in commas, is then found with InStr as a whole item of this list.
        sTipoFT = "," & UCase(sFacIni) & ","
        sTipoNC = "," & UCase(sNcIni) & ","
        doc.Load(sOri)
        lista = doc.GetElementsByTagName("Invoice")
        For Each cursor In lista
            sDoc = cursor("InvoiceNo").InnerText
            dDtEntrada = cursor("InvoiceDate").InnerText
            ' Takes the text before the first space as the prefix, e.g. "FT A/15" gives "FT".
            sModo = Mid(sDoc, 1, InStr(sDoc, " ") - 1)
            ' With sFacIni "ft,fr", sTipoFT is ",FT,FR,"; the prefix "fr" becomes ",FR,", which is
            ' found, so nTipo = 1. The invoice list is tested first, so a prefix in both lists
            ' counts as an invoice.
            If InStr(sTipoFT, "," & UCase(sModo) & ",") > 0 Then
                nTipo = 1
            ElseIf InStr(sTipoNC, "," & UCase(sModo) & ",") > 0 Then
                nTipo = 2
            Else
                nTipo = 0
            End If
            ' Documents whose prefix is in neither list are passed over without a log entry.
            If nTipo > 0 Then
                lista_filha = cursor.ChildNodes
                iContador = 0
                sMensagemErro = ""
                ' The arrays are reset to a single slot. Index 0 is never filled, and lines occupy
                ' 1 to iContador, matching the 1-based loops in CriaDOC and TestaStock.
                ReDim sArtigos(0)
                ReDim sDescr(0)
                ReDim dQtd(0)
                ReDim dPreco(0)
                ReDim sUnid(0)
                ReDim sArm(0)
                ReDim iTipoLin(0)
                ReDim sDescontosymb(0)
                ReDim dDescontos(0)
                For Each elemento In lista_filha
                    If elemento.Name = "DocumentStatus" Then

                        sDocStatus = elemento("InvoiceStatus").InnerText
                        If sDocStatus = "A" Then
                            ' Stops reading lines for an annulled document. If this element comes
                            ' before the Line elements, no lines are collected and the document
                            ' falls into the iContador = 0 branch, where it is skipped without a log entry.
                            Exit For
                        End If

                    ElseIf elemento.Name = "Line" Then
                        Dim CodPrdRef As String
                        CodPrdRef = elemento("ProductCode").InnerText


                        ' Unknown product codes add a message to sMensagemErro. Known codes are
                        ' kept only when ArtouDes is 0; other codes are dropped without a message.
                        dtArtigo = oImportar.LerArtigo(CodPrdRef)

                        If dtArtigo.Rows.Count > 0 Then
                            If dtArtigo.Rows(0).Item("ArtouDes") = 0 Then
                                iContador += 1
                                ReDim Preserve sArtigos(iContador)
                                ReDim Preserve sDescr(iContador)
                                ReDim Preserve dQtd(iContador)
                                ReDim Preserve dPreco(iContador)
                                ReDim Preserve sUnid(iContador)
                                ReDim Preserve sArm(iContador)
                                ReDim Preserve iTipoLin(iContador)
                                ReDim Preserve sDescontosymb(iContador)
                                ReDim Preserve dDescontos(iContador)

                                sArtigos(iContador) = elemento("ProductCode").InnerText
                                sDescr(iContador) = elemento("Description").InnerText

                                ' The XML values use a dot as the decimal separator and are parsed
                                ' with the invariant culture, e.g. "2.50" gives 2.5.
                                dQtd(iContador) = Decimal.Parse(elemento("Quantity").InnerText, System.Globalization.CultureInfo.InvariantCulture)
                                dPreco(iContador) = Decimal.Parse(elemento("UnitPrice").InnerText, System.Globalization.CultureInfo.InvariantCulture)
                                sUnid(iContador) = elemento("UnitOfMeasure").InnerText
                                ' Every line takes the configured warehouse and line type 1.
                                ' sDescontosymb and dDescontos are never filled, so each line
                                ' passes Nothing and 0 as its discount.
                                sArm(iContador) = sArmIni
                                iTipoLin(iContador) = 1
                            End If
                        Else
                            sMensagemErro += CodPrdRef + " Artigo não existente." & vbNewLine
                        End If


                    End If
                Next


                ' Once at least one line was kept, the document goes ahead with those lines only,
                ' and sMensagemErro about unknown products is not written to the log.
                If iContador > 0 Then

                    If nTipo = 1 Then
                        ' Invoices use the Consumo settings and credit notes the Entrada settings.
                        sFatura = sCinIni(0)
                        sNotaContabilista = sCinIni(1)
                        sAnos = sCinIni(2)
                    Else
                        sFatura = sEprIni(0)
                        sNotaContabilista = sEprIni(1)
                        sAnos = sEprIni(2)
                    End If

                    bErro = False

                    ' Header for the stock message; TestaStock appends one line per shortfall.
                    sMsg = "Existem problemas de stock nos Artigos relativo ao Doc. " & sDoc & vbNewLine

                    ' For an invoice (a consumption), any shortfall on any line skips the whole
                    ' document; nothing is created for it. A credit note is an entry: no stock test.
                    If nTipo = 1 Then TestaStock(sArtigos, sArm, dQtd, bErro, sMsg)
                    If bErro Then
                        oLogErros.Write(sMsg)
                        bErros = True
                    Else
                        sErroDocOper = ""
                        ' Movement "S", third-party type 3, and mode 2, which in CriaDOC gives
                        ' Origem 1 and TipoPreco 4; InvoiceNo becomes the process. Success is
                        ' judged from sErroDocOper, which comes back empty when the API returns
                        ' OK.
                        CriaDOC("S", 3, sAnos, sAnos, sDoc, sFatura, sNotaContabilista, sArtigos, sDescr, dQtd, dPreco, sArm, iTipoLin, 2, dDtEntrada, sDescontosymb, dDescontos, sUnid, bCancelaParcial, sErroDocOper)
                        If sErroDocOper > "" Then
                            sMsg = "Existem problemas de stock nos Artigos relativo ao Doc. " & sDoc & vbNewLine & sErroDocOper
                            oLogErros.Write(sMsg)
                            bErros = True
                        Else
                            ' Shows the number of the last document inserted.
                            Label4.Text = sDoc
                        End If
                    End If
                ElseIf sDocStatus <> "A" Then
                    ' Reached when no line was kept (sMensagemErro can be empty here); an annulled
                    ' document is left out.
                    sMsg = "Existem problemas nos Artigos relativo ao Doc. " & sDoc & vbNewLine & sMensagemErro
                    oLogErros.Write(sMsg)
                    bErros = True
                End If

            End If
        Next

        End Using
        ' Runs after Using has closed the log, so the file named here is complete.
        If bErros = True Then
            MsgBox("Existem erros na Importação" & vbNewLine & "Deve consultar o ficheiro: " & vbNewLine & sFicheiroLog _
               , MsgBoxStyle.Critical, "ImportarSAFT")
            Return
        End If

    End Sub


    ''' <summary>
    ''' Reads the Diversos section from the same ini path that LigaBD builds. Consumo and Entrada
    ''' are split on commas into the arrays that Bt_Conf_Click checks.
    ''' </summary>
    Sub LerDadosIni()
        Dim sTemp As String
        Dim sPercursoIni As String = Environment.GetEnvironmentVariable("PUBLIC") & "\LORVENO\" & sFicheiroisi & ".isi"
        Dim oIni = New Geral.ini With {.FicheiroIni = sPercursoIni}
        sFacIni = oIni.Ler("Diversos", "Faturas", False)
        sNcIni = oIni.Ler("Diversos", "Creditos", False)
        sArmIni = oIni.Ler("Diversos", "Armazem", False)
        sTemp = oIni.Ler("Diversos", "Consumo", False)
        sCinIni = Split(sTemp, ",")
        sTemp = oIni.Ler("Diversos", "Entrada", False)
        sEprIni = Split(sTemp, ",")
        sErros = oIni.Ler("Diversos", "Log", False)

    End Sub

    ''' <summary>
    ''' Fills an IsiDocComercial header and its lines, then inserts it through a new
    ''' DocumentoComercial on mApiXGCO. bOk and sTextoErroAPI report the outcome: empty text on
    ''' success, the API message on failure.
    ''' </summary>
    Sub CriaDOC(ByVal sQual As String, ByVal iTpterc As Short, ByVal sTerc As String, ByVal sSetor As String, ByVal sProcesso As String, ByVal sTpDoc As String, ByVal sSerie As String, ByVal sArtigos() As String, ByVal sDescr() As String, ByVal dQtd() As Decimal, ByVal dPrUnit() As Decimal, ByVal sArm() As String, ByVal iTipoLinha() As Short, ByVal iModo As Integer, ByVal dDataDoc As Date, ByVal sDesconto() As String, ByVal dDesconto() As Decimal, ByVal sUnidade() As String, ByRef bOk As Boolean, ByRef sTextoErroAPI As String)
        Dim Res As evbeVia.Result

        Dim objDocumento As New brileVex.IsiDocComercial
        With objDocumento
            'Cabeçalho
            .Header.TipoMovimento = sQual
            .Header.TipoTerceiro = iTpterc
            .Header.Terceiro = sTerc
            .Header.DescontoCabecalho = 0
            .Header.TipoDocumento = sTpDoc
            .Header.Serie = sSerie
            .Header.Sector = sSetor
            .Header.TipoPreco = 0
            ' iModo 1 uses external numbering with Origem 2, iModo 0 uses Origem 3, and any other
            ' value uses Origem 1 with TipoPreco 4.
            If iModo = 1 Then
                .Header.Finaliza = False
                .Header.NumeracaoExterna = True
                .Header.NossoNoDocumento = 0
                .Header.Origem = 2
            ElseIf iModo = 0 Then
                .Header.Finaliza = False
                .Header.NumeracaoExterna = False
                .Header.NossoNoDocumento = 0
                .Header.Origem = 3
            Else
                .Header.Finaliza = False
                .Header.NumeracaoExterna = False
                .Header.NossoNoDocumento = 0
                .Header.Origem = 1
                .Header.TipoPreco = 4
            End If
            .Header.IVAIncluido = 0
            ' The date is sent as text in day-month-year order, each part separated by a dash.
            .Header.Data = dDataDoc.ToString("dd-MM-yyyy")
            .Header.GeraMovContabilistico = True
            .Header.Imprime = False
            .Header.Observacoes = ""
            .Header.Processo = sProcesso
            .Header.VossoNoDocumento = ""
            .Header.CodigoPostalDescarga = ""
            .Header.LocalDescarga = ""
            .Header.MoradaDescarga = ""
            .Header.PaisDescarga = ""
            .Header.DataCarga = ""
            .Header.HoraCarga = ""

            'Linhas Detalhe
            Dim i As Short


            For i = 1 To UBound(sArtigos)
                Dim oLin As New brileVex.IsiDocComLine
                With oLin
                    .UseDefaultTaxaIva = True
                    .Factor = 1
                    .TipoDeLinha = iTipoLinha(i)
                    .Artigo = sArtigos(i)
                    .Quantidade = dQtd(i)
                    .PrecoUnitario = dPrUnit(i)
                    .Armazem = sArm(i)
                    .Unidade = sUnidade(i)
                    .Desconto = sDesconto(i)
                    .TaxaDesconto = dDesconto(i)
                    .Descricao = sDescr(i)
                End With
                oLin.LinhaDeContagem = i
                objDocumento.Lines.Add(oLin)
            Next
        End With

        ' Needs mApiXGCO already initialised by ApiInicializar.
        mDocCom = New brileVex.DocumentoComercial(mApiXGCO)
        Res = mDocCom.InsertFromIsiDoc(objDocumento, Nothing)

        If Res.Tipo = Result.EnumResultType.ResultOK Then
            sTextoErroAPI = ""
            bOk = True
        Else

            Dim mensagem As String = String.Empty

            mensagem = Res.Mensagem.ToString

            bOk = False
            sTextoErroAPI = mensagem
        End If
    End Sub


    ''' <summary>
    ''' For each line from 1 up, compares the quantity with the Existenc value for that article and
    ''' warehouse. A missing row counts as zero stock. The routine only ever sets bErros to True;
    ''' the caller resets it to False before each document.
    ''' </summary>
    Sub TestaStock(ByVal sArt() As String, ByVal sArm() As String, ByVal dQuant() As Decimal, ByRef bErros As Boolean, ByRef sMsg As String)
        Dim dtStockArtigo As DataTable
        Dim sArtigo As String
        Dim sArmazem As String
        Dim dQtd As Decimal
        Dim i As Integer
        For i = 1 To UBound(sArt)
            sArtigo = sArt(i)
            dQtd = dQuant(i)
            sArmazem = sArm(i)
            dtStockArtigo = oImportar.LerStockArtigo(sArtigo, sArmazem)
            If dtStockArtigo.Rows.Count > 0 Then
                ' Each line is checked against the full stock on its own: with Existenc 5, two
                ' lines of 3 for the same article both pass. With Existenc 3 and quantity 5, the
                ' line added reads "code   ( 3<5 )".
                If dtStockArtigo.Rows(0).Item("Existenc") < dQtd Then
                    sMsg = sMsg & sArtigo & "   ( " & dtStockArtigo.Rows(0).Item("Existenc").ToString & "<" & dQtd & " )" & vbNewLine
                    bErros = True
                End If
            Else
                sMsg = sMsg & sArtigo & "   ( 0 <" & dQtd & " )" & vbNewLine
                bErros = True
            End If
        Next

    End Sub

    ''' <summary>
    ''' Checks the licence for application 41; a failed check shows the message and ends the
    ''' program.
    ''' </summary>
    Sub Licenciamento()

        Dim oLicenciamento As New Geral.Licenca
        oLicenciamento.Aplicacao = 41
        oLicenciamento.VersaoApp = My.Application.Info.Version.ToString
        If oLicenciamento.VerificaLicenca = False Then
            MsgBox(oLicenciamento.Mensagem, MsgBoxStyle.Critical, "ImportarSAFT")
            Me.Close()
            End
        Else
            Dim lDias As Long
            oLicenciamento.Info()
            ' DateDiff counts the day boundaries from now until DataValidade, e.g. a validity 10
            ' days ahead gives 10. Any value of 15 or less, including a negative one, triggers the
            ' warning.
            lDias = DateDiff("d", Now(), oLicenciamento.DataValidade)

            If lDias <= 15 Then
                MsgBox("Faltam " & lDias & " dias para terminar a licença!", MsgBoxStyle.Information, "ImportarSAFT")
            End If
            ' Licensee name, which the Load handler shows in Label1.
            sLicenciamento = oLicenciamento.Cliente
        End If

    End Sub

End Class
