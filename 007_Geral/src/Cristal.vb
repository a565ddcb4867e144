Option Explicit On


Imports System.Collections.CollectionBase
Imports System.Collections.ReadOnlyCollectionBase

Imports CrystalDecisions
Imports CrystalDecisions.CrystalReports
Imports CrystalDecisions.Shared

Imports System








''' <summary>
''' Prints a Crystal Reports file. The caller first sets the report path and the SQL server, user
''' and password through the write-only properties, then calls ExtraiMapa, which loads the report,
''' logs on its connections, fills its parameters and prints it.
''' </summary>
Public Class Cristal

    'Definir e Setar Propriedades em modo de leitura
#Region "Properties"
    Private ReadOnly myNomeExcel As String
    Private myNomeMapa As String
    Private ReadOnly myNomePdf As String
    Private ReadOnly mySqlNomeBaseDados As String
    Private mySqlPassword As String
    Private mySqlServidor As String
    Private mySqlUser As String

    'Declara um objecto CrystalReportdurante o estabelecimento do objecto
    ' para o caminho para os relatórios
#End Region

    'Funções e metodos
#Region "Metods"


    Public Function ExtraiMapa() As Boolean
        ' AndAlso stops at the first step that returns False, so later steps never run against a
        ' report that failed to load or log on.
        If ExisteMapa() = True _
        AndAlso LigarMapa() = True _
        AndAlso AtribuirParametros() _
        AndAlso Imprimir() _
        Then
            Return True
        End If
        ' Reached only on failure, and closes whatever was loaded; on success Imprimir has already
        ' closed the report.
        myMapa.Close()
        Return False
    End Function

#End Region

    ''' <summary>
    ''' Single report document shared by every step. ExisteMapa loads it and printing or exporting
    ''' closes it, so each new run must load it again.
    ''' </summary>
    Private myMapa As New CrystalDecisions.CrystalReports.Engine.ReportDocument()

    ''' <summary>
    ''' Has no failure path and always returns True, so in ExtraiMapa this step never stops the
    ''' chain.
    ''' </summary>
    Private Function AtribuirParametros() As Boolean
        Dim cp As CrystalDecisions.Shared.ParameterField

        For Each cp In myMapa.ParameterFields


            MsgBox("Nome =" & cp.Name.ToString _
            & ControlChars.NewLine & "PromptText=" & cp.PromptText.ToString)

            cp.CurrentValues.AddValue("123456789")
        Next
        Return True
    End Function

    ''' <summary>
    ''' Writes the loaded report to the disk file in myNomeExcel as an Excel workbook, then closes
    ''' the report. Unlike PDF it has no Try, so export errors reach the caller.
    ''' </summary>
    Private Function Excell() As Boolean
        Dim oCrDiskFileDestinationOptions As New CrystalDecisions.Shared.DiskFileDestinationOptions()
        Dim oCrFormatExcelOpt As New CrystalDecisions.Shared.ExcelFormatOptions()
        Dim oCrExportOptions As New CrystalDecisions.Shared.ExportOptions()
        oCrExportOptions.ExportDestinationType = CrystalDecisions.Shared.ExportDestinationType.DiskFile
        oCrExportOptions.ExportFormatType = CrystalDecisions.Shared.ExportFormatType.Excel

        oCrDiskFileDestinationOptions.DiskFileName = myNomeExcel
        oCrExportOptions.DestinationOptions = oCrDiskFileDestinationOptions
        myMapa.Export(oCrExportOptions)
        myMapa.Close()
        Return True
    End Function

    ''' <summary>
    ''' Loads the report file named by NomeDoMapa, and any load error, such as a missing file,
    ''' becomes False.
    ''' </summary>
    Private Function ExisteMapa() As Boolean
        Try
            myMapa.Load(myNomeMapa)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Function Imprimir() As Boolean
        Try
            ' Prints one copy, collated, with start and end page 0, which requests every page.
            myMapa.PrintToPrinter(1, True, 0, 0)
            myMapa.Close()
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function


    ''' <summary>
    ''' Sets the stored user and password on each connection of the main report and of its
    ''' subreports whose server name equals the stored server exactly. Connections to other servers
    ''' keep the logon saved in the report.
    ''' </summary>
    Private Function LigarMapa() As Boolean
        Dim oLigacao As CrystalDecisions.Shared.IConnectionInfo
        Dim subs As CrystalDecisions.CrystalReports.Engine.ReportDocument
        Try

            For Each oLigacao In myMapa.DataSourceConnections
                Dim strServidor As String = oLigacao.ServerName
                If strServidor = mySqlServidor Then
                    oLigacao.SetLogon(mySqlUser, mySqlPassword)

                End If

            Next


            For Each subs In myMapa.Subreports

                For Each oLigacao In subs.DataSourceConnections
                    Dim strServidor As String = oLigacao.ServerName
                    If strServidor = mySqlServidor Then
                        oLigacao.SetLogon(mySqlUser, mySqlPassword)

                    End If

                Next

            Next

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Exports only pages 1 to 5 of the loaded report to the PDF file in myNomePdf, then closes the
    ''' report; any error becomes False.
    ''' </summary>
    Private Function PDF() As Boolean
        Dim exOp As New CrystalDecisions.Shared.ExportOptions()
        Dim opRtf As New CrystalDecisions.Shared.PdfRtfWordFormatOptions()
        Dim diskOpt As New CrystalDecisions.Shared.DiskFileDestinationOptions()
        Try
            exOp.ExportFormatType = CrystalDecisions.Shared.ExportFormatType.PortableDocFormat
            opRtf.FirstPageNumber = 1
            opRtf.LastPageNumber = 5
            opRtf.UsePageRange = True
            exOp.ExportFormatOptions = opRtf
            exOp.ExportDestinationType = CrystalDecisions.Shared.ExportDestinationType.DiskFile
            diskOpt.DiskFileName = myNomePdf
            exOp.DestinationOptions = diskOpt
            myMapa.Export(exOp)
            myMapa.Close()
            Return True

        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Path of the report file that ExisteMapa loads; it must be set before ExtraiMapa is called.
    ''' </summary>
    Public WriteOnly Property NomeDoMapa() As String
        Set(ByVal Value As String)
            myNomeMapa = Value
        End Set
    End Property

    Public WriteOnly Property SqlNomeBaseDados() As String
        Set(ByVal Value As String)
        End Set
    End Property

    Public WriteOnly Property SqlPassword() As String
        Set(ByVal Value As String)
            mySqlPassword = Value
        End Set

    End Property

    Public WriteOnly Property SqlServidor() As String
        Set(ByVal Value As String)
            mySqlServidor = Value
        End Set
    End Property

    Public WriteOnly Property SqlUser() As String
        Set(ByVal Value As String)
            mySqlUser = Value
        End Set
    End Property
End Class
