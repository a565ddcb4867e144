' Imports semicolon-separated text files of parties, articles, document headers and document lines
' into staging tables through Cl_Dados, then posts the staged documents through the
' IsiDocComercial and DocumentoComercial API. One form serves purchases or sales, picked by inOp
' before it loads; the mode decides the parameter columns, the expected field counts and the
' document types. Bt_Conf_Click checks field counts, creates missing parties and articles from
' configured defaults, then runs ImportaDocs: stage headers, stage lines, update parties, add a
' stock entry for shortfalls, and post each header in state 0. Each staged header and line carries
' an Estado code that decides whether later steps pick it up.
Imports System.ComponentModel
Imports System.IO
Imports System.Text

Imports System.Math
Imports brileVex
Imports evbeVia

Public Class FrmImportarVendas
    Dim myQueroSair As Boolean = False
    ''' <summary>
    ''' Single Cl_Dados instance used for every read and write of parameters, parties, articles,
    ''' addresses, barcodes, stock and staging rows in this form.
    ''' </summary>
    Private oImportar As New Cl_Dados
    ''' <summary>
    ''' Codes of the default client, article and supplier, read by LerDadosIni. New parties and
    ''' articles are cloned from these rows, and Bt_Conf_Click refuses to start unless the default
    ''' article and the default party for the current mode exist.
    ''' </summary>
    Dim sCliDef As String, sArtDef As String, sFornDef As String
    Dim sFicheiroisi As String
    ''' <summary>
    ''' Expected upper bounds of the split field arrays, one less than the field count: 16 means a
    ''' client line must hold 17 fields (16 semicolons) and 6 means an article line holds 7. Load
    ''' sets the header and line bounds by mode: 10 and 13 for sales, 12 and 14 for purchases.
    ''' </summary>
    Dim iColCli As Int16 = 16, iColArt As Int16 = 6, iColCab As Int16, iColLin As Int16
    Dim sVenda As String()
    ''' <summary>
    ''' Warehouse from the parameters; every document line built here, sales, purchase or stock
    ''' entry, is placed in it, and stock is looked up in it.
    ''' </summary>
    Dim sArmazem As String
    ''' <summary>
    ''' Discharge address fields, passed as they are into every document header CriaDOC builds.
    ''' </summary>
    Private sCdPostalDescarga As String
    Private sLocalDescarga As String
    Private sMoradaDescarga As String
    Private sPaisDescarga As String
    ''' <summary>
    ''' Parameter rows loaded by LerDadosIni; only the first row is read.
    ''' </summary>
    Dim dtAplic As DataTable
    'Vendas
    Dim sSetor As String, sTpDocFT As String, sSeFT As String, sTpDocNC As String, sSeNC As String, sTpDocEPR As String, sSeEPR As String
    ''' <summary>
    ''' Default paths of the four input files, taken from the mode's parameter columns; Limpar
    ''' copies them back into the text boxes on load and after each run or cancel.
    ''' </summary>
    Dim sPath_Cli As String, sPath_Art As String, sPath_Cab As String, sPath_Lin As String
    ''' <summary>
    ''' Parallel arrays filled by BuildDocCab in sales mode, one entry per staged header from index
    ''' 1 up; index 0 is the empty slot left by the ReDim in Bt_Conf_Click. AtualizaTerc walks them
    ''' once the lines are staged.
    ''' </summary>
    Private sGuardaTpdoc As String()
    Private sGuardaNoDoc As String()
    Private sGuardaTerc As String()
    ''' <summary>
    ''' Mode set by the caller before the form loads. Load tests it against 1 and the other methods
    ''' against 2, so only those two values give one consistent mode. It is written into every
    ''' staging row as TpTerc and passed to CriaDOC as the party type of posted documents.
    ''' </summary>
    Public inOp As Int16 ' 1 - Compras, 2 - Vendas
    Private Const SageConf_Bisiness_win As String = "Business.win"
    Private Const SageConf_100c_win As String = "100c.win"
    ''' <summary>
    ''' Holds the DocumentoComercial made by the latest CriaDOC call; each call replaces it.
    ''' </summary>
    Private mDocCom As DocumentoComercial = Nothing
    ''' <summary>
    ''' Decimal separator of the current culture; CalcularDescontoComposto turns dots into commas
    ''' when it is a comma.
    ''' </summary>
    Private DecimalSeparator As String = Application.CurrentCulture.NumberFormat.NumberDecimalSeparator
    ''' <summary>
    ''' Error flag for one ImportaDocs run: cleared at its start, raised by staging checks, failed
    ''' postings and the stock shortage checks, and read by the two prompts in ImportaDocs.
    ''' </summary>
    Private bErros As Boolean

    ''' <summary>
    ''' Order matters here: the column bounds and labels depend on inOp, LerDadosIni must fill the
    ''' path fields before Limpar copies them into the boxes, and KeyPreview lets the form-level
    ''' KeyDown handler see keys before the focused control does. The \ operator divides as integers
    ''' to centre the form, e.g. a 1040-pixel-high working area and a 400-pixel form give a top of
    ''' 520 - 200 = 320.
    ''' </summary>
    Private Sub FrmImportarVendas_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Centrar Form
        Me.Top = My.Computer.Screen.WorkingArea.Height \ 2 - Me.Height \ 2
        Me.Left = My.Computer.Screen.WorkingArea.Width \ 2 - Me.Width \ 2
        Me.KeyPreview = True
        sFicheiroisi = Application.ProductName
        If inOp = 1 Then
            Me.Text = "Integrar Compras"
            iColCab = 12
            iColLin = 14
            lb_Terc.Text = "Fornecedores"
            Lb_Cab.Text = "Compras Cab"
            Lb_Lin.Text = "Compras Lin"
        Else
            Me.Text = "Integrar Vendas"
            iColCab = 10
            iColLin = 13
        End If
        LerDadosIni()
        'Limpar
        Limpar()
        Me.Bt_Fic_Cl.Select()
    End Sub
    ''' <summary>
    ''' Restores the four path boxes to the configured defaults, so a file picked by hand only lasts
    ''' until the next confirm or cancel.
    ''' </summary>
    Public Sub Limpar()
        Me.Tb_Fic_Cl.Text = sPath_Cli
        Me.Tb_Fic_Ar.Text = sPath_Art
        Me.Tb_Fic_VnC.Text = sPath_Cab
        Me.Tb_Fic_VnL.Text = sPath_Lin
    End Sub

    Private Sub Bt_sair_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Bt_sair.Click
        myQueroSair = True
        Me.Close()
    End Sub

    Private Sub FrmImportarVendas_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        myQueroSair = True
        e.Cancel = False
    End Sub

    Private Sub Bt_Cancelar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Bt_Cancelar.Click
        Limpar()
        Me.Bt_Fic_Cl.Select()
    End Sub

    ''' <summary>
    ''' Enter moves focus to the next control and Escape to the previous one by sending Tab or
    ''' Shift+Tab; suppressing the key keeps the focused control from also receiving it.
    ''' </summary>
    Private Sub FrmImportarVendas_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyData = Keys.Enter Then
            e.SuppressKeyPress = True
            SendKeys.Send("{TAB}")
        End If
        If e.KeyData = Keys.Escape Then
            e.SuppressKeyPress = True
            SendKeys.Send("+{TAB}")
        End If
    End Sub

    ''' <summary>
    ''' Every picker passes 1 to GetFile, so only .txt files are offered. A cancelled dialog returns
    ''' Nothing, and in Visual Basic Nothing compares equal to "", so the box keeps its previous
    ''' path.
    ''' </summary>
    Private Sub Bt_Fic_Cl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_Fic_Cl.Click
        Dim sFile As String, bOk As Boolean = True
        sFile = Me.GetFile(1)
        If sFile <> "" Then
            Me.Tb_Fic_Cl.Text = sFile
        End If
    End Sub

    Private Sub Bt_Fic_Ar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_Fic_Ar.Click
        Dim sFile As String, bOk As Boolean = True
        sFile = GetFile(1)
        If sFile <> "" Then
            Me.Tb_Fic_Ar.Text = sFile
        End If
    End Sub

    Private Sub Bt_Fic_VnC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_Fic_VnC.Click
        Dim sFile As String, bOk As Boolean = True
        sFile = GetFile(1)
        If sFile <> "" Then
            Me.Tb_Fic_VnC.Text = sFile
        End If
    End Sub

    ''' <summary>
    ''' Mode 0 filters on Excel files (*.xls*), any other value on .txt. CheckFileExists is off, so
    ''' a typed name that does not exist is returned as long as its folder exists; the import steps
    ''' open it later with StreamReader.
    ''' </summary>
    Public Function GetFile(ByVal iModo As Short) As String
        Dim fd As OpenFileDialog = New OpenFileDialog()

        With fd
            .AddExtension = True
            If iModo = 0 Then
                .Filter = "Excel |*.xls*"
            Else
                .Filter = "Texto |*.txt"
            End If
            .Multiselect = False
            .Title = "Selecione um Ficheiro"
            .CheckFileExists = False
            .CheckPathExists = True
            .FileName = ""
        End With
        If fd.ShowDialog() = DialogResult.OK Then
            Return fd.FileName
        Else
            Return Nothing
        End If
    End Function

    Private Sub Bt_Fic_VnL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_Fic_VnL.Click
        Dim sFile As String, bOk As Boolean = True
        sFile = GetFile(1)
        If sFile <> "" Then
            Me.Tb_Fic_VnL.Text = sFile
        End If
    End Sub
    ''' <summary>
    ''' Checks each line against the expected upper bound iNoReg and appends one message per
    ''' mismatch, numbered from 1: a third client line with 15 semicolons gives UBound 15 against 16
    ''' and adds "Registo: 3 ...". An empty line splits into one empty field (UBound 0), so it is
    ''' reported too. bOk is only ever set to False and sTxt only appended to, so the caller resets
    ''' both before each file.
    ''' </summary>
    Public Sub VerificaFicheiro(ByVal sFicP As String, ByRef bOk As Boolean, ByVal iNoReg As Int16, ByRef sTxt As String)
        ' Every reader in this form opens its file with Encoding.Default, so all four input files
        ' must share that encoding.
        Dim teste As StreamReader = New StreamReader(sFicP, Encoding.Default)
        Dim strFileName As String, strBuf As String
        Dim iPos As Int16 = 0
        Do
            strBuf = teste.ReadLine()
            If strBuf Is Nothing Then
                'termina
            Else
                ' iPos is Int16, so a file with more than 32767 lines raises an overflow here.
                iPos = iPos + 1
                Dim stArr() As String = Split(strBuf, ";")
                'Verificar se ficheiro está em conformidade.,........
                If UBound(stArr) <> iNoReg Then
                    sTxt = sTxt & "Registo: " & iPos & "  está inconsistente." & ControlChars.NewLine
                    bOk = False
                End If
            End If
        Loop Until strBuf Is Nothing

        teste.Close()
    End Sub
    ''' <summary>
    ''' Runs in a fixed order: both document files named, default party and article present, a
    ''' field-count check of each file, and the imports only if every check passed. Answering No to
    ''' a mismatch prompt stops at once; answering Yes only goes on to check the remaining files,
    ''' because bAllOkVerify is already False and the import is then refused. The early exits skip
    ''' Limpar, so the chosen paths stay in the boxes.
    ''' </summary>
    Private Sub Bt_Conf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_Conf.Click
        'VERIFICAR SE INFO ESTÁ OK E GRAVAR.,.
        Dim bOk As Boolean = True, sTxt As String = String.Empty
        Dim iCol As Int16
        Dim sCab As String
        Dim sTerc As String
        Dim dtDef As DataTable
        Dim bAllOkVerify As Boolean = True

        ' Resets the per-run header arrays to a single empty slot, so AtualizaTerc sees only the
        ' headers of this run.
        ReDim sGuardaTpdoc(0)
        ReDim sGuardaNoDoc(0)
        ReDim sGuardaTerc(0)
        If Me.Tb_Fic_VnC.Text = "" Or Me.Tb_Fic_VnL.Text = "" Then
            MsgBox("Falta preencher a identificação do ficheiro Cab ou Lin!", vbCritical, "ObdeDex")
            Exit Sub
        End If

        'Verificar informação padrão
        If inOp = 2 Then 'Vendas
            ' A missing default stops the run before any file is read; DuplicarTerceiro and
            ' DuplicarArtigo take every unmapped column from these default rows.
            dtDef = oImportar.LerCliente(sCliDef)
            If dtDef.Rows.Count = 0 Then
                MsgBox("Cliente defeito não criado!", vbCritical, "ObdeDex")
                Exit Sub
            End If
        Else   'Compras
            dtDef = oImportar.LerFornecedor(sFornDef)
            If dtDef.Rows.Count = 0 Then
                MsgBox("Fornecedor defeito não criado!", vbCritical, "ObdeDex")
                Exit Sub
            End If
        End If
        dtDef = oImportar.LerArtigo(sArtDef)
        If dtDef.Rows.Count = 0 Then
            MsgBox("Artigo defeito não criado!", vbCritical, "ObdeDex")
            Exit Sub
        End If
        'SIM CLIENTES
        sTxt = ""
        bOk = True
        ' The client and article files are optional: a blank box skips both their check and their
        ' import. The header and line files are required, as tested at the top.
        If Me.Tb_Fic_Cl.Text > "" Then
            iCol = iColCli

            VerificaFicheiro(Tb_Fic_Cl.Text, bOk, iCol, sTxt)
            If Not bOk Then
                bAllOkVerify = False
                sCab = "Ficheiro: " & Me.Tb_Fic_Cl.Text
                ' vbDefaultButton2 makes No the default answer, so pressing Enter on the prompt
                ' ends the run.
                If MsgBox(sCab & ControlChars.NewLine & sTxt, vbYesNo + vbQuestion + vbDefaultButton2, "ObdeDex") = vbNo Then
                    Exit Sub
                End If
            End If
        End If
        'VERIFICAR FICHEIROS ARTIGOS
        'SIM ARTIGOS
        sTxt = ""
        bOk = True
        If Me.Tb_Fic_Ar.Text > "" Then
            iCol = iColArt
            VerificaFicheiro(Tb_Fic_Ar.Text, bOk, iCol, sTxt)
            If Not bOk Then
                bAllOkVerify = False
                sCab = "Ficheiro: " & Me.Tb_Fic_Ar.Text
                If MsgBox(sCab & ControlChars.NewLine & sTxt, vbYesNo + vbQuestion + vbDefaultButton2, "ObdeDex") = vbNo Then
                    Exit Sub
                End If
            End If
        End If
        'sim Cabeçalhos
        sTxt = ""
        bOk = True
        iCol = iColCab
        VerificaFicheiro(Tb_Fic_VnC.Text, bOk, iCol, sTxt)
        If Not bOk Then
            bAllOkVerify = False
            sCab = "Ficheiro: " & Me.Tb_Fic_VnC.Text
            If MsgBox(sCab & ControlChars.NewLine & sTxt, vbYesNo + vbQuestion + vbDefaultButton2, "ObdeDex") = vbNo Then
                Exit Sub
            End If
        End If
        'SIM linhas
        sTxt = ""
        bOk = True
        iCol = iColLin
        VerificaFicheiro(Me.Tb_Fic_VnL.Text, bOk, iCol, sTxt)
        If Not bOk Then
            bAllOkVerify = False
            sCab = "Ficheiro: " & Me.Tb_Fic_VnL.Text
            If MsgBox(sCab & ControlChars.NewLine & sTxt, vbYesNo + vbQuestion + vbDefaultButton2, "ObdeDex") = vbNo Then
                Exit Sub
            End If
        End If
        ' Parties and articles are created before ImportaDocs, so the existence checks in
        ' GravaDocCab and GravaDocLin already find them.
        If bAllOkVerify = True Then
            If Me.Tb_Fic_Cl.Text > "" Then
                ImportaTerceiros()
            End If
            If Me.Tb_Fic_Ar.Text > "" Then
                ImportaArtigos()
            End If


            ImportaDocs()

            MsgBox("Operação terminada!", vbInformation, "ObdeDex")
        Else
            MsgBox("Deve corrigir as inconsistências!", vbCritical, "ObdeDex")
        End If
        Limpar()

    End Sub

    ''' <summary>
    ''' Only lines with exactly iColCli+1 fields are used; others are skipped without a message,
    ''' VerificaFicheiro having reported them. The party code is the last four characters of field
    ''' 0, e.g. "C0001234" gives "1234", and a shorter value is taken whole. An existing code is
    ''' left untouched; only unknown codes are cloned from the default client (sales) or default
    ''' supplier (purchases).
    ''' </summary>
    Public Sub ImportaTerceiros()
        'PERCORRER FICHEIRO DE TERCEIROS.......
        Dim teste As StreamReader = New StreamReader(Me.Tb_Fic_Cl.Text, Encoding.Default)
        Dim strFileName As String, strBuf As String
        Dim sTer As String
        Dim dt As DataTable
        Do
            strBuf = teste.ReadLine()
            If strBuf Is Nothing Then
                'ultima linha
            Else
                Dim stArr() As String = Split(strBuf, ";")
                If UBound(stArr) = iColCli Then
                    sTer = Microsoft.VisualBasic.Right(stArr(0), 4)
                    If inOp = 2 Then
                        dt = oImportar.LerCliente(sTer)
                    Else
                        dt = oImportar.LerFornecedor(sTer)
                    End If
                    If dt.Rows.Count = 0 Then
                        If inOp = 2 Then
                            DuplicarTerceiro(sCliDef, stArr)
                        Else
                            DuplicarTerceiro(sFornDef, stArr)
                        End If
                    End If
                End If
            End If
        Loop Until strBuf Is Nothing

        teste.Close()
    End Sub
    ''' <summary>
    ''' Same pattern for articles: only lines of exactly seven fields, the code in field 1 taken as
    ''' is, and only codes unknown to LerArtigo are created from the default article.
    ''' </summary>
    Public Sub ImportaArtigos()
        'PERCORRER FICHEIRO DE Artigos.......
        Dim teste As StreamReader = New StreamReader(Me.Tb_Fic_Ar.Text, Encoding.Default)
        Dim strBuf As String, sArt As String, dt As DataTable
        Do
            strBuf = teste.ReadLine()
            If strBuf Is Nothing Then
                'ultima linha
            Else
                Dim stArr() As String = Split(strBuf, ";")
                'IMPORTAÇÃO
                If UBound(stArr) = iColArt Then
                    sArt = stArr(1)   'EXISTE
                    dt = oImportar.LerArtigo(sArt)
                    If dt.Rows.Count = 0 Then
                        DuplicarArtigo(sArtDef, stArr)
                    End If
                End If
            End If
        Loop Until strBuf Is Nothing

        teste.Close()

    End Sub
    ''' <summary>
    ''' The new party number is the current counter plus one: NumeroAtual 57 gives 58, and a missing
    ''' row or null counter gives 1. The default party supplies every value not taken from the file.
    ''' The lookup of the new code returns no row, since the caller has checked that, and serves as
    ''' the empty destination table with the storage schema. In sales the delivery address "01" is
    ''' then written from the same file line.
    ''' </summary>
    Public Sub DuplicarTerceiro(ByVal sTercDef As String, ByVal cc As String())
        'INSERIR A FICHA
        'VER PROXIMO NUMERO........
        Dim dt As New DataTable
        Dim lPrx As Long
        Dim dtDef As New DataTable
        Dim dtCrg As New DataTable
        Dim sCab As String = ""
        If inOp = 2 Then
            'TERCEIRO DEFEITO
            dt = oImportar.ProximoNumeroClientes()
        Else
            'FORNECEDOR
            dt = oImportar.ProximoNumeroFornec()
        End If
        If dt.Rows.Count > 0 Then
            If IsDBNull(dt.Rows(0)("NumeroAtual")) Then
                lPrx = 0
            Else
                lPrx = dt.Rows(0)("NumeroAtual")
            End If
        Else
            lPrx = 0
        End If
        'LER Terceiro defeito
        If inOp = 2 Then
            dtDef = oImportar.LerCliente(sTercDef)
            'TERCEIRO A DUPLICAR
            sCab = Microsoft.VisualBasic.Right(cc(0), 4)
            dtCrg = oImportar.LerCliente(sCab)
        Else
            'TERCEIRO DEFEITO
            dtDef = oImportar.LerFornecedor(sTercDef)
            'TERCEIRO A DUPLICAR
            sCab = Microsoft.VisualBasic.Right(cc(0), 4)
            dtCrg = oImportar.LerFornecedor(sCab)
        End If
        lPrx = lPrx + 1
        DataTableCopyCliente(dtDef, dtCrg, cc, lPrx, sCab)
        'VERIFICAR EXISTENCIA DE MORADAS
        If inOp = 2 Then   'OPCAO1 = VENDAS
            GravaMorada(sCab, cc)
        End If
    End Sub
    ''' <summary>
    ''' Numbering follows DuplicarTerceiro: counter plus one, 1 when absent. The parameter sArtDef
    ''' hides the form field of the same name, which is what ImportaArtigos passes. A barcode is
    ''' written only when field 6 is not empty.
    ''' </summary>
    Public Sub DuplicarArtigo(ByVal sArtDef As String, ByVal cc As String())
        'INSERIR A FICHA
        'VER PROXIMO NUMERO........
        Dim dtDef As New DataTable
        Dim dt As DataTable
        Dim dtCrg As New DataTable
        Dim lPrx As Long

        dt = oImportar.ProximoNumeroArtigos()

        If dt.Rows.Count > 0 Then
            If IsDBNull(dt.Rows(0)("NumeroAtual")) Then
                lPrx = 0
            Else
                lPrx = dt.Rows(0)("NumeroAtual")
            End If
        Else
            lPrx = 0
        End If
        'LER Artigo defeito
        dtDef = oImportar.LerArtigo(sArtDef)
        dtCrg = oImportar.LerArtigo(cc(1))

        lPrx = lPrx + 1
        DataTableCopyArtigo(dtDef, dtCrg, cc, lPrx)
        If cc(6) > "" Then
            GravaBarras(cc)
        End If
    End Sub
    ''' <summary>
    ''' Walks the default row's columns, matched by upper-cased name, and fills a new destination
    ''' row by the same column name, so both tables must share column names. Mapped columns come
    ''' from the file line, each cut to its storage width with Mid, e.g. a 95-character name keeps
    ''' its first 80; DBTS keeps whatever NewRow gave it; all other columns are copied from the
    ''' default. With no default row nothing is written.
    ''' </summary>
    Public Sub DataTableCopyCliente(ByRef dtOrigem As DataTable, ByRef dtDestino As DataTable, ByVal cc As String(), _
                                    ByVal PrxNumero As Long, ByVal sTerceiro As String)
        Dim dr As DataRow
        If dtOrigem.Rows.Count > 0 Then
            dr = dtDestino.NewRow
            For Each Column As DataColumn In dtOrigem.Columns
                Select Case UCase(Column.ColumnName)
                    Case "NUMERO"
                        dr(Column.ColumnName) = PrxNumero

                    Case "CODIGO"
                        dr(Column.ColumnName) = sTerceiro
                    Case "NOME"
                        dr(Column.ColumnName) = Mid(cc(2), 1, 80)
                    Case "DBTS"
                    Case "CONTACTO"
                        dr(Column.ColumnName) = Mid(cc(3), 1, 25)
                    Case "CDPOSTAL"
                        dr(Column.ColumnName) = cc(6)
                    ' A "PT" prefix is stripped from the tax number, so "PT123456789" is stored as
                    ' "123456789"; any other value is stored as read.
                    Case "NCONTRIB"
                        If Microsoft.VisualBasic.Left(cc(1), 2) = "PT" Then
                            dr(Column.ColumnName) = Mid(cc(1), 3)
                        Else
                            dr(Column.ColumnName) = cc(1)
                        End If
                    Case "TELEF"
                        dr(Column.ColumnName) = Mid(cc(14), 1, 15)
                    Case "TELEX"
                        dr(Column.ColumnName) = Mid(cc(15), 1, 15)

                    ' Both e-mail columns get field 16, the last field of a valid client line.
                    Case "EMAIL", "EMAIL_ENVIO_DOCUMENTOS"
                        dr(Column.ColumnName) = cc(16)

                    Case "LOCAL"
                        dr(Column.ColumnName) = Mid(cc(5), 1, 35)
                    Case "SUFCT"
                        dr(Column.ColumnName) = sTerceiro

                    Case "MORADA"
                        dr(Column.ColumnName) = Mid(cc(4), 1, 50)
                    Case Else
                        ' All columns not listed above are copied from the default party.
                        dr(Column.ColumnName) = dtOrigem.Rows(0)(Column.ColumnName)
                End Select
            Next

            ' The row is added before the write, and the write is keyed by the party code, not by
            ' the new number.
            dtDestino.Rows.Add(dr)
            'ESCREVER O CLIENTE
            If inOp = 2 Then
                oImportar.EscreverCliente(dtDestino, sTerceiro)
            Else
                oImportar.EscreverFornecedor(dtDestino, sTerceiro)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same column walk as DataTableCopyCliente for articles: number, code (field 1), name (first
    ''' 80 characters of field 2) and group (first 6 characters of field 3) come from the file, DBTS
    ''' is left as NewRow set it, everything else comes from the default article.
    ''' </summary>
    Public Sub DataTableCopyArtigo(ByRef dtOrigem As DataTable, ByRef dtDestino As DataTable, ByVal cc As String(), ByVal PrxNumero As Long)
        Dim dr As DataRow
        If dtOrigem.Rows.Count > 0 Then
            dr = dtDestino.NewRow
            For Each Column As DataColumn In dtOrigem.Columns
                Select Case UCase(Column.ColumnName)
                    Case "NUMERO"
                        dr(Column.ColumnName) = PrxNumero
                    Case "CODIGO"
                        dr(Column.ColumnName) = cc(1)
                    Case "NOME"
                        dr(Column.ColumnName) = Mid(cc(2), 1, 80)
                    Case "DBTS"
                        'RETIRADO - > Null
                    Case "GRUPO"
                        dr(Column.ColumnName) = Mid(cc(3), 1, 6)
                    ' Field 0 equal to "P" stores ArtouDes "0", anything else "-1". The stock
                    ' steps only look at articles whose ArtouDes is 0, so only "P" articles can
                    ' add stock-entry lines or shortage errors.
                    Case "ARTOUDES"
                        If cc(0) = "P" Then
                            dr(Column.ColumnName) = "0"
                        Else
                            dr(Column.ColumnName) = "-1"
                        End If
                    Case Else
                        dr(Column.ColumnName) = dtOrigem.Rows(0)(Column.ColumnName)
                End Select
            Next

            dtDestino.Rows.Add(dr)
            'ESCREVER O ARTIGO
            oImportar.EscreverArtigo(dtDestino, cc(1))
        End If
    End Sub

    '-------------------- ROTINAS VENDAS -------------------

    Public Sub LerDadosIni()
        ' Reads parameter set 1 and uses only its first row. Warehouse, sector, default article
        ' and the stock-entry type and series come from the same columns in both modes; the
        ' default party, invoice and credit types and series and the four file paths come from the
        ' sales columns or from the "Forn" columns. With no row every field stays Nothing. A
        ' DBNull in any column read raises an InvalidCastException on its assignment to String.
        dtAplic = oImportar.LerParametros(1)
        If dtAplic.Rows.Count > 0 Then
            sArtDef = dtAplic.Rows(0)("ArtDef")
            sArmazem = dtAplic.Rows(0)("Arm")

            sSetor = dtAplic.Rows(0)("Setor")
            If inOp = 2 Then
                'VENDAS
                sCliDef = dtAplic.Rows(0)("CliDef")
                sTpDocFT = dtAplic.Rows(0)("TpDocFT")
                sSeFT = dtAplic.Rows(0)("SeFT")
                sTpDocNC = dtAplic.Rows(0)("TpDocNC")
                sSeNC = dtAplic.Rows(0)("SeNC")
                sTpDocEPR = dtAplic.Rows(0)("TpDocEPR")
                sSeEPR = dtAplic.Rows(0)("SeEPR")
                sPath_Cli = dtAplic.Rows(0)("Path_Cli")
                sPath_Art = dtAplic.Rows(0)("Path_Art")
                sPath_Cab = dtAplic.Rows(0)("Path_Cab")
                sPath_Lin = dtAplic.Rows(0)("Path_Lin")
            Else
                'COMPRAS
                sFornDef = dtAplic.Rows(0)("FornDef")
                sTpDocFT = dtAplic.Rows(0)("TpDocFTForn")
                sSeFT = dtAplic.Rows(0)("SeFTForn")
                sTpDocNC = dtAplic.Rows(0)("TpDocNCForn")
                sSeNC = dtAplic.Rows(0)("SeNCForn")
                sTpDocEPR = dtAplic.Rows(0)("TpDocEPR")
                sSeEPR = dtAplic.Rows(0)("SeEPR")
                sPath_Cli = dtAplic.Rows(0)("Path_Forn")
                sPath_Art = dtAplic.Rows(0)("Path_Art_Forn")
                sPath_Cab = dtAplic.Rows(0)("Path_Cab_Forn")
                sPath_Lin = dtAplic.Rows(0)("Path_Lin_Forn")
            End If

        End If
    End Sub
    ''' <summary>
    ''' Writes delivery address "01" of a sales party (TpTerc 2) only when it does not exist yet:
    ''' street from field 8 (50 characters), locality from field 9 (35), postcode from field 10,
    ''' country "PT" and the other columns blank. An existing address is never overwritten.
    ''' </summary>
    Public Sub GravaMorada(ByVal sCliente As String, ByVal cc As String())
        Dim dtMorada As DataTable
        Dim drM As DataRow

        'VER SE MORADA EXISTE
        dtMorada = oImportar.LerMorada(2, sCliente, "01")

        If dtMorada.Rows.Count = 0 Then
            drM = dtMorada.NewRow()
            drM("TpTerc") = 2
            drM("Terceiro") = sCliente
            drM("TpMorada") = "01"
            drM("Morada") = Mid(cc(8), 1, 50)
            drM("Local") = Mid(cc(9), 1, 35)
            drM("CdPostal") = cc(10)
            drM("CdMorada") = "01"
            drM("Contacto") = ""
            drM("Telef") = ""
            drM("Telex") = ""
            drM("Descr") = ""
            drM("Fax") = ""
            drM("País") = "PT"
            drM("Morada2") = ""
            drM("CodEan") = ""
            dtMorada.Rows.Add(drM)

            oImportar.EscreverMorada(dtMorada, 2, (sCliente), "01")
        End If

    End Sub

    ''' <summary>
    ''' Adds barcode field 6 for article field 1 only when LerBarras finds no record for that pair
    ''' with -1; the same three keys are passed to EscreverBarras. An existing barcode is left as it
    ''' is.
    ''' </summary>
    Public Sub GravaBarras(ByVal cc As String())
        Dim dtBarras As DataTable
        Dim drB As DataRow

        'VER SE existe

        dtBarras = oImportar.LerBarras((cc(6)), cc(1), -1)

        If dtBarras.Rows.Count = 0 Then
            drB = dtBarras.NewRow()
            drB("Codigo") = cc(6)
            drB("Artigo") = cc(1)
            drB("Imprime") = -1
            drB("Qtd") = 1
            drB("Agrupa") = 0
            drB("Unid") = ""
            drB("Tipo") = 3
            dtBarras.Rows.Add(drB)
            oImportar.EscreverBarras(dtBarras, cc(6), cc(1), -1)
        End If
    End Sub
    '----------------------------------------------------------
    'MOVIMENTOS

    Public Sub ImportaDocs()
        ' The steps must run in this order: headers are staged before lines, AtualizaTerc uses the
        ' arrays BuildDocCab filled, and the stock entry and posting steps read only staged rows
        ' in state 0. The stock entry is posted before the documents. The user is asked once,
        ' after staging, whether to go on despite errors; answering No leaves the staged rows in
        ' place. Sales run the stock step on "F" documents, purchases on "N".
        bErros = False
        'LER DADOS COM EXCEPÇÃO --- CABEÇALHOS
        BuildDocCab()
        'LER DADOS COM EXCEPÇÃO --- Linhas
        BuildDocLin()
        If inOp = 2 Then AtualizaTerc()
        If bErros Then
            If MsgBox("Foram detetados erros nesta importação." & ControlChars.NewLine & "Pretende continuar?", vbYesNo + vbQuestion + vbDefaultButton2, "ObdeDex") = vbNo Then
                Exit Sub
            End If
        End If
        If inOp = 2 Then
            'ENTRADA EM SISTEMA -- VENDAS
            BuildEntrada_New_Ac("F")
        Else
            'ENTRADA EM SISTEMA -- COMPRAS
            BuildEntrada_New_Ac("N")
        End If

        BuildDocERP()
        If bErros Then
            MsgBox("Foram detetados erros." & ControlChars.NewLine & "Consulte o Log.", vbInformation, "ObdeDex")
        End If
    End Sub
    ''' <summary>
    ''' Only lines with exactly iColCab+1 fields are staged. Sales: party from the last four
    ''' characters of field 4, type "N" when the third character of field 0 is "2", else "F"; e.g.
    ''' "AB200000045" gives type "N". Purchases: party from the last four characters of field 2,
    ''' type "N" when field 6 contains a minus sign. In both modes the number is the last eight
    ''' characters of field 0.
    ''' </summary>
    Public Sub BuildDocCab()
        Dim sCab As String
        Dim teste As StreamReader = New StreamReader(Me.Tb_Fic_VnC.Text, Encoding.Default)
        Dim strBuf As String
        Dim stArr() As String
        Dim sTerc As String, sTpDoc As String, lNoDoc As String
        Dim iPosic As Int16 = 0

        Do
            strBuf = teste.ReadLine()
            If strBuf Is Nothing Then
                'ultima linha
            Else
                stArr = Split(strBuf, ";")

                If UBound(stArr) = iColCab Then
                    If inOp = 2 Then
                        'VENDAS
                        sTerc = Microsoft.VisualBasic.Right(stArr(4), 4)
                        If Mid(stArr(0), 3, 1) = "2" Then
                            sTpDoc = "N"
                        Else
                            sTpDoc = "F"
                        End If
                        lNoDoc = Microsoft.VisualBasic.Right(stArr(0), 8)
                    Else
                        'COMPRAS
                        sTerc = Microsoft.VisualBasic.Right(stArr(2), 4)
                        If InStr(stArr(6), "-") <> 0 Then
                            sTpDoc = "N"
                        Else
                            sTpDoc = "F"
                        End If
                    End If
                    ' This replaces the untrimmed number set in the sales branch, so both modes
                    ' key the header by the trimmed value, e.g. "X 1234567" gives " 1234567" and
                    ' then "1234567".
                    lNoDoc = Microsoft.VisualBasic.Trim(Microsoft.VisualBasic.Right(stArr(0), 8))
                    GravaDocCab(sTerc, (sTpDoc), (lNoDoc), stArr)
                    'GUARDA TPDOC E NUMERO_EXTERNO
                    If inOp = 2 Then
                        ' Only sales headers are remembered for AtualizaTerc; the arrays grow by
                        ' one per staged line, repeated headers included.
                        iPosic = iPosic + 1
                        ReDim Preserve sGuardaTpdoc(iPosic)
                        ReDim Preserve sGuardaNoDoc(iPosic)
                        ReDim Preserve sGuardaTerc(iPosic)
                        sGuardaTpdoc(iPosic) = sTpDoc
                        sGuardaNoDoc(iPosic) = lNoDoc
                        sGuardaTerc(iPosic) = sTerc
                    End If

                End If

            End If
        Loop Until strBuf Is Nothing

        teste.Close()

    End Sub
    ''' <summary>
    ''' Mirrors BuildDocCab for line files of iColLin+1 fields: article from field 2, type from the
    ''' third character of field 0 (sales) or a minus sign in field 4 (purchases). The number is the
    ''' last eight characters of field 0 without trimming, so a line matches its header only when
    ''' those characters hold no spaces.
    ''' </summary>
    Public Sub BuildDocLin()
        Dim sArt As String
        Dim teste As StreamReader = New StreamReader(Me.Tb_Fic_VnL.Text, Encoding.Default)
        Dim strBuf As String, stArr() As String
        Dim sTpDoc As String, lNoDoc As String
        Do
            strBuf = teste.ReadLine()
            If strBuf Is Nothing Then
                'ultima linha
            Else
                stArr = Split(strBuf, ";")
                If UBound(stArr) = iColLin Then
                    sArt = stArr(2)
                    If inOp = 2 Then
                        If Mid(stArr(0), 3, 1) = "2" Then
                            sTpDoc = "N"
                        Else
                            sTpDoc = "F"
                        End If
                        lNoDoc = Microsoft.VisualBasic.Right(stArr(0), 8)
                    Else
                        If InStr(stArr(4), "-") <> 0 Then
                            sTpDoc = "N"
                        Else
                            sTpDoc = "F"
                        End If
                    End If
                    lNoDoc = Microsoft.VisualBasic.Right(stArr(0), 8)
                    GravaDocLin(sArt, sTpDoc, lNoDoc, stArr)

                End If

            End If
        Loop Until strBuf Is Nothing

        teste.Close()

    End Sub

    ''' <summary>
    ''' Stages one header. Estado codes set in this form: 0 waiting, 1 party or article missing, 2
    ''' invalid type, 3 posting failed, 4 stock shortage, 9 posted. Errors found here are joined
    ''' with ";". A new key is inserted with the computed state. An existing row is rewritten only
    ''' when its state is 2 or more: 9 keeps its state and gets "Documento já importado", while 2 to
    ''' 8 go back to 0 with cleared ERP fields so it is posted again. States 0 and 1 are left
    ''' unchanged.
    ''' </summary>
    Public Sub GravaDocCab(ByVal sTerceiro As String, ByVal sTpDocExt As String, ByVal lNoDocExt As String, ByVal cc As String())
        Dim dtDoc As DataTable
        Dim iEstado As Short = 0   '0 -> nao importado
        Dim sErro As String = String.Empty

        'VER EXISTENCIA DE T
        If inOp = 2 Then
            dtDoc = oImportar.LerCliente(sTerceiro)
            If dtDoc.Rows.Count = 0 Then
                sErro = "Cliente não existente"
                iEstado = 1
                bErros = True
            End If
        Else
            dtDoc = oImportar.LerFornecedor(sTerceiro)
            If dtDoc.Rows.Count = 0 Then
                sErro = "Fornecedor não existente"
                iEstado = 1
                bErros = True
            End If
        End If
        'VER TP INFORMAÇÃO
        If sTpDocExt = "F" Or sTpDocExt = "N" Then

        Else
            ' With the types BuildDocCab produces, "F" or "N", this branch is not taken.
            If sErro = "" Then
                sErro = "Tipo Documento inválido"
            Else
                sErro = sErro & ";Tipo Documento inválido"
            End If
            iEstado = 2
            bErros = True
        End If

        ' The staging key is type, number, mode and party, so the same number from two parties
        ' gives two headers.
        dtDoc = oImportar.LerDocCab(sTpDocExt, lNoDocExt, inOp, sTerceiro)

        If dtDoc.Rows.Count = 0 Then
            Dim drCc As DataRow
            drCc = dtDoc.NewRow()

            If inOp = 2 Then
                'VENDAS
                drCc("DataDoc") = cc(3)
                drCc("Vendedor") = cc(8)
                drCc("Matricula") = Mid(cc(10), 1, 20)
            Else
                'COMPRAS
                drCc("DataDoc") = cc(1)
                drCc("Vendedor") = ""
                drCc("Matricula") = ""
            End If
            drCc("TpDocExterno") = sTpDocExt
            drCc("NoDocExterno") = lNoDocExt
            drCc("Terceiro") = sTerceiro
            drCc("TpDocERP") = ""
            drCc("SerieERP") = ""
            drCc("AnoERP") = 0
            drCc("NoDocERP") = 0
            drCc("Estado") = iEstado
            drCc("DescrErro") = sErro
            drCc("TpTerc") = Me.inOp
            dtDoc.Rows.Add(drCc)


            oImportar.EscreverDocCab(dtDoc, sTpDocExt, lNoDocExt, Me.inOp, sTerceiro)

        Else
            ' A header left in state 3 by a failed posting is reset to 0 here and picked up again
            ' by BuildDocERP; one in state 9 stays 9 and raises bErros.
            If dtDoc.Rows(0)("Estado") >= 2 Then
                If sErro = "" Then
                    sErro = "Documento já importado"
                    iEstado = 9
                Else
                    sErro = sErro & ";Documento já importado"
                    iEstado = 9
                End If
                'Atualizar registo....
                If inOp = 2 Then
                    'VENDAS
                    dtDoc.Rows(0)("TpDocExterno") = sTpDocExt
                    dtDoc.Rows(0)("NoDocExterno") = lNoDocExt
                    dtDoc.Rows(0)("DataDoc") = cc(3)
                    dtDoc.Rows(0)("Terceiro") = sTerceiro
                    dtDoc.Rows(0)("Vendedor") = cc(8)
                    dtDoc.Rows(0)("Matricula") = Mid(cc(10), 1, 20)
                    If dtDoc.Rows(0)("Estado") = 9 Then
                        bErros = True
                        dtDoc.Rows(0)("DescrErro") = sErro
                    Else
                        dtDoc.Rows(0)("TpDocERP") = ""
                        dtDoc.Rows(0)("SerieERP") = ""
                        dtDoc.Rows(0)("AnoERP") = 0
                        dtDoc.Rows(0)("NoDocERP") = 0
                        dtDoc.Rows(0)("Estado") = 0
                        dtDoc.Rows(0)("DescrErro") = ""
                    End If

                    dtDoc.Rows(0)("TpTerc") = Me.inOp

                Else
                    'COMPRAS
                    dtDoc.Rows(0)("TpDocExterno") = sTpDocExt
                    dtDoc.Rows(0)("NoDocExterno") = lNoDocExt
                    dtDoc.Rows(0)("DataDoc") = cc(1)
                    dtDoc.Rows(0)("Terceiro") = sTerceiro
                    dtDoc.Rows(0)("Vendedor") = ""
                    dtDoc.Rows(0)("Matricula") = ""

                    If dtDoc.Rows(0)("Estado") = 9 Then
                        bErros = True
                        dtDoc.Rows(0)("DescrErro") = sErro
                    Else
                        dtDoc.Rows(0)("TpDocERP") = ""
                        dtDoc.Rows(0)("SerieERP") = ""
                        dtDoc.Rows(0)("AnoERP") = 0
                        dtDoc.Rows(0)("NoDocERP") = 0
                        dtDoc.Rows(0)("Estado") = 0
                        dtDoc.Rows(0)("DescrErro") = ""
                    End If

                    dtDoc.Rows(0)("TpTerc") = Me.inOp
                End If

                oImportar.EscreverDocCab(dtDoc, sTpDocExt, lNoDocExt, Me.inOp, sTerceiro)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Stages one line, keyed by type, number, line number (field 1 through Val, so "3" gives 3 and
    ''' text gives 0), mode and party. The party is kept only for purchases: the last four
    ''' characters of "0000" &amp; field 14, so "7" becomes "0007" and "12345" becomes "2345"; sales
    ''' lines use "". An existing line is rewritten only from state 3 up, one level higher than
    ''' headers, so a line in state 1 or 2 stays as it is.
    ''' </summary>
    Public Sub GravaDocLin(ByVal sArtigo As String, ByVal sTpDocExt As String, ByVal lNoDocExt As String, ByVal cc As String())
        Dim dtDocs As DataTable
        Dim iEstado As Int16 = 0 '0 -> nao importado

        Dim sErro As String = String.Empty
        Dim sDesconto As String = String.Empty

        'VER EXISTENCIA DE T
        dtDocs = oImportar.LerArtigo(sArtigo)

        If dtDocs.Rows.Count = 0 Then
            sErro = "Artigo não existente"
            iEstado = 1
            bErros = True
        End If
        'VER TP INFORMAÇÃO
        If sTpDocExt = "F" Or sTpDocExt = "N" Then

        Else
            If sErro = "" Then
                sErro = "Tipo Documento inválido"
            Else
                sErro = sErro & ";Tipo Documento inválido"
            End If
            iEstado = 2
            bErros = True
        End If
        Dim sTerceiroLinha As String
        If inOp = 1 Then
            sTerceiroLinha = Microsoft.VisualBasic.Right("0000" & cc(14), 4)
        Else
            sTerceiroLinha = ""
        End If

        dtDocs = oImportar.LerDocLin(sTpDocExt, lNoDocExt, CShort(Val(cc(1))), Me.inOp, sTerceiroLinha)

        If dtDocs.Rows.Count = 0 Then
            Dim drCc As DataRow
            drCc = dtDocs.NewRow()

            drCc("TpDocExterno") = sTpDocExt
            drCc("NoDocExterno") = lNoDocExt
            drCc("NoLinhaExterno") = Val(cc(1))
            drCc("Artigo") = sArtigo
            drCc("Descr") = cc(3)
            ' The minus sign is removed before parsing and the result also goes through Abs, so a
            ' "-2,5" field is stored without its sign; the direction is carried by the type "N"
            ' instead.
            cc(4) = Replace(cc(4), "-", "")
            drCc("Quant") = Math.Abs(RotinasBase.TransformaEmDouble(cc(4)))
            drCc("Unidade") = cc(5)
            drCc("PrUnit") = RotinasBase.TransformaEmDouble(cc(6))


            '--- TRATAR OS DESCONTOS


            sDesconto = TransformaDesconto(cc(8))
            If sDesconto = "" Then
                drCc("Desc1") = ""
            Else
                drCc("Desc1") = sDesconto   '15/05/2014 retirado "%"
            End If

            sDesconto = TransformaDesconto(cc(9))
            If sDesconto = "" Then
                drCc("Desc2") = ""
            Else
                drCc("Desc2") = sDesconto
            End If


            drCc("TpDocERP") = ""
            drCc("SerieERP") = ""
            drCc("AnoERP") = 0
            drCc("NoDocERP") = 0
            drCc("NoLinhaERP") = 0
            drCc("Estado") = iEstado
            drCc("DescrErro") = sErro
            drCc("TpTerc") = Me.inOp
            drCc("Terceiro") = sTerceiroLinha
            dtDocs.Rows.Add(drCc)


            oImportar.EscreverDocLin(dtDocs, sTpDocExt, lNoDocExt, CShort(Val(cc(1))), Me.inOp, sTerceiroLinha)

        Else
            ' The rewrite repeats the insert mapping without Abs; state 9 keeps its state with
            ' "Linha já importada", states 3 to 8 go back to 0 with their ERP fields cleared.
            If dtDocs.Rows(0)("Estado") >= 3 Then
                If sErro = "" Then
                    sErro = "Linha já importada"
                    iEstado = 9
                Else
                    sErro = sErro & ";Linha já importada"
                    iEstado = 9
                End If
                'Atualizar registo....
                dtDocs.Rows(0)("TpDocExterno") = sTpDocExt
                dtDocs.Rows(0)("NoDocExterno") = lNoDocExt
                dtDocs.Rows(0)("NoLinhaExterno") = Val(cc(1))
                dtDocs.Rows(0)("Artigo") = sArtigo
                dtDocs.Rows(0)("Descr") = cc(3)
                cc(4) = Replace(cc(4), "-", "")
                dtDocs.Rows(0)("Quant") = RotinasBase.TransformaEmDouble(cc(4))

                dtDocs.Rows(0)("Unidade") = cc(5)

                dtDocs.Rows(0)("PrUnit") = RotinasBase.TransformaEmDouble(cc(6))
                '--- TRATAR OS DESCONTOS
                sDesconto = TransformaDesconto(cc(8))
                dtDocs.Rows(0)("Desc1") = sDesconto


                sDesconto = TransformaDesconto(cc(9))
                dtDocs.Rows(0)("Desc2") = sDesconto

                If dtDocs.Rows(0)("Estado") = 9 Then
                    bErros = True
                    dtDocs.Rows(0)("DescrErro") = sErro
                Else
                    dtDocs.Rows(0)("TpDocERP") = ""
                    dtDocs.Rows(0)("SerieERP") = ""
                    dtDocs.Rows(0)("AnoERP") = 0
                    dtDocs.Rows(0)("NoDocERP") = 0
                    dtDocs.Rows(0)("NoLinhaERP") = 0
                    dtDocs.Rows(0)("Estado") = 0
                    dtDocs.Rows(0)("DescrErro") = ""
                End If
                dtDocs.Rows(0)("TpTerc") = Me.inOp
                dtDocs.Rows(0)("Terceiro") = sTerceiroLinha

                oImportar.EscreverDocLin(dtDocs, sTpDocExt, lNoDocExt, CShort(Val(cc(1))), Me.inOp, sTerceiroLinha)
            End If

        End If


    End Sub
    '----------------------------------------------------------------ERP

    Public Sub BuildDocERP()
        ' Posts every staged header in state 0 as one document. Its lines go into parallel arrays
        ' from index 1, the discount texts are joined and converted, CriaDOC is called with the
        ' type, series, movement and numbering mode of the case, and the header and its lines are
        ' marked 9 on success or 3 with the API message on failure. A header with no staged lines
        ' is passed over and stays in state 0.
        Dim dtDocProc As DataTable
        Dim dtLin As DataTable
        Dim sTerc As String, sTpDocExt As String, sNoDocExt As String
        Dim sArt() As String, sDescr() As String
        Dim dQtd() As Decimal, dPrUnit() As Decimal, sArm() As String, iTipoLinha() As Int16
        Dim iPos As Int16 = 0
        Dim Linha As DataRow
        Dim sDesconto() As String, dADesconto() As Decimal
        Dim DataDoc As Date

        Dim sUnidade() As String
        Dim sTerceiro As String = "", lNumeroFinal As Long
        Dim sTextoErroAPI As String, sSerieFinal As String, bOk As Boolean
        Dim X As Long
        ' LER AS LINHAS DO DOCUMENTO
        dtDocProc = oImportar.LerDocumentos(0, inOp)

        If dtDocProc.Rows.Count > 0 Then

            With PB
                .Minimum = 0
                .Maximum = dtDocProc.Rows.Count
                .Visible = True
            End With
            For Each Linha In dtDocProc.Rows
                iPos = 0
                ' The arrays are rebuilt per header with one empty slot at index 0, which CriaDOC
                ' skips, so lines of one document never carry into the next.
                ReDim sArt(0), sDescr(0), dQtd(0), dPrUnit(0), sArm(0), iTipoLinha(0), sDesconto(0), dADesconto(0), sUnidade(0)

                lNumeroFinal = 0
                sSerieFinal = ""
                sTerc = Linha("Terceiro")
                sTpDocExt = Linha("TpDocExterno")
                sNoDocExt = Linha("NoDocExterno")
                DataDoc = Linha("DataDoc")
                dtLin = oImportar.LerLinhas_Esp(sTpDocExt, sNoDocExt, inOp, sTerc)
                'dataset c/todas as linhas do documento
                If dtLin.Rows.Count > 0 Then

                    For Each LinhaDoc As DataRow In dtLin.Rows
                        ' Lines not in state 0 are left out; the stock step (LerDocumentos_Ac) takes
                        ' the same lines. If no line is in state 0, the document is sent with no lines.
                        If LinhaDoc("Estado") <> 0 Then
                            Continue For
                        End If
                        iPos = iPos + 1
                        ReDim Preserve sArt(iPos), sDescr(iPos), dQtd(iPos), dPrUnit(iPos), sArm(iPos), iTipoLinha(iPos), sDesconto(iPos), dADesconto(iPos), sUnidade(iPos)

                        sArt(iPos) = LinhaDoc("Artigo")
                        sDescr(iPos) = LinhaDoc("Descr")
                        dQtd(iPos) = LinhaDoc("Quant")
                        dPrUnit(iPos) = LinhaDoc("PrUnit")
                        sArm(iPos) = sArmazem
                        sUnidade(iPos) = LinhaDoc("Unidade")
                        iTipoLinha(iPos) = 1

                        'TRATAR O DESCONTO =LS
                        If LinhaDoc("Desc1") > "" And LinhaDoc("Desc2") > "" Then
                            ' Both discounts give e.g. "10+5", only Desc1 gives "10", and
                            ' otherwise Desc2 is taken, which is "" when both are empty. The rate
                            ' is the compound value: "10+5" runs 100 to 90 to 85.5, so 14.5,
                            ' rounded to four decimals.
                            sDesconto(iPos) = LinhaDoc("Desc1") & "+" & LinhaDoc("Desc2")
                        ElseIf LinhaDoc("Desc1") > "" And LinhaDoc("Desc2") = "" Then
                            sDesconto(iPos) = LinhaDoc("Desc1")
                        Else
                            sDesconto(iPos) = LinhaDoc("Desc2")
                        End If
                        dADesconto(iPos) = Math.Round(CalcularDescontoComposto(sDesconto(iPos)), 4)
                        'Guarda terceiro
                        sTerceiro = LinhaDoc("Terceiro")
                    Next

                    'CONSTRUIR O DOCUMENTO EM SI -- VALIDAR....
                    Dim bValida As Boolean = True
                    Dim sTextoErro As String = String.Empty
                    'TRATAR VENDAS
                    Dim sTpDoc As String = ""
                    ' Sales "F" uses movement "S" with the invoice type and series, sales "N" uses
                    ' "E" with the credit type and series and bRetif set, both in mode 0; purchase
                    ' "F" uses "E" and purchase "N" uses "S", both in mode 2. All cases generate
                    ' accounting. Processo is type and number joined, e.g. "F" and "00000045" give
                    ' "F00000045".
                    If inOp = 2 Then
                        If sTpDocExt = "F" Then
                            sTpDoc = sTpDocFT
                            CriaDOC("S", Me.inOp, sTerc, sSetor, sTpDocExt & sNoDocExt, sTpDoc, sSeFT, lNumeroFinal, sSerieFinal, sArt, sDescr, dQtd, dPrUnit, sArm, iTipoLinha, 0, 0, DataDoc, sDesconto, dADesconto, sUnidade, bValida, sTextoErro, True, False)   'INSERT3
                        Else
                            sTpDoc = sTpDocNC
                            CriaDOC("E", Me.inOp, sTerc, sSetor, sTpDocExt & sNoDocExt, sTpDoc, sSeNC, lNumeroFinal, sSerieFinal, sArt, sDescr, dQtd, dPrUnit, sArm, iTipoLinha, 0, 0, DataDoc, sDesconto, dADesconto, sUnidade, bValida, sTextoErro, True, True)   'INSERT3
                        End If
                    Else
                        'COMPRAS
                        If sTpDocExt = "F" Then
                            sTpDoc = sTpDocFT
                            CriaDOC("E", Me.inOp, sTerc, sSetor, sTpDocExt & sNoDocExt, sTpDoc, sSeFT, lNumeroFinal, sSerieFinal, sArt, sDescr, dQtd, dPrUnit, sArm, iTipoLinha, 2, 0, DataDoc, sDesconto, dADesconto, sUnidade, bValida, sTextoErro, True, False)  'INSERT
                        Else
                            sTpDoc = sTpDocNC
                            CriaDOC("S", Me.inOp, sTerc, sSetor, sTpDocExt & sNoDocExt, sTpDoc, sSeNC, lNumeroFinal, sSerieFinal, sArt, sDescr, dQtd, dPrUnit, sArm, iTipoLinha, 2, 0, DataDoc, sDesconto, dADesconto, sUnidade, bValida, sTextoErro, True, False)  'INSERT
                        End If
                    End If
                    ' sTerc, the header party, keys the header update; sTerceiro, the party of the
                    ' last line read, keys the line updates, which is "" for sales and the padded
                    ' line party for purchases. The year comes from the document date.
                    If Not bValida Then
                        bErros = True
                        'ATUALIZAR A TABELA DE INTEGRAÇÃO........
                        AtualizaDocCab(sTpDocExt, sNoDocExt, sTpDoc, lNumeroFinal, sSerieFinal, Microsoft.VisualBasic.Year(DataDoc), sTextoErro, 3, sTerc)
                        AtualizaDocLin(sTpDocExt, sNoDocExt, sTpDoc, lNumeroFinal, sSerieFinal, Microsoft.VisualBasic.Year(DataDoc), sTextoErro, 3, sTerceiro)

                    Else
                        AtualizaDocCab(sTpDocExt, sNoDocExt, sTpDoc, lNumeroFinal, sSerieFinal, Microsoft.VisualBasic.Year(DataDoc), sTextoErro, 9, sTerc)
                        AtualizaDocLin(sTpDocExt, sNoDocExt, sTpDoc, lNumeroFinal, sSerieFinal, Microsoft.VisualBasic.Year(DataDoc), sTextoErro, 9, sTerceiro)
                    End If

                End If

                ' The counter advances once per header, posted or not, so PB's Value ends at the
                ' Maximum set from the header count.
                X = X + 1
                PB.Value = X
            Next
            PB.Visible = False
        End If


    End Sub
    ''' <summary>
    ''' Builds an IsiDocComercial from the arrays and inserts it through a new DocumentoComercial on
    ''' Variaveis.mApiXGCO. Only entries 1 to UBound become lines, so callers leave index 0 empty
    ''' and arrays of length 1 give a document with no lines. On success lNumeroFinal and
    ''' sSerieFinal are read back from the header after the insert and bOk is True; on failure bOk
    ''' is False and sTextoErroAPI gets the result message. Each ByRef output keeps the caller's
    ''' value in the other case.
    ''' </summary>
    Public Sub CriaDOC(ByVal sQual As String, ByVal iTpterc As Int16, ByVal sTerc As String, _
                       ByVal sSetor As String, ByVal sProcesso As String, ByVal sTpDoc As String, ByVal sSerie As String, ByRef lNumeroFinal As Long, ByRef sSerieFinal As String, _
                       ByVal sArtigos As String(), ByVal sDescr As String(), ByVal dQtd As Decimal(), ByVal dPrUnit As Decimal(), ByVal sArm As String(), ByVal iTipoLinha As Int16(), _
                       ByVal iModo As Integer, ByVal lDocExterno As Long, ByVal dDataDoc As Date, ByVal sDesconto As String(), ByVal dDesconto As Decimal(), ByVal sUnidade As String(),
                       ByRef bOk As Boolean, ByRef sTextoErroAPI As String, ByVal bCTB As Boolean, ByVal bRetif As Boolean)

        'iModo = 1 Numeracao Externa
        'iModo = 0 Numeracao Automática
        'iModo = 2 Numeracao Automática e linhas já calculadas a partir do Preço Médio(avgCost)
        Dim dr As DataRow, X As Int16
        Dim iLinha As Int16 = 0
        Dim mDc As New IsiDocComercial
        'ADD ARTIGOS
        mDc.Header.TipoMovimento = sQual
        mDc.Header.TipoTerceiro = iTpterc
        mDc.Header.Terceiro = sTerc
        mDc.Header.DescontoCabecalho = 0
        mDc.Header.TipoDocumento = sTpDoc
        mDc.Header.Serie = sSerie
        mDc.Header.Sector = sSetor
        mDc.Header.TipoPreco = 0

        ' Mode 1 uses the caller's number lDocExterno with origin EXTERNA; mode 0 numbers
        ' automatically with origin Preparacao; any other value (callers here pass 2) numbers
        ' automatically with origin NaoAplicavel and price type 4.
        If iModo = 1 Then
            mDc.Header.Finaliza = False
            mDc.Header.NumeracaoExterna = True
            mDc.Header.NossoNoDocumento = lDocExterno
            mDc.Header.Origem = BaseXGCOApi.NextOrigemDocumento.EXTERNA
        ElseIf iModo = 0 Then
            mDc.Header.Finaliza = False
            mDc.Header.NumeracaoExterna = False
            mDc.Header.NossoNoDocumento = 0
            mDc.Header.Origem = BaseXGCOApi.NextOrigemDocumento.Preparacao
        Else
            mDc.Header.Finaliza = False
            mDc.Header.NumeracaoExterna = False
            mDc.Header.NossoNoDocumento = 0
            mDc.Header.Origem = BaseXGCOApi.NextOrigemDocumento.NaoAplicavel
            mDc.Header.TipoPreco = 4
        End If
        mDc.Header.IVAIncluido = 0
        ' The document date is passed as text, day first with hyphens and a four-digit year; the
        ' load date below is today in the same form.
        mDc.Header.Data = dDataDoc.ToString("dd-MM-yyyy")
        If bCTB = True Then
            mDc.Header.GeraMovContabilistico = True
        Else
            mDc.Header.GeraMovContabilistico = False
        End If

        mDc.Header.Imprime = False
        mDc.Header.Observacoes = ""
        mDc.Header.Processo = sProcesso
        ' Party type 1, purchases, also copies Processo into VossoNoDocumento; other party types,
        ' including the 3 used for stock entries, leave it blank.
        If iTpterc = 1 Then
            mDc.Header.VossoNoDocumento = sProcesso
        Else
            mDc.Header.VossoNoDocumento = ""
        End If
        'INDICAR A MORADA
        mDc.Header.CodigoPostalDescarga = sCdPostalDescarga
        mDc.Header.LocalDescarga = sLocalDescarga
        mDc.Header.MoradaDescarga = sMoradaDescarga
        mDc.Header.PaisDescarga = sPaisDescarga

        mDc.Header.DataCarga = Date.Now.ToString("dd-MM-yyyy")
        ' The load hour is 30 minutes from now in 24-hour form: at 14:50 it is "15:20".
        mDc.Header.HoraCarga = Format(DateAdd("n", 30, Now), "HH:mm")
        'indicar o motivo de credito tipo "Devolucao"
        If bRetif Then
            ' Set only for sales "N" documents from BuildDocERP; both are fixed texts, not taken
            ' from the file.
            mDc.Header.Reason = "Indicar o motivo de crédito."
            mDc.Header.DocReference = "Deve indicar a referência à fatura rectificada."
        End If

        For X = 1 To UBound(sArtigos)  'LOOP LINHAS
            Dim lin As New brileVex.IsiDocComLine
            lin.UseDefaultTaxaIva = True   ' Taxa de iva predefinido
            lin.Factor = 1
            lin.TipoDeLinha = iTipoLinha(X)   '1=Artigo
            lin.Artigo = sArtigos(X)
            lin.Quantidade = dQtd(X)
            lin.PrecoUnitario = dPrUnit(X)
            lin.Armazem = sArm(X)
            lin.Unidade = sUnidade(X)
            lin.Desconto = sDesconto(X)   '  "20+10+20"
            lin.TaxaDesconto = dDesconto(X)
            lin.Descricao = sDescr(X)
            lin.LinhaDeContagem = X
            lin.UseQuantidadeZero = True
            mDc.Lines.Add(lin)
        Next
        mDocCom = New DocumentoComercial(Variaveis.mApiXGCO)
        Dim resp As Result
        resp = mDocCom.InsertFromIsiDoc(mDc, Nothing)
        If resp.Tipo = Result.EnumResultType.sucesso Then
            lNumeroFinal = mDc.Header.NossoNoDocumento   'popular o header
            sSerieFinal = mDc.Header.Serie
            bOk = True

        Else
            Dim sTexto As String = String.Empty
            sTexto = resp.Mensagem.ToString
            bOk = False
            sTextoErroAPI = sTexto
        End If

    End Sub

    ''' <summary>
    ''' Returns the single rate equal to applying each "+"-separated percentage to what remains:
    ''' "20+10+20" runs 100 to 80 to 72 to 57.6, so 42.4. Any character other than digits, ".", ","
    ''' and "+" gives 0, as does empty input; an empty part counts as 0, so "+5" gives 5. The result
    ''' is a Decimal returned as Object, and a negative result is raised to 0.
    ''' </summary>
    Public Function CalcularDescontoComposto(ByVal sDesconto As String) As Object
        On Error Resume Next
        'Retornar valor com desconto.......
        Dim dDesconto As Decimal = 0, dValor As Decimal
        Dim iPos As Int16, sArr() As String

        If sDesconto > "" Then
            If DecimalSeparator = "," Then sDesconto = Replace(sDesconto, ".", ",")
            For iPos = 1 To Len(sDesconto)
                If InStr("0123456789.,+", Mid(sDesconto, iPos, 1)) = 0 Then
                    dDesconto = -1
                    Exit For
                End If
            Next
            If dDesconto <> -1 Then
                Dim i As Int16 = 1
                dValor = 100
                dDesconto = 0
                'LOOP nos descontos separados pelo "+"
                sArr = Split(sDesconto, "+")
                For iPos = 0 To UBound(sArr)
                    If sArr(iPos) = "" Then sArr(iPos) = 0
                    Err.Clear()
                    dDesconto = CDec(sArr(iPos))
                    If Err.Number <> 0 Then
                        ' A part that does not convert makes the whole input invalid.
                        dValor = 100
                        Exit For
                    End If
                    dDesconto = dDesconto / 100
                    dDesconto = dValor * dDesconto   'com a % Aplicada
                    dValor = dValor - dDesconto
                    i = i + 1
                Next
                dDesconto = 100 - dValor
            End If
        End If
        If dDesconto < 0 Then dDesconto = 0
        Return dDesconto
    End Function
    ''' <summary>
    ''' Formats a value without trailing zeros, always with "." because Str ignores the culture:
    ''' text "3.1400" gives "3.14", "0.50" gives "0.5", "12.0" gives "12" and "0.0" gives "". Text
    ''' from Str with no "." is returned trimmed as it is.
    ''' </summary>
    Public Function RetiraZeros(ByVal dValor As Decimal) As String
        Dim sTxT As String
        Dim sArr() As String
        Dim i As Int16
        Dim dDec As Decimal = 0, dInt As Decimal = 0
        sTxT = Str(((dValor * 1000) / 1000))
        sTxT = Trim(Str(dValor))
        sArr = Split(sTxT, ".")
        If UBound(sArr) = 0 Then

        Else
            dDec = CDbl(sArr(1))
            dInt = CDbl(sArr(0))
            If dDec = 0 And dInt = 0 Then
                sTxT = ""
            ElseIf dInt > 0 And dDec = 0 Then
                sTxT = sArr(0)
            Else
                For i = Len(sArr(1)) To 1 Step -1
                    If Mid(sArr(1), i, 1) <> "0" Then
                        Exit For
                    End If
                Next
                If dInt = 0 Then
                    sTxT = "0." & Mid(sArr(1), 1, i)
                Else
                    sTxT = sArr(0) & "." & Mid(sArr(1), 1, i)
                End If
            End If

        End If
        Return sTxT
    End Function


    ''' <summary>
    ''' Checks stock for state-0 "F" documents. For each line of an article with ArtouDes 0, the
    ''' stored quantity in sArmazem is compared with the line quantity; when short, or when no stock
    ''' row exists, the header and line are marked state 4 through GravaErroCab and GravaErroLin and
    ''' bErros is raised. Lines are read in order and the document is left at the first line not in
    ''' state 0. A missing stock row for a quantity of 5 gives the message "( 0&lt;5 )".
    ''' </summary>
    Public Sub TestaStock()
        'dt com cabeçalhos a processar,....
        Dim dtLinhas As DataTable, sTpDocExt As String, sArtigo As String
        Dim dtDocs As DataTable
        Dim lNoDocExt As String
        Dim bExiste As Boolean
        Dim sMsg As String
        dtDocs = oImportar.LerDocumentos(0, inOp)
        If dtDocs.Rows.Count > 0 Then

            For Each Linha As DataRow In dtDocs.Rows
                sTpDocExt = Linha("TpDocExterno")
                If sTpDocExt = "F" Then
                    lNoDocExt = Linha("NoDocExterno")

                    dtLinhas = oImportar.LerLinhas(sTpDocExt, lNoDocExt, inOp)   'Tabela com todas as linhas desse documento
                    If dtLinhas.Rows.Count > 0 Then
                        For Each LinhaDoc As DataRow In dtLinhas.Rows
                            If LinhaDoc("Estado") <> 0 Then
                                Exit For
                            End If
                            'AQUI LINHAS
                            sArtigo = LinhaDoc("Artigo")
                            'VER SE TRATA STOCKS
                            dtDocs = oImportar.LerArtigo(sArtigo)
                            ' dtDocs is reused for the article and stock lookups; the outer For
                            ' Each keeps enumerating the header rows it started with.
                            If dtDocs.Rows(0)("ArtouDes") = 0 Then
                                dtDocs = oImportar.LerStockArtigo(sArtigo, sArmazem)
                                'VER SE TEM STOCK...
                                If dtDocs.Rows.Count > 0 Then
                                    If dtDocs.Rows(0)("Existenc") < LinhaDoc("Quant") Then
                                        'GERAR ANOMALIA NA LINHA E NO CABEÇALHO
                                        sMsg = "( " & dtDocs.Rows(0)("Quant").ToString & "<" & LinhaDoc("Quant").ToString & " )"

                                        GravaErroCab(sTpDocExt, lNoDocExt, CType(Linha("Terceiro"), String))
                                        GravaErroLin(sTpDocExt, lNoDocExt, CShort(LinhaDoc("NoLinhaExterno")), sMsg, CStr(LinhaDoc("Terceiro")))
                                        bErros = True
                                    Else
                                        bExiste = True
                                    End If
                                Else  'Nao existe stock
                                    sMsg = "( 0<" & LinhaDoc("Quant").ToString & " )"
                                    GravaErroCab(sTpDocExt, lNoDocExt, CStr(Linha("Terceiro")))
                                    GravaErroLin(sTpDocExt, lNoDocExt, CShort(LinhaDoc("NoLinhaExterno")), sMsg, CStr(LinhaDoc("Terceiro")))
                                    bErros = True
                                End If
                            End If

                        Next
                    End If


                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Marks an existing header with state 4 and "Quantidades em Falta", clearing its ERP fields; a
    ''' header not found by type, number, mode and party is left alone. State 4 keeps it out of the
    ''' state-0 set BuildDocERP posts, and GravaDocCab puts it back to 0 when the same document is
    ''' imported again.
    ''' </summary>
    Public Sub GravaErroCab(ByVal sTpDocExt As String, ByVal lNoDocExt As String, ByVal sTerc As String)
        Dim dtErros As DataTable, sMsgErro As String

        sMsgErro = "Quantidades em Falta"
        'VER SE EXISTE JA ERRO PREGADO !!!!
        'leitura do documento diferenciada por Terceiro
        dtErros = oImportar.LerDocCab(sTpDocExt, lNoDocExt, inOp, sTerc)
        If dtErros.Rows.Count > 0 Then
            dtErros.Rows(0)("TpDocERP") = ""
            dtErros.Rows(0)("SerieERP") = ""
            dtErros.Rows(0)("AnoERP") = 0
            dtErros.Rows(0)("NoDocERP") = 0
            dtErros.Rows(0)("Estado") = 4
            dtErros.Rows(0)("DescrErro") = sMsgErro
            oImportar.EscreverDocCab(dtErros, sTpDocExt, lNoDocExt, inOp, sTerc)
        End If
    End Sub
    ''' <summary>
    ''' Same for one line: state 4 and the shortage appended to the message, e.g. "Quantidades em
    ''' Falta.( 0&lt;5 )". BuildDocERP skips such a line, and GravaDocLin resets it to 0 on
    ''' re-import, since 4 is at least 3.
    ''' </summary>
    Public Sub GravaErroLin(ByVal sTpDocExt As String, ByVal lNoDocExt As String, ByVal NLinha As Int16, ByVal sMsg As String, ByVal sTerc As String)
        Dim dtErros As DataTable, sMsgErro As String

        sMsgErro = "Quantidades em Falta." & sMsg
        'VER SE existe
        dtErros = oImportar.LerDocLin(sTpDocExt, lNoDocExt, NLinha, inOp, sTerc)
        If dtErros.Rows.Count > 0 Then
            dtErros.Rows(0)("TpDocERP") = ""
            dtErros.Rows(0)("SerieERP") = ""
            dtErros.Rows(0)("AnoERP") = 0
            dtErros.Rows(0)("NoDocERP") = 0
            dtErros.Rows(0)("Estado") = 4
            dtErros.Rows(0)("DescrErro") = sMsgErro
            oImportar.EscreverDocLin(dtErros, sTpDocExt, lNoDocExt, NLinha, inOp, sTerc)
        End If
    End Sub

    ''' <summary>
    ''' Writes the posting result into the staged header: ERP type, series, year, number, state and
    ''' message. Nothing happens when the header is not found. After a failed posting the number is
    ''' 0 and the series empty, the values BuildDocERP set before calling CriaDOC.
    ''' </summary>
    Public Sub AtualizaDocCab(ByVal sTpDocExt As String, ByVal lNoDocExt As String, ByVal sTpDoc As String, ByVal lNumeroFinal As Long, ByVal sSerieFinal As String, _
                              ByVal iAno As Int16, ByVal sMsg As String, ByVal iEstado As Int16, ByVal sTerc As String)
        Dim dtDocs As DataTable

        dtDocs = oImportar.LerDocCab(sTpDocExt, lNoDocExt, inOp, sTerc)
        If dtDocs.Rows.Count > 0 Then
            dtDocs.Rows(0)("TpDocERP") = sTpDoc
            dtDocs.Rows(0)("SerieERP") = sSerieFinal
            dtDocs.Rows(0)("AnoERP") = iAno
            dtDocs.Rows(0)("NoDocERP") = lNumeroFinal

            dtDocs.Rows(0)("Estado") = iEstado
            dtDocs.Rows(0)("DescrErro") = sMsg
            oImportar.EscreverDocCab(dtDocs, sTpDocExt, lNoDocExt, inOp, sTerc)

        End If
    End Sub
    ''' <summary>
    ''' The list from LerLinhas supplies only the external line numbers; the update works on the row
    ''' LerDocLin returns for the given party, so for sales the party "" matches how GravaDocLin
    ''' stored the lines.
    ''' </summary>
    Public Sub AtualizaDocLin(ByVal sTpDocExt As String, ByVal lNoDocExt As String, ByVal sTpDoc As String, ByVal lNumeroFinal As Long, ByVal sSerieFinal As String, _
                              ByVal iAno As Int16, ByVal sMsg As String, ByVal iEstado As Int16, ByVal sTerc As String)
        Dim dtDocs As DataTable, dtLinhas As DataTable

        dtLinhas = oImportar.LerLinhas(sTpDocExt, lNoDocExt, inOp)

        If dtLinhas.Rows.Count > 0 Then
            For Each Linha As DataRow In dtLinhas.Rows
                ' All lines of the document are listed first, then each is reread with the party
                ' so purchase lines match their key. NoLinhaERP repeats the external line number.
                ' Only lines in state 0 (those BuildDocERP sent) are updated; a line in error keeps
                ' its state.
                dtDocs = oImportar.LerDocLin(sTpDocExt, lNoDocExt, Linha("NoLinhaExterno"), inOp, sTerc)
                If dtDocs.Rows.Count > 0 AndAlso dtDocs.Rows(0)("Estado") = 0 Then
                    dtDocs.Rows(0)("TpDocERP") = sTpDoc
                    dtDocs.Rows(0)("SerieERP") = sSerieFinal
                    dtDocs.Rows(0)("AnoERP") = iAno
                    dtDocs.Rows(0)("NoDocERP") = lNumeroFinal

                    dtDocs.Rows(0)("NoLinhaERP") = Linha("NoLinhaExterno")

                    dtDocs.Rows(0)("Estado") = iEstado
                    dtDocs.Rows(0)("DescrErro") = sMsg
                    oImportar.EscreverDocLin(dtDocs, sTpDocExt, lNoDocExt, Linha("NoLinhaExterno"), inOp, sTerc)

                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' For each state-0 "F" document, gathers the lines of articles with ArtouDes 0, stopping at
    ''' the first line not in state 0, and posts them as one stock entry: movement "E", party type 3
    ''' with the sector as party, sTpDocEPR and sSeEPR, mode 2, no discounts, Processo from type and
    ''' number. Quantities are the full line quantities. CriaDOC is called for every such document
    ''' with staged lines, even when none were gathered.
    ''' </summary>
    Public Sub BuildEntrada()
        'dt com cabeçalhos a processar,....
        Dim dtLinhas As DataTable, sTpDocExt As String, sArtigo As String
        Dim dtDocs As DataTable, lNoDocExt As String
        Dim sArtigos() As String, sDescr() As String, dQtd() As Decimal, dPrUnit() As Decimal, sArm() As String, iTipoLinha() As Short
        Dim iPos As Int16 = 0, DataDoc As Date
        Dim bIniArm As Boolean = True
        Dim sDesconto() As String, dADesconto() As Decimal, sUnidade() As String
        Dim sTexto As String = "", lNumeroFinal As Long
        Dim sTextoErroAPI As String = String.Empty, sSerieFinal As String = String.Empty


        dtDocs = oImportar.LerDocumentos(0, inOp)
        'CRIAR ENTRADAS DOS DOCUMENTOS.......

        If dtDocs.Rows.Count > 0 Then


            For Each Linha As DataRow In dtDocs.Rows
                sTpDocExt = Linha("TpDocExterno")
                If sTpDocExt = "F" Then

                    sTpDocExt = Linha("TpDocExterno")
                    lNoDocExt = Linha("NoDocExterno")
                    DataDoc = Linha("DataDoc")

                    dtLinhas = oImportar.LerLinhas(sTpDocExt, lNoDocExt, inOp)   'Tabela com todas as linhas desse documento
                    If dtLinhas.Rows.Count > 0 Then
                        ReDim sArtigos(0), sDescr(0), dQtd(0), dPrUnit(0), sArm(0), iTipoLinha(0), sDesconto(0), dADesconto(0), sUnidade(0)
                        lNumeroFinal = 0
                        sSerieFinal = ""
                        Dim bValida As Boolean = True
                        Dim sTextoErro As String = String.Empty
                        iPos = 0
                        'LOOP
                        For Each LinhaDoc As DataRow In dtLinhas.Rows
                            If LinhaDoc("Estado") <> 0 Then
                                Exit For
                            End If
                            'AQUI LINHAS
                            sArtigo = LinhaDoc("Artigo")
                            'VER SE TRATA STOCKS
                            dtDocs = oImportar.LerArtigo(sArtigo)
                            If dtDocs.Rows(0)("ArtouDes") = 0 Then
                                iPos = iPos + 1
                                ReDim Preserve sArtigos(iPos), sDescr(iPos), dQtd(iPos), dPrUnit(iPos), sArm(iPos), iTipoLinha(iPos), sDesconto(iPos), dADesconto(iPos), sUnidade(iPos)

                                sArtigos(iPos) = LinhaDoc("Artigo")
                                sDescr(iPos) = LinhaDoc("Descr")
                                dQtd(iPos) = LinhaDoc("Quant")
                                dPrUnit(iPos) = LinhaDoc("PrUnit")
                                sArm(iPos) = sArmazem
                                sUnidade(iPos) = LinhaDoc("Unidade")
                                iTipoLinha(iPos) = 1


                                sDesconto(iPos) = ""
                                dADesconto(iPos) = 0

                            End If
                        Next

                        'CONSTRUIR O DOCUMENTO EM SI -- VALIDAR....
                        CriaDOC("E", 3, sSetor, sSetor, sTpDocExt & lNoDocExt, sTpDocEPR, sSeEPR, lNumeroFinal, sSerieFinal, _
                               sArtigos, sDescr, dQtd, dPrUnit, sArm, iTipoLinha, 2, 0, DataDoc, sDesconto, dADesconto, sUnidade, _
                               bValida, sTextoErro, True, False)   'INSERT3
                    End If

                End If
            Next
        End If

    End Sub
    ''' <summary>
    ''' Normalises a discount text: commas become dots, each "+" part is read with Val, which stops
    ''' at the first non-numeric character ("5%" gives 5, text gives 0), zero parts are dropped and
    ''' the rest rejoined with "+". Str adds a leading space or minus that Mid from position 2
    ''' removes, so "10,5+0+5" gives "10.5+5" and "-5" gives "5". A leading zero part leaves a
    ''' leading plus: "0+5" gives "+5".
    ''' </summary>
    Public Function TransformaDesconto(ByVal sT As String) As String
        Dim sTexto As String = String.Empty
        Dim sArr() As String, i As Int16

        sT = Replace(sT, ",", ".")

        sArr = Split(sT, "+")
        For i = 0 To UBound(sArr)
            If Val(sArr(i)) <> 0 Then
                If i > 0 Then
                    sTexto = sTexto & "+"
                End If

                sTexto = sTexto & Mid(Str(Val(sArr(i))), 2)
            End If

        Next

        Return sTexto
    End Function
    ''' <summary>
    ''' Returns the article's Percentagem_Retencao, or 0 when the article is unknown or the value is
    ''' null; the function name holds the result until Return.
    ''' </summary>
    Public Function LerRetencao(ByVal sArt As String) As Decimal
        Dim dtArtigos As DataTable
        'LER A RETENÇÃO
        dtArtigos = oImportar.LerArtigo(sArt)

        If dtArtigos.Rows.Count > 0 Then
            If Not IsDBNull(dtArtigos.Rows(0)("Percentagem_Retencao")) Then
                LerRetencao = dtArtigos.Rows(0)("Percentagem_Retencao")
            Else
                LerRetencao = 0
            End If
        Else
            LerRetencao = 0
        End If
        Return LerRetencao
    End Function
    ''' <summary>
    ''' Collects, over every document LerDocumentos_New returns for state 0 and the given type, the
    ''' shortfall of each line of an article with ArtouDes 0: line quantity minus stored stock, e.g.
    ''' 10 needed and 4 in stock gives 6, and nothing when stock covers the line. All shortfalls go
    ''' into one stock entry dated now, whose Processo uses the type and number of the last document
    ''' read. Line states are not checked here.
    ''' </summary>
    Public Sub BuildEntrada_New(ByVal sTpDocExt As String)
        'dt com cabeçalhos a processar,....
        Dim dtLinhas As DataTable
        Dim sArtigo As String = ""
        Dim dtDocs As DataTable, lNoDocExt As String, dtStock As DataTable
        Dim sArtigos() As String, sDescr() As String, dQtd() As Decimal, dPrUnit() As Decimal, sArm() As String, iTipoLinha() As Short
        Dim iPos As Int16 = 0, DataDoc As Date
        Dim bValida As Boolean = True, bIniArm As Boolean = True
        Dim sDesconto() As String, dADesconto() As Decimal, sUnidade() As String, lNumeroFinal As Long, sTextoErro As String = ""
        Dim dQtdJaEntrada As Decimal, bOk As Boolean = True
        Dim sTextoErroAPI As String = String.Empty
        Dim sSerieFinal As String = String.Empty

        ReDim sArtigos(0), sDescr(0), dQtd(0), dPrUnit(0), sArm(0), iTipoLinha(0), sDesconto(0), dADesconto(0), sUnidade(0)

        lNumeroFinal = 0
        sTextoErro = ""
        sTextoErroAPI = ""


        iPos = 0


        '*****************************************
        dtDocs = oImportar.LerDocumentos_New(0, inOp, sTpDocExt)

        If dtDocs.Rows.Count > 0 Then
            For Each Linha As DataRow In dtDocs.Rows
                sTpDocExt = Linha("TpDocExterno")
                lNoDocExt = Linha("NoDocExterno")
                DataDoc = Now

                dtLinhas = oImportar.LerLinhas(sTpDocExt, lNoDocExt, inOp)   'Tabela com todas as linhas desse documento
                If dtLinhas.Rows.Count > 0 Then
                    Dim dExist As Decimal
                    For Each LinhaDoc As DataRow In dtLinhas.Rows
                        sArtigo = LinhaDoc("Artigo")
                        'VER SE TRATA STOCKS
                        dtDocs = oImportar.LerArtigo(sArtigo)
                        If dtDocs.Rows(0)("ArtouDes") = 0 Then
                            dtStock = oImportar.LerStockArtigo(sArtigo, sArmazem)
                            If dtStock.Rows.Count = 0 Then
                                dExist = 0
                            Else
                                dExist = RotinasBase.TransformaEmDouble(dtStock.Rows(0)("Existenc"))
                            End If
                            'VER SE TEM STOCK...
                            If dExist < LinhaDoc("Quant") Then
                                iPos = iPos + 1
                                ReDim Preserve sArtigos(iPos), sDescr(iPos), dQtd(iPos), dPrUnit(iPos), sArm(iPos), iTipoLinha(iPos), sDesconto(iPos), dADesconto(iPos), sUnidade(iPos)

                                sArtigos(iPos) = LinhaDoc("Artigo")
                                sDescr(iPos) = LinhaDoc("Descr")
                                dQtd(iPos) = LinhaDoc("Quant") - dExist
                                dPrUnit(iPos) = LinhaDoc("PrUnit")
                                sArm(iPos) = sArmazem
                                sUnidade(iPos) = LinhaDoc("Unidade")
                                iTipoLinha(iPos) = 1

                                sDesconto(iPos) = ""
                                dADesconto(iPos) = 0

                            End If

                        End If
                    Next

                End If
            Next
            'CONSTRUIR O DOCUMENTO EM SI -- VALIDAR....
            If iPos > 0 Then
                'TRATAR INVOICE
                CriaDOC("E", 3, sSetor, sSetor, (sTpDocExt & lNoDocExt), sTpDocEPR, sSeEPR, lNumeroFinal, sSerieFinal, _
                       sArtigos, sDescr, dQtd, dPrUnit, sArm, iTipoLinha, 2, 0, DataDoc, sDesconto, dADesconto, sUnidade, _
                       bValida, sTextoErroAPI, True, False)   'INSERT3
            End If
        End If

    End Sub
    ''' <summary>
    ''' Stock step called by ImportaDocs. Each row from LerDocumentos_Ac whose article has ArtouDes
    ''' 0 and is short in sArmazem adds a line for the missing quantity, e.g. 10 needed against 4
    ''' gives 6. Rows are compared with stock one at a time, so two rows of 5 against a stock of 6
    ''' add nothing. All shortfalls become one stock entry, movement "E", party type 3 with the
    ''' sector as party, mode 2, empty Processo, dated now; nothing is posted when no row is short.
    ''' </summary>
    Public Sub BuildEntrada_New_Ac(ByVal sTpDocExt As String)
        'dt com cabeçalhos a processar,....
        Dim dtLinhas As DataTable
        Dim sArtigo As String = ""
        Dim dtDocs As DataTable, dtStock As DataTable
        Dim sArtigos() As String, sDescr() As String, dQtd() As Decimal, dPrUnit() As Decimal, sArm() As String, iTipoLinha() As Short
        Dim iPos As Int16 = 0, DataDoc As Date
        Dim bValida As Boolean = True, bIniArm As Boolean = True
        Dim sDesconto() As String, dADesconto() As Decimal, sUnidade() As String, lNumeroFinal As Long, sTextoErro As String = ""
        Dim dQtdJaEntrada As Decimal, bOk As Boolean = True
        Dim sTextoErroAPI As String = String.Empty
        Dim sSerieFinal As String = String.Empty

        ReDim sArtigos(0), sDescr(0), dQtd(0), dPrUnit(0), sArm(0), iTipoLinha(0), sDesconto(0), dADesconto(0), sUnidade(0)

        lNumeroFinal = 0
        sTextoErro = ""
        sTextoErroAPI = ""


        iPos = 0


        '*****************************************

        dtDocs = oImportar.LerDocumentos_Ac(0, inOp, sTpDocExt)

        If dtDocs.Rows.Count > 0 Then
            Dim dExist As Decimal, sNomeArt As String, sUnid As String, dCusto As Decimal, dValor As Decimal

            For Each LinhaDoc As DataRow In dtDocs.Rows
                sArtigo = LinhaDoc("Artigo")
                'VER SE TRATA STOCKS
                dtDocs = oImportar.LerArtigo(sArtigo)
                ' Rows(0) is read without a count check: only lines in state 0 are listed, and
                ' their articles exist in the item table. Reassigning dtDocs here does not disturb
                ' the loop, because For Each already holds the original Rows collection.
                If dtDocs.Rows(0)("ArtouDes") = 0 Then
                    'ir buscar o UltPrCom como custo
                    sNomeArt = dtDocs.Rows(0)("Nome")
                    sUnid = dtDocs.Rows(0)("UnBase")

                    dCusto = dtDocs.Rows(0)("UltPrcom")
                    dtStock = oImportar.LerStockArtigo(sArtigo, sArmazem)
                    ' The unit price is the average cost when stock is on hand, stock value over
                    ' quantity, e.g. 120 over 8 gives 15; with no stock row or zero stock it falls
                    ' back to the article's last purchase price UltPrcom.
                    If dtStock.Rows.Count = 0 Then
                        dExist = 0
                        dValor = dCusto
                    Else
                        dExist = RotinasBase.TransformaEmDouble(dtStock.Rows(0)("Existenc"))
                        If dExist = 0 Then
                            dValor = dCusto
                        Else
                            dValor = RotinasBase.TransformaEmDouble(dtStock.Rows(0)("VlrExist")) / dExist
                        End If
                    End If
                    'VER SE TEM STOCK...
                    If dExist < LinhaDoc("Quant") Then
                        iPos = iPos + 1
                        ReDim Preserve sArtigos(iPos), sDescr(iPos), dQtd(iPos), dPrUnit(iPos), sArm(iPos), iTipoLinha(iPos), sDesconto(iPos), dADesconto(iPos), sUnidade(iPos)

                        sArtigos(iPos) = LinhaDoc("Artigo")
                        sDescr(iPos) = sNomeArt
                        dQtd(iPos) = LinhaDoc("Quant") - dExist
                        dPrUnit(iPos) = dValor
                        sArm(iPos) = sArmazem
                        sUnidade(iPos) = sUnid
                        iTipoLinha(iPos) = 1

                        sDesconto(iPos) = ""
                        dADesconto(iPos) = 0

                    End If
                End If
            Next
            'CONSTRUIR O DOCUMENTO EM SI -- VALIDAR....
            If iPos > 0 Then
                'TRATAR INVOICE
                DataDoc = Now()
                ' Lb_EPR is visible only while the stock entry is being posted.
                Lb_EPR.Visible = True
                CriaDOC("E", 3, sSetor, sSetor, ("") & "", sTpDocEPR, sSeEPR, lNumeroFinal, sSerieFinal, _
                       sArtigos, sDescr, dQtd, dPrUnit, sArm, iTipoLinha, 2, 0, DataDoc, sDesconto, dADesconto, sUnidade, _
                       bValida, sTextoErroAPI, True, False)   'INSERT3
                Lb_EPR.Visible = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' Calls AtualizaTerceiro once per sales header BuildDocCab remembered, from index 1, with its
    ''' type, number and party; repeated headers are sent again. ImportaDocs calls it after the
    ''' lines are staged, and only in sales, the only mode that fills the arrays.
    ''' </summary>
    Public Sub AtualizaTerc()
        Dim iPos As Int16
        'PERCORRER LINHAS E ATUALIZAR AS T,...
        For iPos = 1 To UBound(sGuardaTpdoc)
            oImportar.AtualizaTerceiro(sGuardaTpdoc(iPos), sGuardaNoDoc(iPos), (sGuardaTerc(iPos)))
        Next
    End Sub

End Class
