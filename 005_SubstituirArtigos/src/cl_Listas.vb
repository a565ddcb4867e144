''' <summary>
''' Lets the user pick a sector, a document type or a series from a popup list and returns the
''' chosen code. Each function reads a DataTable from Cl_Dados_Geral, passes it to a Geral.Lista,
''' sets the width of the first two grid columns, shows the list and reads one column from the
''' returned record. Any exception on that path gives an empty string, including one from reading
''' the record or from a table with fewer than two columns. Nothing is shared between calls: each
''' call creates its own data and list objects and releases them before returning.
''' </summary>
Public Class cl_Listas
    Public Function Setores() As String
        Dim objData As New Cl_Dados_Geral, dtTemp As New DataTable, sRetorno As String = String.Empty, sCampo As String = String.Empty
        Dim objRecord As Syncfusion.Grouping.Record
        Dim ListaTemporaria As New Geral.Lista

        Try
            dtTemp = objData.ListaSetores
            ListaTemporaria.Titulo = "Lista de Setores"
            ListaTemporaria.LarguraDaJanela = 503
            ListaTemporaria.Lista_Prepara(dtTemp)
            ' The widths are set after Lista_Prepara so they apply to the columns built from
            ' dtTemp; index 1 requires at least two columns.
            ListaTemporaria.Grelha.TableDescriptor.Columns(0).Width = 100
            ListaTemporaria.Grelha.TableDescriptor.Columns(1).Width = 350
            objRecord = ListaTemporaria.Lista_Mostra()
            ' The value comes from the column named "Código", so the data source must provide a
            ' column with exactly that name.
            sRetorno = objRecord.GetValue("Código").ToString
        Catch ex As Exception
            sRetorno = ""
        End Try
        ListaTemporaria = Nothing : objData = Nothing
        Return sRetorno
    End Function

    Public Function TiposDocumento(ByVal iTipo As Short) As String
        Dim objData As New Cl_Dados_Geral, dtTemp As New DataTable, sRetorno As String = String.Empty, sCampo As String = String.Empty
        Dim objRecord As Syncfusion.Grouping.Record
        Dim ListaTemporaria As New Geral.Lista

        Try
            ' Only 2 selects the ListaTpDocSai table; any other value, such as 0 or 1, falls
            ' through to ListaTpDocEnt.
            If iTipo = 2 Then
                dtTemp = objData.ListaTpDocSai
            Else
                dtTemp = objData.ListaTpDocEnt
            End If
            ListaTemporaria.Titulo = "Lista de Tipos de Documento"
            ListaTemporaria.LarguraDaJanela = 503
            ListaTemporaria.Lista_Prepara(dtTemp)
            ListaTemporaria.Grelha.TableDescriptor.Columns(0).Width = 100
            ListaTemporaria.Grelha.TableDescriptor.Columns(1).Width = 350
            objRecord = ListaTemporaria.Lista_Mostra()
            sRetorno = objRecord.GetValue("Código").ToString
        Catch ex As Exception
            sRetorno = ""
        End Try
        ListaTemporaria = Nothing : objData = Nothing
        Return sRetorno
    End Function

    Public Function Series(ByVal sTpDoc As String) As String
        Dim objData As New Cl_Dados_Geral, dtTemp As New DataTable, sRetorno As String = String.Empty, sCampo As String = String.Empty
        Dim objRecord As Syncfusion.Grouping.Record
        Dim ListaTemporaria As New Geral.Lista

        Try
            ' sTpDoc is passed unchanged to ListaSeries, so the series offered depend on the
            ' document type the caller supplies.
            dtTemp = objData.ListaSeries(sTpDoc)

            ListaTemporaria.Titulo = "Lista de Séries"
            ListaTemporaria.LarguraDaJanela = 503
            ListaTemporaria.Lista_Prepara(dtTemp)
            ListaTemporaria.Grelha.TableDescriptor.Columns(0).Width = 100
            ListaTemporaria.Grelha.TableDescriptor.Columns(1).Width = 350
            objRecord = ListaTemporaria.Lista_Mostra()
            ' Unlike the other two lists, this one returns the "Série" column rather than
            ' "Código".
            sRetorno = objRecord.GetValue("Série").ToString
        Catch ex As Exception
            sRetorno = ""
        End Try
        ListaTemporaria = Nothing : objData = Nothing
        Return sRetorno
    End Function

End Class
