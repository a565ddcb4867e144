' Handles editing in a grouping grid of purchase lines. Cell validation rewrites the typed text to
' the current decimal separator and recalculates the record's value, weight and package-rounded
' quantity fields. `sVersaoAPP` chooses the layout: "C" uses the paired `_1`/`_2` quantity and
' value columns with a discount, and any other value uses `QtdEnc`/`Valor`/`ValorEnc`/`Peso`.
' Validation and KeyDown share the `IgnoraKeyDown` flag, so a cancelled required-field edit stops
' the next Enter from moving the cursor. The mark button flips `GeraENF` on every filtered record,
' and `GravaControlados` saves each filtered record's `Control` flag into the article's free
' fields while advancing `PB`.
Imports System.Data
Imports System.Math
Imports Syncfusion.Grouping
Imports Syncfusion.Windows.Forms.Grid.Grouping
Imports Syncfusion.Windows.Forms.Grid
Imports Syncfusion.Grouping.GroupingToExcel

Partial Public Class FrmAjuda
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs before the grid commits the current cell, so the record still holds its other fields
    ''' while the typed text is read from `Renderer.ControlText`. When this handler cancels, it also
    ''' sets `IgnoraKeyDown`, and the KeyDown handler below then skips its Enter navigation once.
    ''' </summary>
    Private Sub Grid_TableControlCurrentCellValidating(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.Grouping.GridTableControlCancelEventArgs) Handles Grid.TableControlCurrentCellValidating
        Dim GridCurrentCell As Syncfusion.Windows.Forms.Grid.GridCurrentCell
        Dim ViewStylesinfo As Syncfusion.Windows.Forms.Grid.Grouping.GridTableCellStyleInfo
        Dim Registo As Syncfusion.Grouping.Record
        Dim ValorDec As Decimal
        Dim MultiploEncome As Decimal
        Dim Desconto As Decimal
        Dim PrecoCompra As Decimal
        ' Stays 1 unless a positive `QtdEmb` makes a package-rounding branch overwrite it with the
        ' number of packages needed.
        Dim Mult As Decimal = 1

        'Ajuda à Compra VC
        GridCurrentCell = Grid.TableControl.CurrentCell
        ' The style info gives the column of the current cell, and that column is checked for
        ' Nothing before its name is used to pick a case.
        ViewStylesinfo = e.TableControl.GetTableViewStyleInfo(GridCurrentCell.RowIndex, GridCurrentCell.ColIndex)
        Registo = Grid.Table.CurrentRecord
        If Not IsNothing(Registo) Then
            If Not IsNothing(ViewStylesinfo.TableCellIdentity.Column) Then
                ' The article row is read before the column switch, so every validated column
                ' queries `LerArtigo`. Its `PesoLiq` is then used by the weight calculations in
                ' the `QtdEnc` and `GeraENF` cases.
                Dim DsAux2 As DataTable = oDados.LerArtigo(Registo.GetValue("Codigo"))
                Dim PesoLiq As Decimal = TransformaEmDecimal(DsAux2.Rows(0).Item("PesoLiq"))
                If sVersaoAPP <> "C" Then
                    Select Case ViewStylesinfo.TableCellIdentity.Column.Name
                        Case "PrUnit"
                            ' Rewrites the typed text to the current `DecimalSeparator` so the
                            ' implicit string-to-number conversions below can parse it; with ","
                            ' as separator, 2.5 becomes 2,5.
                            If DecimalSeparator = "," Then
                                GridCurrentCell.Renderer.ControlText = Replace(GridCurrentCell.Renderer.ControlText, ".", ",")
                            ElseIf DecimalSeparator = "." Then
                                GridCurrentCell.Renderer.ControlText = Replace(GridCurrentCell.Renderer.ControlText, ",", ".")
                            End If
                            ' A string comparison with "", so any non-empty text passes. For
                            ' example, price 1,25 with `QtdEnc` 10 gives `Valor` and `ValorEnc`
                            ' 12,5.
                            If GridCurrentCell.Renderer.ControlText > "" Then
                                ValorDec = Math.Round(GridCurrentCell.Renderer.ControlText * Registo.GetValue("QtdEnc"), 2)
                                Registo.SetValue("Valor", ValorDec)
                                Registo.SetValue("ValorEnc", ValorDec)
                            Else
                                ' Cancelling keeps the editor on the empty cell. The flag makes
                                ' the next KeyDown call clear itself instead of moving to the next
                                ' cell.
                                IgnoraKeyDown = True
                                e.Inner.Cancel = True
                                MsgBox("Campo Obrigatório!", MsgBoxStyle.Information, "Ajuda à Compra")
                                GridCurrentCell.Renderer.ControlText = ""
                            End If
                        Case "QtdEnc"
                            ValorDec = CDec(GridCurrentCell.Renderer.ControlText)
                            ' Rounds the quantity up to a multiple of QtdEmb, e.g. QtdEmb 12 and
                            ' 25 typed gives Mult 3 and QtdEnc 36.
                            If Registo.GetValue("QtdEmb") > 0 Then
                                Mult = Math.Ceiling(ValorDec / Registo.GetValue("QtdEmb"))
                                ValorDec = Math.Round(Registo.GetValue("QtdEmb") * Mult, 2)
                                ' The rounded quantity is written back into the editor, so the
                                ' following price and weight formulas, which read `ControlText`,
                                ' use the package multiple and not the typed number.
                                GridCurrentCell.Renderer.ControlText = ValorDec
                                Registo.SetValue("QtdEnc", ValorDec)
                            Else
                                Registo.SetValue("QtdEnc", GridCurrentCell.Renderer.ControlText)
                            End If
                            ' Continuing the example above with `PrUnit` 2, the quantity 36 gives
                            ' `Valor` and `ValorEnc` 72.
                            ValorDec = Math.Round(GridCurrentCell.Renderer.ControlText * Registo.GetValue("PrUnit"), 2)
                            Registo.SetValue("Valor", ValorDec)
                            Registo.SetValue("ValorEnc", ValorDec)
                            ' The weight is the committed quantity times the article's `PesoLiq`;
                            ' 36 units at 0,5 give `Peso` 18.
                            ValorDec = Math.Round(CDbl(GridCurrentCell.Renderer.ControlText) * PesoLiq, 2)
                            Registo.SetValue("Peso", ValorDec)
                            ' A positive quantity switches `GeraENF` on. A zero quantity leaves
                            ' the flag as it already was.
                            If TransformaEmDecimal(Registo.GetValue("QtdEnc").ToString) > 0 Then
                                Registo.SetValue("GeraENF", True)
                            End If
                        Case "Fornecedor"
                            If GridCurrentCell.Renderer.ControlText > "" Then
                                ' When the supplier code is found, its `Nome` fills `NomeFornec`.
                                ' An unknown code leaves the previous name in place.
                                DsAux2 = oDados.LerFornecedor(GridCurrentCell.Renderer.ControlText.ToString)
                                If DsAux2.Rows.Count > 0 Then
                                    Registo.SetValue("NomeFornec", DsAux2.Rows(0).Item("Nome"))
                                End If
                            End If
                        Case "GeraENF"
                            ' The flag is compared through its string form. When it is off,
                            ' `ValorEnc` and `Peso` are zeroed but `Valor` keeps its amount, and
                            ' when it is on, all three are recalculated from `QtdEnc`, `PrUnit`
                            ' and `PesoLiq`.
                            If Registo.GetValue("GeraENF").ToString = "False" Then
                                Registo.SetValue("ValorEnc", 0)
                                Registo.SetValue("Peso", 0)
                            Else
                                ValorDec = Math.Round(Registo.GetValue("QtdEnc") * Registo.GetValue("PrUnit"), 2)
                                Registo.SetValue("Valor", ValorDec)
                                Registo.SetValue("ValorEnc", ValorDec)
                                ValorDec = Math.Round(Registo.GetValue("QtdEnc") * PesoLiq, 2)
                                Registo.SetValue("Peso", ValorDec)
                            End If
                    End Select
                Else 'Ajuda à Compra VC
                    ' Layout "C" keeps two quantity pairs. `QtdEnc_n` is what was typed,
                    ' `QtdCalc_n` is the quantity used for the value, and `Valor_n` is `PrUnit` ×
                    ' `QtdCalc_n` × (100 − `Desconto`)/100.
                    Select Case ViewStylesinfo.TableCellIdentity.Column.Name
                        Case "QtdEnc_1", "QtdEnc_2"
                            If DecimalSeparator = "," Then
                                GridCurrentCell.Renderer.ControlText = Replace(GridCurrentCell.Renderer.ControlText, ".", ",")
                            ElseIf DecimalSeparator = "." Then
                                GridCurrentCell.Renderer.ControlText = Replace(GridCurrentCell.Renderer.ControlText, ",", ".")
                            End If
                            If GridCurrentCell.Renderer.ControlText > "" Then 'VC
                                ' Without a package size (QtdEmb zero or less) the typed
                                ' quantity is kept as entered.
                                If Registo.GetValue("QtdEmb") > 0 Then
                                    Mult = Math.Ceiling(GridCurrentCell.Renderer.ControlText / Registo.GetValue("QtdEmb"))
                                End If
                                ' The record's `Fornecedor` and `Codigo` are passed to
                                ' `DeterminaPreco_VC`. Whatever it leaves in `PrecoCompra` and
                                ' `Desconto` then overwrites `PrUnit` and `Desconto` on every
                                ' non-empty quantity edit.
                                DeterminaPreco_VC(Registo.GetValue("Fornecedor"), Registo.GetValue("Codigo").ToString, Desconto, PrecoCompra)
                                Registo.SetValue("PrUnit", PrecoCompra)
                                Registo.SetValue("Desconto", Desconto)
                                If ViewStylesinfo.TableCellIdentity.Column.Name = "QtdEnc_1" Then
                                    ' The typed `QtdEnc_1` stays as entered, while `QtdCalc_1`
                                    ' gets the package multiple. For example, `QtdEmb` 6 and 8
                                    ' typed give `Mult` 2 and `QtdCalc_1` 12, and with `PrUnit` 10
                                    ' and `Desconto` 5 that gives `Valor_1` 114.
                                    Registo.SetValue("QtdCalc_1", IIf(Registo.GetValue("QtdEmb") > 0, Registo.GetValue("QtdEmb") * Mult, GridCurrentCell.Renderer.ControlText))
                                    ValorDec = Math.Round(Registo.GetValue("PrUnit") * Registo.GetValue("QtdCalc_1") * ((100 - Registo.GetValue("Desconto")) / 100), 2)
                                    Registo.SetValue("Valor_1", ValorDec)
                                    ' -1 is the numeric form of True in VB, so this marks the line
                                    ' for generation in the same way as the True used elsewhere.
                                    Registo.SetValue("GeraENF", -1)
                                Else
                                    ' Same calculation as the first pair, applied to `QtdCalc_2`
                                    ' and `Valor_2`.
                                    Registo.SetValue("QtdCalc_2", IIf(Registo.GetValue("QtdEmb") > 0, Registo.GetValue("QtdEmb") * Mult, GridCurrentCell.Renderer.ControlText))
                                    ValorDec = Math.Round(Registo.GetValue("PrUnit") * Registo.GetValue("QtdCalc_2") * ((100 - Registo.GetValue("Desconto")) / 100), 2)
                                    Registo.SetValue("Valor_2", ValorDec)
                                    Registo.SetValue("GeraENF", -1)
                                End If
                            End If
                        Case "PrUnit"
                            If DecimalSeparator = "," Then
                                GridCurrentCell.Renderer.ControlText = Replace(GridCurrentCell.Renderer.ControlText, ".", ",")
                            ElseIf DecimalSeparator = "." Then
                                GridCurrentCell.Renderer.ControlText = Replace(GridCurrentCell.Renderer.ControlText, ",", ".")
                            End If
                            If GridCurrentCell.Renderer.ControlText > "" Then
                                ' A new price recalculates both values with the current quantities
                                ' and discount. For example, price 10, `QtdCalc_1` 12, `QtdCalc_2`
                                ' 0 and `Desconto` 5 give `Valor_1` 114 and `Valor_2` 0.
                                ValorDec = Math.Round(GridCurrentCell.Renderer.ControlText * Registo.GetValue("QtdCalc_1") * ((100 - Registo.GetValue("Desconto")) / 100), 2)
                                Registo.SetValue("Valor_1", ValorDec)
                                ValorDec = Math.Round(GridCurrentCell.Renderer.ControlText * Registo.GetValue("QtdCalc_2") * ((100 - Registo.GetValue("Desconto")) / 100), 2)
                                Registo.SetValue("Valor_2", ValorDec)
                            Else
                                IgnoraKeyDown = True
                                e.Inner.Cancel = True
                                MsgBox("Campo Obrigatório!", MsgBoxStyle.Information, "Ajuda à Compra")
                                GridCurrentCell.Renderer.ControlText = ""
                            End If
                        Case "QtdCalc_1", "QtdCalc_2"
                            If DecimalSeparator = "," Then
                                GridCurrentCell.Renderer.ControlText = Replace(GridCurrentCell.Renderer.ControlText, ".", ",")
                            ElseIf DecimalSeparator = "." Then
                                GridCurrentCell.Renderer.ControlText = Replace(GridCurrentCell.Renderer.ControlText, ",", ".")
                            End If
                            If GridCurrentCell.Renderer.ControlText > "" Then 'VC
                                If Registo.GetValue("QtdEmb") > 0 Then
                                    ' Editing the calculated quantity rounds it up to whole
                                    ' packages and shows the result in the editor. `QtdEmb` 6 with
                                    ' 13 typed gives 18.
                                    Mult = Math.Ceiling(GridCurrentCell.Renderer.ControlText / Registo.GetValue("QtdEmb"))
                                    Dim Multiplo As Decimal = Mult * Registo.GetValue("QtdEmb")
                                    GridCurrentCell.Renderer.ControlText = Multiplo
                                    MultiploEncome = Multiplo
                                Else
                                    ' With no package size, the typed text is converted as it is.
                                    MultiploEncome = GridCurrentCell.Renderer.ControlText
                                End If
                                ' The value uses the rounded quantity together with the record's
                                ' current price and discount, and is stored with the quantity in
                                ' whichever pair was edited.
                                ValorDec = Math.Round(MultiploEncome * Registo.GetValue("PrUnit") * ((100 - Registo.GetValue("Desconto")) / 100), 2)
                                If ViewStylesinfo.TableCellIdentity.Column.Name = "QtdCalc_1" Then
                                    Registo.SetValue("Valor_1", ValorDec)
                                    Registo.SetValue("QtdCalc_1", MultiploEncome)
                                Else
                                    Registo.SetValue("Valor_2", ValorDec)
                                    Registo.SetValue("QtdCalc_2", MultiploEncome)
                                End If
                            Else
                                IgnoraKeyDown = True
                                e.Inner.Cancel = True
                                MsgBox("Campo Obrigatório!", MsgBoxStyle.Information, "Ajuda à Compra")
                                GridCurrentCell.Renderer.ControlText = ""
                            End If
                        Case "Desconto"
                            If DecimalSeparator = "," Then
                                GridCurrentCell.Renderer.ControlText = Replace(GridCurrentCell.Renderer.ControlText, ".", ",")
                            ElseIf DecimalSeparator = "." Then
                                GridCurrentCell.Renderer.ControlText = Replace(GridCurrentCell.Renderer.ControlText, ",", ".")
                            End If
                            If GridCurrentCell.Renderer.ControlText > "" Then
                                ' The discount is taken from the typed text, so both values
                                ' reflect the new percentage before it is committed. Unlike the
                                ' other columns, empty text here does not cancel; it just leaves
                                ' the values unchanged.
                                ValorDec = Math.Round(Registo.GetValue("PrUnit") * Registo.GetValue("QtdCalc_1") * ((100 - CDbl(GridCurrentCell.Renderer.ControlText)) / 100), 2)
                                Registo.SetValue("Valor_1", ValorDec)
                                ValorDec = Math.Round(Registo.GetValue("PrUnit") * Registo.GetValue("QtdCalc_2") * ((100 - CDbl(GridCurrentCell.Renderer.ControlText)) / 100), 2)
                                Registo.SetValue("Valor_2", ValorDec)
                            End If
                    End Select
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Enter moves to the next column, wrapping to column 1 of the next row past the last visible
    ''' column. It then keeps stepping past read-only cells and opens the landing cell for editing.
    ''' A pending `IgnoraKeyDown` consumes one key press without any movement.
    ''' </summary>
    Private Sub Grid_TableControlCurrentCellKeyDown(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.Grouping.GridTableControlKeyEventArgs) Handles Grid.TableControlCurrentCellKeyDown
        Dim CurrentCell As Syncfusion.Windows.Forms.Grid.GridCurrentCell
        CurrentCell = Grid.TableControl.CurrentCell


        If IgnoraKeyDown = True Then
            IgnoraKeyDown = False
        Else
            If e.Inner.KeyCode = Keys.Enter Then
                ' With 5 visible columns, Enter in column 4 moves to column 5, and Enter in column
                ' 5 goes to column 1 of the next row.
                If CurrentCell.ColIndex + 1 <= Grid.TableDescriptor.VisibleColumns.Count Then
                    CurrentCell.MoveTo(CurrentCell.RowIndex, CurrentCell.ColIndex + 1)
                Else
                    CurrentCell.MoveTo(CurrentCell.RowIndex + 1, 1)
                End If
                While Grid.TableControl.GetViewStyleInfo(CurrentCell.RowIndex, CurrentCell.ColIndex).ReadOnly = True
                    If CurrentCell.ColIndex + 1 <= Grid.TableDescriptor.VisibleColumns.Count Then
                        CurrentCell.MoveTo(CurrentCell.RowIndex, CurrentCell.ColIndex + 1)
                    Else
                        ' The loop ends when moving to the next row fails, so a run of read-only
                        ' cells at the end of the grid cannot loop forever.
                        If Not CurrentCell.MoveTo(CurrentCell.RowIndex + 1, 1) Then Exit While
                    End If
                End While
                CurrentCell.BeginEdit()
            End If
        End If

    End Sub

    ''' <summary>
    ''' The button caption holds the state: "&amp;Marcar" switches `GeraENF` on for every filtered
    ''' record and "&amp;Desmarcar" switches it off. `Eliminar` becomes True only if at least one
    ''' filtered record exists, so with an empty filter the caption does not flip.
    ''' </summary>
    Private Sub bt_Marcar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bt_Marcar.Click
        Dim i As Int16
        Dim Eliminar As Boolean = False
        Dim Registo As Syncfusion.Grouping.Record
        Dim DadosArti As DataTable

        If bt_Marcar.Text = "&Marcar" Then
            For i = 0 To CType(Grid.Table, Syncfusion.Grouping.Table).FilteredRecords.Count - 1
                Registo = CType(Grid.Table, Syncfusion.Grouping.Table).FilteredRecords(i)
                Registo.SetValue("GeraENF", True)
                Eliminar = True
                If sVersaoAPP = "D" Then
                    ' In version "D", marking makes `ValorEnc` equal to `Valor` and recalculates
                    ' `Peso` as `QtdEnc` × `PesoLiq`, rounded to 2 places. This matches what the
                    ' `GeraENF` validation case does for a single line.
                    DadosArti = oDados.LerArtigo(Registo.GetValue("Codigo"))
                    Registo.SetValue("ValorEnc", Registo.GetValue("Valor"))
                    Registo.SetValue("Peso", Math.Round(Registo.GetValue("QtdEnc") * DadosArti.Rows(0).Item("PesoLiq"), 2))
                End If
            Next
            If Eliminar = True Then
                bt_Marcar.Text = "&Desmarcar"
            End If
        Else
            For i = 0 To CType(Grid.Table, Syncfusion.Grouping.Table).FilteredRecords.Count - 1
                Registo = CType(Grid.Table, Syncfusion.Grouping.Table).FilteredRecords(i)
                Registo.SetValue("GeraENF", False)
                Eliminar = True
                If sVersaoAPP = "D" Then
                    ' Unmarking zeroes `ValorEnc` and `Peso` but keeps `Valor`, which mirrors
                    ' turning `GeraENF` off in the grid.
                    Registo.SetValue("ValorEnc", 0)
                    Registo.SetValue("Peso", 0)
                End If
            Next
            If Eliminar = True Then
                bt_Marcar.Text = "&Marcar"
            End If
        End If


    End Sub

    ''' <summary>
    ''' Saves each filtered record's `Control` flag as -1 or 0 into the free-field column whose name
    ''' is held in `sControlados`, one article at a time, while advancing `PB`. When `sControlados`
    ''' is empty, nothing is read or saved, but the progress bar still runs through the records.
    ''' </summary>
    Sub GravaControlados()
        Dim i As Int16
        Dim Registo As Syncfusion.Grouping.Record
        Dim Ds As DataTable
        Dim DR_Fornecedor As DataRow
        Dim ValControl As Int16
        Dim Barra As Long = -1

        'Controlados
        PB.Minimum = 0
        ' The maximum is the last index, floored at 0 for an empty filter. Because `Barra` starts
        ' at -1 and is raised before each assignment, 3 records set `PB` to 0, 1 and 2, ending
        ' exactly at the maximum of 2.
        PB.Maximum = Math.Max(0, CType(Grid.Table, Syncfusion.Grouping.Table).FilteredRecords.Count - 1)
        PB.Visible = True
        For i = 0 To CType(Grid.Table, Syncfusion.Grouping.Table).FilteredRecords.Count - 1
            Registo = CType(Grid.Table, Syncfusion.Grouping.Table).FilteredRecords(i)
            ' -1 and 0 are VB's numeric True and False, so the free field stores the flag in that
            ' form.
            If Registo.GetValue("Control") = True Then
                ValControl = -1
            Else
                ValControl = 0
            End If
            If sControlados > "" Then
                Ds = oDados.LerCamposLivres(Registo.GetValue("Codigo"))
                If Ds.Rows.Count = 0 Then
                    ' An article with no free-field row gets a new one with `CL01` to `CL10`
                    ' blank. The column chosen by `sControlados` is then overwritten with the
                    ' flag.
                    DR_Fornecedor = Ds.NewRow
                    DR_Fornecedor.Item("Codigo") = Registo.GetValue("Codigo")
                    DR_Fornecedor.Item("CL01") = ""
                    DR_Fornecedor.Item("CL02") = ""
                    DR_Fornecedor.Item("CL03") = ""
                    DR_Fornecedor.Item("CL04") = ""
                    DR_Fornecedor.Item("CL05") = ""
                    DR_Fornecedor.Item("CL06") = ""
                    DR_Fornecedor.Item("CL07") = ""
                    DR_Fornecedor.Item("CL08") = ""
                    DR_Fornecedor.Item("CL09") = ""
                    DR_Fornecedor.Item("CL10") = ""
                    DR_Fornecedor.Item(sControlados) = ValControl
                    Ds.Rows.Add(DR_Fornecedor)
                Else
                    ' An existing row keeps its other free fields, and only the chosen column
                    ' changes.
                    Ds.Rows(0).Item(sControlados) = ValControl
                End If
                ' Called for every filtered record whether its row was new or existing, so each
                ' article is saved separately with its own code.
                oDados.GravarCamposLivres(Ds, Registo.GetValue("Codigo"))
            End If

            Barra = Barra + 1
            PB.Value = Barra

        Next
        ' Hidden only after the loop finishes; the bar stays visible while the records are being
        ' saved.
        PB.Visible = False

    End Sub


End Class
