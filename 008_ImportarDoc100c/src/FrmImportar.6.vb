Imports System.Data.OleDb
Imports Syncfusion
Imports Syncfusion.Grouping


Partial Public Class FrmImportar
    Inherits System.Windows.Forms.Form

#Region "Preenche Excel"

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
        iIndex = -1

        ' bTudoOk is reset for each fill, and any blocking error on any row turns it False for the
        ' whole batch.
        bTudoOk = True

        For Each dr In dtExcel.Rows

            iIndex += 1
            ' iIndex starts at -1, so this test holds for every row and the first row of dtExcel
            ' is processed too, unlike PreencheExcel_VE.
            If iIndex >= 0 Then
                If Not IsDBNull(dr.Item(0)) And dr.Item(0) > "" Then

                    ' Rows for which VerificaExclusao returns True on the NIF column are left out
                    ' of myExcel.
                    If Not VerificaExclusao(dr.Item(4)) Then

                        drNew = myExcel.NewRow

                        ' Summary invoices and delivery notes are skipped entirely and produce no
                        ' row and no error.
                        If UCase(dr.Item(9)) = "FACTURA RESUMO" Or UCase(dr.Item(9)) = "GUIA DE REMESSA" Then
                            Continue For
                        End If

                        ' Existe codes are "0" for no problem, "1" for a supplier problem and "2"
                        ' for a document number problem. A later check overwrites the code, while
                        ' sErro keeps every message.
                        sExiste = CStr(0)
                        sErro = ""
                        bExist = False

                        'Data
                        If Mid(dr.Item(5), 8, 1) <> "-" Then
                            drNew("Data") = dr.Item(5)
                        Else
                            drNew("Data") = Mid(dr.Item(5), 9, 2) & "-" & Mid(dr.Item(5), 6, 2) & "-" & Mid(dr.Item(5), 1, 4)
                        End If

                        'NIF
                        drNew("NIF") = dr.Item(4)

                        'Fornecedor
                        dtAux = oDados.LerForn_NIF(dr.Item(4).ToString)
                        If dtAux.Rows.Count > 0 Then

                            ' An inactive or missing supplier falls back to the spreadsheet's
                            ' supplier column (2) and leaves NomeFornec empty. That raw value is
                            ' then used as the supplier in the duplicate lookup.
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
                            bTudoOk = False
                            sExiste = CStr(1)
                            sErro = sErro & "Fornecedor não existente!"
                            drNew("Fornec") = dr.Item(2)
                        End If

                        'Nº Doc
                        drNew("VNumero") = dr.Item(10)

                        drNew("Origem") = dr.Item(8)

                        'Bases
                        If Val(dr.Item(12)) > 0 Then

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

                        drNew("Doc") = dr.Item(9)

                        ' Only "FACTURA" maps to sDocs(1). Every other remaining type, in any
                        ' letter case, is checked against sDocs(2).
                        Select Case UCase(dr.Item(9))

                            Case "FACTURA"
                                sDoc = sDocs(1)

                            Case Else
                                sDoc = sDocs(2)

                        End Select


                        'verificar se já está lançado
                        If Len(Trim(dr.Item(10))) > 0 Then

                            ' Numbers longer than 32 characters are rejected and block the whole
                            ' import through bTudoOk.
                            If Len(dr.Item(10)) <= 32 Then

                                dtAux = oDados.LerDocumento_Importar(sDoc, drNew("Fornec"), dr.Item(10), CShort(Mid(drNew("Data"), 7, 4)))
                                If dtAux.Rows.Count > 0 Then
                                    ' A duplicate is flagged with code 2 and a message, but
                                    ' bTudoOk is left as it is.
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
                            bTudoOk = False
                            sExiste = CStr(2)
                            sErro = sErro & "VNumero deve ser preenchido!"

                            drNew("VNumero") = dr.Item(10)

                        End If


                        'mensagens de erro
                        drNew("Erro") = sErro
                        ' The DataTable looks up column names without regard to case when there is
                        ' no exact match, so this writes the "Existe" column.
                        drNew("EXISTE") = sExiste


                        myExcel.Rows.Add(drNew)

                    End If
                End If
            End If

        Next

    End Sub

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
            ' The first row of dtExcel is skipped, and data starts at the second row.
            If iIndex > 0 Then

                drNew = myExcel.NewRow

                ' Rows with an empty article code are skipped, and the new row is created but
                ' never added.
                If Not IsDBNull(dr.Item(0)) Then

                    sExiste = CStr(0)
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

                        drNew("Descr") = dtAux.Rows(0)("Nome")
                        ' Unit cost is stock value divided by available stock, rounded to 4
                        ' places, so a value of 100 over 3 units gives 33.3333. A zero in either
                        ' field gives 0 and avoids dividing by zero.
                        If dtAux.Rows(0)("StDisp") = 0 Or dtAux.Rows(0)("VlrExist") = 0 Then
                            drNew("PrUnit") = 0
                        Else
                            drNew("PrUnit") = Math.Round(dtAux.Rows(0)("VlrExist") / dtAux.Rows(0)("StDisp"), 4)
                        End If
                    Else
                        bTudoOk = False
                        sExiste = CStr(1)
                        sErro = sErro & "Artigo não existente,"
                        drNew("Descr") = ""
                    End If


                    'Quantidade verificação
                    dtAux = oDados.LerArtArm(dr.Item(0), sArm_Or_E)

                    ' An article with no record in warehouse sArm_Or_E is treated as having
                    ' insufficient stock.
                    If dtAux.Rows.Count > 0 Then
                        If RotinasBase.TransformaEmDecimal(dtAux.Rows(0)("Existenc")) < dr.Item(1) Then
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
                    drNew("Qtd") = dr.Item(1)

                    'mensagens de erro
                    drNew("Erro") = sErro
                    drNew("EXISTE") = sExiste

                    myExcel.Rows.Add(drNew)

                End If
            End If
        Next

    End Sub

#End Region

#Region "cria tabela excel"

    ''' <summary>
    ''' The column names here must match the names Grava_VA reads through GetValue.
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

        myExcel.Columns.Add("IVA", System.Type.GetType("System.Decimal"))


    End Sub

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

    Sub CriaExcelFinal_VB()


        'cria excel
        myExcelFinal = New DataTable

        myExcelFinal.Columns.Add("DocOriginal", System.Type.GetType("System.String"))
        myExcelFinal.Columns.Add("Mensagem", System.Type.GetType("System.String"))
    End Sub

#End Region

#Region "FUNCOES GRAVAÇÃO"

    Private Sub BtConf_Click(sender As Object, e As EventArgs) Handles BtConf.Click

        ' Nothing is asked or written unless TestaParametros returns True.
        If TestaParametros() Then

            Dim sMsg As String

            sMsg = "Vai proceder à gravação da informação." & vbNewLine
            sMsg += "Pretende continuar?"

            ' No is the default button, so pressing Enter cancels.
            If MsgBox(sMsg, vbQuestion + vbYesNo + vbDefaultButton2, "Importar Doc 100c") = vbNo Then Exit Sub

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
            If sVersaoAPP = "A" Or sVersaoAPP = "C" Or sVersaoAPP = "E" Then
                MsgBox("Operação concluída!", vbInformation + vbOKOnly, "Importar Doc 100c")

                btCancGerar_Click(sender, e)

            End If


        End If

    End Sub

#Region "Grava VA"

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

        iMaxRec = ((Grid.Table.Records.Count) - 1)
        iNrLn = 0

        bPT = False

        For i = 0 To iMaxRec

            oLinha = Grid.Table.Records(i)

            ' The arrays are filled from index 1, and index 0 stays unused. Because the counters
            ' are Short, more than 32767 grid records overflow.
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

            ' The first non-empty VNumero and Obs are kept for the whole document.
            If sVNumero = "" Then sVNumero = CType(oLinha.GetValue("VNumero"), String)
            If sObs = "" Then sObs = CType(oLinha.GetValue("Obs"), String)

        Next

        'Documento Encomenda Produção
        CriaDOC("E", 3, sSetor, sSetor, sTpDocEP, sSerieEP, lNumdoc, aArtigo, aDescr, aQtd, aPreco, aArm, aMarc, aDim, aLote, "", sVNumero, aNrDim, "", 2)

        ' The sales document is only created after the production order succeeds, and a zero
        ' lNumdoc counts as failure. If the sales document fails, the production order already
        ' created is not undone here.
        If lNumdoc > 0 Then

            'Documento SPD
            lNumdoc = 0
            CriaDOC("S", 2, sCliente, sSetor, sTpDoc, sSerie, lNumdoc, aArtigo, aDescr, aQtd, aPreco, aArm, aMarc, aDim, aLote, "", sVNumero, aNrDim, sObs, 1)

            If lNumdoc > 0 Then

                'Medidas
                GravaMedidas(sTpDoc, "0", lNumdoc, aArtigo, aComp, aLarg, aProf, aNrDim)

                'Extensão RAL
                GravaExtensaoRAL(sTpDoc, "0", lNumdoc, aRals, aNrDim)

                MsgBox("Operação concluída!" & vbNewLine & "Foi gerado o documento " & sTpDoc & "/" & sSerie & "/" & lNumdoc, vbInformation + vbOKOnly, "Importar Doc 100c")

            Else
                MsgBox("Operação abortada!", vbInformation + vbOKOnly, "Importar Doc 100c")
            End If

        Else
            MsgBox("Operação abortada!", vbInformation + vbOKOnly, "Importar Doc 100c")
        End If

    End Sub




#End Region

#End Region

End Class
