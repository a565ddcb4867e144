' Stand-in for the report engine's CrystalDecisions.CrystalReports.Engine.ReportDocument: only the
' members that 007_Geral's Cristal calls. A real .rpt cannot be read here, so a report is a plain
' text file, one setting a line:
'   Servidor=<SQL server of the report's data source>
'   Parametro=<name>;<prompt text>
'   Subrelatorio=<path of another report file of this kind>
' Lines starting with ' and blank lines are skipped. Printing writes the filled report as text to
' <report>.prn beside the report file (no printer here); Export writes it to the disk file given.
Imports System.IO
Imports System.Text
Imports CrystalDecisions.Shared

Namespace CrystalReports.Engine

    Public Class ReportDocument
        Private myFicheiro As String = String.Empty
        Public ReadOnly Property DataSourceConnections As New List(Of IConnectionInfo)
        Public ReadOnly Property Subreports As New List(Of ReportDocument)
        Public ReadOnly Property ParameterFields As New ParameterFields

        Public Sub Load(ByVal sFicheiro As String)
            If Not File.Exists(sFicheiro) Then Throw New FileNotFoundException("Mapa não encontrado: " & sFicheiro, sFicheiro)
            Close()
            myFicheiro = sFicheiro
            For Each sLinha As String In File.ReadAllLines(sFicheiro)
                Dim iPos As Integer = sLinha.IndexOf("="c)
                If sLinha.Trim = "" OrElse sLinha.TrimStart.StartsWith("'") OrElse iPos < 0 Then Continue For
                Dim sValor As String = sLinha.Substring(iPos + 1).Trim
                Select Case sLinha.Substring(0, iPos).Trim.ToUpperInvariant
                    Case "SERVIDOR"
                        DataSourceConnections.Add(New IConnectionInfo With {.ServerName = sValor})
                    Case "PARAMETRO"
                        Dim aPartes() As String = sValor.Split(";"c)
                        ParameterFields.Add(New ParameterField With {.Name = aPartes(0).Trim, .PromptText = If(aPartes.Length > 1, aPartes(1).Trim, "")})
                    Case "SUBRELATORIO"
                        Dim oSub As New ReportDocument
                        oSub.Load(Path.Combine(Path.GetDirectoryName(Path.GetFullPath(sFicheiro)), sValor))
                        Subreports.Add(oSub)
                    Case Else
                        Throw New InvalidDataException("Linha inválida no mapa: " & sLinha)
                End Select
            Next
        End Sub

        Public Sub PrintToPrinter(ByVal nCopias As Integer, ByVal bAgrupar As Boolean, ByVal iPaginaInicial As Integer, ByVal iPaginaFinal As Integer)
            Dim sTexto As String = Preencher()
            Dim sb As New StringBuilder
            For i As Integer = 1 To Math.Max(nCopias, 1)
                sb.Append(sTexto)
            Next
            File.WriteAllText(Path.ChangeExtension(myFicheiro, ".prn"), sb.ToString, Encoding.UTF8)
        End Sub

        Public Sub Export(ByVal oOpcoes As ExportOptions)
            Dim sTexto As String = Preencher()
            If oOpcoes.ExportDestinationType <> ExportDestinationType.DiskFile Then
                Throw New NotSupportedException("Destino de exportação não suportado: " & oOpcoes.ExportDestinationType.ToString)
            End If
            Dim oDisco As DiskFileDestinationOptions = CType(oOpcoes.DestinationOptions, DiskFileDestinationOptions)
            File.WriteAllText(oDisco.DiskFileName, oOpcoes.ExportFormatType.ToString & vbCrLf & sTexto, Encoding.UTF8)
        End Sub

        Public Sub Close()
            myFicheiro = String.Empty
            DataSourceConnections.Clear()
            Subreports.Clear()
            ParameterFields.Clear()
        End Sub

        ' The report as text: its file, each data source with the login set on it, each parameter with its values.
        Private Function Preencher() As String
            If myFicheiro = "" Then Throw New InvalidOperationException("Nenhum mapa carregado.")
            Dim sb As New StringBuilder
            sb.AppendLine("Mapa=" & Path.GetFileName(myFicheiro))
            For Each oLig As IConnectionInfo In DataSourceConnections
                sb.AppendLine("Servidor=" & oLig.ServerName & ";Utilizador=" & oLig.UserID)
            Next
            For Each oPar As ParameterField In ParameterFields
                If oPar.CurrentValues.Count = 0 Then Throw New InvalidOperationException("Falta o valor do parâmetro " & oPar.Name)
                sb.AppendLine(oPar.Name & "=" & String.Join(";", oPar.CurrentValues.Select(Function(v) Convert.ToString(v))))
            Next
            For Each oSub As ReportDocument In Subreports
                sb.Append(oSub.Preencher())
            Next
            Return sb.ToString
        End Function
    End Class

End Namespace
