' Declares part of the FrmAjuda window: its checkbox, date-picker, label and Excel-button
' controls, plus form-level state for settings, document handling and grid data. Dispose releases
' the designer's component container and then the base form. The constructor calls
' InitializeComponent before anything else, so the controls exist before any handler or field
' logic uses them.
Imports AjudaCompra.Cl_Dados
Imports iPlatAPI = evbeVia.GcpBEPlatAPI
Imports isi = brileVex
Imports EvbeVia
Imports Syncfusion.Windows.Forms.Grid.Grouping
Imports Syncfusion.GridHelperClasses.Windows
Imports Syncfusion.Grouping
Imports Syncfusion.Windows.Forms.Grid
Imports System.Media
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports AjudaCompra.FuncoesGlobaisBase
Imports AjudaCompra.ModConstantes
Imports Syncfusion.Windows.Forms.Grid.Grouping.ToExcel
Imports Syncfusion.XlsIO
Imports Syncfusion.GridConverter.Native

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmAjuda
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes the base form's disposal run even if releasing the container throws.
        Try
            ' The container is released only on an explicit Dispose (disposing True), and it may
            ' be Nothing when no component was ever added.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Cb_Ctrl As System.Windows.Forms.CheckBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Bt_Excel As System.Windows.Forms.Button
    Friend WithEvents Dtp_Enc_2 As System.Windows.Forms.DateTimePicker
    Friend WithEvents Lb_Enc_2 As System.Windows.Forms.Label
    Friend WithEvents dtp_Enc_1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents Lb_Enc_1 As System.Windows.Forms.Label
    Friend WithEvents Cb_SoEnc As System.Windows.Forms.CheckBox
    Friend WithEvents lb_SoEnc As System.Windows.Forms.Label

    Dim sFicheiroisi As String
    Dim sPercurso As String
    Dim myQueroSair As Boolean = False
    Dim bValidar As Boolean = False
    ''' <summary>
    ''' Each form instance creates its own Cl_Dados when the form is constructed.
    ''' </summary>
    Private oDados As New Cl_Dados


    Dim sLicenciamento As String
    Dim sVersaoAPP As String
    Dim bLimpaFiltros As Boolean = True
    Dim sControlados As String


    'ISI
    Private DecimalSeparator As String = System.Windows.Forms.Application.CurrentCulture.NumberFormat.NumberDecimalSeparator
    Const SageConf_Bisiness_win = "Business.win"
    Const SageConf_100c_win = "100c.win"

    'Variavel que efetua a gestão do processo de manipulação do documento 
    Dim mDocCom As isi.DocumentoComercial = Nothing

    ''' <summary>
    ''' In VB.NET one As clause covers the whole list, so all four variables are String.
    ''' </summary>
    Dim sTpdocENF, sSerieENF, sSetorENF, sArmazem As String

    Private IgnoraKeyDown As Boolean = False

    Dim dtFornecGrelha As DataTable
    Dim iOpcao As Short
    Dim iDecidir As Short
    Dim iControlo As Short
    Dim dDataInicial As Date
    Dim sNomeEmpresa As String
    Dim sBDHistorica As String

    ''' <summary>
    ''' Builds the controls first; nothing else runs here.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
