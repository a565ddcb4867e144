' Imports receipts from the first worksheet of a chosen Excel file into the ERP in two passes that
' share the `oImportar` data object and the `bErros` flag. `BuildDocRec` checks each sheet row,
' looks up the customer, account, internal document and pending entry, and writes one staging
' record with a status code. `BuildDocERP` then reads the staging records back and groups
' consecutive ones. For each group it creates one financial document through the `brileVex` API
' and stamps the resulting number, year and status on every record in that group. Status codes are
' 1 for a missing customer, 2 for an account or internal document problem, 3 for a missing pending
' entry, 4 for an API failure and 9 for a created receipt.
Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports evbeVia
Imports Syncfusion.XlsIO
Imports Syncfusion.XlsIO.Parser

Public Class FrmImportarRecibos
    Dim myQueroSair As Boolean = False
    ''' <summary>
    ''' Single data-access object used by every read and write on this form, including the
    ''' parameters, customers, accounts and staging records.
    ''' </summary>
    Dim oImportar As New Cl_Dados
    Dim sCliDef As String
    Dim sArtDef As String
    Dim sFicheiroisi As String
    ''' <summary>
    ''' Parameter row read at load; the document types, series and sector copied from it feed
    ''' `ProcuraDocInterno` and `CriaDocRecibo`.
    ''' </summary>
    Dim dtAplic As DataTable
    Dim sSeRec, sTpDocRec, sSetor As String
    ''' <summary>
    ''' Holds the loaded worksheet; Nothing means no file is loaded, and `Bt_Conf_Click` checks this
    ''' before importing.
    ''' </summary>
    Dim dtExcel As DataTable
    ''' <summary>
    ''' Reset at the start of each confirmation and set by either pass whenever a row or a receipt
    ''' fails, so it drives both warning messages.
    ''' </summary>
    Dim bErros As Boolean
    Dim sTpDocFT As String
    Dim sSeFT As String
    Dim sTpDocNC As String
    Dim sSeNC As String

    Private Sub FrmImportarRecibos_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Centres the form on the working area using integer division.
        Me.Top = (My.Computer.Screen.WorkingArea.Height \ 2) - (Me.Height \ 2)
        Me.Left = (My.Computer.Screen.WorkingArea.Width \ 2) - (Me.Width \ 2)
        ' Lets the form's `KeyDown` see Enter and Escape before the focused control does.
        Me.KeyPreview = True
        Limpar()
        sFicheiroisi = Application.ProductName
        LerDadosIni()
        Bt_Fic_Ar.Select()
    End Sub

    Sub Limpar()
        Tb_Fic_Ar.Text = ""
        dtExcel = Nothing
    End Sub

    Sub LerDadosIni()
        ' If no parameter row comes back, the type, series and sector fields stay Nothing.
        dtAplic = oImportar.LerParametros(1)
        If dtAplic.Rows.Count > 0 Then
            sSetor = dtAplic.Rows(0).Item("Setor")
            sTpDocRec = dtAplic.Rows(0).Item("TpDocRec")
            sSeRec = dtAplic.Rows(0).Item("SeRec")
            sTpDocFT = dtAplic.Rows(0).Item("TpDocFT")
            sSeFT = dtAplic.Rows(0).Item("SeFT")
            sTpDocNC = dtAplic.Rows(0).Item("TpDocNC")
            sSeNC = dtAplic.Rows(0).Item("SeNC")
        End If
    End Sub

    Private Sub Bt_sair_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_sair.Click
        myQueroSair = True
        Close()
    End Sub

    Private Sub Bt_Cancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_Cancelar.Click
        Limpar()
        Bt_Fic_Ar.Select()
    End Sub

    Private Sub FrmImportarRecibos_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        myQueroSair = True
        e.Cancel = False
    End Sub

    Private Sub FrmImportarRecibos_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Enter moves focus forward as Tab would, and Escape moves it backward as Shift+Tab would;
        ' the original key press is suppressed.
        If e.KeyData = Keys.Enter Then
            e.SuppressKeyPress = True
            SendKeys.Send("{TAB}")
        End If
        If e.KeyData = Keys.Escape Then
            e.SuppressKeyPress = True
            SendKeys.Send("+{TAB}")
        End If
    End Sub

    Private Sub Bt_Fic_Ar_Click(sender As Object, e As EventArgs) Handles Bt_Fic_Ar.Click
        EscolheFolder()
    End Sub

    Sub EscolheFolder()
        ' `OpenFile_Excel` returns Nothing on cancel, and in VB Nothing compares equal to "", so a
        ' cancelled dialog changes nothing.
        Dim sNomeFich As String = OpenFile_Excel()
        Try
            If sNomeFich <> "" Then
                Tb_Fic_Ar.Text = sNomeFich
                AbrirExcel(sNomeFich)
                ' A sheet with rows is only kept in `dtExcel`; the import itself waits for the
                ' confirm button.
                If dtExcel.Rows.Count > 0 Then
                Else
                    MsgBox("Excel sem conteúdo!", vbCritical, "ObdeDex")
                End If
            End If
        Catch ex As Exception
            ' Any failure while opening clears both the path and the data, so confirm cannot run
            ' on a half-loaded file.
            MsgBox(ex.Message, vbCritical, "ObdeDex")
            Tb_Fic_Ar.Text = ""
            dtExcel = Nothing
            Bt_Fic_Ar.Select()
        End Try
    End Sub

    Public Function OpenFile_Excel() As String
        'cria um novo objeto OpenFileDialog e abre os ficheiros do tipo excel
        Dim BrowseFile As New OpenFileDialog()
        With BrowseFile
            .AddExtension = True
            ' The pattern `*.xls*` matches .xls, .xlsx and .xlsm files.
            .Filter = "Excel |*.xls*"
            .Multiselect = False
            .Title = "Selecione um Ficheiro"
            ' With `CheckFileExists` off, a typed name that does not exist is still returned;
            ' `Workbooks.Open` then throws, and `EscolheFolder` reports the error.
            .CheckFileExists = False
            .CheckPathExists = True
            .FileName = ""
        End With
        If BrowseFile.ShowDialog() = Windows.Forms.DialogResult.OK Then
            OpenFile_Excel = BrowseFile.FileName
        Else : Return Nothing
        End If
    End Function

    Sub AbrirExcel(sFile As String)
        Dim excelEngine As ExcelEngine = New ExcelEngine()
        Try
            Dim application As IApplication = excelEngine.Excel
            Dim workbook As IWorkbook = application.Workbooks.Open(sFile)
            Dim sheet As IWorksheet = workbook.Worksheets(0)
            ' The first row of the used range becomes the column names, so the column indexes used
            ' in `BuildDocRec` count from the first used column.
            dtExcel = sheet.ExportDataTable(sheet.UsedRange, ExcelExportDataTableOptions.ColumnNames)
            workbook.Close()
        Finally
            ' Runs even when `Open` throws, so the engine is always disposed; disabling
            ' `ThrowNotSavedOnDestroy` stops disposal from failing on the unsaved workbook.
            excelEngine.ThrowNotSavedOnDestroy = False
            excelEngine.Dispose()
        End Try
    End Sub

    Private Sub Bt_Conf_Click(sender As Object, e As EventArgs) Handles Bt_Conf.Click
        If dtExcel Is Nothing Then
            Bt_Fic_Ar.Select()
            Exit Sub
        End If
        bErros = False
        BuildDocRec()
        If bErros Then
            ' `DefaultButton2` makes "No" the default, so pressing Enter stops the import before
            ' any ERP documents are created.
            If MsgBox("Foram detetados erros nesta importação" & vbCrLf &
                      "Pretende continuar?", MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, "ObdeDex") = MsgBoxResult.No Then
                Exit Sub
            End If
        End If
        BuildDocERP()
        ' `bErros` may still be set from `BuildDocRec`, so this message can appear even if every
        ' receipt was created.
        If bErros Then
            MsgBox("Foram detetados erros." & vbCrLf & "Consulte o Log.", MsgBoxStyle.Information, "ObdeDex")
        End If
        MsgBox("Operação terminada!", MsgBoxStyle.Information, "ObdeDex")
        Limpar()
        Bt_Fic_Ar.Select()
    End Sub

    Sub BuildDocRec()
        Dim oRwExcel As DataRow
        Dim sSerieCli, sTpDocExt As String
        Dim lNoUnid As Long
        Dim dtCli As DataTable
        Dim sMsg As String = String.Empty
        Dim iEstado, iEstadoProc As Short
        Dim sDocInterno As String
        Dim dDesconto As Decimal
        Dim sValorX As String
        Dim sCodConta As String
        Dim dtIncumpDoc As DataTable
        Dim sModPgt, sModoPgt, sTpDocTemp As String
        Dim sBanco, sBalcao, sContaBanco, sSerieRec As String
        ' A row is staged only when columns 5 and 15 are filled and column 5 starts with "2111".
        ' For example, "21119876" yields the customer code "9876" from its last four characters.
        For Each oRwExcel In dtExcel.Rows
            sMsg = ""
            iEstado = 0
            If Not IsDBNull(oRwExcel(5)) Then
                If Not IsDBNull(oRwExcel(15)) Then
                    If Strings.Left(oRwExcel(5), 4) = "2111" Then
                        sSerieCli = Strings.Right(oRwExcel(5), 4)
                        ' Removes "." thousands separators and writes the result back into the
                        ' row. CDec then parses it using the current culture, so "1.250,50"
                        ' becomes "1250,50", which is 1250.50 under a comma-decimal culture.
                        oRwExcel(15) = Replace(oRwExcel(15), ".", "")
                        ' The sign picks the document kind: a negative amount is a credit note "N"
                        ' looked up with the NC type, and anything else is an invoice "F" with the
                        ' FT type.
                        If CDec(oRwExcel(15)) < 0 Then
                            sTpDocExt = "N"
                            sTpDocTemp = sTpDocNC
                        Else
                            sTpDocExt = "F"
                            sTpDocTemp = sTpDocFT
                        End If
                        ' Column 8 is the external document number; when it is empty, 0 is used
                        ' and the row is marked with status 1.
                        If Not IsDBNull(oRwExcel(8)) Then : lNoUnid = oRwExcel(8)
                        Else
                            'Para já não aceita
                            sMsg = "Cliente não existente"
                            lNoUnid = 0
                            iEstado = 1
                            bErros = True
                        End If
                        dtCli = oImportar.LerCliente(sSerieCli)
                        If dtCli.Rows.Count = 0 Then
                            sMsg = "Cliente não existente"
                            iEstado = 1
                            bErros = True
                        End If
                        If sTpDocExt = "F" Or sTpDocExt = "N" Then
                        Else
                            If sMsg = "" Then : sMsg = "Tipo Documento inválido"
                            Else : sMsg = sMsg & ";Tipo Documento inválido"
                            End If
                            iEstado = 2
                            bErros = True
                        End If
                        ' Column 9 selects the account row, which also supplies the payment mode,
                        ' bank details and receipt series later used to group and create receipts.
                        dtIncumpDoc = oImportar.LerConta(oRwExcel(9))
                        If dtIncumpDoc.Rows.Count > 0 Then
                            sCodConta = dtIncumpDoc.Rows(0).Item("Conta")
                            sModoPgt = dtIncumpDoc.Rows(0).Item("ModoPgt")
                            sBanco = dtIncumpDoc.Rows(0).Item("Banco")
                            sBalcao = dtIncumpDoc.Rows(0).Item("Balcao")
                            sContaBanco = dtIncumpDoc.Rows(0).Item("ContaBanco")
                            sSerieRec = dtIncumpDoc.Rows(0).Item("SerieRec")
                        Else
                            sCodConta = ""
                            sModoPgt = ""
                            sBanco = ""
                            sBalcao = ""
                            sContaBanco = ""
                            sSerieRec = ""
                            sMsg = sMsg & ";Conta não existente"
                            bErros = True
                            iEstado = 2
                        End If
                        ' Cleared first so that a failed lookup leaves it empty, which in turn
                        ' makes `ProcuraPendente` report status 3.
                        sDocInterno = ""
                        ProcuraDocInterno(sTpDocExt, lNoUnid, sDocInterno, iEstadoProc, sTpDocTemp)
                        ' The status keeps only the last failing check while the message
                        ' accumulates all of them. For example, a missing customer (1) followed by
                        ' a missing pending entry (3) is stored as status 3 with both texts in
                        ' `DescrErro`.
                        If iEstadoProc = 2 Then
                            sMsg = sMsg & ";Documento Interno não existente"
                            iEstado = iEstadoProc
                            bErros = True
                        Else
                        End If
                        ProcuraPendente(sDocInterno, iEstadoProc)
                        If iEstadoProc = 3 Then
                            sMsg = sMsg & ";Pendente não existente"
                            iEstado = iEstadoProc
                            bErros = True
                        Else
                        End If
                        Dim dr As DataRow
                        ' Column 7 is the discount; an empty cell or text starting with "Cobra"
                        ' counts as 0. Otherwise "." becomes "," before conversion by
                        ' `TransformaEmDouble`.
                        If IsDBNull(oRwExcel(7)) OrElse Mid(oRwExcel(7), 1, 5) = "Cobra" Then
                            dDesconto = 0
                        Else
                            sValorX = Replace(oRwExcel(7), ".", ",")
                            dDesconto = TransformaEmDouble(sValorX)
                        End If
                        ' This call is used here to get a table with the staging layout; the new
                        ' row is added to it and saved under the key of document type plus
                        ' external number.
                        dtCli = oImportar.LerDocRec("&", -1)
                        dr = dtCli.NewRow
                        dr("TpDocExterno") = sTpDocExt
                        dr("NoDocExterno") = lNoUnid
                        dr("DocInterno") = sDocInterno
                        dr("DataDoc") = oRwExcel(1)
                        dr("Terceiro") = sSerieCli
                        ' Amounts are stored without sign, so a credit note is told apart only by
                        ' `TpDocExterno` = "N".
                        dr("Valor") = Math.Abs(CDec(oRwExcel(15)))
                        dr("TpDocERP") = ""
                        dr("SerieERP") = ""
                        dr("AnoERP") = 0
                        dr("NoDocERP") = 0
                        dr("Estado") = iEstado
                        dr("DescrErro") = sMsg
                        dr("Desconto") = Math.Abs(dDesconto)
                        dr("Conta") = sCodConta
                        dr("ModoPgt") = sModoPgt
                        dr("Banco") = sBanco
                        dr("Balcao") = sBalcao
                        dr("ContaBanco") = sContaBanco
                        dr("SerieRec") = sSerieRec
                        dtCli.Rows.Add(dr)
                        oImportar.EscreverDocRec(dtCli, sTpDocExt, lNoUnid)
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Walks the rows from `LerRecibos(0)` in the order returned and groups consecutive rows. The
    ''' sentinels "%%&amp;&amp;" and 2001-01-01 mean no group is open yet, so the first row always
    ''' starts a group without creating a receipt.
    ''' </summary>
    Sub BuildDocERP()
        Dim dtRecibo As DataTable
        Dim sTerceiro As String
        Dim dDataRecibo As Date
        Dim iNlinhas As Short = 0
        Dim lNoDocFinal As Long = 0
        Dim bOk As Boolean
        Dim sMsg As String = String.Empty
        Dim iAno As Short
        ' Per-group line arrays are filled from index 1, and index 0 is left unused;
        ' `CriaDocRecibo` and `AtualizaDocRec` both loop from 1.
        Dim dValores(0) As Decimal
        Dim sDocInt(0) As String
        Dim lDocExt(0) As Long
        Dim sTpDocExt(0) As String
        Dim dDescontos(0) As Decimal
        Dim iEstado As Short
        Dim lcont As Long
        Dim dtIncumpDoc As DataTable
        Dim oDados As New Cl_Dados
        Dim lNoUnidade As Long
        Dim sCodConta As String = ""
        Dim sModoPgt As String = ""
        Dim sBanco As String = ""
        Dim sBalcao As String = ""
        Dim sContaBanco As String = ""
        Dim sSerieRec As String = ""
        sTerceiro = "%%&&"
        sCodConta = "%%&&"
        sSerieRec = "%%&&"
        dDataRecibo = CDate("2001-01-01")
        dtRecibo = oImportar.LerRecibos(0)
        If dtRecibo.Rows.Count > 0 Then
            For Each oRwRecibos As Object In dtRecibo.Rows
                PB.Minimum = 0
                PB.Maximum = dtRecibo.Rows.Count
                PB.Visible = True
                ' A new group starts when the customer, date, account or receipt series differs
                ' from the previous row. Payment mode and bank details are not compared, because
                ' they come with the account.
                If (oRwRecibos("Terceiro") <> sTerceiro And sTerceiro <> "%%&&") Or
                        (oRwRecibos("DataDoc") <> dDataRecibo And dDataRecibo <> CDate("2001-01-01")) Or
                        (oRwRecibos("Conta") <> sCodConta And sCodConta <> "%%&&") Or
                        (oRwRecibos("SerieRec") <> sSerieRec And sSerieRec <> "%%&&") Then
                    sMsg = ""
                    bOk = True
                    ' Creates the receipt for the group just finished, using the header values
                    ' still held from its last row, before the current row is loaded.
                    CriaDocRecibo(dValores, sDocInt, sTerceiro, dDataRecibo, iNlinhas, lNoDocFinal, iAno, sMsg, bOk, dDescontos, sModoPgt, sBanco, sBalcao, sContaBanco, sSerieRec)
                    If bOk = False Then : bErros = True : iEstado = 4
                    Else : iEstado = 9
                    End If
                    AtualizaDocRec(sTpDocExt, lDocExt, sTpDocRec, lNoDocFinal, iAno, sMsg, iEstado, sSerieRec)
                    ' Clearing to 0 and then growing to 1 leaves index 0 empty and puts the
                    ' current row at index 1 as the first line of the new group.
                    ReDim dValores(0) : ReDim sDocInt(0) : ReDim lDocExt(0)
                    ReDim sTpDocExt(0)
                    ReDim dDescontos(0)
                    iNlinhas = 1
                    ReDim Preserve dValores(iNlinhas)
                    ReDim Preserve sDocInt(iNlinhas)
                    ReDim Preserve lDocExt(iNlinhas)
                    ReDim Preserve sTpDocExt(iNlinhas)
                    ReDim Preserve dDescontos(iNlinhas)
                    ' The amount paid is the value minus the discount; for example, a value of 100
                    ' with a discount of 5 pays 95 and sends 5 as the discount.
                    dValores(iNlinhas) = oRwRecibos("Valor") - oRwRecibos("Desconto")
                    sDocInt(iNlinhas) = oRwRecibos("DocInterno")
                    lDocExt(iNlinhas) = oRwRecibos("NoDocExterno")
                    sTpDocExt(iNlinhas) = oRwRecibos("TpDocExterno")
                    dDescontos(iNlinhas) = oRwRecibos("Desconto")
                    sTerceiro = oRwRecibos("Terceiro")
                    ' Round-tripping through `Format` drops any time part, so the next comparison
                    ' is made on the date alone.
                    dDataRecibo = CDate(Format(oRwRecibos("DataDoc"), "yyyy-MM-dd"))
                    sCodConta = oRwRecibos("Conta")
                    sModoPgt = oRwRecibos("ModoPgt")
                    sBanco = oRwRecibos("Banco")
                    sBalcao = oRwRecibos("Balcao")
                    sContaBanco = oRwRecibos("ContaBanco")
                    sSerieRec = oRwRecibos("SerieRec")
                Else
                    ' Same group: the row is appended as one more line.
                    iNlinhas = iNlinhas + 1
                    ReDim Preserve dValores(iNlinhas)
                    ReDim Preserve sDocInt(iNlinhas)
                    ReDim Preserve lDocExt(iNlinhas)
                    ReDim Preserve sTpDocExt(iNlinhas)
                    ReDim Preserve dDescontos(iNlinhas)
                    dValores(iNlinhas) = oRwRecibos("Valor") - oRwRecibos("Desconto")
                    sDocInt(iNlinhas) = oRwRecibos("DocInterno")
                    lDocExt(iNlinhas) = oRwRecibos("NoDocExterno")
                    sTpDocExt(iNlinhas) = oRwRecibos("TpDocExterno")
                    dDescontos(iNlinhas) = oRwRecibos("Desconto")
                    sTerceiro = oRwRecibos("Terceiro")
                    dDataRecibo = CDate(Format(oRwRecibos("DataDoc"), "yyyy-MM-dd"))
                    sCodConta = oRwRecibos("Conta")
                    sModoPgt = oRwRecibos("ModoPgt")
                    sBanco = oRwRecibos("Banco")
                    sBalcao = oRwRecibos("Balcao")
                    sContaBanco = oRwRecibos("ContaBanco")
                    sSerieRec = oRwRecibos("SerieRec")
                End If
                lcont = lcont + 1
                PB.Value = lcont
            Next
            ' The loop only creates receipts when a group changes, so the last open group is
            ' created here.
            If iNlinhas > 0 Then
                sMsg = ""
                bOk = True
                CriaDocRecibo(dValores, sDocInt, sTerceiro, dDataRecibo, iNlinhas, lNoDocFinal, iAno, sMsg, bOk, dDescontos, sModoPgt, sBanco, sBalcao, sContaBanco, sSerieRec)
                If bOk = False Then : bErros = True : iEstado = 4
                Else : iEstado = 9
                End If
                AtualizaDocRec(sTpDocExt, lDocExt, sTpDocRec, lNoDocFinal, iAno, sMsg, iEstado, sSerieRec)
            End If
        End If
        PB.Visible = False
    End Sub

    ''' <summary>
    ''' Builds one financial document whose header comes from the group and whose lines come from
    ''' array indexes 1 to `nLinhas`. The number, year, error text and success flag are returned
    ''' through the ByRef parameters.
    ''' </summary>
    Sub CriaDocRecibo(dValores As Decimal(), sDocint() As String, sCli As String, dData As Date, nLinhas As Short, ByRef lNumFinal As Long, ByRef iAno As Short,
                      ByRef sTextoErroAPI As String, ByRef bOk As Boolean, dDescontos() As Decimal, sModPgt As String, sBanco As String,
                      sBalcao As String, sContabanco As String, sSerieRec As String)
        Dim oApiRec As brileVex.IsiDocFinanceiro
        Dim oRes As evbeVia.Result = Nothing

        Try
            ' GCO API
            oApiRec = New brileVex.IsiDocFinanceiro(Variaveis.mApiXGCO)
            'General Header
            oApiRec.Header.TipoDocumento = sTpDocRec
            oApiRec.Header.Sector = sSetor
            oApiRec.Header.Serie = sSerieRec
            oApiRec.Header.Data = Format(dData, "dd-MM-yyyy")
            oApiRec.Header.TipoTerceiro = 2 ' 2=Cliente
            oApiRec.Header.Terceiro = sCli
            oApiRec.Header.ModoDePagamento = sModPgt
            oApiRec.Header.BancoEmpresa = sBanco
            oApiRec.Header.AgenciaEmpresa = sBalcao
            oApiRec.Header.ContaBncEmpresa = sContabanco
            Dim loop1 As Int16
            Dim sTpDocExt() As String
            For loop1 = 1 To nLinhas
                ' `DocInterno` has the form type/series/number/year, as built in
                ' `ProcuraDocInterno`. An empty value splits into a single element, so reading
                ' index 2 throws, and the Catch below marks the receipt as failed.
                sTpDocExt = Split(sDocint(loop1), "/")
                Dim oLinha As New brileVex.IsiDocFinancLine
                oLinha.TipoDocumentoLiq = sTpDocExt(0)
                oLinha.NumeroDocumentoLiq = sTpDocExt(2)
                oLinha.SerieDoLiquidado = sTpDocExt(1)
                oLinha.AnoDoLiquidado = sTpDocExt(3)
                oLinha.ValorPago = dValores(loop1)
                oLinha.ValorDesconto = dDescontos(loop1)
                oApiRec.Lines.Add(oLinha)
            Next
            ' Chamada da API para Inserir
            Dim SMsg As String = ""
            oRes = oApiRec.Inserir()
            If (oRes.Tipo = evbeVia.Result.EnumResultType.Sucesso) Then
                ' Sucesso
                SMsg = String.Format("Foi criado o Recibo {0}-{1}-{2}-{3}", oApiRec.Header.TipoDocumento, oApiRec.Header.Serie, oApiRec.Header.NumeroDocumento, oApiRec.Header.Ano)
                ' After a successful insert, the header carries the assigned number and year,
                ' which are copied out for the staging records.
                lNumFinal = oApiRec.Header.NumeroDocumento
                iAno = oApiRec.Header.Ano
                sTextoErroAPI = ""
                bOk = True
            Else
                ' Erro
                SMsg = oRes.Mensagem
                sTextoErroAPI = oRes.Mensagem
                lNumFinal = 0
                iAno = 0
                bOk = False
            End If
        Catch ex As Exception
            ' Exceptions end in the same failure state as an API error: number 0, year 0, `bOk`
            ' False and the exception text as the message.
            sTextoErroAPI = ex.Message
            lNumFinal = 0
            iAno = 0
            bOk = False
        End Try
    End Sub

    ''' <summary>
    ''' Stamps every staging record of the group, from index 1 to the upper bound, with the same ERP
    ''' type, series, year, number, status and message. Each record is found again by its document
    ''' type and external number.
    ''' </summary>
    Sub AtualizaDocRec(sDocExt() As String, lDocExt() As Long, sTpDocRec As String, lNumFinal As Long, iAno As Short, sMsg As String, iEstado As Short, sSerieRec As String)
        Dim i As Short
        Dim dtDocRec As DataTable
        For i = 1 To UBound(sDocExt)
            dtDocRec = oImportar.LerDocRec(sDocExt(i), lDocExt(i))
            If dtDocRec.Rows.Count > 0 Then
                dtDocRec.Rows(0).Item("TpDocERP") = sTpDocRec
                dtDocRec.Rows(0).Item("SerieERP") = sSerieRec
                dtDocRec.Rows(0).Item("AnoERP") = iAno
                dtDocRec.Rows(0).Item("NoDocERP") = lNumFinal
                dtDocRec.Rows(0).Item("Estado") = iEstado
                dtDocRec.Rows(0).Item("DescrErro") = sMsg
                oImportar.EscreverDocRec(dtDocRec, sDocExt(i), lDocExt(i))
            End If
        Next
    End Sub

    Sub ProcuraDocInterno(sTpDocExt As String, lNoDocExt As Long, ByRef sDocInterno As String, ByRef iEstado As Short, sTpDocTemp As String)
        ' The process key is the external type and number separated by a space, for example "F
        ' 1234". The series passed in is the NC series for credit notes and the FT series
        ' otherwise.
        Dim sProc As String = sTpDocExt & " " & lNoDocExt
        Dim dtProc As DataTable = oImportar.LerGcCab_Processo(sProc, sTpDocTemp, If(sTpDocExt = "N", sSeNC, sSeFT))
        If dtProc.Rows.Count > 0 Then
            ' A returned series of "0" is treated like no match and gives status 2.
            If dtProc.Rows(0).Item("Serie") = "0" Then
                iEstado = 2
            Else
                sDocInterno = dtProc.Rows(0).Item("TpDoc") & "/" & dtProc.Rows(0).Item("Serie") & "/" & dtProc.Rows(0).Item("NNumDoc") &
                    "/" & dtProc.Rows(0).Item("Ano")
                iEstado = 0
            End If
        Else
            iEstado = 2
        End If
    End Sub

    Sub ProcuraPendente(sDocInterno As String, ByRef iEstado As Short)
        ' `> ""` is a string comparison that holds for any non-empty value, so an empty internal
        ' document goes straight to status 3.
        If sDocInterno > "" Then
            Dim sTpDocExt() As String = Split(sDocInterno, "/")
            Dim dtPend As DataTable = oImportar.LerPendente(sTpDocExt)
            If dtPend.Rows.Count > 0 Then
                ' As in `ProcuraDocInterno`, a series of "0" counts as no pending entry.
                If dtPend.Rows(0).Item("Serie") = "0" Then
                    iEstado = 3
                Else
                    iEstado = 0
                End If
            Else
                iEstado = 3
            End If
        Else
            iEstado = 3
        End If
    End Sub
End Class
