' Imports each row of the first worksheet of a chosen Excel file and turns the rows into
' commercial documents through the brileVex document API. On load, the sector, document type,
' series and warehouse are read from parameter set 1. The file button loads the sheet into
' dtExcel, and the confirm button runs BuildDocInv. BuildDocInv looks up each article code, works
' out a unit cost and collects lines in parallel arrays. It hands every 100 lines, and then any
' remainder, to CriaDOC, which builds one document per call, all dated from Dtp_Data.
Imports Syncfusion.XlsIO

Public Class FrmImportarInv
    Dim myQueroSair As Boolean = False
    Private oImportar As New Cl_Dados
    Private sCliDef As String
    Private sArtDef As String
    Private sFicheiroisi As String
    ''' <summary>
    ''' Parameter table from LerParametros(1); only its first row is read.
    ''' </summary>
    Private dtAplic As DataTable
    Private sSeInv As String
    Private sTpDocInv As String
    Private sSetor As String
    ''' <summary>
    ''' Nothing means no file is loaded, and Bt_Conf_Click refuses to run in that case. Otherwise it
    ''' holds the sheet with column 0 as article code, column 1 as quantity and column 2 as cost
    ''' price.
    ''' </summary>
    Private dtExcel As DataTable
    Private bErros As Boolean
    Private sArmazem As String

#Region "Constantes da Licença Bisiness.win"
    Private Const SageConf_Bisiness_win As String = "Business.win"
    Private Const SageConf_100c_win As String = "100c.win"
#End Region

    'DocumentoComercial
    Private mDocCom As brileVex.DocumentoComercial = Nothing
    ' Variáveis responsáveis por definir o formato dos campos em função do Setting do Windows
    Private DecimalSeparator As String = Application.CurrentCulture.NumberFormat.NumberDecimalSeparator

    Private Sub FrmImportarInv_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Centres the form on the working area using integer division.
        Me.Top = My.Computer.Screen.WorkingArea.Height \ 2 - Me.Height \ 2
        Me.Left = My.Computer.Screen.WorkingArea.Width \ 2 - Me.Width \ 2
        ' Lets the form's KeyDown handler see Enter and Escape before the focused control does.
        Me.KeyPreview = True
        Call Limpar()

        Me.sFicheiroisi = Application.ProductName
        Call LerDadosIni()

        Dtp_Data.Select()
    End Sub


    ''' <summary>
    ''' Clearing dtExcel forces a new file choice before Confirm will build anything again.
    ''' </summary>
    Sub Limpar()
        Tb_Fic_Ar.Text = ""
        Me.dtExcel = Nothing
        Dtp_Data.Value = Now
    End Sub

    ''' <summary>
    ''' If parameter set 1 has no rows, sector, type, series and warehouse stay Nothing and are
    ''' passed to CriaDOC that way.
    ''' </summary>
    Sub LerDadosIni()
        Me.dtAplic = oImportar.LerParametros(1)
        If Me.dtAplic.Rows.Count > 0 Then
            Me.sSetor = Me.dtAplic.Rows(0).Item("Setor")
            Me.sTpDocInv = Me.dtAplic.Rows(0).Item("TpDocInv")
            Me.sSeInv = Me.dtAplic.Rows(0).Item("SeInv")
            Me.sArmazem = Me.dtAplic.Rows(0).Item("Arm")
        End If
    End Sub


    Private Sub Bt_sair_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_sair.Click
        Me.myQueroSair = True
        Me.Close()
    End Sub

    Private Sub Bt_Cancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_Cancelar.Click
        Call Limpar()
        Dtp_Data.Select()
    End Sub

    ''' <summary>
    ''' Closing is never cancelled, whichever way it starts.
    ''' </summary>
    Private Sub FrmImportarInv_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        myQueroSair = True
        e.Cancel = False
    End Sub

    ''' <summary>
    ''' Enter moves focus forward and Escape moves it backward. SuppressKeyPress stops the key from
    ''' also reaching the control.
    ''' </summary>
    Private Sub FrmImportarInv_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyData = Keys.Enter Then
            e.SuppressKeyPress = True
            SendKeys.Send("{TAB}")
        End If

        If e.KeyData = Keys.Escape Then
            e.SuppressKeyPress = True
            SendKeys.Send("+{TAB}")
        End If
    End Sub


    Private Sub Bt_Fic_Ar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_Fic_Ar.Click
        Call EscolheFolder()
    End Sub

    ''' <summary>
    ''' A cancelled dialog returns Nothing, which VB string comparison treats as equal to "", so
    ''' nothing is loaded. Any load error clears the path and dtExcel.
    ''' </summary>
    Sub EscolheFolder()
        Dim sficheiro As String

        sficheiro = OpenFile_Excel()
        Try
            If sficheiro <> "" Then
                Tb_Fic_Ar.Text = sficheiro
                Call AbrirExcel(sficheiro)
                ' A sheet with no data rows shows a message but leaves dtExcel set, so Confirm
                ' would still run and create no document.
                If Me.dtExcel.Rows.Count > 0 Then

                Else
                    MsgBox("Excel sem conteúdo!", MsgBoxStyle.Critical, "ObdeDex")
                End If
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "ObdeDex")
            Me.Tb_Fic_Ar.Text = ""
            Me.dtExcel = Nothing
            Me.Bt_Fic_Ar.Select()
        End Try

    End Sub

    ''' <summary>
    ''' The filter "*.xls*" matches xls, xlsx and xlsm. Because existence is not checked, a typed
    ''' name for a missing file fails later in AbrirExcel and is reported by EscolheFolder.
    ''' </summary>
    Function OpenFile_Excel() As String
        Dim openFileDialog As New OpenFileDialog

        With openFileDialog
            .AddExtension = True
            .Filter = "Excel |*.xls*"
            .Multiselect = False
            .Title = "Selecione um Ficheiro"
            .CheckFileExists = False
            .CheckPathExists = True
            .FileName = ""
        End With

        If openFileDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Return openFileDialog.FileName
        Else
            Return Nothing
        End If
    End Function


    ''' <summary>
    ''' Exceptions pass up to EscolheFolder. The Finally block still disposes the engine, and
    ''' turning off ThrowNotSavedOnDestroy keeps disposal from raising its own error.
    ''' </summary>
    Sub AbrirExcel(ByVal sFile As String)

        Dim xlsP As ExcelEngine = New ExcelEngine()
        Try
            Dim xlP As IApplication = xlsP.Excel
            Dim workbook As IWorkbook = xlP.Workbooks.Open(sFile)
            Dim sheet As IWorksheet = workbook.Worksheets(0)

            ' With ColumnNames, the first row of the used range becomes the headers, so data
            ' starts on the second row.
            Me.dtExcel = sheet.ExportDataTable(sheet.UsedRange, ExcelExportDataTableOptions.ColumnNames)
            workbook.Close()
        Finally
            xlsP.ThrowNotSavedOnDestroy = False
            xlsP.Dispose()
        End Try


    End Sub

    ''' <summary>
    ''' The success message appears even if CriaDOC failed; failures are shown by CriaDOC's own
    ''' message box.
    ''' </summary>
    Private Sub Bt_Conf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bt_Conf.Click
        If Me.dtExcel Is Nothing Then
            Bt_Fic_Ar.Select()
            Exit Sub
        End If
        Call BuildDocInv()
        MsgBox("Operação terminada!", MsgBoxStyle.Information, "ObdeDex")
        Call Limpar()
        Dtp_Data.Select()
    End Sub


    ''' <summary>
    ''' Index 0 of each array is left unused and lines sit at 1..iQtd, which matches CriaDOC's loop
    ''' starting at 1.
    ''' </summary>
    Sub BuildDocInv()
        Dim oDt As DataTable
        Dim sField As String = String.Empty
        Dim sArtigos(0) As String
        Dim dPrUnit(0) As Decimal
        Dim dQtd(0) As Decimal
        Dim sDescr(0) As String
        Dim sArm(0) As String
        Dim iTipoLinha(0) As Short
        Dim iQtd As Short = Nothing
        Dim lNumeroFinal As Long = Nothing
        Dim sSerieFinal As String = ""
        Dim bOk As Boolean = True
        Dim sTextoErroAPI As String = String.Empty
        Dim sDesconto(0) As String
        Dim dDesconto(0) As Decimal
        Dim sUnidade(0) As String
        Dim dPrCusto As Decimal
        Dim lPos As Long
        'START LOOP

        For Each dtLinha As DataRow In Me.dtExcel.Rows
            ' The bar's maximum is the total row count, and lPos counts every row, including
            ' skipped ones, so the bar ends full.
            Me.PB.Minimum = 0
            Me.PB.Maximum = Me.dtExcel.Rows.Count
            Me.PB.Visible = True
            ' Rows with an empty first cell, and codes LerArtigo does not find, are skipped
            ' without any message.
            If Not IsDBNull(dtLinha(0)) Then

                oDt = Me.oImportar.LerArtigo(CStr(dtLinha(0)))

                If oDt.Rows.Count > 0 Then
                    ' Each found article grows all nine parallel arrays by one slot, so they
                    ' always share the same upper bound.
                    iQtd = iQtd + 1
                    ReDim Preserve sArtigos(iQtd)
                    ReDim Preserve sDescr(iQtd)
                    ReDim Preserve dQtd(iQtd)
                    ReDim Preserve dPrUnit(iQtd)
                    ReDim Preserve sArm(iQtd)
                    ReDim Preserve iTipoLinha(iQtd)
                    ReDim Preserve sDesconto(iQtd)
                    ReDim Preserve dDesconto(iQtd)
                    ReDim Preserve sUnidade(iQtd)
                    sArtigos(iQtd) = CStr(dtLinha(0))
                    sDescr(iQtd) = oDt.Rows(0).Item("Nome")
                    ' CDec parses with the current culture, so under a comma-decimal culture dots
                    ' become commas first and a cell "2.5" is read as 2.5. The converted text is
                    ' also written back into the row.
                    If DecimalSeparator = "," Then dtLinha(1) = Replace(dtLinha(1).ToString, ".", ",")
                    dQtd(iQtd) = CDec(dtLinha(1))

                    ' A non-zero column 2 is used as the cost. A zero or empty cell falls back to
                    ' the article record. If StDisp is zero, UltPrCom is used; otherwise VlrExist
                    ' / StDisp, e.g. 50 / 20 = 2.5.
                    If Not IsDBNull(dtLinha(2)) Then
                        If dtLinha(2) = 0 Then
                            If oDt.Rows(0).Item("StDisp") = 0 Then
                                dPrCusto = CDec(oDt.Rows(0).Item("UltPrCom"))
                            Else
                                dPrCusto = CDec(oDt.Rows(0).Item("VlrExist") / oDt.Rows(0).Item("StDisp"))
                            End If
                        Else
                            If DecimalSeparator = "," Then dtLinha(2) = Replace(dtLinha(2).ToString, ".", ",")
                            dPrCusto = CDec(dtLinha(2))
                        End If
                    Else
                        If oDt.Rows(0).Item("StDisp") = 0 Then
                            dPrCusto = CDec(oDt.Rows(0).Item("UltPrCom"))
                        Else
                            dPrCusto = CDec(oDt.Rows(0).Item("VlrExist") / oDt.Rows(0).Item("StDisp"))
                        End If
                    End If
                    dPrUnit(iQtd) = dPrCusto
                    sArm(iQtd) = Me.sArmazem
                    sUnidade(iQtd) = CStr(oDt.Rows(0).Item("UnBase"))
                    ' Every line gets type 1, an empty discount text, and a zero discount rate
                    ' (Nothing for Decimal).
                    iTipoLinha(iQtd) = 1
                    sDesconto(iQtd) = ""
                    dDesconto(iQtd) = Nothing
                    ' Flushes a full batch. For example, 250 found rows give documents of 100, 100
                    ' and 50 lines. The arguments are movement "S", third-party type 3, the sector
                    ' also used as the third party, mode 2, and no accounting or rectification.
                    ' bOk and sTextoErroAPI are overwritten on each call and not checked here.
                    If iQtd = 100 Then
                        'CriaDoc
                        CriaDOC("S", 3, Me.sSetor, Me.sSetor, "", Me.sTpDocInv, Me.sSeInv, lNumeroFinal, sSerieFinal, sArtigos, sDescr, dQtd, dPrUnit, sArm, iTipoLinha, 2, Nothing, Dtp_Data.Value, sDesconto, dDesconto, sUnidade, bOk, sTextoErroAPI, False, False)
                        ReDim sArtigos(0)
                        ReDim dQtd(0)
                        ReDim dPrUnit(0)
                        ReDim sDescr(0)
                        ReDim sArm(0)
                        ReDim iTipoLinha(0)
                        ReDim sDesconto(0)
                        ReDim dDesconto(0)
                        ReDim sUnidade(0)
                        iQtd = 0
                    End If
                End If
            End If

            lPos = lPos + 1
            Me.PB.Value = lPos

        Next dtLinha

        ' Sends the remaining lines that did not fill a batch of 100.
        If iQtd > 0 Then
            'CriaDoc
            CriaDOC("S", 3, Me.sSetor, Me.sSetor, "", Me.sTpDocInv, Me.sSeInv, lNumeroFinal, sSerieFinal, sArtigos, sDescr, dQtd, dPrUnit, sArm, iTipoLinha, 2, Nothing, Dtp_Data.Value, sDesconto, dDesconto, sUnidade, bOk, sTextoErroAPI, False, False)
        End If

        Me.PB.Visible = False

    End Sub

    ''' <summary>
    ''' Builds one document header from the arguments and one line per array index from 1 to
    ''' UBound(sArtigos). It then inserts the document through a new DocumentoComercial on
    ''' Variaveis.mApiXGCO. All line arrays must have at least that upper bound. The ByRef outputs
    ''' report the result to the caller.
    ''' </summary>
    Sub CriaDOC(ByVal sQual As String, ByVal iTpterc As Short, ByVal sTerc As String, ByVal sSetor As String, ByVal sProcesso As String, _
ByVal sTpDoc As String, ByVal sSerie As String, ByRef lNumeroFinal As Long, ByRef sSerieFinal As String, ByVal sArtigos() As String, _
ByVal sDescr() As String, ByVal dQtd() As Decimal, ByVal dPrUnit() As Decimal, ByVal sArm() As String, ByVal iTipoLinha() As Short, ByVal iModo As Integer, _
ByVal lDocExterno As Long, ByVal dDataDoc As Date, ByVal sDesconto() As String, ByVal dDesconto() As Decimal, ByVal sUnidade() As String, _
ByRef bOk As Boolean, ByRef sTextoErroAPI As String, ByVal bCTB As Boolean, ByVal bRetif As Boolean)

        Dim oResult As evbeVia.Result = Nothing
        ' Criamos o objecto para acumular a informação recolhida no formulário
        Dim oDocCom As brileVex.IsiDocComercial = New brileVex.IsiDocComercial()

        oDocCom.Header.TipoMovimento = sQual
        oDocCom.Header.TipoTerceiro = iTpterc
        oDocCom.Header.Terceiro = sTerc
        oDocCom.Header.DescontoCabecalho = 0
        oDocCom.Header.TipoDocumento = sTpDoc
        oDocCom.Header.Serie = sSerie
        oDocCom.Header.Sector = sSetor
        oDocCom.Header.TipoPreco = 0
        ' Mode 1 uses lDocExterno as an external number with Integracao origin. Mode 0 uses
        ' Conta_Corrente origin. Any other value, such as the 2 passed by BuildDocInv, uses Manual
        ' origin and price type 4. None of the three modes finalises the document.
        If iModo = 1 Then
            oDocCom.Header.Finaliza = False
            oDocCom.Header.NumeracaoExterna = True
            oDocCom.Header.NossoNoDocumento = lDocExterno
            oDocCom.Header.Origem = brileVex.BaseXGCOApi.NextOrigemDocumento.Integracao
        ElseIf iModo = 0 Then
            oDocCom.Header.Finaliza = False
            oDocCom.Header.NumeracaoExterna = False
            oDocCom.Header.NossoNoDocumento = 0
            oDocCom.Header.Origem = brileVex.BaseXGCOApi.NextOrigemDocumento.Conta_Corrente
        Else
            oDocCom.Header.Finaliza = False
            oDocCom.Header.NumeracaoExterna = False
            oDocCom.Header.NossoNoDocumento = 0
            oDocCom.Header.Origem = brileVex.BaseXGCOApi.NextOrigemDocumento.Manual
            oDocCom.Header.TipoPreco = 4
        End If

        oDocCom.Header.IVAIncluido = 0
        ' Dates are sent as text in day-month-year order, e.g. "05-03-2024".
        oDocCom.Header.Data = dDataDoc.ToString("dd-MM-yyyy")

        If bCTB Then
            oDocCom.Header.GeraMovContabilistico = True
        Else
            oDocCom.Header.GeraMovContabilistico = False
        End If

        oDocCom.Header.Imprime = False
        oDocCom.Header.Observacoes = ""
        oDocCom.Header.Processo = sProcesso
        oDocCom.Header.VossoNoDocumento = ""
        oDocCom.Header.DataCarga = DateTime.Now.ToString("dd-MM-yyyy")
        ' The load time is now plus 30 minutes on a 24-hour clock. For example, 14:50 becomes
        ' "15:20".
        oDocCom.Header.HoraCarga = Format(DateAdd("n", 30, Now), "HH:mm")

        If bRetif Then
            oDocCom.Header.Reason = "Indicar o motivo de crédito."
            oDocCom.Header.DocReference = "Deve indicar a referência à fatura rectificada."
        End If

        Dim i As Short
        For i = 1 To UBound(sArtigos)
            Dim oLinhaDoc As brileVex.IsiDocComLine = New brileVex.IsiDocComLine()
            oLinhaDoc.UseDefaultTaxaIva = True
            oLinhaDoc.Factor = 1
            oLinhaDoc.TipoDeLinha = iTipoLinha(i)
            oLinhaDoc.Artigo = sArtigos(i)
            oLinhaDoc.Quantidade = dQtd(i)
            oLinhaDoc.PrecoUnitario = dPrUnit(i)
            oLinhaDoc.Armazem = sArm(i)
            oLinhaDoc.Unidade = sUnidade(i)
            oLinhaDoc.Desconto = sDesconto(i)
            oLinhaDoc.TaxaDesconto = dDesconto(i)
            oLinhaDoc.Descricao = sDescr(i)
            oLinhaDoc.LinhaDeContagem = i
            oLinhaDoc.UseQuantidadeZero = True

            oDocCom.Lines.Add(oLinhaDoc)
        Next i

        ' A new API object is created for each document and replaces the one held in mDocCom.
        mDocCom = New brileVex.DocumentoComercial(Variaveis.mApiXGCO)
        oResult = mDocCom.InsertFromIsiDoc(oDocCom, Nothing)

        ' On success, the number and series are copied from the header after the insert. On
        ' failure, the API message is stored in sTextoErroAPI and shown to the user.
        If oResult.Tipo = evbeVia.Result.EnumResultType.Success Then
            lNumeroFinal = oDocCom.Header.NossoNoDocumento
            sSerieFinal = oDocCom.Header.Serie
            bOk = True
        Else
            Dim sMsg As String = String.Empty
            sMsg = oResult.Mensagem.ToString()
            bOk = False
            sTextoErroAPI = sMsg
            MsgBox(sMsg, MsgBoxStyle.Critical, "ObdeDex")
        End If

    End Sub

End Class
