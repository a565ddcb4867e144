' Checks whether a code exists for several kinds of record and, when it does, fetches its display
' text. Every function follows one pattern: it creates a new Cl_Dados, passes the code to one
' lookup method, and turns the returned DataTable into a list. The list holds "1" and then the
' Nome or Descr value of the first row when any row came back, or "0" alone when none did. Callers
' must therefore test element 0 before reading element 1. No state is kept between calls.
Imports Export_Import.Cl_Var

Public Class Cl_Validacoes

    ''' <summary>
    ''' For example, a code whose lookup returns two rows yields {"1", Nome of the first row} and
    ''' the second row is ignored, while a code with no rows yields {"0"}.
    ''' </summary>
    Public Function Cliente(sCodigo As String) As List(Of String)

        Dim lsResposta As New List(Of String)
        Dim dt As DataTable
        Dim loCliente As New Cl_Dados

        dt = loCliente.Ler(sCodigo)

        If dt.Rows.Count > 0 Then
            lsResposta.Add("1")
            lsResposta.Add(dt.Rows(0).Item("Nome"))
        Else
            lsResposta.Add("0")
        End If

        loCliente = Nothing

        Cliente = lsResposta
    End Function
    ''' <summary>
    ''' Same result shape as Cliente, but the text comes from the Descr column of the table returned
    ''' by LerTpDoc.
    ''' </summary>
    Public Function TpDoc(sCodigo As String) As List(Of String)

        Dim lsResposta As New List(Of String)
        Dim dt As DataTable
        Dim loCliente As New Cl_Dados

        dt = loCliente.LerTpDoc(sCodigo)

        If dt.Rows.Count > 0 Then
            lsResposta.Add("1")
            lsResposta.Add(dt.Rows(0).Item("Descr"))
        Else
            lsResposta.Add("0")
        End If

        loCliente = Nothing

        TpDoc = lsResposta
    End Function
    ''' <summary>
    ''' Reads the Nome column, like Cliente, but from the table returned by LerFornecedor.
    ''' </summary>
    Public Function Fornecedor(sCodigo As String) As List(Of String)

        Dim lsResposta As New List(Of String)
        Dim dt As DataTable
        Dim loCliente As New Cl_Dados

        dt = loCliente.LerFornecedor(sCodigo)

        If dt.Rows.Count > 0 Then
            lsResposta.Add("1")
            lsResposta.Add(dt.Rows(0).Item("Nome"))
        Else
            lsResposta.Add("0")
        End If

        loCliente = Nothing

        Fornecedor = lsResposta
    End Function
    ''' <summary>
    ''' TpDocForn and TpDocCli differ from TpDoc only in the lookup method called, and all three
    ''' read Descr.
    ''' </summary>
    Public Function TpDocForn(sCodigo As String) As List(Of String)

        Dim lsResposta As New List(Of String)
        Dim dt As DataTable
        Dim loCliente As New Cl_Dados

        dt = loCliente.LerTpDocForn(sCodigo)

        If dt.Rows.Count > 0 Then
            lsResposta.Add("1")
            lsResposta.Add(dt.Rows(0).Item("Descr"))
        Else
            lsResposta.Add("0")
        End If

        loCliente = Nothing

        TpDocForn = lsResposta
    End Function
    Public Function TpDocCli(sCodigo As String) As List(Of String)

        Dim lsResposta As New List(Of String)
        Dim dt As DataTable
        Dim loCliente As New Cl_Dados

        dt = loCliente.LerTpDocCli(sCodigo)

        If dt.Rows.Count > 0 Then
            lsResposta.Add("1")
            lsResposta.Add(dt.Rows(0).Item("Descr"))
        Else
            lsResposta.Add("0")
        End If

        loCliente = Nothing

        TpDocCli = lsResposta
    End Function
    Public Function Setor(sCodigo As String) As List(Of String)

        Dim lsResposta As New List(Of String)
        Dim dt As DataTable
        Dim loCliente As New Cl_Dados

        dt = loCliente.LerSetor(sCodigo)

        If dt.Rows.Count > 0 Then
            lsResposta.Add("1")
            lsResposta.Add(dt.Rows(0).Item("Descr"))
        Else
            lsResposta.Add("0")
        End If

        loCliente = Nothing

        Setor = lsResposta
    End Function
    ''' <summary>
    ''' Reads Nome rather than Descr, so the table from LerArmazem must carry a Nome column or a
    ''' found row raises an error.
    ''' </summary>
    Public Function Armazem(sCodigo As String) As List(Of String)

        Dim lsResposta As New List(Of String)
        Dim dt As DataTable
        Dim loCliente As New Cl_Dados

        dt = loCliente.LerArmazem(sCodigo)

        If dt.Rows.Count > 0 Then
            lsResposta.Add("1")
            lsResposta.Add(dt.Rows(0).Item("Nome"))
        Else
            lsResposta.Add("0")
        End If

        loCliente = Nothing

        Armazem = lsResposta
    End Function

End Class
