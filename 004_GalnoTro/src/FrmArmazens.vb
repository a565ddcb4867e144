Imports System.ComponentModel
Imports Syncfusion.Grouping
Imports Syncfusion.Windows.Forms
Imports Syncfusion.Windows.Forms.Grid
Imports Syncfusion.Windows.Forms.Grid.Grouping

Public Class FrmArmazens

#Region "Declaração de variáveis / objectos"

    ''' <summary>
    ''' Article code, set by the caller before the form is shown. Load copies it to the label, and
    ''' CarregaArmazens queries stock with it.
    ''' </summary>
    Public inArtigo As String
    ''' <summary>
    ''' Article description, used only for the label.
    ''' </summary>
    Public inNomeArtigo As String

    ''' <summary>
    ''' Data access object that supplies the stock rows per warehouse.
    ''' </summary>
    Dim oDados As New Cl_Dados

#End Region

#Region "Load Form"

    ' Evento de Carregamento do Formulário 
    Private Sub FrmArmazens_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        'Centra Form no ecrã
        Me.Top = (My.Computer.Screen.WorkingArea.Height \ 2) - (Me.Height \ 2)
        ' Integer division centres the form in the working area. For example, a 1040-pixel-high
        ' area and a 400-pixel form give Top = 520 - 200 = 320.
        Me.Left = (My.Computer.Screen.WorkingArea.Width \ 2) - (Me.Width \ 2)

        'Ícone aplicação
        Me.Icon = FrmMain.Icon

        ' KeyPreview lets the form receive key presses before the focused control does.
        Me.KeyPreview = True
        Me.Lb_Artigo.Text = inArtigo
        Me.Lb_NomeArtigo.Text = inNomeArtigo

        ' Runs last, after the labels are filled, and may close the form when the article has no
        ' warehouse rows.
        CarregaArmazens()

    End Sub

#End Region

#Region "Sair do Formulário"

    ' Evento click do Botão Sair
    Private Sub bt_sair_Click(sender As System.Object, e As System.EventArgs) Handles bt_sair.Click
        Me.Close()
    End Sub ' -> bt_sair_Click()

    ' Evento de encerramento do formulário
    Private Sub FrmArmazens_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing

        '####################################################################################################################################################
        'FORM CLOSING
        '####################################################################################################################################################
        e.Cancel = False

    End Sub ' -> FrmArmazens_Closing()

#End Region

#Region "Carrega Armazéns"

    ''' <summary>
    ''' Fetches stock per warehouse for inArtigo. When rows exist, the grid is set up read-only and
    ''' bound; otherwise the user is told and the form closes itself.
    ''' </summary>
    Sub CarregaArmazens()

        Dim dt As DataTable = oDados.LerStkArm(inArtigo)
        If dt.Rows.Count > 0 Then
            ' With all three flags False, the grid allows no adding, deleting or editing.
            ActGrelha(Grid, False, False, False)
            ' dt must carry Armazem, Nome, StkDisp and StkPrz columns, because ActGrelhaCampos
            ' configures them by name.
            ActGrelhaCampos(Grid, dt)
        Else
            MsgBox("Não existem Armazéns movimentados!", MsgBoxStyle.Information, "Projetos STEP")
            Me.Close()
        End If

    End Sub

#End Region

#Region "Grelha"

    ''' <summary>
    ''' Applies visual style, row heights, sorting and editing rights to a grouping grid without
    ''' touching its data source.
    ''' </summary>
    Public Sub ActGrelha(Grelha As GridGroupingControl, bPodeAdicionar As Boolean, bPodeApagar As Boolean, bPodeEditar As Boolean)

        With Grelha
            .GridVisualStyles = GridVisualStyles.Office2016White
            .EnableAutoSize = True

            .Table.DefaultRecordRowHeight = 20
            .Table.DefaultColumnHeaderRowHeight = 20

            .AllowedOptimizations = EngineOptimizations.DisableCounters

            ' Sets to allow columns sorting when clicking on header
            .TableOptions.AllowSortColumns = True

            ' Set the ListBox's selection color options
            .TableOptions.ListBoxSelectionColorOptions = GridListBoxSelectionColorOptions.ApplySelectionColor

            ' 'Allow Edit'
            .TableDescriptor.AllowEdit = bPodeEditar

            ' 'Allow New record'
            .TableDescriptor.AllowNew = bPodeAdicionar

            ' 'Allow delete' 
            .TableDescriptor.AllowRemove = bPodeApagar

            .TopLevelGroupOptions.ShowCaption = False ' 'Esconde o "Drag a column here to ..." 

            .BorderStyle = System.Windows.Forms.BorderStyle.None 'desativa o border da grelha

        End With
    End Sub ' -> ActGrelha()

    ''' <summary>
    ''' Binds dt first and then configures the four columns, which are looked up by name in the
    ''' bound table's descriptor.
    ''' </summary>
    Public Sub ActGrelhaCampos(Grelha As GridGroupingControl, dt As DataTable)

        With Grelha

            .DataSource = dt

            .TableOptions.AllowSelection = GridSelectionFlags.Row Or GridSelectionFlags.AlphaBlend

            ' The cast to GridModel exposes Options, where the alpha-blended selection colour for
            ' whole rows is set.
            CType(.TableModel, GridModel).Options.AlphaBlendSelectionColor = Color.Violet

            .TopLevelGroupOptions.ShowCaption = False

            ' The code and name columns are left aligned and read-only, while the quantity columns
            ' below are right aligned.
            .TableDescriptor.Columns("Armazem").Width = 60
            .TableDescriptor.Columns("Armazem").HeaderText = "Arm."
            .TableDescriptor.Columns("Armazem").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Armazem").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("Armazem").ReadOnly = True

            .TableDescriptor.Columns("Nome").Width = 200
            .TableDescriptor.Columns("Nome").HeaderText = "Nome"
            .TableDescriptor.Columns("Nome").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
            .TableDescriptor.Columns("Nome").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("Nome").ReadOnly = True

            .TableDescriptor.Columns("StkDisp").Width = 100
            .TableDescriptor.Columns("StkDisp").HeaderText = "Stk Disp."
            .TableDescriptor.Columns("StkDisp").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Right
            .TableDescriptor.Columns("StkDisp").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            ' The format groups the integer part in threes separated by literal spaces and always
            ' shows two decimals, with at least one digit before the point.
            .TableDescriptor.Columns("StkDisp").Appearance.AnyRecordFieldCell.Format = "### ### ##0.00"
            .TableDescriptor.Columns("StkDisp").ReadOnly = True

            .TableDescriptor.Columns("StkPrz").Width = 100
            .TableDescriptor.Columns("StkPrz").HeaderText = "Stk Prazo"
            .TableDescriptor.Columns("StkPrz").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Right
            .TableDescriptor.Columns("StkPrz").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
            .TableDescriptor.Columns("StkPrz").Appearance.AnyRecordFieldCell.Format = "### ### ##0.00"
            .TableDescriptor.Columns("StkPrz").ReadOnly = True

        End With
    End Sub

#End Region

End Class
