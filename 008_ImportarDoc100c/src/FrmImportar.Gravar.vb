' Checks spreadsheet rows for each edition of the import and writes the accepted ones into the
' commercial system through its document API. The PreencheExcel routines turn the rows of dtExcel
' into rows of myExcel, a table whose columns a CriaExcel routine defines for each edition, and
' mark every row with an Erro text and an Existe code. The B and D writers only write rows whose
' code is "0". BtConf_Click checks the edition's parameters with TestaParametros, asks for
' confirmation and calls the Grava routine chosen by sVersaoAPP. Each Grava routine reads the grid
' records into 1-based line arrays and hands them to CriaDOC, which returns by reference the
' document number and the document line for each array line. Editions A, B and D then add
' measures, RAL, accounting fields or settlement to the new documents, and all the routines share
' the form's fields such as sDocs, sSeries, sSetor and sArmazem.
Imports System.Data.OleDb
Imports Syncfusion
Imports Syncfusion.Grouping


Partial Public Class FrmImportar
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Grava_VA sets this to False when it starts and to True only after both of its documents and
    ''' their measures and RAL are written. BtConf_Click reads it to decide whether edition A gets
    ''' the closing message.
    ''' </summary>
    Private bGravaVAOk As Boolean

#Region "Preenche Excel"

    ''' <summary>
    ''' Builds edition D's table from dtExcel, one row per register line, and looks up the supplier
    ''' by NIF and any earlier import of the document. Existe is 0 when the row may be written and 1
    ''' for a supplier problem. It is 2 for a bad VNumero or a document already imported, and 2
    ''' overrides 1.
    ''' </summary>
    Sub PreencheExcel_VD()

        Dim dr As DataRow
        Dim drNew As DataRow
        Dim dtAux As DataTable
        Dim iIndex As Long
        Dim sExiste As String
        Dim sErro As String

        Dim sForn As String
        Dim bExist As Boolean

        Dim sDoc As String

        sErro = ""
        ' Starting at -1, the first increment gives 0, so the >= 0 test lets every row through,
        ' including the first.
        iIndex = -1

        ' Reset for this fill. A missing or inactive supplier, or an empty or over-long VNumero,
        ' sets it to False.
        bTudoOk = True

        For Each dr In dtExcel.Rows

            iIndex += 1
            If iIndex >= 0 Then
                ' A row whose first column is null or empty is left out.
                If Not IsDBNull(dr.Item(0)) AndAlso dr.Item(0) > "" Then

                    ' Suppliers whose NIF in column 4 is on the exclusion list never reach the
                    ' table.
                    If Not VerificaExclusao(dr.Item(4)) Then

                        drNew = myExcel.NewRow

                        ' Summary invoices and delivery notes are dropped, whatever the case of
                        ' column 9. The row just created is simply never added.
                        If UCase(dr.Item(9)) = "FACTURA RESUMO" Or UCase(dr.Item(9)) = "GUIA DE REMESSA" Then
                            Continue For
                        End If

                        ' Each row starts clean. Messages add up in sErro, so one row can carry
                        ' more than one.
                        sExiste = CStr(0)
                        sErro = ""
                        bExist = False

                        'Data
                        If Mid(dr.Item(5), 8, 1) <> "-" Then
                            ' Column 5 is kept as is unless its eighth character is a hyphen, as
                            ' in yyyy-MM-dd text. That form is rebuilt as dd-MM-yyyy from the day
                            ' (characters 9-10), the month (6-7) and the year (1-4), which is the
                            ' layout the duplicate check reads its year from.
                            drNew("Data") = dr.Item(5)
                        Else
                            drNew("Data") = Mid(dr.Item(5), 9, 2) & "-" & Mid(dr.Item(5), 6, 2) & "-" & Mid(dr.Item(5), 1, 4)
                        End If

                        'NIF
                        drNew("NIF") = dr.Item(4)

                        'Fornecedor
                        dtAux = oDados.LerForn_NIF(dr.Item(4).ToString)
                        ' Only the first row returned for the NIF is used.
                        If dtAux.Rows.Count > 0 Then

                            ' An inactive supplier still produces a row, with the spreadsheet's
                            ' own supplier text from column 2 in Fornec and no NomeFornec.
                            If dtAux.Rows(0)("Inactivo") <> 0 Then
                                bTudoOk = False
                                sExiste = CStr(1)
                                sErro = sErro & "Fornecedor Inativo!"
                                drNew("Fornec") = dr.Item(2)
                            Else
                                drNew("Fornec") = dtAux.Rows(0)("Codigo")
                                drNew("NomeFornec") = dtAux.Rows(0)("Nome")
                            End If

                        Else
                            ' When no supplier has this NIF, the same fallback applies and the row
                            ' gets Existe 1.
                            bTudoOk = False
                            sExiste = CStr(1)
                            sErro = sErro & "Fornecedor não existente!"
                            drNew("Fornec") = dr.Item(2)
                        End If

                        'Nº Doc
                        drNew("VNumero") = dr.Item(10)

                        ' Grava_VD does not read Origem.
                        drNew("Origem") = dr.Item(8)

                        'Bases
                        If Val(dr.Item(12)) > 0 Then

                            ' A positive rate in column 12 takes the base, VAT and total from
                            ' columns 13 to 15. A rate of 0, negative or non-numeric (Val gives 0)
                            ' takes them from columns 16 to 18. For example, a row with 23 in
                            ' column 12 uses columns 13 to 15.
                            drNew("TxIva") = Val(dr.Item(12))
                            drNew("Incidencia") = Val(dr.Item(13))
                            drNew("Iva") = Val(dr.Item(14))
                            drNew("Total") = Val(dr.Item(15))

                        Else
                            drNew("TxIva") = Val(dr.Item(12))
                            drNew("Incidencia") = Val(dr.Item(16))
                            drNew("Iva") = Val(dr.Item(17))
                            drNew("Total") = Val(dr.Item(18))
                        End If

                        ' The raw type text is kept so that Grava_VD can repeat the FACTURA test
                        ' when it picks the document type and series.
                        drNew("Doc") = dr.Item(9)

                        ' FACTURA goes to the first configured document type and every other type
                        ' to the second, the same split Grava_VD writes with. The duplicate check
                        ' therefore looks in the type the row would be written to.
                        Select Case UCase(dr.Item(9))

                            Case "FACTURA"
                                sDoc = sDocs(1)

                            Case Else
                                sDoc = sDocs(2)

                        End Select


                        'verificar se já está lançado
                        If Len(Trim(dr.Item(10))) > 0 Then

                            ' A VNumero of more than 32 characters is refused before any lookup.
                            ' The year passed is characters 7 to 10 of the dd-MM-yyyy Data, which
                            ' is its yyyy part.
                            If Len(dr.Item(10)) <= 32 Then

                                ' Fornec may still hold column 2's raw text here, when the
                                ' supplier was not found.
                                dtAux = oDados.LerDocumento_Importar(sDoc, drNew("Fornec"), dr.Item(10), CShort(Mid(drNew("Data"), 7, 4)))
                                If dtAux.Rows.Count > 0 Then
                                    ' Existe 2 makes Grava_VD skip the row. Unlike the other
                                    ' checks, this one does not change bTudoOk.
                                    sExiste = CStr(2)
                                    sErro = sErro & "Documento já importado!"

                                    drNew("VNumero") = dr.Item(10)
                                Else
                                    drNew("VNumero") = dr.Item(10)
                                End If
                            Else
                                bTudoOk = False
                                sExiste = CStr(2)
                                sErro = sErro & "VNumero >32c!"

                                drNew("VNumero") = dr.Item(10)
                            End If
                        Else
                            ' A blank VNumero is refused, also with Existe 2.
                            bTudoOk = False
                            sExiste = CStr(2)
                            sErro = sErro & "VNumero deve ser preenchido!"

                            drNew("VNumero") = dr.Item(10)

                        End If


                        'mensagens de erro
                        drNew("Erro") = sErro
                        ' DataTable column lookup by name ignores case when there is no exact
                        ' match, so "EXISTE" reaches the Existe column.
                        drNew("EXISTE") = sExiste


                        myExcel.Rows.Add(drNew)

                    End If
                End If
            End If

        Next

    End Sub

    ''' <summary>
    ''' Builds edition E's table from dtExcel: column 0 is the article and column 1 the quantity to
    ''' move out of sArm_Or_E. Each row is checked for a numeric quantity, an existing article and
    ''' enough stock in the origin warehouse. A row that fails any check is still added, with Existe
    ''' 1, its messages, and bTudoOk set to False.
    ''' </summary>
    Sub PreencheExcel_VE()

        Dim dr As DataRow
        Dim drNew As DataRow
        Dim iIndex As Long
        Dim sExiste As String
        Dim sErro As String
        Dim dtAux As DataTable
        Dim i As Short

        i = 1

        sErro = ""

        iIndex = -1

        bTudoOk = True

        For Each dr In dtExcel.Rows

            iIndex = iIndex + 1
            ' Here the test is > 0, so the first spreadsheet row is always skipped.
            If iIndex > 0 Then

                ' The row is created before the null test, and it is never added when column 0 is
                ' null.
                drNew = myExcel.NewRow

                If Not IsDBNull(dr.Item(0)) Then

                    sExiste = CStr(0)
                    ' Each message ends with a comma, so a row failing all three checks reads
                    ' "Quantidade errada,Artigo não existente,Qtd insuficiente no Armazém
                    ' Origem,".
                    sErro = ""

                    'Quantidade deve ser preenchida
                    If Not IsNumeric(dr.Item(1)) Then
                        bTudoOk = False
                        sExiste = CStr(1)
                        sErro = sErro & "Quantidade errada,"
                    End If

                    'Artigo deve existir
                    dtAux = oDados.LerArtigo(dr.Item(0).ToString)
                    If dtAux.Rows.Count > 0 Then

                        ' The unit cost is the stock value divided by the available quantity,
                        ' rounded to 4 decimals: VlrExist 100 and StDisp 3 give 33.3333. If either
                        ' is 0 the cost is 0, which also keeps a zero quantity out of the
                        ' division.
                        drNew("Descr") = dtAux.Rows(0)("Nome")
                        If dtAux.Rows(0)("StDisp") = 0 Or dtAux.Rows(0)("VlrExist") = 0 Then
                            drNew("PrUnit") = 0
                        Else
                            drNew("PrUnit") = Math.Round(dtAux.Rows(0)("VlrExist") / dtAux.Rows(0)("StDisp"), 4)
                        End If
                    Else
                        bTudoOk = False
                        sExiste = CStr(1)
                        sErro = sErro & "Artigo não existente,"
                        ' PrUnit stays null for an unknown article.
                        drNew("Descr") = ""
                    End If


                    'Quantidade verificação
                    dtAux = oDados.LerArtArm(dr.Item(0), sArm_Or_E)

                    ' A missing article/warehouse row counts as not enough stock. The stock is
                    ' only compared when the quantity is numeric, so Existenc 4 against a quantity
                    ' of 5 adds the message.
                    If dtAux.Rows.Count > 0 Then
                        If IsNumeric(dr.Item(1)) AndAlso RotinasBase.TransformaEmDecimal(dtAux.Rows(0)("Existenc")) < dr.Item(1) Then
                            bTudoOk = False
                            sExiste = CStr(1)
                            sErro = sErro & "Qtd insuficiente no Armazém Origem,"
                        End If
                    Else
                        bTudoOk = False
                        sExiste = CStr(1)
                        sErro = sErro & "Qtd insuficiente no Armazém Origem,"
                    End If


                    'Artigo
                    drNew("Artigo") = Mid(Trim(dr.Item(0)), 1, 15)

                    'Quantidade
                    If IsNumeric(dr.Item(1)) Then drNew("Qtd") = dr.Item(1)

                    'mensagens de erro
                    drNew("Erro") = sErro
                    drNew("EXISTE") = sExiste

                    ' The row is added whatever its checks gave. Artigo holds the trimmed code cut
                    ' to 15 characters, while the lookups used the untrimmed cell. Qtd stays null
                    ' when the quantity is not numeric.
                    myExcel.Rows.Add(drNew)

                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' True when the NIF is one of the suppliers to leave out (INI key Fornec, comma separated,
    ''' read into sNIF by LerParametros_VD).
    ''' </summary>
    Function VerificaExclusao(ByVal oNIF As Object) As Boolean
        ' The NIF cell may be any object, so it is turned into trimmed text before the comparison.
        Dim sNifLinha As String = Trim(TransformaEmString(oNIF))

        VerificaExclusao = False
        ' With no exclusion list, nothing is excluded.
        If sNIF Is Nothing Then Exit Function

        For i As Short = 0 To UBound(sNIF)
            ' Blank list entries never match, not even a blank NIF. Both sides are trimmed, then
            ' compared as exact text.
            If Trim(sNIF(i)) > "" And Trim(sNIF(i)) = sNifLinha Then
                VerificaExclusao = True
                Exit For
            End If
        Next
    End Function

#End Region

#Region "cria tabela excel"

    ''' <summary>
    ''' Each CriaExcel routine replaces myExcel with an empty table holding one edition's columns,
    ''' always including Erro and Existe. This is edition A's: Grava_VA reads every column except
    ''' Erro and Existe, with Comp, Larg and Prof going to GravaMedidas and RAL to GravaExtensaoRAL.
    ''' </summary>
    Sub CriaExcel_VA()

        'cria excel
        myExcel = New DataTable

        myExcel.Columns.Add("Cliente", System.Type.GetType("System.String"))
        myExcel.Columns.Add("Artigo", System.Type.GetType("System.String"))
        myExcel.Columns.Add("Descr", System.Type.GetType("System.String"))
        myExcel.Columns.Add("Qtd", System.Type.GetType("System.Decimal"))
        myExcel.Columns.Add("PrUnit", System.Type.GetType("System.Decimal"))
        myExcel.Columns.Add("RAL", System.Type.GetType("System.String"))
        myExcel.Columns.Add("Comp", System.Type.GetType("System.Decimal"))
        myExcel.Columns.Add("Larg", System.Type.GetType("System.Decimal"))
        myExcel.Columns.Add("Prof", System.Type.GetType("System.Decimal"))
        myExcel.Columns.Add("VNumero", System.Type.GetType("System.String"))
        myExcel.Columns.Add("Obs", System.Type.GetType("System.String"))
        myExcel.Columns.Add("Erro", System.Type.GetType("System.String"))
        myExcel.Columns.Add("Existe", System.Type.GetType("System.String"))

    End Sub

    ''' <summary>
    ''' Edition B's table: one supplier document per row, with the descriptor as its line. RubOrc,
    ''' CCusto and Custeio are what Grava_VB writes to the accounting entry.
    ''' </summary>
    Sub CriaExcel_VB()


        'cria excel
        myExcel = New DataTable

        myExcel.Columns.Add("Data", System.Type.GetType("System.String"))
        myExcel.Columns.Add("Forn", System.Type.GetType("System.String"))
        myExcel.Columns.Add("NomeForn", System.Type.GetType("System.String"))
        myExcel.Columns.Add("Descritor", System.Type.GetType("System.String"))
        myExcel.Columns.Add("NomeDescr", System.Type.GetType("System.String"))
        myExcel.Columns.Add("PrUnit", System.Type.GetType("System.Decimal"))
        myExcel.Columns.Add("VNumero", System.Type.GetType("System.String"))
        myExcel.Columns.Add("RgIva", System.Type.GetType("System.String"))
        myExcel.Columns.Add("RubOrc", System.Type.GetType("System.String"))
        myExcel.Columns.Add("CCusto", System.Type.GetType("System.String"))
        myExcel.Columns.Add("Custeio", System.Type.GetType("System.String"))

        myExcel.Columns.Add("Erro", System.Type.GetType("System.String"))
        myExcel.Columns.Add("Existe", System.Type.GetType("System.String"))

        ' Grava_VB does not read IVA.
        myExcel.Columns.Add("IVA", System.Type.GetType("System.Decimal"))


    End Sub

    ''' <summary>
    ''' Edition C's table. Entidade and Terceiro group the rows into documents in Grava_VC, and
    ''' NomeArtigo and Unidade are used when a missing article has to be created.
    ''' </summary>
    Sub CriaExcel_VC()

        'cria excel
        myExcel = New DataTable
        myExcel.Columns.Add("Entidade", System.Type.GetType("System.String"))
        myExcel.Columns.Add("Processo", System.Type.GetType("System.String"))
        myExcel.Columns.Add("Terceiro", System.Type.GetType("System.String"))
        myExcel.Columns.Add("NomeTerc", System.Type.GetType("System.String"))
        myExcel.Columns.Add("Artigo", System.Type.GetType("System.String"))
        myExcel.Columns.Add("NomeArtigo", System.Type.GetType("System.String"))
        myExcel.Columns.Add("Quant", System.Type.GetType("System.Decimal"))
        myExcel.Columns.Add("PrUnit", System.Type.GetType("System.Decimal"))
        myExcel.Columns.Add("Unidade", System.Type.GetType("System.String"))
        myExcel.Columns.Add("Erro", System.Type.GetType("System.String"))
        myExcel.Columns.Add("Existe", System.Type.GetType("System.String"))


    End Sub

    ''' <summary>
    ''' Edition D's table, filled by PreencheExcel_VD. Grava_VD reads Data, Fornec, VNumero, TxIva,
    ''' Incidencia, Doc and Existe.
    ''' </summary>
    Sub CriaExcel_VD()

        'cria excel
        myExcel = New DataTable
        myExcel.Columns.Add("Data", System.Type.GetType("System.String"))
        myExcel.Columns.Add("NIF", System.Type.GetType("System.String"))
        myExcel.Columns.Add("Fornec", System.Type.GetType("System.String"))
        myExcel.Columns.Add("NomeFornec", System.Type.GetType("System.String"))
        myExcel.Columns.Add("VNumero", System.Type.GetType("System.String"))
        myExcel.Columns.Add("TxIva", System.Type.GetType("System.Decimal"))
        myExcel.Columns.Add("Incidencia", System.Type.GetType("System.Decimal"))
        myExcel.Columns.Add("Iva", System.Type.GetType("System.Decimal"))
        myExcel.Columns.Add("Total", System.Type.GetType("System.Decimal"))
        myExcel.Columns.Add("Erro", System.Type.GetType("System.String"))
        myExcel.Columns.Add("Existe", System.Type.GetType("System.String"))
        myExcel.Columns.Add("Origem", System.Type.GetType("System.String"))
        myExcel.Columns.Add("Doc", System.Type.GetType("System.String"))

    End Sub

    ''' <summary>
    ''' Edition E's table: one row per article to transfer, with the unit cost that PreencheExcel_VE
    ''' derived from the stock value.
    ''' </summary>
    Sub CriaExcel_VE()

        'cria excel
        myExcel = New DataTable
        myExcel.Columns.Add("Artigo", System.Type.GetType("System.String"))
        myExcel.Columns.Add("Descr", System.Type.GetType("System.String"))
        myExcel.Columns.Add("Qtd", System.Type.GetType("System.Decimal"))
        myExcel.Columns.Add("PrUnit", System.Type.GetType("System.Decimal"))
        myExcel.Columns.Add("Erro", System.Type.GetType("System.String"))
        myExcel.Columns.Add("Existe", System.Type.GetType("System.String"))

    End Sub

    ''' <summary>
    ''' Edition B's result table. Grava_VB adds one row per grid record, with the supplier and
    ''' external number in DocOriginal and the outcome in Mensagem.
    ''' </summary>
    Sub CriaExcelFinal_VB()


        'cria excel
        myExcelFinal = New DataTable

        myExcelFinal.Columns.Add("DocOriginal", System.Type.GetType("System.String"))
        myExcelFinal.Columns.Add("Mensagem", System.Type.GetType("System.String"))
    End Sub

#End Region

#Region "FUNCOES GRAVAÇÃO"

    ''' <summary>
    ''' Nothing is written when TestaParametros fails. The question defaults to No, so pressing
    ''' Enter cancels.
    ''' </summary>
    Private Sub BtConf_Click(sender As Object, e As EventArgs) Handles BtConf.Click

        If TestaParametros() Then

            Dim sMsg As String

            sMsg = "Vai proceder à gravação da informação." & vbNewLine
            sMsg += "Pretende continuar?"

            If MsgBox(sMsg, vbQuestion + vbYesNo + vbDefaultButton2, "Importar Doc 100c") = vbNo Then Exit Sub

            ' TestaParametros returns False for any other value, so only these five editions get
            ' this far.
            Select Case sVersaoAPP
                Case "A"

                    Grava_VA()

                Case "B"

                    Grava_VB()

                Case "C"

                    Grava_VC()

                Case "D"

                    Grava_VD()

                Case "E"

                    Grava_VE()

            End Select

            'CONFIRMAÇÃO FINAL
            If (sVersaoAPP = "A" AndAlso bGravaVAOk) Or sVersaoAPP = "C" Or sVersaoAPP = "E" Then
                ' Edition A gets this message only when bGravaVAOk confirms its documents were
                ' written, while C and E get it whatever their writers did. B and D report through
                ' their own result grid or list and disable BtConf themselves.
                MsgBox("Operação concluída!", vbInformation + vbOKOnly, "Importar Doc 100c")

                btCancGerar_Click(sender, e)

            End If


        End If

    End Sub

#Region "Grava VA"

    ''' <summary>
    ''' Gathers every grid record into one set of line arrays, leaving index 0 unused, and writes
    ''' two documents from them. The first is a production order entry: movement E, third-party type
    ''' 3, the sector as third party, sTpDocEP/sSerieEP and price type 2. Only if that gets a number
    ''' does the client's exit document follow: movement S, type 2, sTpDoc/sSerie and price type 1,
    ''' with the same lines.
    ''' </summary>
    Sub Grava_VA()

        Dim i As Short
        Dim iMaxRec As Short
        Dim iNrLn As Short

        Dim lNumdoc As Long
        Dim oLinha As Record

        Dim sDocExcel As String = String.Empty
        Dim sNumDoc As String
        Dim sVNumero As String = String.Empty
        Dim sMsgErro As String
        Dim sObs As String = String.Empty

        Dim aArtigo() As String
        Dim aQtd() As Decimal
        Dim aPreco() As Decimal
        Dim aDescr() As String
        Dim aArm() As String
        Dim aMarc() As Short
        Dim aNrDim() As Short
        Dim aDim() As Decimal
        Dim aLote() As String
        Dim aComp() As Decimal
        Dim aLarg() As Decimal
        Dim aProf() As Decimal
        Dim aRals() As String
        Dim aObs As String

        Dim sCliente As String = ""

        Dim bPT As Boolean

        ' The arrays start with just the unused index 0, so line n always sits at index n, as
        ' CriaDOC reads them.
        ReDim aArtigo(0)
        ReDim aQtd(0)
        ReDim aPreco(0)
        ReDim aDescr(0)
        ReDim aArm(0)
        ReDim aMarc(0)
        ReDim aDim(0)
        ReDim aNrDim(0)
        ReDim aLote(0)
        ReDim aComp(0)
        ReDim aLarg(0)
        ReDim aProf(0)
        ReDim aRals(0)

        ' With no records the loop never runs and CriaDOC gets arrays with no lines.
        iMaxRec = ((Grid.Table.Records.Count) - 1)
        iNrLn = 0

        bPT = False
        bGravaVAOk = False

        For i = 0 To iMaxRec

            oLinha = Grid.Table.Records(i)

            ' Every record grows each array by one, so grid record i lands at index i + 1.
            iNrLn = CShort(iNrLn + 1)

            ReDim Preserve aArtigo(iNrLn)
            ReDim Preserve aQtd(iNrLn)
            ReDim Preserve aPreco(iNrLn)
            ReDim Preserve aDescr(iNrLn)
            ReDim Preserve aArm(iNrLn)
            ReDim Preserve aMarc(iNrLn)
            ReDim Preserve aDim(iNrLn)
            ReDim Preserve aLote(iNrLn)
            ReDim Preserve aComp(iNrLn)
            ReDim Preserve aLarg(iNrLn)
            ReDim Preserve aProf(iNrLn)
            ReDim Preserve aRals(iNrLn)

            'Preenchimento Variáveis Doc
            aArtigo(iNrLn) = CType(oLinha.GetValue("Artigo"), String)
            aQtd(iNrLn) = CType(oLinha.GetValue("Qtd"), Decimal)
            aPreco(iNrLn) = CType(oLinha.GetValue("PrUnit"), Decimal)

            aDescr(iNrLn) = oLinha.GetValue("Descr").ToString
            ' Every line is an article line (1) in the single configured warehouse. aDim and aLote
            ' become CriaDOC's discount rate and discount fields, set to 0 and "0".
            aArm(iNrLn) = sArmazem
            aMarc(iNrLn) = 1
            aDim(iNrLn) = 0
            aLote(iNrLn) = "0"

            'Cliente
            sCliente = CType(oLinha.GetValue("Cliente"), String)

            'Preenchimento variáveis medidas
            aComp(iNrLn) = CType(oLinha.GetValue("Comp"), Decimal)
            aLarg(iNrLn) = CType(oLinha.GetValue("Larg"), Decimal)
            aProf(iNrLn) = CType(oLinha.GetValue("Prof"), Decimal)

            'Preenchimento variáveis RALs
            aRals(iNrLn) = CType(oLinha.GetValue("RAL"), String)

            ' sCliente is overwritten on every record, so the last record's client receives the
            ' exit document. VNumero and Obs keep the first non-empty value.
            If sVNumero = "" Then sVNumero = CType(oLinha.GetValue("VNumero"), String)
            If sObs = "" Then sObs = CType(oLinha.GetValue("Obs"), String)

        Next

        'Documento Encomenda Produção
        CriaDOC("E", 3, sSetor, sSetor, sTpDocEP, sSerieEP, lNumdoc, aArtigo, aDescr, aQtd, aPreco, aArm, aMarc, aDim, aLote, "", sVNumero, aNrDim, "", 2)

        ' lNumdoc starts at 0 (a Long's default) and CriaDOC only sets it on success, so 0 means
        ' the production order was not created.
        If lNumdoc > 0 Then

            'Documento SPD
            lNumdoc = 0
            ' lNumdoc is reset before the second call for the same reason. This call replaces
            ' aNrDim with the exit document's line numbers, which is why the measures and RAL are
            ' written only afterwards. If this call fails, the production order stays written.
            CriaDOC("S", 2, sCliente, sSetor, sTpDoc, sSerie, lNumdoc, aArtigo, aDescr, aQtd, aPreco, aArm, aMarc, aDim, aLote, "", sVNumero, aNrDim, sObs, 1)

            If lNumdoc > 0 Then

                'Medidas
                GravaMedidas(sTpDoc, sSerie, lNumdoc, aArtigo, aComp, aLarg, aProf, aNrDim)

                'Extensão RAL
                GravaExtensaoRAL(sTpDoc, sSerie, lNumdoc, aRals, aNrDim)

                ' GravaMedidas and GravaExtensaoRAL show their own errors and return normally, so
                ' a failure there does not keep bGravaVAOk from being set.
                MsgBox("Operação concluída!" & vbNewLine & "Foi gerado o documento " & sTpDoc & "/" & sSerie & "/" & lNumdoc, vbInformation + vbOKOnly, "Importar Doc 100c")
                bGravaVAOk = True

            Else
                MsgBox("Operação abortada!", vbInformation + vbOKOnly, "Importar Doc 100c")
            End If

        Else
            MsgBox("Operação abortada!", vbInformation + vbOKOnly, "Importar Doc 100c")
        End If

    End Sub

    ''' <summary>
    ''' Writes the measures of each line of the document (VlMedida), keyed by the line numbers
    ''' CriaDOC returned. The document's year is that of its date (dtp_PrData).
    ''' </summary>
    Sub GravaMedidas(ByVal sTpDocumento As String, ByVal sSerieDoc As String, ByVal lNumdoc As Long, ByVal aArtigo() As String,
                     ByVal aComp() As Decimal, ByVal aLarg() As Decimal, ByVal aProf() As Decimal, ByVal aNrDim() As Short)

        ' The year comes from the same date picker CriaDOC uses when no date is given, which is
        ' the case for Grava_VA's documents.
        Dim iAno As Short = CShort(Year(dtp_PrData.Value))
        Dim dt As DataTable
        Dim dr As DataRow

        Try
            ' Lines are read from index 1, as Grava_VA built them, and lines without an article
            ' are skipped.
            For i As Short = 1 To UBound(aArtigo)
                If aArtigo(i) > "" Then
                    ' aNrDim(i) is the document line CriaDOC reported for array line i. Each
                    ' measure row is keyed by year, type, series, number and that line.
                    dt = oDados.LerValorMedida(iAno, sTpDocumento, sSerieDoc, lNumdoc, aNrDim(i))
                    If dt.Rows.Count > 0 Then
                        dr = dt.Rows(0)
                    Else
                        ' When no row is stored yet, a new one with its key fields is added to the
                        ' table that GravaValorMedida then saves.
                        dr = dt.NewRow
                        dr("Ano") = iAno
                        dr("TpDoc") = sTpDocumento
                        dr("Serie") = sSerieDoc
                        dr("NumDoc") = lNumdoc
                        dr("Linha") = aNrDim(i)
                        dt.Rows.Add(dr)
                    End If
                    dr("Comp") = aComp(i)
                    dr("Larg") = aLarg(i)
                    dr("Prof") = aProf(i)

                    oDados.GravaValorMedida(dt, iAno, sTpDocumento, sSerieDoc, lNumdoc, aNrDim(i))
                End If
            Next
        Catch ex As Exception
            ' The Try wraps the whole loop, so one exception leaves the following lines without
            ' measures. The message is shown and the caller carries on.
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Importar Doc 100c")
        End Try

    End Sub

    ''' <summary>
    ''' Writes the RAL of each line that has one to the sales line extension (U_ISI_VNDLIN).
    ''' </summary>
    Sub GravaExtensaoRAL(ByVal sTpDocumento As String, ByVal sSerieDoc As String, ByVal lNumdoc As Long, ByVal aRals() As String, ByVal aNrDim() As Short)

        ' Same year rule as GravaMedidas.
        Dim iAno As Short = CShort(Year(dtp_PrData.Value))
        Dim dt As DataTable
        Dim dr As DataRow

        Try
            For i As Short = 1 To UBound(aRals)
                ' Only lines with a RAL text are written. The key columns here are TpDocum,
                ' NNumDoc and NumLinha.
                If aRals(i) > "" Then
                    dt = oDados.LerExtensaoRAL(iAno, sTpDocumento, sSerieDoc, lNumdoc, aNrDim(i))
                    If dt.Rows.Count > 0 Then
                        dr = dt.Rows(0)
                    Else
                        dr = dt.NewRow
                        dr("Ano") = iAno
                        dr("TpDocum") = sTpDocumento
                        dr("Serie") = sSerieDoc
                        dr("NNumDoc") = lNumdoc
                        dr("NumLinha") = aNrDim(i)
                        dt.Rows.Add(dr)
                    End If
                    ' An existing row keeps its other fields, and only RAL is replaced.
                    dr("RAL") = aRals(i)

                    oDados.GravaExtensaoRAL(dt, iAno, sTpDocumento, sSerieDoc, lNumdoc, aNrDim(i))
                End If
            Next
        Catch ex As Exception
            ' As in GravaMedidas, an exception ends the remaining lines and is only shown.
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Importar Doc 100c")
        End Try

    End Sub

#End Region

#Region "Grava VB"

    ''' <summary>
    ''' One supplier document per grid row (type chosen in cb_Doc), with the descriptor as its line;
    ''' then the budget heading, cost centre and costing on every line of its accounting entry.
    ''' Rows with anomalies are not written. The result of each row is shown in the final grid.
    ''' </summary>
    Sub Grava_VB()

        Dim oLinha As Record
        Dim lNumdoc As Long
        Dim sData As String
        Dim sMensagem As String
        Dim dtCTB As DataTable
        Dim drFinal As DataRow

        ' Each document has exactly one line, at index 1. The arrays are reused and overwritten
        ' for every record.
        Dim aArtigo(1) As String
        Dim aDescr(1) As String
        Dim aQtd(1) As Decimal
        Dim aPreco(1) As Decimal
        Dim aArm(1) As String
        Dim aMarc(1) As Short
        Dim aDim(1) As Decimal
        Dim aLote(1) As String
        ' aNrDim only receives CriaDOC's line numbers, which this edition does not use.
        Dim aNrDim(0) As Short

        CriaExcelFinal_VB()

        For i As Short = 0 To CShort(Grid.Table.Records.Count - 1)

            oLinha = Grid.Table.Records(i)

            ' A row with any Existe other than "0" is not written, and its error text becomes the
            ' result message.
            If oLinha.GetValue("Existe") <> "0" Then
                sMensagem = oLinha.GetValue("Erro").ToString
            Else
                aArtigo(1) = oLinha.GetValue("Descritor").ToString
                aDescr(1) = oLinha.GetValue("NomeDescr").ToString
                ' Quantity 1, so the line's value is the row's PrUnit.
                aQtd(1) = 1
                aPreco(1) = CType(oLinha.GetValue("PrUnit"), Decimal)
                aArm(1) = sArmazem
                aMarc(1) = 1
                aDim(1) = 0
                aLote(1) = "0"

                ' CDate parses the grid date in the current culture. It is rewritten as dd-MM-yyyy
                ' for CriaDOC and for the year used below.
                sData = CDate(oLinha.GetValue("Data")).ToString("dd-MM-yyyy")

                ' lNumdoc is reset for each row because CriaDOC leaves it untouched on failure.
                ' Otherwise a failed row would report the previous row's number.
                lNumdoc = 0
                ' Supplier entry (E, type 1), with the row's VNumero as the external number, the
                ' row's date and RgIva as VAT regime.
                CriaDOC("E", 1, oLinha.GetValue("Forn").ToString, sSetor, sTpDoc, sSerie, lNumdoc, aArtigo, aDescr, aQtd, aPreco, aArm, aMarc, aDim, aLote, "", oLinha.GetValue("VNumero").ToString, aNrDim, "", 1, sData, oLinha.GetValue("RgIva").ToString)

                If lNumdoc > 0 Then
                    'Contabilidade: Rubrica, Centro de Custo e Custeio
                    dtCTB = oDados.LerMovCTB(CShort(Year(CDate(sData))), sTpDoc, sSerie, lNumdoc)
                    ' LerMovCTB returns the new document's accounting lines. Each one, by its
                    ' NumLinha, gets the row's budget heading, cost centre and costing, in the
                    ' year of the document date.
                    For Each drCTB As DataRow In dtCTB.Rows
                        oDados.AtualizaCTB_RU_CC_CU(CShort(Year(CDate(sData))), sTpDoc, sSerie, lNumdoc, CShort(drCTB("NumLinha")), oLinha.GetValue("RubOrc").ToString, oLinha.GetValue("CCusto").ToString, oLinha.GetValue("Custeio").ToString)
                    Next
                    sMensagem = "Foi gerado o documento " & sTpDoc & "/" & sSerie & "/" & lNumdoc
                Else
                    sMensagem = "Documento não gerado!"
                End If
            End If

            ' Every record adds one result row, written or not.
            drFinal = myExcelFinal.NewRow
            drFinal("DocOriginal") = oLinha.GetValue("Forn").ToString & " " & oLinha.GetValue("VNumero").ToString
            drFinal("Mensagem") = sMensagem
            myExcelFinal.Rows.Add(drFinal)

        Next

        ' After one pass BtConf is disabled.
        ActGrelhaFinal_VB()
        BtConf.Enabled = False

    End Sub

#End Region

#Region "Grava VC"

    ''' <summary>
    ''' One document per third party (the rows come sorted by Entidade and Terceiro): a client's
    ''' with the first document type (exit), a supplier's with the second (entry). Articles marked
    ''' missing (Existe 2) are first created from the default article; rows without an article
    ''' become comment lines.
    ''' </summary>
    Sub Grava_VC()

        Dim oLinha As Record
        ' iNrLn counts the lines gathered for the current third party. sChave is that party's
        ' Entidade|Terceiro key.
        Dim iNrLn As Short = 0
        Dim lNumdoc As Long
        Dim sChave As String = ""
        Dim sEntidade As String = ""
        Dim sTerceiro As String = ""
        Dim sProcesso As String = ""

        Dim aArtigo(0) As String
        Dim aDescr(0) As String
        Dim aQtd(0) As Decimal
        Dim aPreco(0) As Decimal
        Dim aArm(0) As String
        Dim aMarc(0) As Short
        Dim aDim(0) As Decimal
        Dim aLote(0) As String
        Dim aNrDim(0) As Short

        ' The loop runs one pass past the last record. That pass has no row and only writes the
        ' last group.
        For i As Short = 0 To CShort(Grid.Table.Records.Count)

            If i < Grid.Table.Records.Count Then
                oLinha = Grid.Table.Records(i)
            Else
                oLinha = Nothing
            End If

            ' A new third party (or the end) writes the lines gathered so far.
            If iNrLn > 0 And (oLinha Is Nothing OrElse oLinha.GetValue("Entidade") & "|" & oLinha.GetValue("Terceiro") <> sChave) Then
                ' OrElse keeps GetValue off the Nothing of the extra pass. With rows keyed C|10,
                ' C|10, F|20, the third row writes a two-line client document for 10, and the
                ' extra pass writes the one-line document for 20.
                lNumdoc = 0
                ' sEntidade and sTerceiro still hold the previous row's values here, because they
                ' are only updated below, after the write.
                If sEntidade = "C" Then
                    ' A client gets an exit (S, type 2) in the first document type and series; any
                    ' other entity gets an entry (E, type 1) in the second. Both carry the group's
                    ' Processo and no external number.
                    CriaDOC("S", 2, sTerceiro, sSetor, sDocs(1), sSeries(1), lNumdoc, aArtigo, aDescr, aQtd, aPreco, aArm, aMarc, aDim, aLote, sProcesso, "", aNrDim, "", 1)
                Else
                    CriaDOC("E", 1, sTerceiro, sSetor, sDocs(2), sSeries(2), lNumdoc, aArtigo, aDescr, aQtd, aPreco, aArm, aMarc, aDim, aLote, sProcesso, "", aNrDim, "", 1)
                End If
                ' The arrays are not cleared, but the next ReDim Preserve to index 1 cuts them
                ' back, so their upper bound again equals the line count.
                iNrLn = 0
                sProcesso = ""
            End If

            If oLinha Is Nothing Then Exit For

            sEntidade = oLinha.GetValue("Entidade").ToString
            sTerceiro = oLinha.GetValue("Terceiro").ToString
            sChave = sEntidade & "|" & sTerceiro
            ' Processo comes from the first row of each group that has one.
            If sProcesso = "" Then sProcesso = oLinha.GetValue("Processo").ToString

            'Artigo novo
            If oLinha.GetValue("Existe") = "2" Then
                ' Existe 2 marks a missing article. It is looked up again because an earlier row
                ' may already have created the same code.
                If oDados.LerArtigo(oLinha.GetValue("Artigo").ToString).Rows.Count = 0 Then
                    CriaArtigo(oLinha.GetValue("Artigo").ToString, oLinha.GetValue("NomeArtigo").ToString, oLinha.GetValue("Unidade").ToString)
                End If
            End If

            iNrLn = CShort(iNrLn + 1)
            ReDim Preserve aArtigo(iNrLn)
            ReDim Preserve aDescr(iNrLn)
            ReDim Preserve aQtd(iNrLn)
            ReDim Preserve aPreco(iNrLn)
            ReDim Preserve aArm(iNrLn)
            ReDim Preserve aMarc(iNrLn)
            ReDim Preserve aDim(iNrLn)
            ReDim Preserve aLote(iNrLn)

            aArtigo(iNrLn) = oLinha.GetValue("Artigo").ToString
            aDescr(iNrLn) = oLinha.GetValue("NomeArtigo").ToString
            aQtd(iNrLn) = CType(oLinha.GetValue("Quant"), Decimal)
            aPreco(iNrLn) = CType(oLinha.GetValue("PrUnit"), Decimal)
            aArm(iNrLn) = sArmazem
            ' 1 = artigo, 2 = comentário
            aMarc(iNrLn) = IIf(aArtigo(iNrLn) = "", 2, 1)
            aDim(iNrLn) = 0
            aLote(iNrLn) = "0"

        Next

    End Sub

    ''' <summary>
    ''' Creates an article as a copy of the default article (sArtDef) with its own code, name,
    ''' unit and the next number, and no stock, ordered quantities or movement dates.
    ''' </summary>
    Function CriaArtigo(ByVal sCodigo As String, ByVal sNome As String, ByVal sUnidade As String) As Boolean

        ' The default article's first row is copied whole, so every field not set below comes from
        ' it. Rows(0) needs sArtDef to exist.
        Dim dtDef As DataTable = oDados.LerArtigo(sArtDef)
        ' Read for its structure only: a new code returns no rows, and the new row is added to
        ' this table.
        Dim dtNovo As DataTable = oDados.LerArtigo(sCodigo)
        Dim dtNumero As DataTable = oDados.PrxNumeroArtigo()
        Dim drNovo As DataRow = dtNovo.NewRow

        drNovo.ItemArray = dtDef.Rows(0).ItemArray
        drNovo("Codigo") = sCodigo
        ' Names longer than 80 characters are cut.
        drNovo("Nome") = Mid(sNome, 1, 80)
        ' The next number is PrxNumeroArtigo's value plus 1, or 1 when that value is null; for
        ' example, 250 gives 251.
        drNovo("Numero") = IIf(IsDBNull(dtNumero.Rows(0)("Numero")), 0, dtNumero.Rows(0)("Numero")) + 1
        ' An empty unit keeps the default article's UnBase.
        If sUnidade > "" Then drNovo("UnBase") = sUnidade
        ' Stock value, available quantity and quantities on order are zeroed and the movement
        ' dates cleared, so none of the default article's stock figures carry over.
        For Each sCampo As String In {"VlrExist", "StDisp", "TotEncFo", "TotEncCl"}
            drNovo(sCampo) = 0
        Next
        For Each sCampo As String In {"DtEntr", "DtSaid", "DtExMin", "DtUltCp", "DataRecons_PCM"}
            drNovo(sCampo) = DBNull.Value
        Next
        dtNovo.Rows.Add(drNovo)

        Return oDados.GravarArtigo(dtNovo, sCodigo)

    End Function

#End Region

#Region "Grava VD"

    ''' <summary>
    ''' One supplier document per register row: FACTURA with the first document type, any other
    ''' with the second, the descriptor (sArtDef) as its line at the row's VAT rate. The documents
    ''' come already settled: JaLiq set and no pending amount. Rows already imported (Existe 2) are
    ''' skipped.
    ''' </summary>
    Sub Grava_VD()

        Dim oLinha As Record
        Dim lNumdoc As Long
        Dim sData As String
        Dim sTpDocumento, sSerieDoc As String
        Dim sGerados As String = ""

        Dim aArtigo(1) As String
        Dim aDescr(1) As String
        Dim aQtd(1) As Decimal
        Dim aPreco(1) As Decimal
        Dim aArm(1) As String
        Dim aMarc(1) As Short
        Dim aDim(1) As Decimal
        Dim aLote(1) As String
        Dim aNrDim(0) As Short
        Dim aTaxaIva(1) As Decimal

        ' The descriptor article is read once. Its name is the line description of every document.
        Dim dtDescr As DataTable = oDados.LerArtigo(sArtDef)

        For i As Short = 0 To CShort(Grid.Table.Records.Count - 1)

            oLinha = Grid.Table.Records(i)

            ' Only Existe "0" is written, so rows with supplier problems (1) are skipped as well
            ' as those already imported (2).
            If oLinha.GetValue("Existe") = "0" Then

                ' The same FACTURA test PreencheExcel_VD used, so each document goes to the type
                ' its duplicate check searched.
                If UCase(oLinha.GetValue("Doc").ToString) = "FACTURA" Then
                    sTpDocumento = sDocs(1)
                    sSerieDoc = sSeries(1)
                Else
                    sTpDocumento = sDocs(2)
                    sSerieDoc = sSeries(2)
                End If

                aArtigo(1) = sArtDef
                aDescr(1) = dtDescr.Rows(0)("Nome").ToString
                aQtd(1) = 1
                ' One line of quantity 1 priced at the taxable base. The row's rate goes in
                ' through aTaxaIva, so CriaDOC sets TaxaIva instead of the default rate.
                aPreco(1) = CType(oLinha.GetValue("Incidencia"), Decimal)
                aTaxaIva(1) = CType(oLinha.GetValue("TxIva"), Decimal)
                aArm(1) = sArmazem
                aMarc(1) = 1
                aDim(1) = 0
                aLote(1) = "0"

                sData = CDate(oLinha.GetValue("Data")).ToString("dd-MM-yyyy")

                ' Reset for each row, since CriaDOC leaves it unchanged on failure.
                lNumdoc = 0
                CriaDOC("E", 1, oLinha.GetValue("Fornec").ToString, sSetor, sTpDocumento, sSerieDoc, lNumdoc, aArtigo, aDescr, aQtd, aPreco, aArm, aMarc, aDim, aLote, "", oLinha.GetValue("VNumero").ToString, aNrDim, "", 1, sData, "", aTaxaIva)

                If lNumdoc > 0 Then
                    ' Both updates are keyed by the year of the document date.
                    oDados.AtualizaJaliq(CShort(Year(CDate(sData))), sTpDocumento, sSerieDoc, lNumdoc)
                    oDados.AnulaPendente(CShort(Year(CDate(sData))), sTpDocumento, sSerieDoc, lNumdoc)
                    sGerados = sGerados & sTpDocumento & "/" & sSerieDoc & "/" & lNumdoc & vbNewLine
                End If

            End If

        Next

        ' The list is shown even when empty. A failed row shows only CriaDOC's own message.
        MsgBox("Foram gerados os seguintes documentos:" & vbNewLine & sGerados, vbInformation + vbOKOnly, "Importar Doc 100c")
        BtConf.Enabled = False

    End Sub

#End Region

#Region "Grava VE"

    ''' <summary>
    ''' One transfer document: each article leaves the origin warehouse (a line with the quantity
    ''' negative) and enters the destination (a line with it positive), at its unit cost.
    ''' </summary>
    Sub Grava_VE()

        Dim oLinha As Record
        Dim iNrLn As Short = 0
        Dim lNumdoc As Long

        Dim aArtigo(0) As String
        Dim aDescr(0) As String
        Dim aQtd(0) As Decimal
        Dim aPreco(0) As Decimal
        Dim aArm(0) As String
        Dim aMarc(0) As Short
        Dim aDim(0) As Decimal
        Dim aLote(0) As String
        Dim aNrDim(0) As Short

        For i As Short = 0 To CShort(Grid.Table.Records.Count - 1)

            oLinha = Grid.Table.Records(i)

            ' Each record yields two lines, origin first: Qtd 5 becomes -5 in sArm_Or_E and +5 in
            ' sArm_Ds_E, both at PrUnit.
            For Each sArm As String In {sArm_Or_E, sArm_Ds_E}
                iNrLn = CShort(iNrLn + 1)
                ReDim Preserve aArtigo(iNrLn)
                ReDim Preserve aDescr(iNrLn)
                ReDim Preserve aQtd(iNrLn)
                ReDim Preserve aPreco(iNrLn)
                ReDim Preserve aArm(iNrLn)
                ReDim Preserve aMarc(iNrLn)
                ReDim Preserve aDim(iNrLn)
                ReDim Preserve aLote(iNrLn)

                aArtigo(iNrLn) = oLinha.GetValue("Artigo").ToString
                aDescr(iNrLn) = oLinha.GetValue("Descr").ToString
                aQtd(iNrLn) = IIf(sArm = sArm_Or_E, -1, 1) * CType(oLinha.GetValue("Qtd"), Decimal)
                aPreco(iNrLn) = CType(oLinha.GetValue("PrUnit"), Decimal)
                aArm(iNrLn) = sArm
                aMarc(iNrLn) = 1
                aDim(iNrLn) = 0
                aLote(iNrLn) = "0"
            Next

        Next

        ' One transfer (T) for all records, third-party type 3 with the sector sSetor_E as third
        ' party, and price type 1.
        CriaDOC("T", 3, sSetor_E, sSetor_E, sDoc_E, sSerie_E, lNumdoc, aArtigo, aDescr, aQtd, aPreco, aArm, aMarc, aDim, aLote, "", "", aNrDim, "", 1)

    End Sub

#End Region

#Region "Cria Documento"

    ''' <summary>
    ''' The parameters that the edition's writing uses must be set.
    ''' </summary>
    Function TestaParametros() As Boolean

        ' The function's own name holds the result. And evaluates every test, with an empty string
        ' failing its > "" test.
        Select Case sVersaoAPP
            Case "A"
                ' Edition A also needs the production order's type and series.
                TestaParametros = sTpDoc > "" And sSerie > "" And sTpDocEP > "" And sSerieEP > "" And sSetor > "" And sArmazem > ""
            Case "B"
                TestaParametros = sTpDoc > "" And sSerie > "" And sSetor > "" And sArmazem > ""
            Case "C", "D"
                ' The first document type for clients (C) or invoices (D), the second for the rest.
                TestaParametros = UBound(sDocs) >= 2 And sSetor > "" And sArmazem > "" And sArtDef > ""
            Case "E"
                TestaParametros = sArm_Or_E > "" And sArm_Ds_E > "" And sSetor_E > "" And sDoc_E > "" And sSerie_E > ""
            Case Else
                TestaParametros = False
        End Select

        ' One message covers every edition and does not name the missing parameter.
        If Not TestaParametros Then
            MsgBox("Parâmetros mal configurados!", MsgBoxStyle.Information, "Importar Doc 100c")
        End If

    End Function

    ''' <summary>
    ''' Inserts one document through the API, reading the line arrays from index 1. On success
    ''' lNumeroFinal gets its number and iNrLinha(i) the document line that array line i went
    ''' into; on failure the message is shown and both are left as they were. The date is
    ''' dtp_PrData's unless sData ("dd-MM-yyyy") is given; dTaxaIva, when given, replaces the
    ''' articles' VAT rates.
    ''' </summary>
    Public Sub CriaDOC(ByVal sQual As String, ByVal iTpterc As Short, ByVal sTerceiro As String, ByVal sSetorDoc As String,
                       ByVal sTpDocumento As String, ByVal sSerieDoc As String, ByRef lNumeroFinal As Long,
                       ByVal sArtigos() As String, ByVal sDescr() As String, ByVal dQtd() As Decimal, ByVal dPrUnit() As Decimal,
                       ByVal sArm() As String, ByVal iTipoLinha() As Short, ByVal dDesconto() As Decimal, ByVal sDesconto() As String,
                       ByVal sProcesso As String, ByVal sVnum As String, ByRef iNrLinha() As Short, ByVal sObs As String,
                       ByVal iTipoPreco As Short, Optional ByVal sData As String = "", Optional ByVal sRegimeIva As String = "",
                       Optional ByVal dTaxaIva() As Decimal = Nothing)

        Dim EndResult As evbeVia.Result

        Dim MyDoc As New brileVex.IsiDocComercial

        '----------------------------------
        '   CABEÇALHO DO DOCUMENTO
        '----------------------------------
        MyDoc.Header.TipoMovimento = sQual          'S / E / T
        MyDoc.Header.TipoTerceiro = iTpterc         '3 -> outros / 1 -> fornecedor / 2 -> cliente
        MyDoc.Header.Terceiro = sTerceiro
        MyDoc.Header.DescontoCabecalho = 0
        MyDoc.Header.TipoDocumento = sTpDocumento
        MyDoc.Header.Serie = sSerieDoc
        MyDoc.Header.Sector = sSetorDoc
        MyDoc.Header.Finaliza = False
        MyDoc.Header.NumeracaoExterna = False
        MyDoc.Header.NossoNoDocumento = 0           ' zero ==> gerado automáticamente
        MyDoc.Header.Origem = brileVex.BaseXGCOApi.NextOrigemDocumento.OutroModulo
        MyDoc.Header.TipoPreco = iTipoPreco
        ' Unit prices are given without VAT.
        MyDoc.Header.IVAIncluido = 0
        MyDoc.Header.RegimeIva = sRegimeIva

        ' Without sData the date comes from dtp_PrData. Grava_VB and Grava_VD pass each row's own
        ' date.
        If sData = "" Then sData = dtp_PrData.Value.ToString("dd-MM-yyyy")
        MyDoc.Header.Data = sData
        ' The accounting movement generated here is what Grava_VB later reads with LerMovCTB.
        MyDoc.Header.GeraMovContabilistico = True
        MyDoc.Header.Imprime = False
        MyDoc.Header.Observacoes = sObs
        MyDoc.Header.Processo = sProcesso
        MyDoc.Header.VossoNoDocumento = sVnum

        ' Morada de descarga (cliente da versão A)
        If sQual = "S" Then
            ' Only exit documents get the unloading address fields.
            MyDoc.Header.MoradaDescarga = sMoradaDescarga
            MyDoc.Header.LocalDescarga = sLocalDescarga
            MyDoc.Header.CodigoPostalDescarga = scdPostalDescarga
            MyDoc.Header.PaisDescarga = sPaisDescarga
        End If

        ' The loading date is today and the loading time is now plus 30 minutes, so a call at
        ' 14:45 records 15:15.
        MyDoc.Header.DataCarga = Date.Now.ToString("dd-MM-yyyy")
        MyDoc.Header.HoraCarga = Format(DateAdd("n", 30, Now), "HH:mm")

        '----------------------------------
        '     LINHAS DO DOCUMENTO
        '----------------------------------
        For i As Short = 1 To CShort(UBound(sArtigos))
            ' Lines run from index 1 to UBound(sArtigos). Every other line array, and dTaxaIva
            ' when given, must reach that index too.
            Dim l As New brileVex.IsiDocComLine

            l.TipoDeLinha = iTipoLinha(i)
            l.Artigo = sArtigos(i)
            l.Quantidade = dQtd(i)
            l.PrecoUnitario = dPrUnit(i)
            l.Armazem = sArm(i)
            l.Desconto = sDesconto(i)
            l.TaxaDesconto = dDesconto(i)
            l.Factor = 1
            ' Without dTaxaIva the line uses the default rate. With it, dTaxaIva(i) is used as
            ' given, 0 included.
            If dTaxaIva Is Nothing Then
                l.UseDefaultTaxaIva = True
            Else
                l.TaxaIva = dTaxaIva(i)
            End If
            l.UseDefaultUnidade = True
            l.Descricao = sDescr(i)
            ' LinhaDeContagem carries the array index of the line.
            l.LinhaDeContagem = i

            MyDoc.Lines.Add(l)
        Next i

        ' A new DocumentoComercial over mApiXGCO is made for each call and kept in mDocCom.
        mDocCom = New brileVex.DocumentoComercial(mApiXGCO)

        EndResult = mDocCom.InsertFromIsiDoc(MyDoc, Nothing)

        If EndResult.Tipo = evbeVia.Result.EnumResultType.Sucesso Then

            ' The header was sent with number 0, and the insert fills in the number read here.
            lNumeroFinal = MyDoc.Header.NossoNoDocumento

            ' The document line each array line went into (the measures and RAL are kept by it).
            ReDim iNrLinha(UBound(sArtigos))
            For i As Short = 1 To CShort(UBound(sArtigos))
                iNrLinha(i) = CShort(MyDoc.Lines(i - 1).NumeroDaLinhaIns)
            Next

        Else
            ' Callers detect a failure by lNumeroFinal keeping the value they set, which is 0 in
            ' every Grava routine.
            MsgBox(EndResult.Mensagem.ToString, MsgBoxStyle.Critical, "Importar Doc 100c")
        End If

    End Sub

#End Region

#End Region

End Class
