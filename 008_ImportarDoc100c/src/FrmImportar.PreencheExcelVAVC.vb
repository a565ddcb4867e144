' Reads the rows of the loaded sheet dtExcel and builds matching rows in myExcel, checking each
' value against lookups done through oDados. PreencheExcel_VA, PreencheExcel_VB and
' PreencheExcel_VC each handle a different column layout. Each fill method sets the shared flag
' bTudoOk to True, and any invalid row clears it, so callers should read the flag after the call.
' Every checked row is added, with its messages in Erro and a status in EXISTE, so bad rows still
' show up. ActGrelhaFinal_VB binds the grid to myExcelFinal, which must contain the columns
' DocOriginal and Mensagem.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Syncfusion.XlsIO
Imports Syncfusion.Windows.Forms
Imports System.Data.SqlClient
Imports Syncfusion.Drawing
Imports Syncfusion.GridHelperClasses
Imports System.Runtime.InteropServices
Imports Syncfusion.Windows.Forms.Grid.Grouping
Imports Syncfusion.Windows.Forms.Grid
Imports System.Windows.Forms
Imports System.Data
Imports System.Data.OleDb
Imports System.Drawing

Partial Public Class FrmImportar
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Binds Grid to myExcelFinal and sets row selection, the filter bar and the two wide text
    ''' columns.
    ''' </summary>
    Sub ActGrelhaFinal_VB()
        With Grid
            ' Clearing the source first makes the next assignment a real change, even when
            ' myExcelFinal is the same table as before, so the grid binds again.
            .DataSource = Nothing

            .DataSource = myExcelFinal

            .TableOptions.AllowSelection = GridSelectionFlags.Row Or GridSelectionFlags.AlphaBlend
            .TableModel.Options.AlphaBlendSelectionColor = Color.BlueViolet
            .TopLevelGroupOptions.ShowCaption = False

            ' Wires the grid with the dynamic filter.
            LigaFiltroGrelha()

            ' Show the filter bar.
            .TopLevelGroupOptions.ShowFilterBar = True

            Dim column As GridColumnDescriptor
            For Each column In .TableDescriptor.Columns
                column.AllowFilter = True
            Next column

            ' Both columns are looked up by name, so myExcelFinal must have them; each gets the
            ' same width and left, middle alignment.
            .TableDescriptor.Columns("DocOriginal").Width = 630
            .TableDescriptor.Columns("DocOriginal").HeaderText = "Doc. Original"
            .TableDescriptor.Columns("DocOriginal").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("DocOriginal").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle

            .TableDescriptor.Columns("Mensagem").Width = 630
            .TableDescriptor.Columns("Mensagem").HeaderText = "Mensagem"
            .TableDescriptor.Columns("Mensagem").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Mensagem").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
        End With
    End Sub

    ''' <summary>
    ''' Checks rows with columns client, article, description, quantity, price, RAL, three
    ''' dimensions, VNumero and Obs.
    ''' </summary>
    Sub PreencheExcel_VA()

        Dim myRow As DataRow
        Dim dtReader As DataTable

        Dim Existe As Short = 1
        Dim sVnumero As String = ""
        Dim sErro As String = ""
        Dim sExiste As String

        Dim iLinha As Long = -1

        ' Starts the batch as valid; any failed check in the loop below clears it.
        bTudoOk = True

        For Each oRow As DataRow In dtExcel.Rows

            iLinha = iLinha + 1

            ' The row at index 0 is skipped, which treats the sheet's first row as a header.
            If iLinha > 0 Then
            Else
                Continue For
            End If

            myRow = myExcel.NewRow

            ' A row with an empty first cell is dropped with no message, while its new myRow is
            ' never added.
            If Not IsDBNull(oRow(0)) Then
            Else
                Continue For
            End If

            ' sExiste is a String, so these numeric assignments store "0" for a clean row and "1"
            ' for a row with an error.
            sExiste = 0
            sErro = ""

            ' When the client is found, its postal code, place, address and country go into
            ' form-level fields that each row overwrites, so after the loop they hold the last
            ' found client's data.
            dtReader = oDados.LerCliente(oRow(0).ToString)

            If dtReader.Rows.Count > 0 Then
                sExiste = 0
                scdPostalDescarga = dtReader.Rows(0).Item("CdPostal")
                sLocalDescarga = dtReader.Rows(0).Item("Local")
                sMoradaDescarga = dtReader.Rows(0).Item("Morada")
                sPaisDescarga = dtReader.Rows(0).Item("Pais")
            Else
                bTudoOk = False
                sExiste = 1
                ' Messages are appended with no separator, e.g. "Cliente não existente!Artigo não
                ' existente!".
                sErro = sErro & "Cliente não existente!"
            End If

            If Len(Trim(oRow(0).ToString)) > 15 Then
                bTudoOk = False
                sExiste = 1
                sErro = sErro & "Cliente errado!"
            End If

            ' A non-numeric quantity, price or dimension only adds a message; the value is still
            ' converted and stored below.
            If IsNumeric(oRow(3)) And IsNumeric(oRow(4)) Then
            Else
                bTudoOk = False
                sExiste = 1
                sErro = sErro & "Quant/Preço errado!"
            End If

            If IsNumeric(oRow(6)) And IsNumeric(oRow(7)) And IsNumeric(oRow(8)) Then
            Else
                bTudoOk = False
                sExiste = 1
                sErro = sErro & "Alguma das dimensões errada!"
            End If

            dtReader = oDados.LerArtigo(oRow(1).ToString)

            If dtReader.Rows.Count > 0 Then

            Else
                bTudoOk = False
                sExiste = 1
                sErro = sErro & "Artigo não existente!"
            End If

            If Len(Trim(oRow(1).ToString)) > 15 Then
                bTudoOk = False
                sExiste = 1
                sErro = sErro & "Artigo errado!"
            End If

            ' Text is trimmed and cut to the widths Mid allows: 15 for codes, 80 for the
            ' description, 20 for RAL and 32 for VNumero.
            myRow("Cliente") = Mid(Trim(oRow(0)), 1, 15)
            myRow("Artigo") = Mid(Trim(oRow(1)), 1, 15)
            myRow("Descr") = Mid(Trim(oRow(2).ToString), 1, 80)

            ' Dots become commas before conversion, so a cell holding "12.5" reaches
            ' TransformaEmDecimal as "12,5".
            myRow("Qtd") = TransformaEmDecimal(Replace(oRow(3).ToString, ".", ","))
            myRow("PrUnit") = TransformaEmDecimal(Replace(oRow(4).ToString, ".", ","))

            myRow("RAL") = Mid(Trim(oRow(5).ToString), 1, 20)

            myRow("Comp") = TransformaEmDecimal(Replace(oRow(6).ToString, ".", ","))
            myRow("Larg") = TransformaEmDecimal(Replace(oRow(7).ToString, ".", ","))
            myRow("Prof") = TransformaEmDecimal(Replace(oRow(8).ToString, ".", ","))

            myRow("Erro") = sErro
            myRow("EXISTE") = sExiste

            myRow("VNumero") = Mid(Trim(oRow(9).ToString), 1, 32)
            myRow("Obs") = (oRow(10).ToString)

            ' The row is added whether it has errors or not, so invalid rows show up with their
            ' Erro text.
            myExcel.Rows.Add(myRow)

        Next

    End Sub

    ''' <summary>
    ''' Checks rows with columns date, supplier, descriptor, price, document number, VAT regime,
    ''' budget heading, cost centre, costing and IVA.
    ''' </summary>
    Sub PreencheExcel_VB()

        Dim myRow As DataRow
        Dim dtReader As DataTable


        Dim Existe As Short = 1
        Dim sVnumero As String = ""
        Dim sErro As String = ""
        Dim sExiste As String

        Dim iLinha As Long = -1

        bTudoOk = True

        Dim vAAA, vMM, vDD As Short

        For Each oRow As DataRow In dtExcel.Rows

            iLinha = iLinha + 1

            If iLinha > 0 Then
            Else
                Continue For
            End If

            myRow = myExcel.NewRow

            If Not IsDBNull(oRow(0)) Then
            Else
                Continue For
            End If

            sExiste = 0
            sErro = ""

            ' The date is read by position as dd/mm/yyyy: "15/03/2023" gives year 2023, month 3,
            ' day 15.
            vAAA = TransformaEmInteiro(Mid(oRow(0), 7, 4))
            vMM = TransformaEmInteiro(Mid(oRow(0), 4, 2))
            vDD = TransformaEmInteiro(Mid(oRow(0), 1, 2))

            ' This range check does not match the day to the month, so "31/02/2023" passes here
            ' and is left to the IsDate check below.
            If vAAA >= 2020 And vMM > 0 And vMM <= 12 And vDD > 0 And vDD <= 31 Then
                myRow("Data") = Mid(oRow(0), 1, 10)
            Else
                bTudoOk = False
                sExiste = 1
                sErro = sErro & "Formato da Data errado!"
                myRow("Data") = oRow(0)
            End If

            ' This check runs even when the first one failed, so one bad date can add both
            ' messages.
            If IsDate(oRow(0)) Then
                myRow("Data") = Mid(oRow(0), 1, 10)
            Else
                bTudoOk = False
                sExiste = 1
                sErro = sErro & "Data errada!"
                myRow("Data") = oRow(0)
            End If

            'fornecedor
            dtReader = oDados.LerForn(oRow(1).ToString)

            ' A found supplier stores its code and name; otherwise the raw cell is kept so the
            ' user sees what was typed.
            If dtReader.Rows.Count > 0 Then
                myRow("Forn") = dtReader.Rows(0).Item("Codigo")
                myRow("NomeForn") = dtReader.Rows(0).Item("Nome")
            Else
                bTudoOk = False
                sExiste = 1
                sErro = sErro & "Fornecedor não existente!"
                myRow("Forn") = oRow(1)
                myRow("NomeForn") = ""
            End If

            If Len(Trim(oRow(1).ToString)) > 15 Then
                bTudoOk = False
                sExiste = 1
                sErro = sErro & "Fornecedor errado!"
            End If

            'Descritor
            dtReader = oDados.LerDescritor(oRow(2).ToString)

            If dtReader.Rows.Count > 0 Then
                myRow("Descritor") = Mid(Trim(oRow(2)), 1, 15)
                myRow("NomeDescr") = dtReader.Rows(0).Item("Nome")
            Else
                bTudoOk = False
                sExiste = 1
                sErro = sErro & "Descritor não existente!"
                myRow("Descritor") = oRow(2)
                myRow("NomeDescr") = ""
            End If

            ' A descriptor that is too long replaces the values set by a successful lookup with
            ' the raw cell and an empty name.
            If Len(Trim(oRow(2).ToString)) > 15 Then
                bTudoOk = False
                sExiste = 1
                sErro = sErro & "Descritor errado!"
                myRow("Descritor") = oRow(2)
                myRow("NomeDescr") = ""
            End If

            'PrUnit
            If TransformaEmDecimal(Replace(oRow(3).ToString, ".", ",")) > 0 Then
                If IsNumeric(oRow(3)) Then
                    myRow("PrUnit") = TransformaEmDecimal(Replace(oRow(3).ToString, ".", ","))
                Else
                    bTudoOk = False
                    sExiste = 1
                    sErro = sErro & "Preço errado!"
                End If
            Else
                bTudoOk = False
                sExiste = 1
                sErro = sErro & "Preço não preenchido!"
            End If

            ' Documento
            If Len(Trim(oRow(4).ToString)) > 0 Then
                ' The emptiness check trims, but this length check uses the raw cell, so
                ' surrounding spaces count toward the 32 characters.
                If Len(oRow(4)) <= 32 Then
                    ' Looks for an existing document with the selected type, the supplier code,
                    ' the number and the year parsed from the date. The supplier code is the raw
                    ' cell when the supplier was not found.
                    dtReader = oDados.LerDocumento_Importar(cb_Doc.SelectedItem, myRow.Item("Forn"), oRow(4), vAAA)
                    If dtReader.Rows.Count > 0 Then
                        bTudoOk = False
                        sExiste = 1
                        sErro = sErro & "Documento já imprtado!"
                        myRow("VNumero") = oRow(4)
                    Else
                        myRow("VNumero") = oRow(4)
                    End If
                Else
                    bTudoOk = False
                    sExiste = 1
                    sErro = sErro & "VNumero >32c!"
                    myRow("VNumero") = oRow(4)
                End If
            Else
                bTudoOk = False
                sExiste = 1
                sErro = sErro & "VNumero deve ser preenchido!"
                myRow("VNumero") = oRow(4)
            End If

            ' RgIva
            If Not IsDBNull(oRow(5)) Then
                dtReader = oDados.LerRegimeIva(oRow(5).ToString)
                If dtReader.Rows.Count > 0 Then
                    myRow("RgIva") = dtReader.Rows(0).Item("Codigo")
                Else
                    bTudoOk = False
                    sExiste = 1
                    sErro = sErro & "Regime Iva não existente!"
                    myRow("RgIva") = oRow(5)
                End If
            Else
                bTudoOk = False
                sExiste = 1
                sErro = sErro & "Regime Iva não existente!"
                myRow("RgIva") = ""
            End If

            ' RubOrc
            If Not IsDBNull(oRow(6)) Then
                dtReader = oDados.LerRubrica(oRow(6).ToString)
                If dtReader.Rows.Count > 0 Then
                    myRow("RubOrc") = dtReader.Rows(0).Item("Cod")
                Else
                    bTudoOk = False
                    sExiste = 1
                    sErro = sErro & "Rubrica não existente!"
                    myRow("RubOrc") = oRow(6)
                End If
            Else
                bTudoOk = False
                sExiste = 1
                sErro = sErro & "Rubrica não existente!"
                myRow("RubOrc") = oRow(6)
            End If

            ' CCusto
            If Not IsDBNull(oRow(7)) Then
                dtReader = oDados.LerCCusto(oRow(7).ToString)
                If dtReader.Rows.Count > 0 Then
                    myRow("CCusto") = dtReader.Rows(0).Item("Cod")
                Else
                    bTudoOk = False
                    sExiste = 1
                    sErro = sErro & "Centro Custo não existente!"
                    myRow("CCusto") = oRow(7)
                End If
            Else
                bTudoOk = False
                sExiste = 1
                sErro = sErro & "Centro Custo não existente!"
                myRow("CCusto") = oRow(7)
            End If

            ' Custeio
            If Not IsDBNull(oRow(8)) Then
                dtReader = oDados.LerCusteio(oRow(8).ToString)
                If dtReader.Rows.Count > 0 Then
                    myRow("Custeio") = dtReader.Rows(0).Item("Custeio")
                Else
                    bTudoOk = False
                    sExiste = 1
                    sErro = sErro & "Custeio não existente!"
                    myRow("Custeio") = oRow(8)
                End If
            Else
                bTudoOk = False
                sExiste = 1
                sErro = sErro & "Custeio não existente!"
                myRow("Custeio") = oRow(8)
            End If

            ' Erro and EXISTE are written here because the IVA column below is not checked.
            myRow("Erro") = sErro
            myRow("EXISTE") = sExiste

            ' IVA
            If Not IsDBNull(oRow(9)) Then
                ' An empty IVA cell becomes 0; any other value is copied as it is.
                myRow("IVA") = oRow(9)
            Else
                myRow("IVA") = 0
            End If

            myExcel.Rows.Add(myRow)

        Next

    End Sub

    ''' <summary>
    ''' Checks rows with columns entity, process, third party, its name, article, article name,
    ''' quantity, price and unit, then sorts myExcel.
    ''' </summary>
    Sub PreencheExcel_VC()

        Dim myRow As DataRow
        Dim dtReader As DataTable

        Dim sErro As String = ""
        Dim sExiste As String

        Dim iLinha As Long = -1
        Dim bNaoTrato As Boolean

        bTudoOk = True

        For Each oRow As DataRow In dtExcel.Rows

            iLinha = iLinha + 1

            If iLinha > 0 Then
            Else
                Continue For
            End If

            myRow = myExcel.NewRow

            If Not IsDBNull(oRow(0)) Then
            Else
                Continue For
            End If

            sExiste = 0
            sErro = ""

            ' Marks a line with no article, so its unit is not checked.
            bNaoTrato = False

            'Entidade
            myRow("Entidade") = oRow(0)

            'Processo
            myRow("Processo") = oRow(1)

            'Terceiro Fornecedor / Cliente
            If oRow(0) = "C" Then
                dtReader = oDados.LerCliente(oRow(2).ToString)
                If dtReader.Rows.Count > 0 Then
                    myRow("Terceiro") = oRow(2)
                Else
                    bTudoOk = False
                    sExiste = 1
                    sErro = sErro & "Cliente não existente!"
                    myRow("Terceiro") = oRow(2)
                End If
            ElseIf oRow(0) = "F" Then
                dtReader = oDados.LerForn(oRow(2).ToString)
                If dtReader.Rows.Count > 0 Then
                    myRow("Terceiro") = oRow(2)
                Else
                    bTudoOk = False
                    sExiste = 1
                    sErro = sErro & "Fornecedor não existente!"
                    myRow("Terceiro") = oRow(2)
                End If
            Else
                bTudoOk = False
                sExiste = 1
                sErro = sErro & "Entidade não declarada!"
            End If

            myRow("NomeTerc") = oRow(3)

            ' The article is optional; an empty cell leads to the else branch below.
            If TransformaEmString(oRow(4)) > "" Then

                'Artigo
                dtReader = oDados.LerArtigo(oRow(4).ToString)

                If dtReader.Rows.Count > 0 Then
                    myRow("Artigo") = Mid(Trim(oRow(4)), 1, 15)
                    myRow("NomeArtigo") = oRow(5)
                Else
                    ' An unknown article gives status 2 without clearing bTudoOk, so it does not
                    ' fail the batch. Status 1 wins over 2: an earlier 1 is kept here, and later
                    ' errors overwrite 2 with 1.
                    If sExiste = 1 Then
                    Else
                        sExiste = 2
                    End If
                    sErro = sErro & "Artigo não existente!"
                    myRow("Artigo") = oRow(4)
                    myRow("NomeArtigo") = oRow(5)
                End If
            Else
                myRow("Artigo") = ""
                myRow("NomeArtigo") = oRow(5)
                bNaoTrato = True
            End If

            ' An empty or zero quantity becomes 1; a positive value that fails IsNumeric leaves
            ' Quant unset and is reported.
            If TransformaEmDecimal(Replace(oRow(6).ToString, ".", ",")) > 0 Then
                If IsNumeric(oRow(6)) Then
                    myRow("Quant") = TransformaEmDecimal(Replace(oRow(6).ToString, ".", ","))
                Else
                    bTudoOk = False
                    sExiste = 1
                    sErro = sErro & "Quantidade errada!"
                End If
            Else
                myRow("Quant") = 1
            End If

            If TransformaEmDecimal(Replace(oRow(7).ToString, ".", ",")) > 0 Then
                If IsNumeric(oRow(7)) Then
                    myRow("PrUnit") = TransformaEmDecimal(Replace(oRow(7).ToString, ".", ","))
                Else
                    bTudoOk = False
                    sExiste = 1
                    sErro = sErro & "Preço errado!"
                End If
            Else
                ' An empty or zero price becomes 0 with no error.
                myRow("PrUnit") = 0
            End If

            'Unidade
            If bNaoTrato = False Then
                ' The unit is checked only for lines with an article and is cut to 3 characters,
                ' whether or not the lookup finds it.
                dtReader = oDados.LerUnidade(oRow(8).ToString)
                If dtReader.Rows.Count > 0 Then
                    myRow("Unidade") = Mid(Trim(oRow(8)), 1, 3)
                Else
                    bTudoOk = False
                    sExiste = 1
                    sErro = sErro & "Unidade não existente!"
                    myRow("Unidade") = Mid(Trim(oRow(8).ToString), 1, 3)
                End If
            Else
                myRow("Unidade") = ""
            End If

            myRow("Erro") = sErro
            myRow("EXISTE") = sExiste

            myExcel.Rows.Add(myRow)

        Next

        ' Sorts the finished rows by entity and then third party, so client lines ("C") come
        ' before supplier lines ("F").
        Dim objView As New DataView(myExcel)
        objView.Sort = "Entidade,Terceiro"
        Dim Dt As DataTable = objView.ToTable()
        ' Clear keeps the columns and Merge adds the sorted rows back, so the same myExcel object
        ' ends up holding them in order instead of being replaced by Dt.
        myExcel.Clear()
        myExcel.Merge(Dt)


    End Sub

End Class
