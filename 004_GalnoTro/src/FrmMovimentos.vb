' Creates, edits, approves and turns into ERP documents two kinds of purchase request: internal
' requests (iTipo 0, states 0 to 3) and order requests (iTipo 1, states 4 to 7), with their lines
' edited in a grouping grid. Tb_Numero_Validating loads a header and its lines and sets iEstado,
' iEmAberto and the buttons, while iTipo, iEstado, iEmAberto and inbMenu together decide the grid
' layout, so ActGrelhaCampos must run after that state is set. Saving gathers statements from
' oDados' Prepara methods into one list and writes them in a single transaction. Approval buttons
' move the stored state by one step, mail the users whose permission matches the next step, and in
' states 2 and 6 first build ERP documents through GeraDocERP and CriaDOC.
Imports Geral
Imports Syncfusion.Windows.Forms.Grid.Grouping
Imports Syncfusion.Windows.Forms.Grid
Imports Syncfusion.Grouping
Imports Syncfusion.GridHelperClasses
Imports System.ComponentModel
Imports System.Windows.Forms

Imports evbeVia
Imports brileVex
Imports System.IO
Imports Syncfusion.XlsIO
Imports System.Diagnostics

''' <summary>
''' Single form for both request kinds. inTipo, inNumero and inbMenu are set by the caller before
''' showing it, and bRefresca is read back afterwards.
''' </summary>
Public Class FrmMovimentos
  Dim myQueroSair As Boolean = False
  ''' <summary>
  ''' Data-access object behind every read here and every Prepara step that fills a statement list
  ''' for GravaemTransacao.
  ''' </summary>
  Dim oDados As New Cl_Dados
  ''' <summary>
  ''' Lookup tables loaded once in Load and bound as drop-down sources for the Unidade and CCusto
  ''' grid columns, so they must be filled before the first CarregaGrelha.
  ''' </summary>
  Dim dtUnidades As DataTable
  Dim dtCCusto As DataTable
  ''' <summary>
  ''' Culture decimal separator. Numeric cell validation rewrites "." or "," to it so IsNumeric
  ''' accepts either; with "," as separator, "2.5" becomes "2,5".
  ''' </summary>
  Dim DecimalSeparator As String = Application.CurrentCulture.NumberFormat.NumberDecimalSeparator
  ''' <summary>
  ''' Set when a cell validation cancels. The next grid KeyDown clears it and does nothing, so the
  ''' Enter or Tab that triggered validation does not move past the rejected cell.
  ''' </summary>
  Dim IgnoraKeyDown As Boolean = False
  ''' <summary>
  ''' Ids of saved lines removed in the grid, waiting for Bt_Conf_Click. Slot 0 is never used:
  ''' CarregaGrelha resets the array to one element and deletions start at index 1.
  ''' </summary>
  Dim RegistosAApagar() As Long
  ''' <summary>
  ''' True until Tb_Numero_Validating loads an existing request the user may open. Bt_Conf_Click
  ''' uses it to choose between a new number (max + 1) and the number in Tb_Numero.
  ''' </summary>
  Dim bNovoPedido As Boolean
  Dim DtAplic As DataTable
  Dim sArm As String
  ''' <summary>
  ''' Header state. 0 internal, 1 awaiting approval, 2 approved, 3 quotation stage; 4 to 7 are the
  ''' same steps for order requests, 7 meaning the order was generated.
  ''' </summary>
  Dim iEstado As Short
  Dim sSetor As String
  ''' <summary>
  ''' ERP document type and series used by GeraDocERP: the ORF pair for internal requests, the ENF
  ''' pair for order requests. The ORF pair also filters quotations offered for import.
  ''' </summary>
  Dim sTpDocENF As String
  Dim sSerieENF As String
  Dim sTpDocORF As String
  Dim sSerieORF As String
  ''' <summary>
  ''' Indices 0 to 2 and 4 to 6 come from the user's profile columns; 3 and 7 are fixed at 1. Only
  ''' indices 0 and 4 are read, in VerSePode.
  ''' </summary>
  Dim Permissao(7) As Short
  Dim sNotas As String
  Dim sModo As String = ""
  Dim sEmpresa As String
  ''' <summary>
  ''' Id of the quotation imported through Bt_Importar_Click, stored as Id_Doc when a new order
  ''' request is saved.
  ''' </summary>
  Dim sIdDocOrc As String
  ''' <summary>
  ''' Copy of the header's AbertoParaOrc flag. Together with iEstado 2 it decides whether the Cotada
  ''' column is read-only and whether Bt_Fechar shows.
  ''' </summary>
  Dim iEmAberto As Short
  Dim iTipo As Short

  ''' <summary>
  ''' Set by the caller to open one request directly. When it is nonzero, the approval and rejection
  ''' actions close the form instead of clearing it.
  ''' </summary>
  Public inNumero As Long
  ''' <summary>
  ''' Set to True after any action that changes a request, so the caller can reload its own list.
  ''' </summary>
  Public bRefresca As Boolean
  Public inTipo As Short
  ''' <summary>
  ''' Approver mode. It skips the VerSePode permission check, shows approve and reject buttons in
  ''' states 1 and 5, and enables the duplicate-article marking in state 2.
  ''' </summary>
  Public inbMenu As Boolean

  Private Const SageConf_Bisiness_win As String = "Business.win"
  Private Const SageConf_100c_win As String = "100c.win"
  ''' <summary>
  ''' Holds the ERP commercial document object created by the last CriaDOC call.
  ''' </summary>
  Dim mDocCom As brileVex.DocumentoComercial = Nothing


  ''' <summary>
  ''' Reads settings, permissions and lookups, then adapts the form to the request kind. Everything
  ''' it sets is used by later validation and save handlers.
  ''' </summary>
  Private Sub FrmMovimentos_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    ' Integer division centres the form in the screen's working area.
    Me.Top = (My.Computer.Screen.WorkingArea.Height \ 2) - (Me.Height \ 2)
    Me.Left = (My.Computer.Screen.WorkingArea.Width \ 2) - (Me.Width \ 2)
    Me.Icon = FrmMain.Icon
    iTipo = inTipo
    ' KeyPreview lets FrmMovimentos_KeyDown turn Enter and Escape into focus moves before the
    ' focused control sees them.
    Me.KeyPreview = True
    If iTipo = 0 Then
      Me.Text = "Pedidos Internos"
    Else
      Me.Text = "Pedidos de Encomendas"
    End If
    ' The lookups are loaded before Limpar because the grid setup it triggers binds them to
    ' drop-down cells.
    dtUnidades = oDados.ListaUnidades

    dtCCusto = oDados.ListaCCusto

    DtAplic = oDados.LerParametros(1)
    ' The first parameter row supplies warehouse, sector and the two document type/series pairs.
    ' Without it the form asks to close, but the rest of Load still runs.
    If (DtAplic.Rows.Count > 0) Then
      sArm = DtAplic.Rows(0).Item("Arm")
      sSetor = DtAplic.Rows(0).Item("Setor")
      sTpDocENF = DtAplic.Rows(0).Item("TpDocEnc")
      sSerieENF = DtAplic.Rows(0).Item("SerieEnc")
      sTpDocORF = DtAplic.Rows(0).Item("TpDocOrc")
      sSerieORF = DtAplic.Rows(0).Item("SerieOrc")
    Else
      MsgBox("Os parâmetros de ligação ao ERP não estão preenchidos!", MsgBoxStyle.Critical, "Projetos Orion")
      bt_sair_Click(sender, e)
    End If

    ' Limpar already calls CarregaGrelha, so the grid is built twice here.
    Limpar()
    CarregaGrelha()
    ' Only the first profile row is read. Each permission column must hold a value CShort can
    ' convert.
    Dim DtProfile As DataTable = oDados.LerPermissoes(mySession.User_Id)
    If DtProfile.Rows.Count > 0 Then
      Permissao(0) = CShort(DtProfile.Rows(0).Item("PedidoInterno"))
      Permissao(1) = CShort(DtProfile.Rows(0).Item("AprovarPedInterno"))
      Permissao(2) = CShort(DtProfile.Rows(0).Item("GerarOrcamento"))
      Permissao(3) = 1
      Permissao(4) = CShort(DtProfile.Rows(0).Item("PedidoEncomenda"))
      Permissao(5) = CShort(DtProfile.Rows(0).Item("AprovarPedEncomenda"))
      Permissao(6) = CShort(DtProfile.Rows(0).Item("GerarEncomenda"))
      Permissao(7) = 1
    Else
      MsgBox("Utilizador com problemas!", MsgBoxStyle.Critical, "Projetos Orion")
    End If
    LerEmpresa()
    ' Internal requests have no supplier or currency, so those controls are hidden. The matching
    ' grid columns are hidden in ActGrelhaCampos.
    If iTipo = 0 Then
      sModo = "Pedido Interno "
      lb_Fornec.Visible = False
      Lb_Moeda.Visible = False
      Lb_Forn.Visible = False
      Tb_Forn.Visible = False
      Tb_Moeda.Visible = False
      Bt_Forn.Visible = False
    Else
      sModo = "Pedido de Encomenda "
    End If
    Tb_Numero.Select()
  End Sub
  ''' <summary>
  ''' Runs after Load, so parameters, permissions and lookups are ready. A preset inNumero is loaded
  ''' by calling the number validation directly, with the field locked so the user cannot switch
  ''' requests.
  ''' </summary>
  Private Sub FrmMovimentos_Shown(sender As Object, e As EventArgs) Handles Me.Shown
    iTipo = inTipo
    If inNumero > 0 Then
      iTipo = inTipo
      Tb_Numero.Text = inNumero
      Tb_Numero.Enabled = False
      Tb_Numero_Validating(Me, New System.ComponentModel.CancelEventArgs)

    Else
    End If
  End Sub
  ''' <summary>
  ''' Brings the form back to a blank new request. iEstado is reset to 0 or 4 before CarregaGrelha
  ''' because the column layout reads it.
  ''' </summary>
  Sub Limpar()
    Tb_Numero.Text = ""
    Dtp_Data.Value = Now
    Lb_Estado.Text = ""
    Tb_Forn.Text = ""
    Tb_Ref.Text = ""
    lb_Anulado.Text = ""
    Lb_Forn.Text = ""
    Bt_Conf.Enabled = False
    bt_Anular.Enabled = False
    bt_Aprov.Visible = False
    bt_NaoAprov.Visible = False
    bt_Copiar.Visible = False
    lb_IdDoc.Text = ""
    lb_DocSeg.Text = ""
    Tb_Notas.Text = ""
    Tb_Moeda.Text = ""
    lb_Orcamento.Text = ""
    Lb_Aprovado.Text = ""
    GroupBox3.Visible = False
    ' Import from a quotation is offered only for order requests outside approver mode.
    If iTipo = 0 Or inbMenu Then
      Bt_Importar.Visible = False
    Else
      Bt_Importar.Visible = True
    End If
    If iTipo = 0 Then
      iEstado = 0
    Else
      iEstado = 4
    End If
    Bt_Fechar.Visible = False
    Bt_Orc.Visible = False
    CarregaGrelha()
  End Sub
  ''' <summary>
  ''' Binds the table LerMovimentoById returns for Id -1, applies the grid setup, and empties the
  ''' pending deletion list.
  ''' </summary>
  Sub CarregaGrelha()
    Dim DtGrid As DataTable = oDados.LerMovimentoById(-1)
    ActGrelha(Grid, True, True, True)
    ActGrelhaCampos(Grid, DtGrid)
    ' Leaves a single unused slot 0, so UBound 0 in Bt_Conf_Click means nothing to delete.
    ReDim RegistosAApagar(0)
  End Sub
  ''' <summary>
  ''' Enter moves to the next control and Escape to the previous one (Shift+Tab). SuppressKeyPress
  ''' stops the key from reaching the control.
  ''' </summary>
  Private Sub FrmMovimentos_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
    If e.KeyData = Keys.Enter Then
      e.SuppressKeyPress = True
      SendKeys.Send("{TAB}")
    End If
    If e.KeyData = Keys.Escape Then
      e.SuppressKeyPress = True
      SendKeys.Send("+{TAB}")
    End If
  End Sub
  Private Sub FrmMovimentos_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
    myQueroSair = True
    e.Cancel = False
  End Sub
#Region "Grelha"
  ''' <summary>
  ''' Sets the look and edit permissions of a grouping grid. Every call here passes True for add,
  ''' remove and edit, so limits per state come from ActGrelhaCampos and the event handlers.
  ''' </summary>
  Public Sub ActGrelha(ByVal Grelha As Syncfusion.Windows.Forms.Grid.Grouping.GridGroupingControl, ByVal bPodeAdicionar As Boolean, ByVal bPodeApagar As Boolean, ByVal bPodeEditar As Boolean)

    With Grelha
      .GridVisualStyles = Syncfusion.Windows.Forms.GridVisualStyles.Office2016White

      .EnableAutoSize = True
      .Table.DefaultRecordRowHeight = 20
      .Table.DefaultColumnHeaderRowHeight = 20
      ' DisableCounters turns off the engine's record counters.
      .AllowedOptimizations = EngineOptimizations.DisableCounters
      .TableOptions.AllowSortColumns = True
      .TableOptions.ListBoxSelectionColorOptions = GridListBoxSelectionColorOptions.ApplySelectionColor
      With .TableDescriptor
        .AllowEdit = bPodeEditar
        .AllowNew = bPodeAdicionar
        .AllowRemove = bPodeApagar
      End With
      .TopLevelGroupOptions.ShowCaption = False
      .BorderStyle = BorderStyle.None
    End With
  End Sub
  ''' <summary>
  ''' Rebinds dt and configures every column by name, so dt must contain Id, Tipo, Arm, Artigo,
  ''' Nome, Quant, Unidade, PrUnit, Desconto, CCusto, DataEntrega, StkDisp, StkPrz, Cotada and
  ''' DocOrcDetalhe. The layout depends on iTipo, iEstado, iEmAberto and inbMenu, so call it after
  ''' those are set.
  ''' </summary>
  Public Sub ActGrelhaCampos(ByVal Grid As GridGroupingControl, ByVal dt As DataTable)
    With Grid
      .DataSource = Nothing
      .DataSource = dt
      .TableOptions.AllowSelection = GridSelectionFlags.Row Or GridSelectionFlags.AlphaBlend
      .TableModel.Options.AlphaBlendSelectionColor = Color.Violet
      .TopLevelGroupOptions.ShowCaption = False
      ' Static keeps one filter object for this form instance, so the dynamic filter row is
      ' attached to the grid only on the first call, even though the method runs on every load.
      Static FltRow As GridDynamicFilter
      If FltRow Is Nothing Then
        FltRow = New GridDynamicFilter
        FltRow.WireGrid(Grid)
      End If
      .TopLevelGroupOptions.ShowFilterBar = True
      With .TableDescriptor
        Dim Grd As GridColumnDescriptor
        ' Every column gets the filter bar's value filter without the custom-condition option.
        Dim Grds As GridColumnDescriptorCollectionEnumerator = .Columns.GetEnumerator()
        While Grds.MoveNext()
          Grd = Grds.Current
          Grd.AllowFilter = True
          Grd.FilterRowOptions.AllowCustomFilter = False
        End While

        ' Id stays bound but hidden. Bt_Conf_Click, MarcaCotados and Grid_RecordDeleting read it
        ' to match grid rows with stored lines.
        .Columns("Id").Width = 90
        .Columns("Id").HeaderText = "Id"
        .Columns("Id").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
        .Columns("Id").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
        .VisibleColumns.Remove("Id")

        .Columns("Tipo").Width = 90
        .Columns("Tipo").Appearance.AnyRecordFieldCell.Format = "dd-MM-yyyy"
        .Columns("Tipo").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
        .Columns("Tipo").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
        .VisibleColumns.Remove("Tipo")

        .Columns("Arm").Width = 60
        .Columns("Arm").HeaderText = "Arm."
        .Columns("Arm").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
        .Columns("Arm").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
        .VisibleColumns.Remove("Arm")

        .Columns("Artigo").Width = 130
        .Columns("Artigo").HeaderText = "Artigo"
        .Columns("Artigo").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
        .Columns("Artigo").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle

        ' Nome takes the width freed by hidden columns. It is 340 for order requests, which show
        ' price, discount and date; 560 for internal requests in state 2 or 3, where the 50-wide
        ' Cotada column shows; and 610 otherwise.
        If iTipo = 1 Then
          .Columns("Nome").Width = 340
        Else
          If iEstado = 3 Or iEstado = 2 Then
            .Columns("Nome").Width = 560
          Else
            .Columns("Nome").Width = 610
          End If
        End If
        .Columns("Nome").HeaderText = "Nome"
        .Columns("Nome").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
        .Columns("Nome").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
        .Columns("Nome").ReadOnly = True

        .Columns("Quant").Width = 90
        .Columns("Quant").HeaderText = "Quant."
        .Columns("Quant").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Right
        .Columns("Quant").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
        .Columns("Quant").Appearance.AnyRecordFieldCell.Format = "### ### ##0.00"

        .Columns("Unidade").Width = 50
        .Columns("Unidade").HeaderText = "Un."
        .Columns("Unidade").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
        .Columns("Unidade").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
        ' Unidade and CCusto are drop-downs whose value is the lookup's Código column.
        ' AutoComplete lets the user type and match.
        .Columns("Unidade").Appearance.AnyRecordFieldCell.CellType = GridCellTypeName.GridListControl

        CType(.Columns("Unidade").Appearance.AnyRecordFieldCell, GridStyleInfo).DataSource = dtUnidades
        CType(.Columns("Unidade").Appearance.AnyRecordFieldCell, GridStyleInfo).ValueMember = "Código"
        CType(.Columns("Unidade").Appearance.AnyRecordFieldCell, GridStyleInfo).DropDownStyle = GridDropDownStyle.AutoComplete

        .Columns("PrUnit").Width = 90
        .Columns("PrUnit").HeaderText = "Preço Unit."
        .Columns("PrUnit").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Right
        .Columns("PrUnit").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
        .Columns("PrUnit").Appearance.AnyRecordFieldCell.Format = "### ### ##0.00"
        ' Internal requests carry no price, discount or delivery date, so these columns are hidden
        ' only for iTipo 0.
        If iTipo = 0 Then
          .VisibleColumns.Remove("PrUnit")
        End If

        .Columns("Desconto").Width = 90
        .Columns("Desconto").HeaderText = "Desconto"
        .Columns("Desconto").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Right
        .Columns("Desconto").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
        .Columns("Desconto").Appearance.AnyRecordFieldCell.Format = "### ### ##0.00"
        If iTipo = 0 Then
          .VisibleColumns.Remove("Desconto")
        End If

        .Columns("CCusto").Width = 80
        .Columns("CCusto").HeaderText = "CCusto"
        .Columns("CCusto").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
        .Columns("CCusto").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
        .Columns("CCusto").Appearance.AnyRecordFieldCell.CellType = GridCellTypeName.GridListControl

        CType(.Columns("CCusto").Appearance.AnyRecordFieldCell, GridStyleInfo).DataSource = dtCCusto
        CType(.Columns("CCusto").Appearance.AnyRecordFieldCell, GridStyleInfo).ValueMember = "Código"
        CType(.Columns("CCusto").Appearance.AnyRecordFieldCell, GridStyleInfo).DropDownStyle = GridDropDownStyle.AutoComplete

        .Columns("DataEntrega").Width = 90
        .Columns("DataEntrega").HeaderText = "Data Entrega"
        .Columns("DataEntrega").Appearance.AnyRecordFieldCell.Format = "dd-MM-yyyy"
        .Columns("DataEntrega").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
        .Columns("DataEntrega").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
        If iTipo = 0 Then
          .VisibleColumns.Remove("DataEntrega")
        End If

        .Columns("StkDisp").Width = 90
        .Columns("StkDisp").HeaderText = "Stk Disp."
        .Columns("StkDisp").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Right
        .Columns("StkDisp").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
        .Columns("StkDisp").Appearance.AnyRecordFieldCell.Format = "### ### ##0.00"
        ' The stock columns are read-only. They are filled by the Artigo validation or by the
        ' quotation import, and the grid key handler skips them.
        .Columns("StkDisp").ReadOnly = True


        .Columns("StkPrz").Width = 90
        .Columns("StkPrz").HeaderText = "Stk Prazo"
        .Columns("StkPrz").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Right
        .Columns("StkPrz").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
        .Columns("StkPrz").Appearance.AnyRecordFieldCell.Format = "### ### ##0.00"
        .Columns("StkPrz").ReadOnly = True

        ' Cotada shows only in states 2 and 3. It is read-only and headed "€€€" (already quoted)
        ' in state 3, or in state 2 once opened for quotation outside approver mode. Otherwise it
        ' is an editable "Sel" box for choosing lines to quote. For example, iEstado 2, iEmAberto
        ' 1 and inbMenu False gives read-only; the same with inbMenu True gives "Sel".
        If iEstado < 2 Or iEstado > 3 Then
          .Columns("Cotada").Width = 0
        Else
          If iEstado = 3 Or (iEstado = 2 And iEmAberto = 1 And inbMenu = False) Then
            .Columns("Cotada").HeaderText = "€€€"
            .Columns("Cotada").ReadOnly = True
          Else
            .Columns("Cotada").HeaderText = "Sel"
            .Columns("Cotada").ReadOnly = False
          End If
          .Columns("Cotada").Width = 50
        End If

        .Columns("Cotada").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Center
        .Columns("Cotada").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
        .Columns("Cotada").Appearance.AnyRecordFieldCell.CellType = GridCellTypeName.CheckBox
        CType(.Columns("Cotada").Appearance.AnyRecordFieldCell, GridStyleInfo).ValueMember = "Cotada"

        .Columns("DocOrcDetalhe").Width = 80
        .Columns("DocOrcDetalhe").HeaderText = "DocOrcDetalhe"
        .Columns("DocOrcDetalhe").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
        .Columns("DocOrcDetalhe").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
        ' DocOrcDetalhe keeps the source quotation line reference of imported lines and is read by
        ' GeraDocERP. It is never shown.
        .VisibleColumns.Remove("DocOrcDetalhe")

        ' Cor exists only when VerificaOrf_Enf has added it, which happens under this same
        ' condition. The column must stay hidden, and it feeds the red formatting below.
        If iTipo = 0 And iEstado = 2 And inbMenu = True Then

          .Columns("Cor").Width = 10
          .Columns("Cor").HeaderText = "Cor"
          .Columns("Cor").Appearance.AnyRecordFieldCell.HorizontalAlignment = GridHorizontalAlignment.Left
          .Columns("Cor").Appearance.AnyRecordFieldCell.VerticalAlignment = GridVerticalAlignment.Middle
          .VisibleColumns.Remove("Cor")
        End If

      End With
      ' The new-record row appears only in the editable states 0 and 4.
      If iEstado <> 0 And iEstado <> 4 Then
        .TopLevelGroupOptions.ShowAddNewRecordAfterDetails = False
        .TopLevelGroupOptions.ShowAddNewRecordBeforeDetails = False
      End If
      ' Lines whose article already appears in an order request generated from one of this
      ' request's quotations are shown in red.
      If iTipo = 0 And iEstado = 2 And inbMenu = True Then
        Dim ConditionValueFormat As New GridConditionalFormatDescriptor()
        ConditionValueFormat.Appearance.AnyCell.TextColor = Color.Red
        ConditionValueFormat.Expression = "[Cor] =1 "
        ConditionValueFormat.Name = "ConditionalFormat 1"
        .TableDescriptor.ConditionalFormats.Add(ConditionValueFormat)
      End If

    End With
  End Sub
  ''' <summary>
  ''' Enter, or Tab on the last column, moves to the next editable cell and starts editing. Past the
  ''' last visible column it wraps to column 1 of the next row.
  ''' </summary>
  Private Sub Grid_TableControlCurrentCellKeyDown(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.Grouping.GridTableControlKeyEventArgs) Handles Grid.TableControlCurrentCellKeyDown
    Dim currentCell As GridCurrentCell = Grid.TableControl.CurrentCell
    ' Consumes the flag set by a cancelled validation, so the key that caused the failure leaves
    ' the caret in the rejected cell.
    If IgnoraKeyDown = True Then
      IgnoraKeyDown = False
      Exit Sub
    End If
    If e.Inner.KeyCode = Keys.Enter Or (currentCell.ColIndex = Grid.TableDescriptor.GetLastColumnIndex() And e.Inner.KeyCode = Keys.Tab) Then
      ' With 8 visible columns, Enter in column 8 goes to column 1 of the next row, and Enter in
      ' column 3 goes to column 4.
      If currentCell.ColIndex + 1 > Grid.TableDescriptor.VisibleColumns.Count Then

        currentCell.MoveTo(currentCell.RowIndex + 1, 1)
      Else
        currentCell.MoveTo(currentCell.RowIndex, currentCell.ColIndex + 1)
        If currentCell.ColIndex < Grid.TableDescriptor.VisibleColumns.Count Then

        End If
      End If
      ' Read-only cells such as Nome, StkDisp, StkPrz and a locked Cotada are skipped with the
      ' same wrap rule until an editable cell is reached.
      While (CType(Grid.TableControl.GetTableViewStyleInfo(currentCell.RowIndex, currentCell.ColIndex), GridStyleInfo).ReadOnly = True)
        If currentCell.ColIndex >= Grid.TableDescriptor.VisibleColumns.Count Then
          currentCell.MoveTo(currentCell.RowIndex + 1, 1)
        Else
          currentCell.MoveTo(currentCell.RowIndex, currentCell.ColIndex + 1)
        End If

      End While
      currentCell.BeginEdit()
    End If
  End Sub
  Private Sub Grid_TableControlCurrentCellKeyUp(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.Grouping.GridTableControlKeyEventArgs) Handles Grid.TableControlCurrentCellKeyUp
    Dim ky As System.Windows.Forms.Keys = Keys.KeyCode
    Dim ColIndex As Short
    Dim myList As New cl_Listas
    Dim sDado As String = ""
    ' Ctrl+L on column index 1 opens the article list. Only a cell in the Artigo column receives the
    ' chosen code.
    If e.Inner.KeyCode = Keys.L AndAlso e.Inner.Control Then
      ColIndex = e.TableControl.CurrentCell.ColIndex
      Select Case ColIndex
        Case 1
          sDado = myList.ListaArtigos
      End Select
      ' The string comparison is True for any non-empty code, so an empty return from the list
      ' means the user cancelled.
      If sDado > "" Then
        Dim currentCell As GridCurrentCell = Grid.TableControl.CurrentCell
        Dim cell As GridTableCellStyleInfo = e.TableControl.GetTableViewStyleInfo(currentCell.RowIndex, currentCell.ColIndex)
        If Not (cell.TableCellIdentity.Column Is Nothing) Then
          Dim colName As String = cell.TableCellIdentity.Column.Name
          Select Case colName
            Case "Artigo"
              ' Writing the editor text rather than the record makes the Artigo validation run on
              ' the chosen code when the cell is left.
              currentCell.Renderer.ControlText = sDado
          End Select

        End If
      End If
    End If
  End Sub
  ''' <summary>
  ''' Checks each edited cell before it commits. Setting e.Inner.Cancel keeps the cell in edit with
  ''' its text cleared, and the message tells the user why.
  ''' </summary>
  Private Sub Grid_TableControlCurrentCellValidating(ByVal sender As Object, ByVal e As Syncfusion.Windows.Forms.Grid.Grouping.GridTableControlCancelEventArgs) Handles Grid.TableControlCurrentCellValidating
    Dim dtTmp As DataTable
    Dim sNum As String
    Dim rec As Syncfusion.Grouping.Record
    Dim currentCell As GridCurrentCell = Grid.TableControl.CurrentCell
    Dim cell As GridTableCellStyleInfo = e.TableControl.GetTableViewStyleInfo(currentCell.RowIndex, currentCell.ColIndex)
    rec = Grid.Table.CurrentRecord
    ' Without a current record there is nothing to update, so no check runs.
    If IsNothing(rec) Then
      Exit Sub
    End If
    If Not IsNothing(cell.TableCellIdentity.Column) Then
      Dim colName As String = cell.TableCellIdentity.Column.Name
      Select Case colName
        Case "Artigo"
          ' An empty article is accepted without a lookup. Only a code that does not exist is
          ' rejected.
          If currentCell.Renderer.ControlText > "" Then
            dtTmp = oDados.LerArtigo(currentCell.Renderer.ControlText.ToString)
            If dtTmp.Rows.Count > 0 Then
              ' A different code than the stored one resets quantity, price, discount and cost
              ' centre and reloads name, base unit and stock. Re-validating the same code only
              ' fills a missing name, so entered values survive.
              If TransformaEmString(rec.GetValue("Artigo")) <> currentCell.Renderer.ControlText Then
                rec.SetValue("Nome", dtTmp.Rows(0).Item("Nome"))
                rec.SetValue("Unidade", dtTmp.Rows(0).Item("UnBase"))
                rec.SetValue("Quant", 0)
                rec.SetValue("PrUnit", 0)
                rec.SetValue("Desconto", 0)
                rec.SetValue("CCusto", "")
                rec.SetValue("StkDisp", dtTmp.Rows(0).Item("StDisp"))
                ' Stock within deadline is available stock plus pending supplier orders less
                ' customer orders, as on a saved line. For example, StDisp 10, TotEncFo 5 and
                ' TotEncCl 3 give 12.
                rec.SetValue("StkPrz", dtTmp.Rows(0).Item("StDisp") + dtTmp.Rows(0).Item("TotEncFo") - dtTmp.Rows(0).Item("TotEncCl"))
              Else
                If TransformaEmString(rec.GetValue("Nome")) = "" Then
                  rec.SetValue("Nome", dtTmp.Rows(0).Item("Nome"))
                End If
              End If
            Else
              ' Cancelling keeps the cell in edit. IgnoraKeyDown stops the pending Enter/Tab from
              ' moving past it.
              IgnoraKeyDown = True
              e.Inner.Cancel = True
              MsgBox("O Artigo indicado não existe!", MsgBoxStyle.Information, "Projetos Orion")
              currentCell.Renderer.ControlText = ""
            End If
          End If

        ' A typed unit must exist in the unit table. An empty unit passes.
        Case "Unidade"
          If currentCell.Renderer.ControlText > "" Then
            dtTmp = oDados.LerUnidade(currentCell.Renderer.ControlText.ToString)
            If dtTmp.Rows.Count > 0 Then

            Else
              IgnoraKeyDown = True
              e.Inner.Cancel = True
              MsgBox("A Unidade indicada não existe!", MsgBoxStyle.Information, "Projetos Orion")
              currentCell.Renderer.ControlText = ""
            End If
          End If

        ' A blank quantity becomes 0 and either separator is normalised, so "3,5" or "3.5" both
        ' pass IsNumeric. A zero quantity is accepted here, but Bt_Conf_Click does not save such
        ' lines.
        Case "Quant"
          If Trim(currentCell.Renderer.ControlText) = "" Then
            currentCell.Renderer.ControlText = 0
          End If
          If DecimalSeparator = "," Then
            sNum = Replace(currentCell.Renderer.ControlText, ".", ",")
            currentCell.Renderer.ControlText = sNum
          ElseIf DecimalSeparator = "." Then
            sNum = Replace(currentCell.Renderer.ControlText, ",", ".")
            currentCell.Renderer.ControlText = sNum
          End If
          If (IsNumeric(currentCell.Renderer.ControlText) = True) Then

          Else
            IgnoraKeyDown = True
            e.Inner.Cancel = True
            MsgBox("Valor inválido!", MsgBoxStyle.Information, "Projetos Orion")
            currentCell.Renderer.ControlText = ""
            Exit Sub
          End If

        ' Same rules as Quant, but the normalised text is also written to the record at once.
        Case "PrUnit"
          If Trim(currentCell.Renderer.ControlText) = "" Then
            currentCell.Renderer.ControlText = 0
          End If
          If DecimalSeparator = "," Then
            sNum = Replace(currentCell.Renderer.ControlText, ".", ",")
            currentCell.Renderer.ControlText = sNum
          ElseIf DecimalSeparator = "." Then
            sNum = Replace(currentCell.Renderer.ControlText, ",", ".")
            currentCell.Renderer.ControlText = sNum
          End If
          If (IsNumeric(currentCell.Renderer.ControlText) = True) Then
            rec.SetValue("PrUnit", currentCell.Renderer.ControlText)
          Else
            IgnoraKeyDown = True
            e.Inner.Cancel = True
            MsgBox("Valor inválido!", MsgBoxStyle.Information, "Projetos Orion")
            currentCell.Renderer.ControlText = ""
            Exit Sub
          End If

        Case "Desconto"
          If Trim(currentCell.Renderer.ControlText) = "" Then
            currentCell.Renderer.ControlText = 0
          End If
          If DecimalSeparator = "," Then
            sNum = Replace(currentCell.Renderer.ControlText, ".", ",")
            currentCell.Renderer.ControlText = sNum
          ElseIf DecimalSeparator = "." Then
            sNum = Replace(currentCell.Renderer.ControlText, ",", ".")
            currentCell.Renderer.ControlText = sNum
          End If
          If (IsNumeric(currentCell.Renderer.ControlText) = True) Then
            rec.SetValue("Desconto", currentCell.Renderer.ControlText)
          Else
            IgnoraKeyDown = True
            e.Inner.Cancel = True
            MsgBox("Valor inválido!", MsgBoxStyle.Information, "Projetos Orion")
            currentCell.Renderer.ControlText = ""
            Exit Sub
          End If

        ' In approver mode for an approved internal request, a line marked red (Cor 1) cannot be
        ' selected for a new quotation, and its check is reset to False.
        Case "Cotada"

          If iTipo = 0 And iEstado = 2 And inbMenu = True Then
            If rec.GetValue("Cor") = 1 Then
              MsgBox("Impossível selecionar!", MsgBoxStyle.Information, "Projetos Orion")
              rec.SetValue("Cotada", False)
            End If
          End If
      End Select

    End If
  End Sub
#End Region
  ''' <summary>
  ''' Opens the supplier list. When a code is chosen, the Tab sent after it makes Tb_Forn_Validating
  ''' fill the supplier name.
  ''' </summary>
  Private Sub Bt_Forn_Click(sender As Object, e As EventArgs) Handles Bt_Forn.Click
    Dim myList As New cl_Listas
    Dim sDado As String = String.Empty
    sDado = myList.ListaFornecedores
    If sDado > "" Then
      Tb_Forn.Text = sDado.ToString
      Tb_Forn.Select()
      SendKeys.Send("{TAB}")
    Else
      Tb_Forn.Select()
    End If
    myList = Nothing
  End Sub
  ''' <summary>
  ''' Ctrl+L in the supplier box opens the same list as the button.
  ''' </summary>
  Private Sub Tb_Forn_KeyUp(sender As Object, e As KeyEventArgs) Handles Tb_Forn.KeyUp
    Dim ky As System.Windows.Forms.Keys = Keys.KeyCode
    Select Case e.KeyCode
      Case Keys.L
        If e.Control = True Then
          Call Bt_Forn_Click(sender, e)
        End If
    End Select
  End Sub
  ''' <summary>
  ''' A blank supplier is allowed and clears the name. Otherwise Fornecedores returns a list whose
  ''' first item "0" means not found and whose second item is the name shown.
  ''' </summary>
  Private Sub Tb_Forn_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Tb_Forn.Validating
    Dim mylsTemp As List(Of String)
    If Trim(Tb_Forn.Text) = "" Then
      Lb_Forn.Text = ""
      Exit Sub
    End If
    Dim myVal As New Cl_Validacoes
    mylsTemp = myVal.Fornecedores(Tb_Forn.Text)
    If mylsTemp.Item(0) = "0" Then
      e.Cancel = True
      MsgBox("O Fornecedor indicado não existe!", MsgBoxStyle.Information, "Projetos Orion")
      Tb_Forn.Text = ""
    Else
      Lb_Forn.Text = mylsTemp.Item(1)
      e.Cancel = False
    End If
  End Sub
  Private Sub bt_sair_Click(sender As Object, e As EventArgs) Handles bt_sair.Click
    Me.Close()
  End Sub
  ''' <summary>
  ''' Limpar already rebuilds the grid, so CarregaGrelha runs twice here.
  ''' </summary>
  Private Sub bt_cancelar_Click(sender As Object, e As EventArgs) Handles bt_cancelar.Click
    Limpar()
    CarregaGrelha()
    Tb_Numero.Select()
  End Sub
  ''' <summary>
  ''' Saves header and lines in one transaction. A new request takes number max + 1 (or 1 if the
  ''' type has none); lines are inserted or updated by their hidden Id, and pending deletions are
  ''' added. The form is cleared afterwards, whether the save worked or not.
  ''' </summary>
  Private Sub Bt_Conf_Click(sender As Object, e As EventArgs) Handles Bt_Conf.Click
    Dim dtTemp As DataTable
    Dim lNumeroLam As Long
    Dim iLinhas As Short
    Dim li As Short
    Dim iApaga As Short
    Dim xRec As Syncfusion.Grouping.Record
    Dim sErro As String
    Dim Lista As New List(Of String)
    If bNovoPedido = True Then
      ' Numbering is per request kind. A stored maximum of 41 gives 42.
      dtTemp = oDados.LerMaxPedidos(iTipo)
      If dtTemp.Rows.Count = 0 Then
        lNumeroLam = 1
      Else
        lNumeroLam = dtTemp.Rows(0).Item("MaxPedido") + 1
      End If
      ' A new internal request starts at state 0 unless iEstado is already 2, which happens when
      ' bt_Copiar_Click copies an approved request. A new order request always starts at 4.
      If iTipo = 0 Then
        If iEstado <> 2 Then
          iEstado = 0
        End If
      Else
        iEstado = 4
      End If
    Else
      lNumeroLam = TransformaEmLong(Tb_Numero.Text)
    End If
    ' Reading the header by number and kind decides between inserting a new header row and
    ' updating the existing one.
    dtTemp = oDados.LerPedidoCab(lNumeroLam, iTipo)
    Dim dtRow As DataRow
    If dtTemp.Rows.Count = 0 Then
      dtRow = dtTemp.NewRow
      dtRow("Numero") = lNumeroLam
      dtRow("Tipo") = iTipo
      dtRow("Data") = Dtp_Data.Value
      dtRow("Fornecedor") = Tb_Forn.Text
      dtRow("Estado") = iEstado
      dtRow("Ref") = Tb_Ref.Text
      dtRow("Anulado") = 0
      dtRow("OpNovo") = mySession.User_Id
      dtRow("DataNovo") = Now
      dtRow("OpUpdate") = mySession.User_Id
      dtRow("DataUpdate") = Now

      ' Only order requests record the imported quotation id. Internal requests store an empty
      ' Id_Doc.
      If iTipo = 0 Then
        dtRow("Id_Doc") = ""
      Else
        dtRow("Id_Doc") = sIdDocOrc
      End If

      dtRow("Doc_Seg") = ""

      ' A new header starts with no approval data. AtualizaEstadoPedido fills it when states 1 or
      ' 5 are approved.
      dtRow("DataAprovPI") = DBNull.Value
      dtRow("QuemAprovPI") = ""

      dtRow("DataAprovPE") = DBNull.Value
      dtRow("QuemAprovPE") = ""

      dtRow("Moeda") = Tb_Moeda.Text
      dtTemp.Rows.Add(dtRow)
      oDados.PreparaPedidoCab_Inserir(dtTemp, Lista)
    Else
      dtTemp.Rows(0).Item("Tipo") = iTipo
      dtTemp.Rows(0).Item("Data") = Dtp_Data.Value
      dtTemp.Rows(0).Item("Fornecedor") = Tb_Forn.Text
      dtTemp.Rows(0).Item("Estado") = iEstado
      dtTemp.Rows(0).Item("Ref") = Tb_Ref.Text
      dtTemp.Rows(0).Item("Anulado") = 0
      dtTemp.Rows(0).Item("OpUpdate") = mySession.User_Id
      dtTemp.Rows(0).Item("DataUpdate") = Now
      dtTemp.Rows(0).Item("Moeda") = Tb_Moeda.Text
      oDados.PreparaPedidoCab_Update(dtTemp, Lista, lNumeroLam, iTipo)
    End If

    ' Records.Count - 1 is -1 for an empty grid, so the loop body never runs.
    iLinhas = Grid.Table.Records.Count - 1
    For li = 0 To iLinhas
      xRec = Grid.Table.Records.Item(li)
      ' Lines without an article, or with a quantity of 0 or less, are skipped: they are neither
      ' saved nor queued for deletion.
      If Not IsDBNull(xRec.GetValue("Artigo")) And TransformaEmDouble(xRec.GetValue("Quant")) > 0 Then
        ' The stored line is looked up by request number and the grid row's hidden Id. No match
        ' means insert, a match means update.
        dtTemp = oDados.LerLinhaMovimento(TransformaEmLong(lNumeroLam), TransformaEmLong(xRec.GetValue("Id")))
        If dtTemp.Rows.Count = 0 Then
          dtRow = dtTemp.NewRow
          dtRow("Numero") = lNumeroLam
          dtRow("Tipo") = iTipo
          dtRow("Artigo") = xRec.GetValue("Artigo").ToString
          dtRow("Quant") = TransformaEmDouble(xRec.GetValue("Quant").ToString)
          dtRow("PrUnit") = TransformaEmDouble(xRec.GetValue("PrUnit").ToString)
          dtRow("Desconto") = TransformaEmDouble(xRec.GetValue("Desconto").ToString)
          dtRow("Arm") = sArm
          dtRow("CCusto") = xRec.GetValue("CCusto").ToString
          dtRow("Unidade") = xRec.GetValue("Unidade").ToString
          If IsDBNull(xRec.GetValue("DataEntrega")) Then
            dtRow("DataEntrega") = DBNull.Value
          Else
            dtRow("DataEntrega") = xRec.GetValue("DataEntrega").ToString
          End If
          ' New lines start unquoted. Imported lines of an order request keep their quotation line
          ' reference in DocOrcDetalhe.
          dtRow("Cotada") = False
          If iTipo = 0 Then
            dtRow("DocOrcDetalhe") = ""
          Else
            dtRow("DocOrcDetalhe") = xRec.GetValue("DocOrcDetalhe").ToString
          End If
          dtTemp.Rows.Add(dtRow)
          oDados.PreparaLinhaMovimento_Inserir(dtTemp, Lista)
        Else
          dtTemp.Rows(0).Item("Artigo") = xRec.GetValue("Artigo").ToString
          dtTemp.Rows(0).Item("Tipo") = iTipo
          dtTemp.Rows(0).Item("Quant") = TransformaEmDouble(xRec.GetValue("Quant").ToString)
          dtTemp.Rows(0).Item("PrUnit") = TransformaEmDouble(xRec.GetValue("PrUnit").ToString)
          dtTemp.Rows(0).Item("Desconto") = TransformaEmDouble(xRec.GetValue("Desconto").ToString)
          dtTemp.Rows(0).Item("Arm") = sArm
          dtTemp.Rows(0).Item("CCusto") = xRec.GetValue("CCusto").ToString
          dtTemp.Rows(0).Item("Unidade") = xRec.GetValue("Unidade").ToString
          If IsDBNull(xRec.GetValue("DataEntrega")) Then
            dtTemp.Rows(0).Item("DataEntrega") = DBNull.Value
          Else
            dtTemp.Rows(0).Item("DataEntrega") = xRec.GetValue("DataEntrega").ToString
          End If
          oDados.PreparaLinhaMovimento_Update(dtTemp, Lista, TransformaEmLong(Tb_Numero.Text), TransformaEmLong(xRec.GetValue("Id")))
        End If
      End If
    Next

    ' Apagar alguma linha

    iApaga = UBound(RegistosAApagar)
    ' Index 0 is unused, so after two deleted saved lines UBound is 2 and slots 1 and 2 are
    ' deleted.
    If iApaga > 0 Then
      For li = 1 To iApaga
        oDados.PreparaApagarMovimento(RegistosAApagar(li), Lista)
      Next
    End If

    ' All header, line and delete statements commit together. Only a new request reports its
    ' number.
    If oDados.GravaemTransacao(Lista) Then
      If bNovoPedido = True Then
        MsgBox("Foi criado o " & sModo & lNumeroLam, MsgBoxStyle.Information, "Projetos Orion")
      End If
    Else
      sErro = "Erro na gravação!"
      MsgBox(sErro, MsgBoxStyle.Critical, "Projetos Orion")
    End If
    Limpar()
    Tb_Numero.Select()
  End Sub
  ''' <summary>
  ''' Loads the request typed in Tb_Numero and sets the state-driven buttons. A blank number means a
  ''' new request and enables saving. An unknown number, or one the user may not open, is cleared
  ''' with a message and bNovoPedido stays True.
  ''' </summary>
  Private Sub Tb_Numero_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Tb_Numero.Validating
    Dim dtTemp As DataTable
    Dim lNum As Long
    Dim iAnulado As Short
    Dim bPode = True
    bNovoPedido = True
    If Tb_Numero.Text > "" Then
      lNum = TransformaEmLong(Tb_Numero.Text)
      dtTemp = oDados.LerPedidoCab(lNum, iTipo)
      If dtTemp.Rows.Count > 0 Then
        ' iEstado and iEmAberto are set before VerSePode and the grid layout read them.
        iEstado = dtTemp.Rows(0).Item("Estado")
        iEmAberto = dtTemp.Rows(0).Item("AbertoParaOrc")
        VerSePode(bPode, iEmAberto)
        If bPode = True Then
          bNovoPedido = False
          Dtp_Data.Value = dtTemp.Rows(0).Item("Data")
          Tb_Forn.Text = dtTemp.Rows(0).Item("Fornecedor")
          Tb_Ref.Text = dtTemp.Rows(0).Item("Ref")
          Tb_Moeda.Text = dtTemp.Rows(0).Item("Moeda")
          iAnulado = dtTemp.Rows(0).Item("Anulado")
          ' Shows the state and gives bt_Aprov the caption of the next step, for example "Gerar
          ' Orçamento" in state 2.
          Select Case dtTemp.Rows(0).Item("Estado")

            Case 0
              Lb_Estado.Text = "Ped. Interno"
              bt_Aprov.Text = "Pedir Aprovação"

            Case 1
              Lb_Estado.Text = "Ped. Interno-Em Aprovação"
              bt_Aprov.Text = "Enviar Aprovação"

            Case 2
              Lb_Estado.Text = "Ped. Interno-Aprovado"
              bt_Aprov.Text = "Gerar Orçamento"

            Case 3
              Lb_Estado.Text = "Ped. Interno-Orçamento"

            Case 4
              Lb_Estado.Text = "Ped. Encomenda"
              bt_Aprov.Text = "Pedir Aprovação"

            Case 5
              Lb_Estado.Text = "Ped. Encomenda-Em Aprovação"
              bt_Aprov.Text = "Enviar Aprovação"

            Case 6
              Lb_Estado.Text = "Ped. Encomenda-Aprovado"
              bt_Aprov.Text = "Gerar Encomenda"

            Case 7
              Lb_Estado.Text = "Ped. Encomenda-Encomenda"
          End Select
          ' A request with a source document can no longer import a quotation.
          If dtTemp.Rows(0).Item("Id_Doc") > "" Then
            lb_IdDoc.Text = dtTemp.Rows(0).Item("Id_Doc")
            Bt_Importar.Visible = False
          Else
            lb_IdDoc.Text = ""
          End If

          If dtTemp.Rows(0).Item("Doc_Seg") > "" Then
            lb_DocSeg.Text = dtTemp.Rows(0).Item("Doc_Seg")
          Else
            lb_DocSeg.Text = ""
          End If
          ' The approval line is shown for internal requests from state 2 when an approver was
          ' recorded, and for order requests from state 6.
          If iTipo = 0 And iEstado >= 2 Then
            If dtTemp.Rows(0).Item("QuemAprovPI") > "" Then
              Lb_Aprovado.Text = "Aprovado por " & dtTemp.Rows(0).Item("QuemAprovPI") & " em " & Format(dtTemp.Rows(0).Item("DataAprovPI"), "dd-MM-yyyy HH:mm:ss")
            End If
          End If
          If iTipo = 1 And iEstado >= 6 Then
            Lb_Aprovado.Text = "Aprovado por " & dtTemp.Rows(0).Item("QuemAprovPE") & " em " & Format(dtTemp.Rows(0).Item("DataAprovPE"), "dd-MM-yyyy HH:mm:ss")
          End If
          dtTemp = oDados.LerFornecedor(Tb_Forn.Text)
          If dtTemp.Rows.Count > 0 Then
            Lb_Forn.Text = dtTemp.Rows(0).Item("Nome")
          Else
            Lb_Forn.Text = ""
          End If
          ' The grid setup runs first. In approver mode and state 2, DesmarcaMarca clears every
          ' Cotada check so the approver starts with no selection. VerificaOrf_Enf adds the Cor
          ' column before ActGrelhaCampos, which configures Cor under the same condition.
          dtTemp = oDados.LerMovimentos(lNum, iTipo)

          ActGrelha(Grid, True, True, True)
          If iEstado = 2 And inbMenu Then
            DesmarcaMarca(dtTemp)
          End If
          If iTipo = 0 And iEstado = 2 And inbMenu Then
            VerificaOrf_Enf(dtTemp, Tb_Numero.Text)
          End If
          ActGrelhaCampos(Grid, dtTemp)
          ' A cancelled request is shown read-only: no save, cancel, approval or copy.
          If iAnulado = 1 Then
            lb_Anulado.Text = "ANULADO"
            bt_Anular.Enabled = False
            Bt_Conf.Enabled = False
            bt_Aprov.Visible = False
            bt_NaoAprov.Visible = False
            bt_Copiar.Visible = False

          Else
            lb_Anulado.Text = ""
            ' Only the editable states 0 and 4 allow saving and cancelling.
            If iEstado = 0 Or iEstado = 4 Then
              bt_Anular.Enabled = True
              Bt_Conf.Enabled = True
            Else
              bt_Anular.Enabled = False
              Bt_Conf.Enabled = False
            End If
            ' States 3 and 7 are final. States 1 and 5 show approve and reject only to approvers.
            ' States 2 and 6 show the document-generation button only in approver mode, and states
            ' 0 and 4 always show the request-approval button.
            If iEstado = 3 Or iEstado = 7 Then
              bt_Aprov.Visible = False
              bt_NaoAprov.Visible = False
            ElseIf iEstado = 1 Or iEstado = 5 Then
              If inbMenu = False Then
                bt_Aprov.Visible = False
                bt_NaoAprov.Visible = False
              Else
                bt_Aprov.Visible = True
                bt_NaoAprov.Visible = True
              End If
            Else
              If inbMenu = False And (iEstado = 2 Or iEstado = 6) Then
                bt_Aprov.Visible = False
              Else
                bt_Aprov.Visible = True
              End If

              bt_NaoAprov.Visible = False
            End If
            bt_Copiar.Visible = True
            ' Closing an internal request that is open for quotation needs user level 2.
            If iEstado = 2 And iEmAberto = 1 And mySession.User_Nivel = 2 Then
              Bt_Fechar.Visible = True
            End If
            ' The quotations list applies only to internal requests (states 0 to 3).
            If iEstado < 4 Then Bt_Orc.Visible = True
          End If
        Else
          MsgBox("O Utilizador não tem permissão!   " & lNum, MsgBoxStyle.Information, "Projetos Orion")
          Tb_Numero.Text = ""
          Tb_Numero.Select()
        End If
      Else
        MsgBox("Pedido não existente!   " & lNum, MsgBoxStyle.Information, "Projetos Orion")
        Tb_Numero.Text = ""
        Tb_Numero.Select()
      End If
    Else
      Bt_Conf.Enabled = True
    End If
  End Sub
  ''' <summary>
  ''' Lists requests of the current kind. The Tab sent after a choice triggers Tb_Numero_Validating
  ''' to load it.
  ''' </summary>
  Private Sub Bt_Pedidos_Click(sender As Object, e As EventArgs) Handles Bt_Pedidos.Click
    Dim myList As New cl_Listas
    Dim sDado As String = String.Empty
    sDado = myList.ListaPedidos(iTipo)
    If sDado > "" Then
      Tb_Numero.Text = sDado.ToString
      Tb_Numero.Select()
      SendKeys.Send("{TAB}")
    Else
      Tb_Numero.Select()
    End If
    myList = Nothing
  End Sub
  Private Sub Tb_Numero_KeyUp(sender As Object, e As KeyEventArgs) Handles Tb_Numero.KeyUp
    Dim ky As System.Windows.Forms.Keys = Keys.KeyCode
    Select Case e.KeyCode
      Case Keys.L
        If e.Control = True Then
          Call Bt_Pedidos_Click(sender, e)
        End If
    End Select
  End Sub
  ''' <summary>
  ''' Removal is allowed only in the editable state of each kind. Each allowed removal grows the
  ''' array by one slot, but only a nonzero Id is written into it, so a new unsaved row leaves its
  ''' slot at 0.
  ''' </summary>
  Private Sub Grid_RecordDeleting(sender As Object, e As RecordEventArgs) Handles Grid.RecordDeleting
    Dim xRecord As Record
    Dim iPos As Short
    xRecord = Grid.Table.CurrentRecord
    If (iTipo = 0 And iEstado = 0) Or (iTipo = 1 And iEstado = 4) Then
      ' With only slot 0 present, the length is 1, so the first removed Id goes into slot 1.
      iPos = RegistosAApagar.Length
      ReDim Preserve RegistosAApagar(iPos)
      If TransformaEmInteiro(xRecord.GetValue("Id")) <> 0 Then
        RegistosAApagar(iPos) = TransformaEmInteiro(xRecord.GetValue("Id"))
      End If
    Else
      MsgBox("Impossível anular!" & vbCrLf & "O estado não permite.", MsgBoxStyle.Information, "Projetos Orion")
      ' Cancelling the event keeps the row in the grid.
      CType(e, CancelEventArgs).Cancel = True
    End If

  End Sub
  ''' <summary>
  ''' Cancellation sets Anulado to 1 on the header only and stamps the user and time. The lines are
  ''' left as they are. It uses the same state rule as line removal.
  ''' </summary>
  Private Sub bt_Anular_Click(sender As Object, e As EventArgs) Handles bt_Anular.Click
    If (iTipo = 0 And iEstado = 0) Or (iTipo = 1 And iEstado = 4) Then
      If MsgBox("Confirma a anulação do Pedido? ", MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2 + MsgBoxStyle.YesNo, "Projetos Orion") = MsgBoxResult.Yes Then
        Dim dt As DataTable
        Dim lNum As Long = TransformaEmLong(Tb_Numero.Text)
        dt = oDados.LerPedidoCab(lNum, iTipo)
        If dt.Rows.Count > 0 Then
          dt.Rows(0).Item("Anulado") = 1
          dt.Rows(0).Item("OpUpdate") = mySession.User_Id
          dt.Rows(0).Item("DataUpDate") = Now
          oDados.AtualizaPedido(dt, lNum, iTipo)
        End If
        Limpar()
        Tb_Numero.Select()
      End If
    Else
      MsgBox("Impossível anular!" & vbCrLf & "O estado não permite.", MsgBoxStyle.Information, "Projetos Orion")
    End If
  End Sub
  ''' <summary>
  ''' Double-clicking a cell with an article opens the stock by warehouse for that article in a
  ''' modal window.
  ''' </summary>
  Private Sub Grid_TableControlCurrentCellControlDoubleClick(sender As Object, e As Syncfusion.Windows.Forms.Grid.Grouping.GridTableControlControlEventArgs) Handles Grid.TableControlCurrentCellControlDoubleClick
    Dim frm As Syncfusion.Grouping.Record
    Dim sArtigo As String
    Dim frmArm As FrmArmazens
    Dim tc As GridTableControl

    tc = CType(e.TableControl, GridTableControl)
    frm = tc.Table.CurrentRecord
    If Not frm Is Nothing Then
      If Not IsDBNull(frm.GetValue("Artigo")) And Not IsNothing(frm.GetValue("Artigo")) Then
        sArtigo = frm.GetValue("Artigo").ToString
        frmArm = New FrmArmazens()
        frmArm.inArtigo = sArtigo
        frmArm.inNomeArtigo = frm.GetValue("Nome").ToString
        frmArm.ShowDialog()
        frmArm = Nothing
      End If
    End If
  End Sub
  ''' <summary>
  ''' Advances the request one step after confirmation. State 2 builds one ERP quotation per
  ''' supplier chosen for the checked lines. State 6 builds the order document and then advances.
  ''' States 0, 1, 4 and 5 only mail and advance.
  ''' </summary>
  Private Sub bt_Aprov_Click(sender As System.Object, e As System.EventArgs) Handles bt_Aprov.Click
    Dim sParaQuem As String = ""
    Dim sIdDoc As String = ""
    Dim sFornec As String = ""
    Dim smoedas As String = ""
    Dim bTem As Boolean
    Dim aFornec() As String
    Dim sMM() As String
    Dim bErro = False
    If MsgBox("Confirma a Operação? ", MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2 + MsgBoxStyle.YesNo, "Projetos Orion") = MsgBoxResult.Yes Then
      If iEstado = 2 Then

        ' At least one visible row must be checked, or nothing is generated.
        VerificaMarcados(bTem)
        If bTem Then
          Dim frmPF As New FrmPedeFornec()
          frmPF.inFornec = ""
          frmPF.inMoedas = ""
          frmPF.inSelForn = False
          frmPF.ShowDialog()
          ' When inSelForn is still False after the dialog closes, nothing is generated.
          If frmPF.inSelForn = False Then
            frmPF = Nothing
            Exit Sub
          End If
          sFornec = frmPF.inFornec
          smoedas = frmPF.inMoedas
          ' Suppliers and currencies come "/"-separated and pair by position: two suppliers with
          ' two currencies give two documents, each in its own currency.
          aFornec = Split(sFornec, "/")
          sMM = Split(smoedas, "/")
          frmPF = Nothing
          GeraDocERP(sIdDoc, aFornec, sMM, "", bErro)
          If bErro = False Then
            ' After the documents exist, the checked lines are saved as quoted and each document
            ' is recorded with its supplier. Approvers are mailed, and the header is flagged open
            ' for quotation without changing its state. These steps read Tb_Numero, so they must
            ' run before the form is cleared.
            MarcaCotados()
            Grava_PedidosOrc(sIdDoc, sFornec)
            LerParaQuem(sParaQuem)
            EnviaMail(sParaQuem, 0, sIdDoc)
            AtualizaEstadoPedidoEstado_2()
            bRefresca = True
            If inNumero = 0 Then
              Limpar()
              Tb_Numero.Select()
            Else
              Me.Close()
            End If
            Exit Sub
          Else
            If inNumero = 0 Then
              Limpar()
              Tb_Numero.Select()
            Else
              Me.Close()
            End If
            Exit Sub
          End If
        Else
          MsgBox("Pedido sem Artigos marcados!", MsgBoxStyle.Information, "Projetos Orion")
          Exit Sub
        End If

      Else

        If iEstado = 6 Then
          ' Order requests send one document for the header supplier and currency.
          aFornec = Split(Tb_Forn.Text, "/")
          sMM = Split(Tb_Moeda.Text, "/")
          aFornec(0) = Tb_Forn.Text
          sMM(0) = Tb_Moeda.Text
          GeraDocERP(sIdDoc, aFornec, sMM, lb_IdDoc.Text, bErro)
          If bErro = True Then
            If inNumero = 0 Then
              Limpar()
              Tb_Numero.Select()
            Else
              Me.Close()
            End If
            Exit Sub

          Else
            ' Drops the trailing comma GeraDocERP appends, so one document id is stored as
            ' Doc_Seg.
            sIdDoc = Mid(sIdDoc, 1, Len(sIdDoc) - 1)
          End If
        End If
        ' Recipients are chosen from the state before it advances, so they are the users
        ' responsible for the next step.
        LerParaQuem(sParaQuem)
        EnviaMail(sParaQuem, 0, sIdDoc)

        ' AtualizaEstadoPedido overwrites Doc_Seg, so internal requests store an empty value and
        ' order requests store the generated order id.
        If iTipo = 0 Then
          AtualizaEstadoPedido(0, "", "")
        Else
          AtualizaEstadoPedido(0, "", sIdDoc)

        End If
        bRefresca = True
      End If
    End If
    If inNumero = 0 Then
      Limpar()
      Tb_Numero.Select()
    Else
      Me.Close()
    End If
  End Sub
  ''' <summary>
  ''' Only confirms and opens the notes panel. The state goes back when Bt_Validar or Bt_SairNotas
  ''' calls FinalizaNaoAprovado.
  ''' </summary>
  Private Sub bt_NaoAprov_Click(sender As Object, e As EventArgs) Handles bt_NaoAprov.Click
    Dim sParaQuem As String = ""
    Dim sIdDoc As String = ""
    sNotas = ""
    If MsgBox("Confirma a Operação? ", MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2 + MsgBoxStyle.YesNo, "Projetos Orion") = MsgBoxResult.Yes Then
      GroupBox3.Visible = True
      Tb_Notas.Select()

    Else
      If inNumero = 0 Then
        Limpar()
        Tb_Numero.Select()
      Else
        Me.Close()
      End If
    End If
  End Sub
  ''' <summary>
  ''' Appends to sParaQuem the e-mails of users whose permission matches the step after iEstado.
  ''' State 0 goes to approvers and state 1 back to requesters; 2, 4, 5 and 6 follow the same
  ''' pattern, and 3 and 7 match nobody. Users without an e-mail are skipped, and the trailing ";"
  ''' is removed, so two matches give two addresses joined by one ";".
  ''' </summary>
  Public Sub LerParaQuem(ByRef sParaQuem As String)

    Dim dt As DataTable
    dt = oDados.LerUtilizadores
    If dt.Rows.Count > 0 Then
      ' Rows are typed As Object, so Item and the comparisons bind late at run time.
      For Each row As Object In dt.Rows
        If row.Item("eMail") > "" Then
          Select Case iEstado
            Case 0
              If row.Item("AprovarPedInterno") = 1 Then
                sParaQuem = sParaQuem & row.Item("eMail") & ";"
              End If
            Case 1
              If row.Item("PedidoInterno") = 1 Then
                sParaQuem = sParaQuem & row.Item("eMail") & ";"
              End If
            Case 2
              If row.Item("GerarOrcamento") = 1 Then
                sParaQuem = sParaQuem & row.Item("eMail") & ";"
              End If
            Case 4
              If row.Item("AprovarPedEncomenda") = 1 Then
                sParaQuem = sParaQuem & row.Item("eMail") & ";"
              End If
            Case 5
              If row.Item("PedidoEncomenda") = 1 Then
                sParaQuem = sParaQuem & row.Item("eMail") & ";"
              End If
            Case 6
              If row.Item("GerarEncomenda") = 1 Then
                sParaQuem = sParaQuem & row.Item("eMail") & ";"
              End If
          End Select
        End If
      Next
      If Len(sParaQuem) > 0 Then
        sParaQuem = Mid(sParaQuem, 1, Len(sParaQuem) - 1)
      End If
    End If
  End Sub
  ''' <summary>
  ''' iAprov 0 moves the state up one and, when leaving 1 or 5, records who approved and when. Any
  ''' other value moves it down one (1 to 0, 5 to 4). Doc_Seg is overwritten with sDocSeg, and the
  ''' form is cleared at the end, so callers must read form fields first.
  ''' </summary>
  Public Sub AtualizaEstadoPedido(ByVal iAprov As Short, ByVal sIdDoc As String, ByVal sDocSeg As String)
    Dim dtTemp As DataTable
    Dim lNum As Long = TransformaEmLong(Tb_Numero.Text)
    dtTemp = oDados.LerPedidoCab(lNum, iTipo)
    If dtTemp.Rows.Count > 0 Then
      If iAprov = 0 Then
        dtTemp.Rows(0).Item("Estado") = iEstado + 1
        If iEstado = 1 Then
          dtTemp.Rows(0).Item("QuemAprovPI") = mySession.User_Id
          dtTemp.Rows(0).Item("DataAprovPI") = Now
        End If
        If iEstado = 5 Then
          dtTemp.Rows(0).Item("QuemAprovPE") = mySession.User_Id
          dtTemp.Rows(0).Item("DataAprovPE") = Now
        End If
      Else
        dtTemp.Rows(0).Item("Estado") = iEstado - 1 ' É o Não Aprovado
      End If

      dtTemp.Rows(0).Item("OpUpdate") = mySession.User_Id
      dtTemp.Rows(0).Item("DataUpDate") = Now
      dtTemp.Rows(0).Item("Doc_Seg") = sDocSeg
      oDados.AtualizaPedido(dtTemp, lNum, iTipo)
    End If
    Limpar()
    Tb_Numero.Select()


  End Sub
  ''' <summary>
  ''' Reads server and addresses from the ini file, picks a template by iEstado and iAprov, fills
  ''' its placeholders and sends. Failures come back as text and are shown, not raised. A fixed
  ''' "Para" in the ini replaces the computed recipients.
  ''' </summary>
  Public Sub EnviaMail(ByVal sParaQuem As String, ByVal iAprov As Short, ByVal sIdDoc As String)
    Dim ini As New Geral.ini
    Dim Baseg As New Geral.Base
    Dim xEmail As New Cl_EnviarMail
    Dim sAssunto As String = ""
    Dim sPara As String
    Dim sCC As String
    Dim sBCC As String
    Dim sFrom As String
    Dim sReplyTo As String
    Dim sPassword As String
    Dim sPorta As String
    Dim sServer As String
    Dim ssl As String
    Dim SN As String
    Dim sModelo As String = ""
    Dim sHTML As String
    Dim smsgErro As String
    Dim sPercurso As String

    ini.FicheiroIni = mySession.FicheiroIni
    sPara = ini.Ler("EMAIL_Clientes", "Para", False)
    sCC = ini.Ler("EMAIL_Clientes", "CC", False)
    sBCC = ini.Ler("EMAIL_Clientes", "BCC", False)
    sFrom = ini.Ler("SMTP", "emailEmissor", False)
    sReplyTo = ini.Ler("SMTP", "emailEmissor", False)
    ' The stored password is decrypted before use.
    sPassword = Baseg.Desencripta(ini.Ler("SMTP", "Password", False))
    sPorta = ini.Ler("SMTP", "Porta", False)
    sServer = ini.Ler("SMTP", "Servidor", False)
    ssl = ini.Ler("SMTP", "ssl", False)

    sPercurso = Application.StartupPath
    ' States 3 and 7 match no case, so no template or subject is set for them.
    Select Case iEstado
      Case 0, 4 ' Pedir Aprovação
        sModelo = sPercurso & "\Modelos\ModeloMailPedirAprov.html"
        sAssunto = "Pedido de Aprovação - " & sEmpresa
      Case 1, 5
        If iAprov = 0 Then  ' Aprovado
          sModelo = sPercurso & "\Modelos\ModeloMailEnviarAprov.html"
          sAssunto = "Envio de Aprovação - " & sEmpresa
        Else  ' Não Aprovado
          sModelo = sPercurso & "\Modelos\ModeloMailEnviarNaoAprov.html"
          sAssunto = "Envio de Não Aprovação - " & sEmpresa
        End If
      Case 2, 6
        sModelo = sPercurso & "\Modelos\ModeloMailEnvioDoc.html"
        sAssunto = "Documento Gerado - " & sEmpresa
    End Select
    ' The grid argument is empty, so the template line with <BODY> is dropped from the result.
    sHTML = LerModeloHTML(sModelo, "", sPercurso)
    SubstituirVariaveis(Tb_Numero.Text, sModo, mySession.User_Name, sIdDoc, sHTML)
    ' Entity encoding runs after substitution, so accents in the notes and user name are encoded
    ' too.
    sHTML = TransformaEmHtml(sHTML)
    smsgErro = ""
    If sPara = "" Then

      SN = sParaQuem
    Else
      SN = sPara
    End If
    xEmail.Enviar(sFrom, SN, sAssunto, sHTML, sCC, sBCC, smsgErro, sReplyTo, sPassword, sPorta, sServer, "", ssl)
    If smsgErro > "" Then
      MsgBox("Erro ao enviar eMail!" & vbCrLf & smsgErro, MsgBoxStyle.Information, "Projetos Orion")
    End If
  End Sub
  Public Function LerModeloHTML(ByVal sFicheiro As String, ByVal sGrelhaHTML As String, ByVal sPercursoCss As String) As String
    Dim BuilderTemp As New System.Text.StringBuilder()
    Dim LeituraTempFile As System.IO.StreamReader
    Dim LinhaTempFile As String
    Dim Css As String
    Css = sPercursoCss & "\Mapas\minimal-table.css"
    Dim sAssinatura As String = sPercursoCss & "\Mapas\Assinatura.JPG"
    Try
      LeituraTempFile = New System.IO.StreamReader(sFicheiro, System.Text.Encoding.Default)
      Do
        LinhaTempFile = LeituraTempFile.ReadLine
        If LinhaTempFile Is Nothing Then
          Exit Do
        End If
        If LinhaTempFile.Contains("<BODY>") Then
          BuilderTemp.Append(sGrelhaHTML)
        ElseIf LinhaTempFile.Contains("@css@") Then
          BuilderTemp.Append(Replace(LinhaTempFile, "@css@", Css))
        ElseIf LinhaTempFile.Contains("@Assinatura.JPG@") Then
          BuilderTemp.Append(Replace(LinhaTempFile, "@Assinatura.JPG@", sAssinatura))
        ElseIf LinhaTempFile.Contains("<BODY>") Then
        Else
          BuilderTemp.Append(LinhaTempFile)
        End If
      Loop
      LeituraTempFile.Close()
      LeituraTempFile.Dispose()
    Catch ex As Exception
      System.Console.WriteLine(ex.Message)
    End Try
    Return BuilderTemp.ToString()
  End Function
  ''' <summary>
  ''' Replaces the listed Portuguese accented letters and the ordinal signs with HTML named
  ''' entities; other characters pass unchanged. "Não" becomes "N&amp;atilde;o".
  ''' </summary>
  Public Function TransformaEmHtml(ByVal texto As String) As String
    Dim xTemp As String
    xTemp = Replace(texto, "á", "&aacute;")
    xTemp = Replace(xTemp, "Á", "&Aacute;")
    xTemp = Replace(xTemp, "ã", "&atilde;")
    xTemp = Replace(xTemp, "Ã", "&Atilde;")
    xTemp = Replace(xTemp, "â", "&acirc;")
    xTemp = Replace(xTemp, "Â", "&Acirc;")
    xTemp = Replace(xTemp, "à", "&agrave;")
    xTemp = Replace(xTemp, "À", "&Agrave;")
    xTemp = Replace(xTemp, "é", "&eacute;")
    xTemp = Replace(xTemp, "É", "&Eacute;")
    xTemp = Replace(xTemp, "ê", "&ecirc;")
    xTemp = Replace(xTemp, "Ê", "&Ecirc;")
    xTemp = Replace(xTemp, "í", "&iacute;")
    xTemp = Replace(xTemp, "Í", "&Iacute;")
    xTemp = Replace(xTemp, "ó", "&oacute;")
    xTemp = Replace(xTemp, "Ó", "&Oacute;")
    xTemp = Replace(xTemp, "õ", "&otilde;")
    xTemp = Replace(xTemp, "Õ", "&Otilde;")
    xTemp = Replace(xTemp, "ô", "&ocirc;")
    xTemp = Replace(xTemp, "Ô", "&Ocirc;")
    xTemp = Replace(xTemp, "ú", "&uacute;")
    xTemp = Replace(xTemp, "Ú", "&Uacute;")
    xTemp = Replace(xTemp, "ç", "&ccedil;")
    xTemp = Replace(xTemp, "º", "&ordm;")
    xTemp = Replace(xTemp, "ª", "&ordf;")
    xTemp = Replace(xTemp, "Ç", "&Ccedil;")
    Return xTemp
  End Function
  Public Sub SubstituirVariaveis(ByVal lNumero As Long, ByVal sModo As String, ByVal sNome As String, ByVal sIdDoc As String, ByRef sFinal As String)
    sFinal = Replace(sFinal, "@Numero@", lNumero)
    sFinal = Replace(sFinal, "@Pedido@", sModo)
    sFinal = Replace(sFinal, "@NomeUtilizador@", sNome)
    sFinal = Replace(sFinal, "@DocERP@", sIdDoc)
    sFinal = Replace(sFinal, "@Notas@", sNotas)
  End Sub
  ''' <summary>
  ''' Builds parallel line arrays for CriaDOC, then creates one document per supplier and collects
  ''' their ids. Slot 0 is unused, slot 1 is a text line (type 4) naming the request, and article
  ''' lines (type 1) start at slot 2. bErro is True when no line qualifies or any document fails.
  ''' </summary>
  Public Sub GeraDocERP(ByRef sIdDoc As String, ByVal aFornec() As String, ByVal aMoedas() As String, ByVal sOrcOriginal As String, ByRef bErro As Boolean)
    Dim sArtig(0) As String
    Dim dQtd(0) As Decimal
    Dim dPrUnit(0) As Decimal
    Dim sDescr(0) As String
    Dim sArmaz(0) As String
    Dim iTpLin(0) As Short
    Dim sUnid(0) As String
    Dim dDesc(0) As Decimal
    Dim sCC(0) As String
    Dim sDataEntrega(0) As String
    Dim iLinhasOrc(0) As Short
    Dim xRec As Syncfusion.Grouping.Record
    Dim iL As Short
    Dim DocsCriados As Long = 0
    Dim SerieFinal As String = ""
    Dim Msg As String = ""
    Dim sDocOrigem As String = ""
    Dim Lista As New List(Of String)
    Dim i, iLin As Short
    Dim bCota As Boolean
    Dim aDoc() As String

    Dim lDocOrc As Long
    Dim iAnoOrc As Short
    Dim ty As String = ""
    Dim ta As String = ""
    Dim sTpDocSeg As String
    Dim sSerieSeg As String

    ' Starting at 1 makes the first qualifying row land in slot 2, leaving slot 1 for the text
    ' line.
    iLin = 1

    ' Only rows passing the grid's current filter are used, so a filtered-out line is never sent.
    For iL = 0 To Grid.Table.FilteredRecords.Count - 1

      xRec = Grid.Table.FilteredRecords.Item(iL)
      ' Internal requests send only checked lines. Order requests send every visible line.
      If iTipo = 0 Then
        bCota = CBool(xRec.GetValue("Cotada"))
      Else
        bCota = True
      End If
      If bCota Then
        iLin = iLin + 1
        ReDim Preserve sArtig(iLin)
        ReDim Preserve dQtd(iLin)
        ReDim Preserve dPrUnit(iLin)
        ReDim Preserve sDescr(iLin)
        ReDim Preserve sArmaz(iLin)
        ReDim Preserve iTpLin(iLin)
        ReDim Preserve sUnid(iLin)
        ReDim Preserve dDesc(iLin)
        ReDim Preserve sCC(iLin)
        ReDim Preserve sDataEntrega(iLin)
        ReDim Preserve iLinhasOrc(iLin)

        sArtig(iLin) = CStr(xRec.GetValue("Artigo"))
        dQtd(iLin) = CDec(xRec.GetValue("Quant"))
        sDescr(iLin) = CStr(xRec.GetValue("Nome"))

        ' Internal request lines carry no price or discount and no quotation link.
        If iTipo = 0 Then
          dPrUnit(iLin) = 0
          dDesc(iLin) = 0
          iLinhasOrc(iLin) = 0
          ty = ""
          ta = ""
          lDocOrc = 0
          iAnoOrc = 0

        Else
          dPrUnit(iLin) = CDec(xRec.GetValue("PrUnit"))
          dDesc(iLin) = CDec(xRec.GetValue("Desconto"))
          ' DocOrcDetalhe is "type/year/series/number/line", built by CarregaLinhasOrcamento. ty,
          ' ta, lDocOrc and iAnoOrc keep the last imported line's values (a line typed by hand
          ' leaves them). CriaDOC applies them to every line with a source line number, so all
          ' imported lines must come from one quotation.
          If Not IsDBNull(xRec.GetValue("DocOrcDetalhe")) AndAlso xRec.GetValue("DocOrcDetalhe") > "" Then
            aDoc = Split(xRec.GetValue("DocOrcDetalhe"), "/")
            iLinhasOrc(iLin) = TransformaEmInteiro(aDoc(4))
            ty = aDoc(0)
            ta = aDoc(2)
            lDocOrc = TransformaEmLong(aDoc(3))
            iAnoOrc = TransformaEmInteiro(aDoc(1))
          Else
            iLinhasOrc(iLin) = 0
          End If
        End If
        sArmaz(iLin) = sArm
        iTpLin(iLin) = 1
        sUnid(iLin) = CStr(xRec.GetValue("Unidade"))

        sCC(iLin) = CStr(xRec.GetValue("CCusto"))
        ' Lines without a delivery date use today's date.
        If Not IsDBNull(xRec.GetValue("DataEntrega")) Then
          sDataEntrega(iLin) = Format(xRec.GetValue("DataEntrega"), "dd-MM-yyyy")
        Else
          sDataEntrega(iLin) = Format(Now, "dd-MM-yyyy")
        End If

      End If
    Next
    ' iLin above 1 means at least one line qualified. Three qualifying rows give iLin 4 and arrays
    ' 0 to 4.
    If iLin > 1 Then
      sArtig(1) = ""
      dQtd(1) = 1
      dPrUnit(1) = 0
      sArmaz(1) = sArm
      If iTipo = 0 Then
        ' The description is cut to 80 characters.
        sDescr(1) = Mid("Pedido Interno Nº " & Me.Tb_Numero.Text, 1, 80)
      Else
        sDescr(1) = Mid("Pedido Encomenda Nº " & Me.Tb_Numero.Text, 1, 80)
      End If
      sUnid(1) = ""
      sCC(1) = ""
      sDataEntrega(1) = Format(Now, "dd-MM-yyyy")
      iLinhasOrc(1) = 0
      iTpLin(1) = 4
      If iTipo = 0 Then
        sTpDocSeg = sTpDocORF
        sSerieSeg = sSerieORF
      Else
        sTpDocSeg = sTpDocENF
        sSerieSeg = sSerieENF
      End If
      sIdDoc = ""
      ' aMoedas must have at least as many entries as aFornec. The loop stops at the first
      ' failure, and documents already created for earlier suppliers stay in the ERP.
      For i = 0 To UBound(aFornec)
        CriaDOC("E", 1, aFornec(i), sSetor, Tb_Ref.Text, sTpDocSeg, sSerieSeg, DocsCriados, SerieFinal, sArtig, sDescr, dQtd, dPrUnit, dDesc, sArmaz, iTpLin, sUnid, sCC, sDataEntrega, aMoedas(i), ty, iAnoOrc, ta, lDocOrc, iLinhasOrc, 0, 0, Msg)
        If Msg = "" Then
          sDocOrigem = "Foram gerado(s) o(s) Documento(s)   " & vbCrLf & sTpDocSeg & "/" & SerieFinal & "/" & DocsCriados
          ' Each id is type/year/series/number followed by a comma, with the year taken from the
          ' current clock. Callers remove the final comma.
          sIdDoc = sIdDoc & sTpDocSeg & "/" & Year(Now) & "/" & SerieFinal & "/" & DocsCriados & ","
          bErro = False
        Else
          sDocOrigem = "Ocorreu erro na geração do Documento!" & vbCrLf & Msg
          MsgBox(sDocOrigem, MsgBoxStyle.Critical, "Projetos Orion")
          bErro = True
          Exit Sub
        End If
      Next

    Else
      MsgBox("Pedido sem linhas!", MsgBoxStyle.Information, "Projetos Orion")
      bErro = True
    End If
  End Sub
  ''' <summary>
  ''' Builds a commercial document header and lines and inserts them through the ERP library. The
  ''' number and series are read back from myHeader after success; on failure only sTexto is set, so
  ''' callers must pass it empty and test it. iModo 1 uses external numbering with lDocExterno, 0
  ''' normal, any other value a planned origin; GeraDocERP always passes 0.
  ''' </summary>
  Public Sub CriaDOC(ByVal sQual As String, ByVal iTpterc As Short, ByVal sTerc As String, ByVal sSetor As String, ByVal sProcesso As String, _
                   ByVal sTpDoc As String, ByVal sSerie As String, ByRef lNumeroFinal As Long, ByRef sSerieFinal As String, _
                   ByVal sArtigos() As String, ByVal sDescr() As String, ByVal dQtd() As Decimal, ByVal dPrUnit() As Decimal, ByVal dDesconto() As Decimal, ByVal sArm() As String, ByVal iTipoLinha() As Short, ByVal sUnidade() As String, ByVal sCCusto() As String, ByVal sDataEntrega() As String, _
                   ByVal sMoeda As String, ByVal sTpDocOrc As String, ByVal iAnoOrc As Short, ByVal sSerieOrc As String, ByVal lNumOrc As Long, ByVal iLinhasOrc() As Short, _
                   ByVal iModo As Integer, ByVal lDocExterno As Long, ByRef sTexto As String)

    Dim myHeader As New brileVex.IsiDocComercial
    Dim myResult As evbeVia.Result
    Dim i As Short
    Dim myLines As brileVex.IsiDocComLine

    myHeader.Header.TipoMovimento = sQual
    myHeader.Header.TipoTerceiro = iTpterc
    myHeader.Header.Terceiro = sTerc
    myHeader.Header.DescontoCabecalho = 0
    myHeader.Header.TipoDocumento = sTpDoc
    myHeader.Header.Serie = sSerie
    myHeader.Header.Sector = sSetor
    myHeader.Header.Moeda = sMoeda
    If iModo = 1 Then
      myHeader.Header.Finaliza = False
      myHeader.Header.NumeracaoExterna = True
      myHeader.Header.NossoNoDocumento = lDocExterno
      myHeader.Header.Origem = BaseXGCOApi.NextOrigemDocumento.EXTERNA
    ElseIf iModo = 0 Then
      myHeader.Header.Finaliza = False
      myHeader.Header.NumeracaoExterna = False
      myHeader.Header.NossoNoDocumento = 0
      myHeader.Header.Origem = BaseXGCOApi.NextOrigemDocumento.NORMAL
    Else
      myHeader.Header.Finaliza = False
      myHeader.Header.NumeracaoExterna = False
      myHeader.Header.NossoNoDocumento = 0
      myHeader.Header.Origem = BaseXGCOApi.NextOrigemDocumento.PREVISTA
    End If

    myHeader.Header.TipoPreco = 0
    myHeader.Header.IVAIncluido = 0
    ' Dates go as dd-MM-yyyy text.
    myHeader.Header.Data = Date.Now.ToString("dd-MM-yyyy")
    myHeader.Header.GeraMovContabilistico = False
    myHeader.Header.Imprime = False
    myHeader.Header.Observacoes = ""
    myHeader.Header.Processo = sProcesso
    myHeader.Header.VossoNoDocumento = ""
    myHeader.Header.DataCarga = Date.Now.ToString("dd-MM-yyyy")
    ' The load time is 30 minutes from now, so 14:50 gives 15:20.
    myHeader.Header.HoraCarga = Format(DateAdd("n", 30, Now), "HH:mm")

    ' Lines start at index 1, matching GeraDocERP's arrays. LinhaDeContagem is that index.
    For i = 1 To UBound(sArtigos)
      myLines = New brileVex.IsiDocComLine()
      myLines.UseValoresDocOriginal = False
      myLines.UseDefaultTaxaIva = True
      myLines.TipoDeLinha = iTipoLinha(i)
      myLines.Artigo = sArtigos(i)
      myLines.Quantidade = dQtd(i)
      myLines.PrecoUnitario = dPrUnit(i)
      myLines.TaxaDesconto = dDesconto(i)
      myLines.Armazem = sArm(i)
      myLines.Unidade = sUnidade(i)
      myLines.CentroCusto = sCCusto(i)
      myLines.DataMovStock = sDataEntrega(i)
      myLines.Descricao = sDescr(i)
      ' Only lines with a source line number are linked to the quotation, using the shared ty, ta,
      ' lDocOrc and iAnoOrc.
      If iLinhasOrc(i) > 0 Then
        myLines.OrAno = iAnoOrc
        myLines.OrDoc = sTpDocOrc
        myLines.OrNum = lNumOrc
        myLines.OrSerie = sSerieOrc
        myLines.OrLinha = iLinhasOrc(i)
      End If
      myLines.LinhaDeContagem = i
      myHeader.Lines.Add(myLines)
    Next

    mDocCom = New brileVex.DocumentoComercial(mApiXGCO)
    myResult = mDocCom.InsertFromIsiDoc(myHeader, Nothing)
    If myResult.Tipo = 0 Then
      lNumeroFinal = myHeader.Header.NossoNoDocumento
      sSerieFinal = myHeader.Header.Serie
    Else
      ' Obter a mensagem de erro
      sTexto = myResult.Mensagem.ToString
    End If

  End Sub
  ''' <summary>
  ''' Copies by forcing bNovoPedido and reusing Bt_Conf_Click, which saves the current header and
  ''' grid under a new number. An approved internal request keeps state 2; order requests restart at
  ''' 4.
  ''' </summary>
  Private Sub bt_Copiar_Click(sender As System.Object, e As System.EventArgs) Handles bt_Copiar.Click
    Dim msg As String = ""
    msg = "Vai proceder à cópia do Pedido." & vbCrLf
    msg = msg & "O Pedido irá ser copiado integralmente, incluindo a data." & vbCrLf
    msg = msg & "Após criação, poderá alterar informação que pretender." & vbCrLf
    msg = msg & "Deseja continuar?"
    If MsgBox(msg, MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2 + MsgBoxStyle.YesNo, "Projetos Orion") = MsgBoxResult.Yes Then
      bNovoPedido = True
      If iTipo = 0 Then
        If iEstado <> 2 Then
          iEstado = 0
        End If
      Else
        iEstado = 4
      End If
      Bt_Conf_Click(sender, e)
      bRefresca = True
    End If
  End Sub
  ''' <summary>
  ''' Outside approver mode, states up to 3 need permission 0 and states from 4 need permission 4.
  ''' The third condition only allows cases the first already covers. Approver mode always allows.
  ''' </summary>
  Public Sub VerSePode(ByRef bPode As Boolean, ByVal iEmAberto As Short)
    If inbMenu = False Then
      If (iEstado <= 3 And Permissao(0) = 1) Or (iEstado >= 4 And Permissao(4) = 1) Or (iEstado = 2 And Permissao(0) = 1 And iEmAberto = 1) Then
        bPode = True
      Else
        bPode = False
      End If
    Else
      bPode = True
    End If
  End Sub
  ''' <summary>
  ''' Rejecting without notes still sends the mail, with only a line break as the notes.
  ''' </summary>
  Private Sub Bt_SairNotas_Click(sender As Object, e As EventArgs) Handles Bt_SairNotas.Click
    sNotas = ""
    sNotas = "<br>" & sNotas
    FinalizaNaoAprovado()

  End Sub
  ''' <summary>
  ''' Each line of the notes becomes one blockquote, so "a" and "b" on two lines give two blocks. A
  ''' "$$" typed in the text also splits.
  ''' </summary>
  Private Sub Bt_Validar_Click(sender As Object, e As EventArgs) Handles Bt_Validar.Click
    Dim aTemp As String()
    Dim i As Short
    sNotas = Tb_Notas.Text
    sNotas = sNotas.Replace(vbCrLf, "$$")
    aTemp = Split(sNotas, "$$")
    sNotas = ""
    For i = 0 To UBound(aTemp)
      sNotas = sNotas & "<blockquote>" & aTemp(i) & "</blockquote>"
    Next
    FinalizaNaoAprovado()

  End Sub
  ''' <summary>
  ''' Recipients and the rejection mail use the state before it goes back one step.
  ''' AtualizaEstadoPedido then stores the lower state and clears the form.
  ''' </summary>
  Public Sub FinalizaNaoAprovado()
    Dim sParaQuem As String = ""
    GroupBox3.Visible = False
    LerParaQuem(sParaQuem)
    EnviaMail(sParaQuem, 1, "")
    AtualizaEstadoPedido(1, "", "")
    bRefresca = True
    If inNumero = 0 Then
      Limpar()
      Tb_Numero.Select()
    Else
      Me.Close()
    End If
  End Sub
  ''' <summary>
  ''' Needs a supplier to filter the quotations of the ORF type and series for the year of the
  ''' request date. On a choice, element 3 of aVetor holds the quotation id, whose lines replace the
  ''' grid. Import is then hidden, and the date is reset to now in every case.
  ''' </summary>
  Private Sub Bt_Importar_Click(sender As Object, e As EventArgs) Handles Bt_Importar.Click
    Dim myList As New cl_Listas
    Dim aVetor(3) As String
    Dim sDado As String
    sIdDocOrc = ""
    If Tb_Forn.Text <> "" Then

      sDado = myList.ListaOrcamentos(aVetor, Tb_Forn.Text, sTpDocORF, sSerieORF, Year(Dtp_Data.Value))

      If sDado > "" Then
        CarregaLinhasOrcamento(aVetor(3))
        sIdDocOrc = aVetor(3)
        lb_Orcamento.Text = sIdDocOrc
        Bt_Importar.Visible = False
      Else
        Tb_Numero.Select()
      End If
    Else
      MsgBox("Deve selecionar un Fornecedor válido!", MsgBoxStyle.Information, "Projetos Orion")
    End If
    Dtp_Data.Value = Now
    myList = Nothing
  End Sub
  ''' <summary>
  ''' Splits the quotation id into four parts for the line query. The header fields come from the
  ''' first row, and lines with an article and a positive quantity become grid rows with Id 0. The
  ''' grid is replaced only if at least one line qualifies.
  ''' </summary>
  Public Sub CarregaLinhasOrcamento(ByVal IdDoc As String)
    Dim aTemp(3) As String
    Dim dtLinhas As New DataTable
    Dim bPreencheu As Boolean = True
    Dim dtMovimento As New DataTable
    aTemp = Split(IdDoc, "/")
    dtLinhas = oDados.LerLinhasOrcamento(aTemp(0), aTemp(1), aTemp(2), aTemp(3))
    Dim rCab As DataRow
    Dim rMov As DataRow
    If dtLinhas.Rows.Count > 0 Then
      Tb_Forn.Text = dtLinhas.Rows(0).Item("Terceiro")
      Tb_Moeda.Text = dtLinhas.Rows(0).Item("Moeda")
      Tb_Ref.Text = dtLinhas.Rows(0).Item("Processo")
      BuildDataTable(dtMovimento)
      bPreencheu = False
      For Each rCab In dtLinhas.Rows
        ' The two parts are joined with a non-short-circuit And, so both are evaluated on every
        ' row.
        If rCab.Item("Artigo") > "" And TransformaEmDouble(rCab.Item("Quant")) > 0 Then
          rMov = dtMovimento.NewRow
          rMov.Item("Id") = 0
          rMov.Item("Tipo") = 1
          rMov.Item("Arm") = rCab.Item("Armazem")
          rMov.Item("Artigo") = rCab.Item("Artigo")
          rMov.Item("Nome") = rCab.Item("Descr")
          rMov.Item("Quant") = rCab.Item("Quant")
          rMov.Item("PrUnit") = rCab.Item("PrUnit")
          rMov.Item("Desconto") = rCab.Item("TxDesc")
          rMov.Item("DataEntrega") = rCab.Item("Data")
          rMov.Item("Unidade") = rCab.Item("Unidade")
          rMov.Item("CCusto") = rCab.Item("CCusto")
          If rCab.Item("Artigo") > "" Then
            ' The enumerator was taken from the quotation table, so reusing dtLinhas for the
            ' article lookup does not change the rows being looped.
            dtLinhas = oDados.LerArtigo(rCab.Item("Artigo"))
            rMov.Item("StkDisp") = dtLinhas.Rows(0).Item("StDisp")
            rMov.Item("StkPrz") = dtLinhas.Rows(0).Item("StDisp") + dtLinhas.Rows(0).Item("TotEncFo") - dtLinhas.Rows(0).Item("TotEncCl")
          Else
            rMov.Item("StkDisp") = 0
            rMov.Item("StkPrz") = 0
          End If
          rMov.Item("DocOrcDetalhe") = True
          ' The line number is added to the quotation id. GeraDocERP splits this into type, year,
          ' series, number and line.
          rMov.Item("DocOrcDetalhe") = IdDoc & "/" & rCab.Item("NumLinha")
          dtMovimento.Rows.Add(rMov)
          bPreencheu = True

        End If
      Next
      If bPreencheu Then
        ActGrelha(Grid, True, True, True)
        ActGrelhaCampos(Grid, dtMovimento)
      End If
    End If

  End Sub
  ''' <summary>
  ''' Builds an empty table with the columns ActGrelhaCampos expects, except Cor.
  ''' </summary>
  Public Sub BuildDataTable(ByRef dtTemp As DataTable)
    dtTemp = New DataTable
    dtTemp.Columns.Add("Id", GetType(Long))
    dtTemp.Columns.Add("Tipo", GetType(Short))
    dtTemp.Columns.Add("Artigo", GetType(String))
    dtTemp.Columns.Add("Nome", GetType(String))
    dtTemp.Columns.Add("Quant", GetType(Decimal))
    dtTemp.Columns.Add("PrUnit", GetType(Decimal))
    dtTemp.Columns.Add("Desconto", GetType(Decimal))
    dtTemp.Columns.Add("Arm", GetType(String))
    dtTemp.Columns.Add("CCusto", GetType(String))
    dtTemp.Columns.Add("Unidade", GetType(String))
    dtTemp.Columns.Add("DataEntrega", GetType(Date))
    dtTemp.Columns.Add("StkDisp", GetType(Decimal))
    dtTemp.Columns.Add("StkPrz", GetType(Decimal))
    dtTemp.Columns.Add("Cotada", GetType(Boolean))
    dtTemp.Columns.Add("DocOrcDetalhe", GetType(String))
  End Sub
  ''' <summary>
  ''' Clears the selection on every loaded line, so an approver starts state 2 with nothing checked.
  ''' </summary>
  Public Sub DesmarcaMarca(ByRef dt As DataTable)
    For Each r As DataRow In dt.Rows
      r("Cotada") = False
    Next
  End Sub
  Public Sub LerEmpresa()
    Dim dt As DataTable
    dt = oDados.LerEmpresa
    If dt.Rows.Count > 0 Then
      sEmpresa = dt.Rows(0).Item("Nome")
    Else
      sEmpresa = ""
    End If
  End Sub
  ''' <summary>
  ''' bOk is True when at least one row passing the grid filter is checked.
  ''' </summary>
  Public Sub VerificaMarcados(ByRef bOk As Boolean)
    Dim li As Short
    Dim xRec As Syncfusion.Grouping.Record
    bOk = False
    For li = 0 To Grid.Table.FilteredRecords.Count - 1
      xRec = Grid.Table.FilteredRecords.Item(li)
      If xRec.GetValue("Cotada") = True Then
        bOk = True
      End If
    Next
  End Sub
  ''' <summary>
  ''' Sets AbertoParaOrc to 1 without changing the state. Afterwards, outside approver mode, the
  ''' Cotada column is read-only and Bt_Fechar can appear. The form is cleared at the end.
  ''' </summary>
  Public Sub AtualizaEstadoPedidoEstado_2()
    Dim dtTemp As DataTable
    Dim lNum As Long = TransformaEmLong(Tb_Numero.Text)
    dtTemp = oDados.LerPedidoCab(lNum, iTipo)
    If dtTemp.Rows.Count > 0 Then
      dtTemp.Rows(0).Item("AbertoParaOrc") = 1
      dtTemp.Rows(0).Item("OpUpdate") = mySession.User_Id
      dtTemp.Rows(0).Item("DataUpDate") = Now

      oDados.AtualizaPedido(dtTemp, lNum, iTipo)
    End If
    Limpar()
    Tb_Numero.Select()


  End Sub
  ''' <summary>
  ''' Saves Cotada as -1 (True) for each checked visible line, all in one transaction. Checked rows
  ''' with no stored line are skipped.
  ''' </summary>
  Public Sub MarcaCotados()
    Dim li As Short
    Dim iLin As Short
    Dim xRec As Syncfusion.Grouping.Record
    Dim dtLinhas As DataTable
    Dim Lista As New List(Of String)
    iLin = Grid.Table.FilteredRecords.Count - 1
    For li = 0 To iLin
      xRec = Grid.Table.FilteredRecords.Item(li)
      If xRec.GetValue("Cotada") = True Then
        dtLinhas = oDados.LerLinhaMovimento(TransformaEmLong(Tb_Numero.Text), TransformaEmLong(xRec.GetValue("Id")))
        If dtLinhas.Rows.Count > 0 Then
          dtLinhas.Rows(0).Item("Cotada") = -1
          dtLinhas.Rows(0).Item("Tipo") = iTipo
          dtLinhas.Rows(0).Item("Arm") = sArm
          oDados.PreparaLinhaMovimento_Update(dtLinhas, Lista, TransformaEmLong(Tb_Numero.Text), TransformaEmLong(xRec.GetValue("Id")))
        End If
      End If
    Next
    oDados.GravaemTransacao(Lista)
  End Sub
  ''' <summary>
  ''' Removes the final comma and pairs document ids with suppliers by position. "id1,id2," with two
  ''' suppliers gives two rows, each saved on its own.
  ''' </summary>
  Public Sub Grava_PedidosOrc(ByVal sIdDoc As String, ByVal sFornec As String)
    Dim dtTemp As DataTable
    Dim aOrc() As String
    Dim aForn() As String
    Dim li As Integer
    sIdDoc = Mid(sIdDoc, 1, Len(sIdDoc) - 1)
    aOrc = Split(sIdDoc, ",")
    aForn = Split(sFornec, "/")

    For li = 0 To UBound(aOrc)
      dtTemp = oDados.LerPedidosOrc(-1)
      Dim dtRow As DataRow = dtTemp.NewRow
      dtRow("NoPedido") = TransformaEmInteiro(Tb_Numero.Text)
      dtRow("IdDoc") = aOrc(li)
      dtRow("Fornec") = aForn(li)
      dtTemp.Rows.Add(dtRow)
      oDados.GravaPedidosOrc(dtTemp)
    Next
  End Sub


  ''' <summary>
  ''' Only internal requests can be closed. Setting state 3 with bNovoPedido False makes
  ''' Bt_Conf_Click update the existing header and lines.
  ''' </summary>
  Private Sub Bt_Fechar_Click(sender As Object, e As EventArgs) Handles Bt_Fechar.Click
    Dim msg As String = ""
    msg = "Vai proceder ao fecho do Pedido Interno." & vbCrLf
    msg = msg & "Após esta operação não será possível gerar Orçamentos." & vbCrLf
    msg = msg & "Deseja continuar?"
    If MsgBox(msg, MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2 + MsgBoxStyle.YesNo, "Projetos Orion") = MsgBoxResult.Yes Then
      bNovoPedido = False
      If iTipo = 0 Then
        iEstado = 3
        Bt_Conf_Click(sender, e)
        bRefresca = True
      End If
    End If
  End Sub

  ''' <summary>
  ''' Opens the list of quotations generated from this request.
  ''' </summary>
  Private Sub Bt_Orc_Click(sender As Object, e As EventArgs) Handles Bt_Orc.Click
    Dim myList As New cl_Listas
    Dim aVetor(3) As String
    Dim sDado As String

    sDado = myList.ListaOrcamentosbyPedido(Tb_Numero.Text)
    myList = Nothing
  End Sub
  ''' <summary>
  ''' Exports the grid as shown to an Excel file, inserts nine rows above it for title and request
  ''' data, saves, and opens the file with its associated program. Errors are shown in a message.
  ''' </summary>
  Private Sub BtExcel_Click(sender As Object, e As EventArgs) Handles BtExcel.Click
    Dim aExt() As String
    Dim dt As New DataTable
    Dim bok As Boolean = True
    Dim sFicheiro As String
    sFicheiro = OpenFile_Excel()

    ' A name with exactly one dot and an xls or xlsx extension is kept; any other name gets
    ' ".xlsx" added, so "Pedido 12" becomes "Pedido 12.xlsx".
    aExt = Split(sFicheiro, ".")
    If sFicheiro <> "" Then
      If (UBound(aExt) = 1) Then
        If (UCase(aExt(1)) = "XLS") Or (UCase(aExt(1)) = "XLSX") Then
        Else
          sFicheiro = sFicheiro & ".xlsx"
        End If
      Else
        sFicheiro = sFicheiro & ".xlsx"
      End If
    End If

    Dim converterXL As New Syncfusion.GroupingGridExcelConverter.GridGroupingExcelConverterControl
    Try
      If sFicheiro <> "" Then

        converterXL.ExportStyle = True
        Dim oOptions As New Syncfusion.GroupingGridExcelConverter.ExcelExportingOptions
        converterXL.ExportMode = Syncfusion.GridExcelConverter.GridGroupingExcelConverterBase.ExportingMode.Grid
        converterXL.ExportToExcel(Grid, sFicheiro, oOptions)

        Dim currentApplication As IApplication
        Dim currentWorkbook As IWorkbook
        Dim currentWorksheet As IWorksheet
        Dim iColunas As Short
        Dim sUltimaColuna As String
        Dim sMensagem1 As String

        Using xlEngine As New ExcelEngine()
          currentApplication = xlEngine.Excel
          currentWorkbook = currentApplication.Workbooks.Open(sFicheiro, Syncfusion.XlsIO.ExcelOpenType.Automatic)

          currentWorksheet = currentWorkbook.Worksheets.Item(0)
          ' Nine inserted rows move the exported grid down to start at row 10, leaving rows 1 to 9
          ' for the header block.
          currentWorksheet.InsertRow(1)
          currentWorksheet.InsertRow(1)
          currentWorksheet.InsertRow(1)
          currentWorksheet.InsertRow(1)
          currentWorksheet.InsertRow(1)
          currentWorksheet.InsertRow(1)
          currentWorksheet.InsertRow(1)
          currentWorksheet.InsertRow(1)
          currentWorksheet.InsertRow(1)
          iColunas = Grid.TableDescriptor.VisibleColumns.Count

          ' The last column letter comes from the visible column count, so 8 columns give "G".
          ' Only single letters are produced.
          sUltimaColuna = Chr(64 + iColunas - 1)
          If iTipo = 0 Then
            sMensagem1 = "Pedido Interno Nº "
          Else
            sMensagem1 = "Pedido Encomenda Nº "
          End If
          ' Row 1 holds the company name and row 2 the request number, each merged across the used
          ' columns. The request data goes in rows 4 to 9, on the left or under the last column.
          currentWorksheet.Range("A1:" & sUltimaColuna & "1").Value = sEmpresa
          currentWorksheet.Range("A1:" & sUltimaColuna & "1").Merge()
          currentWorksheet.Range("A1:" & sUltimaColuna & "1").HorizontalAlignment = Syncfusion.XlsIO.ExcelHAlign.HAlignGeneral

          With currentWorksheet.Range("A1:" & sUltimaColuna & "1")
            .EntireRow.CellStyle.Font.Size = 18
            .EntireRow.CellStyle.Font.Bold = True
          End With

          currentWorksheet.Range("A2:" & sUltimaColuna & "2").Value = sMensagem1 & Tb_Numero.Text
          currentWorksheet.Range("A2:" & sUltimaColuna & "2").Merge()
          currentWorksheet.Range("A2:" & sUltimaColuna & "2").HorizontalAlignment = Syncfusion.XlsIO.ExcelHAlign.HAlignCenter

          With currentWorksheet.Range("A2:" & sUltimaColuna & "2")
            .EntireRow.CellStyle.Font.Size = 20
            .EntireRow.CellStyle.Font.Bold = True
          End With

          currentWorksheet.Range("A4:A4").Value = "Data: " & Format(Dtp_Data.Value, "dd-MM-yyyy")
          currentWorksheet.Range(sUltimaColuna & "4:" & sUltimaColuna & "4").Value = "Estado: " & Lb_Estado.Text
          currentWorksheet.Range("A5:A5").Value = "Fornecedor: " & Tb_Forn.Text & "   " & Lb_Forn.Text
          currentWorksheet.Range(sUltimaColuna & "5:" & sUltimaColuna & "5").Value = "Orçamento: " & lb_IdDoc.Text
          currentWorksheet.Range("A6:A6").Value = "Moeda: " & Tb_Moeda.Text
          currentWorksheet.Range(sUltimaColuna & "6:" & sUltimaColuna & "6").Value = "Encomenda: " & lb_DocSeg.Text
          currentWorksheet.Range("A7:A7").Value = "Referência: " & Tb_Ref.Text
          currentWorksheet.Range("A9:A9").Value = "Data Emissão: " & Format(Now, "dd-MM-yyyy HH:mm:ss")

          currentWorkbook.SaveAs(sFicheiro)

          Process.Start(New ProcessStartInfo(sFicheiro) With {.UseShellExecute = True})


        End Using

      End If
    Catch ex As System.Exception
      MsgBox(ex.Message, MsgBoxStyle.Critical, "Projetos Orion")
    End Try

  End Sub

  Public Sub PreparaImportar()


  End Sub
  ''' <summary>
  ''' Adds a Cor column set to 0 and marks with 1 every request line whose article appears in a
  ''' document line linked to any quotation generated from this request. Matching uses the article
  ''' code only.
  ''' </summary>
  Public Sub VerificaOrf_Enf(ByRef dt As DataTable, ByVal lPedido As Long)
    Dim dtOrc As DataTable
    Dim dtLinhas As DataTable
    Dim aOrc() As String
    Dim aVetor(0) As String
    Dim sArtigo As String
    Dim li As Short

    li = 0
    ' Adding the column fails if dt already has Cor, so this relies on a fresh table from
    ' LerMovimentos.
    dt.Columns.Add("Cor", GetType(Short))
    For Each r As DataRow In dt.Rows
      r("Cor") = 0
    Next
    dtOrc = oDados.ListaOrcamentosByPedido(lPedido)
    If dtOrc.Rows.Count > 0 Then
      For Each rOrc As DataRow In dtOrc.Rows ' Percorrer todos os Orçamentos gerados a partir deste Pedido Interno
        ' Each quotation id is split on "/" before looking up the lines that reference it.
        aOrc = Split(rOrc.Item("Orç ERP"), "/")
        dtLinhas = oDados.LerGcLinByOrDoc(aOrc)  ' Trazer os Pedidos de Encomendas gerados a partir desse Orçamento
        If dtLinhas.Rows.Count > 0 Then
          For Each r As DataRow In dtLinhas.Rows
            li = li + 1
            ReDim Preserve aVetor(li)
            aVetor(li) = r.Item("Artigo")
          Next
        End If
      Next
      ' Percorrer o Pedido Interno
      For Each rPI As DataRow In dt.Rows
        sArtigo = rPI.Item("Artigo")
        ' aVetor is filled from index 1, so slot 0 is never compared.
        For i As Int16 = 1 To UBound(aVetor)
          If sArtigo = aVetor(i) Then
            rPI.Item("Cor") = 1

          End If
        Next
      Next
    Else
    End If
  End Sub


End Class
