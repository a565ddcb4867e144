''' <summary>
''' Checks whether a code exists through the data layer and reports the answer as a small list of
''' strings. Element 0 is "1" when the lookup table has at least one row, followed by that first
''' row's name or description. When the table has no rows, the list holds "0" alone. Every function
''' creates its own Cl_Dados, so calls are independent and can come in any order.
''' </summary>
Public Class Cl_Validacoes

    ''' <summary>
    ''' The supplier and warehouse lookups read the "Nome" column, while the group, family and
    ''' subfamily lookups below read "Descr". Only row 0 is used when the lookup returns several
    ''' rows.
    ''' </summary>
    Public Function Fornecedores(sCod As String) As List(Of String)

        Dim objFornecedores As New List(Of String)
        Dim objDados As New Cl_Dados
        Dim rv As DataTable

        ' There is no Try block here, so an exception from LerFornecedor reaches the caller
        ' instead of becoming "0".
        rv = objDados.LerFornecedor(sCod)
        ' Callers test element 0 or the count. A found code gives two elements, for example {"1",
        ' name}, and a missing one gives just {"0"}.
        If rv.Rows.Count > 0 Then
            objFornecedores.Add("1")
            objFornecedores.Add(rv.Rows.Item(0)("Nome"))
        Else
            objFornecedores.Add("0")
        End If
        objDados = Nothing
        Return objFornecedores
    End Function
    Public Function Armazem(sCodigo As String) As List(Of String)

        Dim objArmazens As New List(Of String)
        Dim objDados As New Cl_Dados
        Dim rv As DataTable

        rv = objDados.LerArmazem(sCodigo)
        If rv.Rows.Count > 0 Then
            objArmazens.Add("1")
            objArmazens.Add(rv.Rows.Item(0)("Nome"))
        Else
            objArmazens.Add("0")
        End If
        objDados = Nothing
        Return objArmazens
    End Function
    Public Function Grupo(sCodigo As String) As List(Of String)

        Dim objGrupos As New List(Of String)
        Dim objDados As New Cl_Dados
        Dim rv As DataTable

        rv = objDados.LerGrupo(sCodigo)
        If rv.Rows.Count > 0 Then
            objGrupos.Add("1")
            objGrupos.Add(rv.Rows.Item(0)("Descr"))
        Else
            objGrupos.Add("0")
        End If
        objDados = Nothing
        Return objGrupos
    End Function
    Public Function Familia(sGrupo As String, sFam As String) As List(Of String)

        Dim objFamilia As New List(Of String)
        Dim objDados As New Cl_Dados
        Dim rv As DataTable

        rv = objDados.LerFamilia(sGrupo, sFam)
        If rv.Rows.Count > 0 Then
            objFamilia.Add("1")
            objFamilia.Add(rv.Rows.Item(0)("Descr"))
        Else
            objFamilia.Add("0")
        End If
        objDados = Nothing
        Return objFamilia
    End Function
    Public Function SubFamilia(sGrupo As String, sFam As String, sSubFam As String) As List(Of String)

        Dim objSubFamilia As New List(Of String)
        Dim objDados As New Cl_Dados
        Dim rv As DataTable

        rv = objDados.LerSubFamilia(sGrupo, sFam, sSubFam)
        If rv.Rows.Count > 0 Then
            objSubFamilia.Add("1")
            objSubFamilia.Add(rv.Rows.Item(0)("Descr"))
        Else
            objSubFamilia.Add("0")
        End If
        objDados = Nothing
        Return objSubFamilia
    End Function

End Class
