''' <summary>
''' Looks up a supplier code through Cl_Dados.LerFornecedor and returns a list that is either "1"
''' followed by the supplier's Nome, or just "0" when no row is found.
''' </summary>
Public Class Cl_Validacoes

#Region "Fornecedores"

    Public Function Fornecedores(sCod As String) As List(Of String)
        Dim retorno As New List(Of String)

        Dim oCl As New Cl_Dados
        Dim dt As DataTable
        dt = oCl.LerFornecedor(sCod)
        If dt.Rows.Count > 0 Then
            retorno.Add("1")

            retorno.Add(dt.Rows(0).Item("Nome"))

        Else
            retorno.Add("0")
        End If
        oCl = Nothing
        Return retorno
    End Function

#End Region

End Class
