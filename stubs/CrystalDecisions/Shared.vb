' Stand-in for the report engine's CrystalDecisions.Shared types that 007_Geral's Cristal uses:
' data source logon, parameter fields and the export options. Plain data classes; ReportDocument
' (ReportDocument.vb) does the work.
Namespace [Shared]

    ''' <summary>
    ''' A class in this stub, whereas Crystal Reports declares IConnectionInfo as an interface.
    ''' </summary>
    Public Class IConnectionInfo
        Public Property ServerName As String = String.Empty
        Public Property UserID As String = String.Empty
        Public Property Password As String = String.Empty

        Public Sub SetLogon(ByVal sUser As String, ByVal sPassword As String)
            UserID = sUser
            Password = sPassword
        End Sub
    End Class

    Public Class ParameterField
        Public Property Name As String = String.Empty
        Public Property PromptText As String = String.Empty
        Public ReadOnly Property CurrentValues As New ParameterValues
    End Class

    Public Class ParameterFields
        Inherits List(Of ParameterField)
    End Class

    Public Class ParameterValues
        Inherits List(Of Object)

        Public Sub AddValue(ByVal oValor As Object)
            Add(oValor)
        End Sub
    End Class

    Public Enum ExportDestinationType
        DiskFile
        ExchangeFolder
    End Enum

    Public Enum ExportFormatType
        NoFormat
        PortableDocFormat
        Excel
    End Enum

    Public Class DiskFileDestinationOptions
        Public Property DiskFileName As String = String.Empty
    End Class

    ''' <summary>
    ''' Empty in this stub, while the Crystal Reports class holds Excel layout settings.
    ''' </summary>
    Public Class ExcelFormatOptions
    End Class

    Public Class PdfRtfWordFormatOptions
        Public Property FirstPageNumber As Integer
        Public Property LastPageNumber As Integer
        Public Property UsePageRange As Boolean
    End Class

    Public Class ExportOptions
        Public Property ExportDestinationType As ExportDestinationType
        Public Property ExportFormatType As ExportFormatType
        Public Property DestinationOptions As Object
        Public Property ExportFormatOptions As Object
    End Class

End Namespace
