' Turns the marked rows of the purchase-help grid into supplier order documents, and opens item
' detail when a cell is double-clicked. GravaEncomendas_Nova and GravaEncomendas_Nova_VC each copy
' qualifying filtered grid records into a DataTable that BuildDataTable or BuildDataTable_VC
' creates. They sort that table by supplier, then walk it, gathering one supplier's lines into
' parallel 1-based arrays that CriaDOC turns into one document. Each created document's reference
' is collected and its delivery date is passed to oDados.MartelaDataEntrega. All references are
' shown in one message at the end. The double-click handler maps the clicked column to a detail
' type and opens FrmDetalhe modally for that row's item.
Imports isi.Kernel.Types.TipoBasicoEnum
Imports isi.Kernel.DSO.Foundation
Imports isi.Kernel.Types
Imports isi.Kernel.Runtime
Imports isi.Kernel.Collections
Imports isi.Kernel.Exceptions
Imports isi.Kernel.Helper
Imports isi.Kernel.Components
Imports isi.Kernel.IO.Foundation
Imports isi
Imports Syncfusion.Grouping
Imports Syncfusion.Windows.Forms.Grid
Imports Syncfusion.Windows.Forms.Grid.Grouping
Imports Syncfusion.GridHelperClasses.Windows
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports Geral.clsGeral
Partial Public Class FrmAjuda

    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Creates one order document per supplier from filtered rows that have GeraENF set, a
    ''' non-empty supplier and QtdEnc above 0, using Dtp_DataEnc as the order date and Dtp_DataPrev
    ''' as the delivery date. Example: sorted rows for suppliers A, A, B call CriaDOC with A's two
    ''' lines when B is reached, then call it with B's one line after the loop.
    ''' </summary>
    Public Sub GravaEncomendas_Nova()

        Dim mydt As New DataTable

        Dim sFornec As String
        ' Sentinel meaning no supplier has been seen yet, so the first row starts a batch instead
        ' of closing one.
        sFornec = "&&$$"
        Dim iArt As Short
        iArt = 0

        Dim iLoop As Short
        ' The line arrays are parallel and 1-based: index 0 is never filled, and iArt is both the
        ' last used index and the number of lines in the current batch.
        Dim sArtigos() As String
        Dim dQuant() As Decimal
        Dim dPreco() As Decimal
        Dim sDesc() As String
        Dim sArms() As String
        Dim iCondE() As Short
        Dim lDocumento As Long

        Dim sSerieFinal As String = ""

        ' Slot 0 stays empty, so a UBound above 0 at the end means at least one document was
        ' recorded.
        Dim sEncomendas(0) As String
        Dim sTexto As String
        sTexto = "Foram gerados os seguintes documentos:" + vbCrLf

        ReDim sArtigos(0)
        ReDim dQuant(0)
        ReDim dPreco(0)
        ReDim sDesc(0)
        ReDim sArms(0)
        ReDim iCondE(0)

        Dim sDescValor(0) As Decimal


        ' Starts at -1 so that the first increment sets the progress bar to 0.
        Dim _cont As Long = -1

        Call BuildDataTable(mydt)

        Dim objRecord As Record

        ' Only filtered records are read, so rows hidden by the grid filter never become order
        ' lines.
        For iLoop = 0 To Grid.Table.FilteredRecords.Count - 1
            objRecord = Grid.Table.FilteredRecords(iLoop)

            ' The supplier test is a string comparison against the empty string, so it passes for
            ' any non-empty supplier.
            If objRecord.GetValue("GeraENF") = True And objRecord.GetValue("Fornecedor") > "" And objRecord.GetValue("QtdEnc") > 0 Then
                Dim sNewRow As DataRow = mydt.NewRow
                sNewRow("Fornec") = objRecord.GetValue("Fornecedor")
                sNewRow("Artigo") = objRecord.GetValue("Codigo")
                sNewRow("Descr") = objRecord.GetValue("Nome")
                sNewRow("Quant") = objRecord.GetValue("QtdEnc")
                sNewRow("PrUnit") = objRecord.GetValue("PrUnit")

                mydt.Rows.Add(sNewRow)
            End If

        Next

        ' Sorting by Fornec makes each supplier's rows contiguous. The grouping below only
        ' compares each row with the previous supplier, so without this sort a supplier spread
        ' across the table would get several documents. ToTable gives the sorted copy that is
        ' walked.
        Dim dataView As New DataView(mydt)
        dataView = mydt.DefaultView
        dataView.Sort = "Fornec"

        Dim ordered As DataTable = dataView.ToTable()

        PB.Minimum = 0
        ' The maximum is the row count while the values run from 0 to count minus 1.
        PB.Maximum = ordered.Rows.Count
        PB.Visible = True

        For Each r As DataRow In ordered.Rows
            _cont += 1
            PB.Value = _cont

            ' A change of supplier closes the previous supplier's batch: its lines go to CriaDOC
            ' before the current row starts a new batch. The sentinel test stops the first row
            ' from sending an empty batch.
            If r.Item("Fornec") <> sFornec And sFornec <> "&&$$" Then
                Call CriaDOC("E", 1, sFornec, sSetorENF, "", sTpdocENF, sSerieENF, lDocumento, sSerieFinal, sArtigos, sDesc, dQuant, dPreco, sArms, iCondE, sDescValor, 2, 0, Dtp_DataEnc.Value)
                ' Only a positive number counts as a created document; otherwise nothing is
                ' recorded, dated or extended, and the batch is still discarded below.
                If lDocumento > 0 Then

                    ReDim Preserve sEncomendas(UBound(sEncomendas) + 1)
                    ' Reference is document type, order year, sSerieFinal and number. The year comes
                    ' from the order date, not the delivery date.
                    sEncomendas(UBound(sEncomendas)) = sTpdocENF & "/" & Year(Dtp_DataEnc.Value) & "/" & sSerieFinal & "/" & lDocumento

                    ' Passes the document key and the delivery date from Dtp_DataPrev to
                    ' oDados.MartelaDataEntrega.
                    oDados.MartelaDataEntrega(sTpdocENF, Year(Dtp_DataEnc.Value), sSerieFinal, lDocumento, Dtp_DataPrev.Value)

                    ' AtualizaExtensao is called only when sVersaoAPP is "D".
                    If sVersaoAPP = "D" Then

                        Call AtualizaExtensao(sTpdocENF, Year(Dtp_DataEnc.Value), sSerieFinal, lDocumento)
                    End If

                End If
                ReDim sArtigos(0)
                ReDim dQuant(0)
                ReDim dPreco(0)
                ReDim sDesc(0)
                ReDim sArms(0)
                ReDim iCondE(0)
                ReDim sDescValor(0)

                iArt = 1

                ReDim Preserve sArtigos(iArt)
                ReDim Preserve sDesc(iArt)
                ReDim Preserve dQuant(iArt)
                ReDim Preserve dPreco(iArt)
                ReDim Preserve sArms(iArt)
                ReDim Preserve iCondE(iArt)
                ReDim Preserve sDescValor(iArt)

                sArtigos(iArt) = r.Item("Artigo")
                dQuant(iArt) = r.Item("Quant")
                dPreco(iArt) = r.Item("PrUnit")
                ' Every line takes the warehouse typed in Tb_Arm, not a value from the row.
                sArms(iArt) = Tb_Arm.Text
                sDesc(iArt) = r.Item("Descr")
                iCondE(iArt) = 1
                ' The per-line discount is always 0 in this method.
                sDescValor(iArt) = 0

                sFornec = r.Item("Fornec")


            Else

                ' Same supplier, or the first row: the line is appended at the next index. ReDim
                ' Preserve grows each array by one element and keeps the earlier lines.
                iArt = iArt + 1


                ReDim Preserve sArtigos(iArt)
                ReDim Preserve sDesc(iArt)
                ReDim Preserve dQuant(iArt)
                ReDim Preserve dPreco(iArt)
                ReDim Preserve sArms(iArt)
                ReDim Preserve iCondE(iArt)
                ReDim Preserve sDescValor(iArt)


                sArtigos(iArt) = r.Item("Artigo")
                dQuant(iArt) = r.Item("Quant")
                dPreco(iArt) = r.Item("PrUnit")
                sArms(iArt) = Tb_Arm.Text
                sDesc(iArt) = r.Item("Descr")
                iCondE(iArt) = 1
                sDescValor(iArt) = 0


                sFornec = r.Item("Fornec")

            End If

        Next

        ' Sends the last supplier's batch, which the loop never closes because no later row
        ' changes the supplier. iArt is still 0 only if no row qualified.
        If iArt > 0 Then
            Call CriaDOC("E", 1, sFornec, sSetorENF, "", sTpdocENF, sSerieENF, lDocumento, sSerieFinal, sArtigos, sDesc, dQuant, dPreco, sArms, iCondE, sDescValor, 2, 0, Dtp_DataEnc.Value)
            If lDocumento > 0 Then

                ReDim Preserve sEncomendas(UBound(sEncomendas) + 1)
                sEncomendas(UBound(sEncomendas)) = sTpdocENF & "/" & Year(Dtp_DataEnc.Value) & "/" & sSerieFinal & "/" & lDocumento

                oDados.MartelaDataEntrega(sTpdocENF, Year(Dtp_DataEnc.Value), sSerieFinal, lDocumento, Dtp_DataPrev.Value)

                If sVersaoAPP = "D" Then
                    Call AtualizaExtensao(sTpdocENF, Year(Dtp_DataEnc.Value), sSerieFinal, lDocumento)
                End If
            End If

        End If

        PB.Visible = False

        ' References are listed from index 1 upward, because slot 0 is empty.
        If UBound(sEncomendas) > 0 Then
            For iLoop = 1 To UBound(sEncomendas)
                sTexto = sTexto & sEncomendas(iLoop) + vbCrLf
            Next

            MsgBox(sTexto, vbInformation + vbOKOnly, "Ajuda à Compra")

        Else

            MsgBox("Não foram gerados documentos!", MsgBoxStyle.Information, "Ajuda à Compra")

        End If
    End Sub
    ''' <summary>
    ''' Uses the same grouping as GravaEncomendas_Nova but runs it twice. Round 0 takes QtdCalc_1
    ''' and the delivery date dtp_Enc_1; round 1 takes QtdCalc_2 and Dtp_Enc_2. Each line carries
    ''' the grid's Desconto. A supplier with quantities in both rounds gets two documents, each with
    ''' its own round's delivery date. All references go into one final message.
    ''' </summary>
    Public Sub GravaEncomendas_Nova_VC()

        Dim mydt As New DataTable

        Dim sFornec As String
        sFornec = "&&$$"
        Dim iArt As Short
        iArt = 0

        Dim iLoop As Short
        Dim sArtigos() As String
        Dim dQuant() As Decimal
        Dim dPreco() As Decimal
        Dim sDesc() As String
        Dim sArms() As String
        Dim iCondE() As Short
        Dim dDescon() As Decimal
        Dim lDocumento As Long

        Dim sSerieFinal As String = ""

        Dim sTexto As String
        sTexto = "Foram gerados os seguintes documentos:" + vbCrLf

        ReDim sArtigos(0)
        ReDim dQuant(0)
        ReDim dPreco(0)
        ReDim sDesc(0)
        ReDim sArms(0)
        ReDim iCondE(0)
        ReDim dDescon(0)

        ' Declared outside the round loop so that references from both rounds add up in one list.
        Dim sEncomendas(0) As String


        ' Not reset between rounds, so the progress count carries on from round 0 into round 1.
        Dim _cont As Long = -1

        Dim iRonda As Short = 0

        Dim dQtdCalc As Decimal

        Dim dDataEntrega As Date


        ' iRonda values 0 and 1 give exactly two passes.
        Do While iRonda <= 1

            ' Each round starts with empty batches and the sentinel again, so no lines from round
            ' 0 leak into round 1.
            ReDim sArtigos(0)
            ReDim dQuant(0)
            ReDim dPreco(0)
            ReDim sDesc(0)
            ReDim sArms(0)
            ReDim iCondE(0)
            ReDim dDescon(0)
            sFornec = "&&$$"
            iArt = 0

            ' Because the parameter is ByRef, mydt is replaced with a fresh table, so the rows
            ' added in round 0 are gone before round 1 fills it.
            Call BuildDataTable_VC(mydt)

            Dim objRecord As Record

            For iLoop = 0 To Grid.Table.FilteredRecords.Count - 1
                objRecord = Grid.Table.FilteredRecords(iLoop)

                If iRonda = 0 Then
                    ' The round picks the quantity column, and that value takes the place of
                    ' QtdEnc in both the filter and the Quant field.
                    dQtdCalc = objRecord.GetValue("QtdCalc_1")
                Else
                    dQtdCalc = objRecord.GetValue("QtdCalc_2")
                End If


                If objRecord.GetValue("GeraENF") = True And objRecord.GetValue("Fornecedor") > "" And dQtdCalc > 0 Then
                    Dim sNewRow As DataRow = mydt.NewRow
                    sNewRow("Fornec") = objRecord.GetValue("Fornecedor")
                    sNewRow("Artigo") = objRecord.GetValue("Codigo")
                    sNewRow("Descr") = objRecord.GetValue("Nome")
                    sNewRow("Quant") = dQtdCalc
                    sNewRow("PrUnit") = objRecord.GetValue("PrUnit")
                    sNewRow("Desconto") = objRecord.GetValue("Desconto")

                    mydt.Rows.Add(sNewRow)
                End If

            Next

            If iRonda = 0 Then
                dDataEntrega = dtp_Enc_1.Value
            Else
                dDataEntrega = Dtp_Enc_2.Value
            End If

            Dim dataView As New DataView(mydt)
            dataView = mydt.DefaultView
            dataView.Sort = "Fornec"

            Dim ordered As DataTable = dataView.ToTable()

            PB.Minimum = 0
            ' The maximum is twice this round's row count because _cont keeps counting from the
            ' earlier round.
            PB.Maximum = ordered.Rows.Count * 2
            PB.Visible = True

            For Each r As DataRow In ordered.Rows
                _cont += 1
                ' The value is clamped to the maximum. Example: round 0 with 5 rows leaves _cont
                ' at 4; round 1 with 1 row sets the maximum to 2, and _cont 5 is clamped to 2.
                PB.Value = CInt(Math.Min(_cont, PB.Maximum))

                If r.Item("Fornec") <> sFornec And sFornec <> "&&$$" Then
                    ' The order date is always Dtp_DataEnc; only the delivery date changes between
                    ' rounds.
                    Call CriaDOC("E", 1, sFornec, sSetorENF, "", sTpdocENF, sSerieENF, lDocumento, sSerieFinal, sArtigos, sDesc, dQuant, dPreco, sArms, iCondE, dDescon, 2, 0, Dtp_DataEnc.Value)
                    If lDocumento > 0 Then

                        ReDim Preserve sEncomendas(UBound(sEncomendas) + 1)
                        sEncomendas(UBound(sEncomendas)) = sTpdocENF & "/" & Year(Dtp_DataEnc.Value) & "/" & sSerieFinal & "/" & lDocumento

                        ' Uses the delivery date chosen for the current round.
                        oDados.MartelaDataEntrega(sTpdocENF, Year(Dtp_DataEnc.Value), sSerieFinal, lDocumento, dDataEntrega)

                    End If
                    ReDim sArtigos(0)
                    ReDim dQuant(0)
                    ReDim dPreco(0)
                    ReDim sDesc(0)
                    ReDim sArms(0)
                    ReDim iCondE(0)
                    ReDim dDescon(0)

                    iArt = 1

                    ReDim Preserve sArtigos(iArt)
                    ReDim Preserve sDesc(iArt)
                    ReDim Preserve dQuant(iArt)
                    ReDim Preserve dPreco(iArt)
                    ReDim Preserve sArms(iArt)
                    ReDim Preserve iCondE(iArt)
                    ReDim Preserve dDescon(iArt)

                    sArtigos(iArt) = r.Item("Artigo")
                    dQuant(iArt) = r.Item("Quant")
                    dPreco(iArt) = r.Item("PrUnit")
                    sArms(iArt) = Tb_Arm.Text
                    sDesc(iArt) = r.Item("Descr")
                    iCondE(iArt) = 1
                    ' The discount comes from the grid row, unlike the zeros set in
                    ' GravaEncomendas_Nova.
                    dDescon(iArt) = r.Item("Desconto")

                    sFornec = r.Item("Fornec")


                Else

                    iArt = iArt + 1


                    ReDim Preserve sArtigos(iArt)
                    ReDim Preserve sDesc(iArt)
                    ReDim Preserve dQuant(iArt)
                    ReDim Preserve dPreco(iArt)
                    ReDim Preserve sArms(iArt)
                    ReDim Preserve iCondE(iArt)
                    ReDim Preserve dDescon(iArt)


                    sArtigos(iArt) = r.Item("Artigo")
                    dQuant(iArt) = r.Item("Quant")
                    dPreco(iArt) = r.Item("PrUnit")
                    sArms(iArt) = Tb_Arm.Text
                    sDesc(iArt) = r.Item("Descr")
                    iCondE(iArt) = 1
                    dDescon(iArt) = r.Item("Desconto")


                    sFornec = r.Item("Fornec")

                End If

            Next

            ' Sends this round's last supplier batch, the same way as in GravaEncomendas_Nova.
            If iArt > 0 Then
                Call CriaDOC("E", 1, sFornec, sSetorENF, "", sTpdocENF, sSerieENF, lDocumento, sSerieFinal, sArtigos, sDesc, dQuant, dPreco, sArms, iCondE, dDescon, 2, 0, Dtp_DataEnc.Value)
                If lDocumento > 0 Then

                    ReDim Preserve sEncomendas(UBound(sEncomendas) + 1)
                    sEncomendas(UBound(sEncomendas)) = sTpdocENF & "/" & Year(Dtp_DataEnc.Value) & "/" & sSerieFinal & "/" & lDocumento

                    oDados.MartelaDataEntrega(sTpdocENF, Year(Dtp_DataEnc.Value), sSerieFinal, lDocumento, dDataEntrega)

                End If
            End If

            PB.Visible = False

            ' The round's documents are already recorded before iRonda moves on.
            iRonda += 1
        Loop

        If UBound(sEncomendas) > 0 Then
            For iLoop = 1 To UBound(sEncomendas)
                sTexto = sTexto & sEncomendas(iLoop) + vbCrLf
            Next

            MsgBox(sTexto, vbInformation + vbOKOnly, "Ajuda à Compra")

        Else

            MsgBox("Não foram gerados documentos!", MsgBoxStyle.Information, "Ajuda à Compra")

        End If
    End Sub

    ''' <summary>
    ''' Creates a new table, and ByRef makes the caller's variable point to it. Its column names
    ''' must match the keys used by sNewRow and r.Item in GravaEncomendas_Nova.
    ''' </summary>
    Sub BuildDataTable(ByRef mydt As DataTable)

        mydt = New DataTable

        mydt.Columns.Add("Fornec", GetType(String))
        mydt.Columns.Add("Artigo", GetType(String))
        mydt.Columns.Add("Descr", GetType(String))
        mydt.Columns.Add("Quant", GetType(Decimal))
        mydt.Columns.Add("PrUnit", GetType(Decimal))
        mydt.Columns.Add("Armazem", GetType(String))

    End Sub

    ''' <summary>
    ''' Same columns as BuildDataTable plus a decimal Desconto column, which GravaEncomendas_Nova_VC
    ''' fills and reads.
    ''' </summary>
    Sub BuildDataTable_VC(ByRef mydt As DataTable)

        mydt = New DataTable

        mydt.Columns.Add("Fornec", GetType(String))
        mydt.Columns.Add("Artigo", GetType(String))
        mydt.Columns.Add("Descr", GetType(String))
        mydt.Columns.Add("Quant", GetType(Decimal))
        mydt.Columns.Add("PrUnit", GetType(Decimal))
        mydt.Columns.Add("Desconto", GetType(Decimal))
        mydt.Columns.Add("Armazem", GetType(String))

    End Sub

    ''' <summary>
    ''' Opens FrmDetalhe modally for the item in the double-clicked row. It passes a detail type
    ''' chosen by column, the period from dtp_PrData to dtp_UltData as yyyy-MM-dd strings, the
    ''' Tb_Arm warehouse, sBDHistorica and sVersaoAPP.
    ''' </summary>
    Private Sub Grid_TableControlCurrentCellControlDoubleClick(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.Grouping.GridTableControlControlEventArgs) Handles Grid.TableControlCurrentCellControlDoubleClick

        Dim iLinha As Short
        Dim sArtigo As String
        Dim sNome As String
        Dim iTipo As Short

        iLinha = CType(e.TableControl.CurrentCell.RowIndex, Short)

        Dim sDataI As String = Format(dtp_PrData.Value, "yyyy-MM-dd")
        Dim sDataF As String = Format(dtp_UltData.Value, "yyyy-MM-dd")

        ' The column index minus one points into VisibleColumns, and the name is upper-cased, so
        ' matching ignores case.
        Select Case UCase(e.TableControl.TableDescriptor.VisibleColumns.Item(e.TableControl.CurrentCell.ColIndex - 1).Name)
            Case "ENC"

                iTipo = 1

            Case "ENF"
                iTipo = 2

            Case "VENDASPERIODO"
                iTipo = 3

            Case "COMPRASPERIODO"
                iTipo = 4

            Case "VENDASANO"
                iTipo = 5

            Case "COMPRASANO"
                iTipo = 6

            Case "STDISP"
                iTipo = 8

            Case "STKTOTAL"
                iTipo = 7

            ' ENCR (RCL documents) and ENCS (ESS documents) each open their own detail type. Any
            ' other column gives 0, and then no detail opens.
            Case "ENCR"
                iTipo = 9

            Case "ENCS"
                iTipo = 12

            Case "VENDASANO_1"
                iTipo = 10

            Case "VENDASANO_2"
                iTipo = 11

            Case Else
                iTipo = 0

        End Select

        If iTipo > 0 Then

            ' The item code is read from model column 1 of the clicked row. The name column
            ' depends on the version: column 3 for "E", column 4 for "F" and column 2 otherwise.
            sArtigo = CType(e.TableControl.Table.TableModel(iLinha, 1), Syncfusion.Windows.Forms.Grid.GridStyleInfo).CellValue.ToString
            If sVersaoAPP = "E" Then
                sNome = CType(e.TableControl.Table.TableModel(iLinha, 3), Syncfusion.Windows.Forms.Grid.GridStyleInfo).CellValue.ToString
            ElseIf sVersaoAPP = "F" Then
                sNome = CType(e.TableControl.Table.TableModel(iLinha, 4), Syncfusion.Windows.Forms.Grid.GridStyleInfo).CellValue.ToString
            Else
                sNome = CType(e.TableControl.Table.TableModel(iLinha, 2), Syncfusion.Windows.Forms.Grid.GridStyleInfo).CellValue.ToString
            End If

            Dim frmD As New FrmDetalhe
            frmD.inArtigo = sArtigo
            frmD.inTipo = iTipo
            frmD.inNomeArtigo = sNome
            frmD.inDataI = sDataI
            frmD.inDataF = sDataF
            frmD.inArm = Tb_Arm.Text

            frmD.inHistorico = sBDHistorica
            frmD.inVersao = sVersaoAPP

            ' ShowDialog blocks, so the handler returns only after the detail form is closed.
            frmD.ShowDialog()
            frmD = Nothing
        End If

    End Sub

End Class
