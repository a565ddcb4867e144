Imports Geral.Funções
Imports System.Windows.Forms
Imports Microsoft.VisualBasic
Imports System.Diagnostics
Imports System.ComponentModel
Imports Syncfusion.XlsIO
Imports System.Globalization.CultureInfo
Imports brileVex

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmImportar
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' A fixed dialog where the user picks a date, a document type and a folder (Tb_Folder), with a
    ''' grouping grid that starts hidden and buttons to confirm, cancel, export to Excel, open
    ''' parameters and exit. On load it reads the product name and calls LigaBD. It then centres the
    ''' form, reads the licence and edition, and loads the parameters for that edition. After Limpar
    ''' it fills the licence and version labels. Edition "D" also shows the company name and loads
    ''' the database list.
    ''' </summary>
    Friend WithEvents btCancGerar As System.Windows.Forms.Button
    Friend WithEvents BtConf As System.Windows.Forms.Button
    Friend WithEvents Bt_sair As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents lb_Pasta As System.Windows.Forms.Label
    Friend WithEvents Bt_Folder As System.Windows.Forms.Button
    Friend WithEvents Tb_Folder As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lb_PrData As System.Windows.Forms.Label
    Friend WithEvents dtp_PrData As System.Windows.Forms.DateTimePicker
    Friend WithEvents cb_Doc As System.Windows.Forms.ComboBox
    Friend WithEvents Grid As Syncfusion.Windows.Forms.Grid.Grouping.GridGroupingControl
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Bt_Param As System.Windows.Forms.Button
    Friend WithEvents Bt_Excel As System.Windows.Forms.Button
    Friend WithEvents Lb_BD As System.Windows.Forms.Label
    Friend WithEvents cb_BD As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label

    ''' <summary>
    ''' Holds Application.ProductName from the moment the form loads.
    ''' </summary>
    Dim sFicheiroisi As String

    Private oDados As New Cl_Dados
    Const SageConf_Bisiness_win As String = "Business.win"
    Const SageConf_100c_win As String = "100c.win"
    Dim mDocCom As brileVex.DocumentoComercial = Nothing
    Dim myQueroSair As Boolean
    Dim sSetor As String
    Dim sArmazem As String
    Dim sDocs() As String
    Dim sSeries() As String
    Dim dtExcel As DataTable
    Dim myExcel As DataTable
    ''' <summary>
    ''' A one-letter edition code. Load uses it to pick the parameter reader, to turn on the
    ''' controls that only edition D uses, and to show it in brackets in the version label.
    ''' </summary>
    Dim sVersaoAPP As String
    ''' <summary>
    ''' Shown after "Licenciado a: " in Label1 once the form has loaded.
    ''' </summary>
    Dim sLicenciamento As String
    Dim bTudoOk As Boolean
    Dim sTpDoc, sSerie, sPaisDescarga, sMoradaDescarga, sLocalDescarga, scdPostalDescarga As String
    Dim sTpDocEP, sSerieEP As String
    Dim myExcelFinal As DataTable
    Dim sArtDef As String
    Dim sNIF() As String

    Dim sSetor_E, sArm_Or_E, sArm_Ds_E As String
    Dim sDoc_E, sSerie_E As String

    ''' <summary>
    ''' Only builds the controls. Data access and all other setup wait for the Load event.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes sure the base form is still disposed if disposing the components
        ' throws.
        Try
            ' Only an explicit Dispose call (disposing True) frees the designer components.
            ' Finalizer cleanup skips them, and so does a form with no container.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmImportar))
        Me.btCancGerar = New System.Windows.Forms.Button
        Me.BtConf = New System.Windows.Forms.Button
        Me.Bt_sair = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Lb_BD = New System.Windows.Forms.Label
        Me.cb_BD = New System.Windows.Forms.ComboBox
        Me.Bt_Param = New System.Windows.Forms.Button
        Me.cb_Doc = New System.Windows.Forms.ComboBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.lb_Pasta = New System.Windows.Forms.Label
        Me.Bt_Folder = New System.Windows.Forms.Button
        Me.Tb_Folder = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.lb_PrData = New System.Windows.Forms.Label
        Me.dtp_PrData = New System.Windows.Forms.DateTimePicker
        Me.Grid = New Syncfusion.Windows.Forms.Grid.Grouping.GridGroupingControl
        Me.Label1 = New System.Windows.Forms.Label
        Me.Bt_Excel = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        CType(Me.Grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btCancGerar
        '
        Me.btCancGerar.CausesValidation = False
        Me.btCancGerar.Location = New System.Drawing.Point(86, 535)
        Me.btCancGerar.Name = "btCancGerar"
        Me.btCancGerar.Size = New System.Drawing.Size(75, 23)
        Me.btCancGerar.TabIndex = 808
        Me.btCancGerar.Text = "Ca&ncelar"
        Me.btCancGerar.UseVisualStyleBackColor = True
        '
        'BtConf
        '
        Me.BtConf.Location = New System.Drawing.Point(5, 535)
        Me.BtConf.Name = "BtConf"
        Me.BtConf.Size = New System.Drawing.Size(75, 23)
        Me.BtConf.TabIndex = 807
        Me.BtConf.Text = "&Confirmar"
        Me.BtConf.UseVisualStyleBackColor = True
        '
        'Bt_sair
        '
        Me.Bt_sair.CausesValidation = False
        Me.Bt_sair.Location = New System.Drawing.Point(1238, 535)
        Me.Bt_sair.Name = "Bt_sair"
        Me.Bt_sair.Size = New System.Drawing.Size(75, 23)
        Me.Bt_sair.TabIndex = 806
        Me.Bt_sair.Text = "&Sair"
        Me.Bt_sair.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Lb_BD)
        Me.GroupBox1.Controls.Add(Me.cb_BD)
        Me.GroupBox1.Controls.Add(Me.Bt_Param)
        Me.GroupBox1.Controls.Add(Me.cb_Doc)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.lb_Pasta)
        Me.GroupBox1.Controls.Add(Me.Bt_Folder)
        Me.GroupBox1.Controls.Add(Me.Tb_Folder)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.lb_PrData)
        Me.GroupBox1.Controls.Add(Me.dtp_PrData)
        Me.GroupBox1.Location = New System.Drawing.Point(5, 5)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(1308, 116)
        Me.GroupBox1.TabIndex = 809
        Me.GroupBox1.TabStop = False
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(477, 20)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(431, 19)
        Me.Label3.TabIndex = 895
        Me.Label3.Text = "Pasta"
        Me.Label3.Visible = False
        '
        'Lb_BD
        '
        Me.Lb_BD.Location = New System.Drawing.Point(826, 78)
        Me.Lb_BD.Name = "Lb_BD"
        Me.Lb_BD.Size = New System.Drawing.Size(69, 20)
        Me.Lb_BD.TabIndex = 894
        Me.Lb_BD.Text = "Base Dados"
        Me.Lb_BD.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Lb_BD.Visible = False
        '
        'cb_BD
        '
        Me.cb_BD.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_BD.FormattingEnabled = True
        Me.cb_BD.Location = New System.Drawing.Point(901, 77)
        Me.cb_BD.Name = "cb_BD"
        Me.cb_BD.Size = New System.Drawing.Size(160, 21)
        Me.cb_BD.TabIndex = 893
        Me.cb_BD.Visible = False
        '
        'Bt_Param
        '
        Me.Bt_Param.Location = New System.Drawing.Point(1214, 80)
        Me.Bt_Param.Name = "Bt_Param"
        Me.Bt_Param.Size = New System.Drawing.Size(75, 23)
        Me.Bt_Param.TabIndex = 892
        Me.Bt_Param.Text = "&Parâmetros"
        Me.Bt_Param.UseVisualStyleBackColor = True
        '
        'cb_Doc
        '
        Me.cb_Doc.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_Doc.FormattingEnabled = True
        Me.cb_Doc.Location = New System.Drawing.Point(95, 50)
        Me.cb_Doc.Name = "cb_Doc"
        Me.cb_Doc.Size = New System.Drawing.Size(88, 21)
        Me.cb_Doc.TabIndex = 824
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(1150, 25)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(139, 15)
        Me.Label6.TabIndex = 823
        Me.Label6.Text = "Pasta"
        '
        'lb_Pasta
        '
        Me.lb_Pasta.Location = New System.Drawing.Point(10, 80)
        Me.lb_Pasta.Name = "lb_Pasta"
        Me.lb_Pasta.Size = New System.Drawing.Size(69, 20)
        Me.lb_Pasta.TabIndex = 791
        Me.lb_Pasta.Text = "Excel"
        '
        'Bt_Folder
        '
        Me.Bt_Folder.Location = New System.Drawing.Point(551, 79)
        Me.Bt_Folder.Name = "Bt_Folder"
        Me.Bt_Folder.Size = New System.Drawing.Size(21, 22)
        Me.Bt_Folder.TabIndex = 797
        Me.Bt_Folder.TabStop = False
        Me.Bt_Folder.Text = "..."
        Me.Bt_Folder.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Bt_Folder.UseVisualStyleBackColor = True
        '
        'Tb_Folder
        '
        Me.Tb_Folder.Enabled = False
        Me.Tb_Folder.Location = New System.Drawing.Point(95, 80)
        Me.Tb_Folder.MaxLength = 0
        Me.Tb_Folder.Name = "Tb_Folder"
        Me.Tb_Folder.Size = New System.Drawing.Size(455, 20)
        Me.Tb_Folder.TabIndex = 789
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(10, 50)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(63, 20)
        Me.Label2.TabIndex = 783
        Me.Label2.Text = "Tipo Doc."
        '
        'lb_PrData
        '
        Me.lb_PrData.Location = New System.Drawing.Point(10, 20)
        Me.lb_PrData.Name = "lb_PrData"
        Me.lb_PrData.Size = New System.Drawing.Size(69, 20)
        Me.lb_PrData.TabIndex = 746
        Me.lb_PrData.Text = "Data "
        '
        'dtp_PrData
        '
        Me.dtp_PrData.Checked = False
        Me.dtp_PrData.CustomFormat = "dd-MM-yyyy"
        Me.dtp_PrData.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtp_PrData.Location = New System.Drawing.Point(95, 20)
        Me.dtp_PrData.MinDate = New Date(1900, 1, 1, 0, 0, 0, 0)
        Me.dtp_PrData.Name = "dtp_PrData"
        Me.dtp_PrData.Size = New System.Drawing.Size(100, 20)
        Me.dtp_PrData.TabIndex = 744
        '
        'Grid
        '
        Me.Grid.AlphaBlendSelectionColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(120, Byte), Integer), CType(CType(215, Byte), Integer))
        Me.Grid.BackColor = System.Drawing.SystemColors.Control
        Me.Grid.Location = New System.Drawing.Point(5, 127)
        Me.Grid.Name = "Grid"
        Me.Grid.ShowCurrentCellBorderBehavior = CType(4, Syncfusion.Windows.Forms.Grid.GridShowCurrentCellBorder)
        Me.Grid.Size = New System.Drawing.Size(1308, 394)
        Me.Grid.TabIndex = 810
        Me.Grid.Text = "GridGroupingControl1"
        Me.Grid.TopLevelGroupOptions.ShowAddNewRecordBeforeDetails = False
        Me.Grid.UseRightToLeftCompatibleTextBox = True
        Me.Grid.VersionInfo = "16.4460.0.42"
        Me.Grid.Visible = False
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(382, 537)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(361, 19)
        Me.Label1.TabIndex = 840
        Me.Label1.Text = "Pasta"
        '
        'Bt_Excel
        '
        Me.Bt_Excel.CausesValidation = False
        Me.Bt_Excel.Location = New System.Drawing.Point(167, 535)
        Me.Bt_Excel.Name = "Bt_Excel"
        Me.Bt_Excel.Size = New System.Drawing.Size(75, 23)
        Me.Bt_Excel.TabIndex = 841
        Me.Bt_Excel.Text = "E&xcel"
        Me.Bt_Excel.UseVisualStyleBackColor = True
        '
        'FrmImportar
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1320, 565)
        Me.Controls.Add(Me.Bt_Excel)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Grid)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btCancGerar)
        Me.Controls.Add(Me.BtConf)
        Me.Controls.Add(Me.Bt_sair)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmImportar"
        Me.Text = "Importar"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.Grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Private Sub FrmImportar_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Set first, before LigaBD and the parameter readers run.
        sFicheiroisi = Application.ProductName

        ' Runs before LerEmpresa and CarregarBD, which both read through oDados later in this
        ' handler.
        LigaBD()

        ' Centres the form on the working area, which excludes the taskbar. Integer division, e.g.
        ' (1040 \ 2) - (600 \ 2) = 220.
        Me.Top = My.Computer.Screen.WorkingArea.Height \ 2 - Me.Height \ 2
        ' Uses the same integer halving for the width. For example, 1920 \ 2 - 1326 \ 2 = 297.
        Me.Left = My.Computer.Screen.WorkingArea.Width \ 2 - Me.Width \ 2
        ' Lets the form see key presses before the focused control does.
        Me.KeyPreview = True

        Licenciamento()

        ' Licenciamento runs first because this switch reads sVersaoAPP. A letter other than A to
        ' E loads no parameters and continues with the defaults.
        Select Case sVersaoAPP
            Case "A"
                LerParametros_VA()
            Case "B"
                LerParametros_VB()
            Case "C"
                LerParametros_VC()
            Case "D"
                LerParametros_VD()
            Case "E"
                LerParametros_VE()
        End Select

        ' Runs after the edition's parameters are read and before the labels are filled.
        Limpar()

        ' Read in every edition, but only edition D uses the result, for Label3.
        Dim tblEmp As DataTable = oDados.LerEmpresa()
        Label1.Text = "Licenciado a: " & sLicenciamento
        Label6.Text = "Versão: " & My.Application.Info.Version.ToString & "(" & sVersaoAPP & ")"

        If sVersaoAPP = "D" Then
            ' This expects LerEmpresa to return at least one row; an empty table throws here, but
            ' only in edition D.
            Label3.Text = CStr(tblEmp.Rows(0).Item("Nome"))
        End If

        ' cb_BD and Lb_BD start hidden in the designer, and only edition D loads the database
        ' list.
        If sVersaoAPP = "D" Then
            ' The only call that fills cb_BD. In the other editions it stays empty and hidden.
            CarregarBD()
        End If
    End Sub

End Class
