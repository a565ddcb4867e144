''' <summary>
''' Opens a pick list of suppliers, articles, warehouses, groups, families or subfamilies and
''' returns the "Código" of the record picked. Every function follows the same path. A new Cl_Dados
''' supplies a DataTable. A new Geral.Lista gets a title and a 605 window width, is prepared with
''' that table, has its first two grid columns widened to 150 and 400, and is shown. No state is
''' kept between calls. Families are narrowed by a group code, and subfamilies by a group and a
''' family code.
''' </summary>
Public Class Cl_Listas

    ''' <summary>
    ''' Returns the supplier code from the record that Lista_Mostra hands back. It returns "" when
    ''' that record is Nothing and also when any step throws, so a caller cannot tell a failure from
    ''' an empty result.
    ''' </summary>
    Public Function Fornecedores() As String
        Dim objDados As New Cl_Dados
        Dim tabela As New DataTable
        Dim retorno As String = String.Empty
        Dim sOrdem As String = String.Empty

        Dim res As Syncfusion.Grouping.Record
        Dim objListas As New Geral.Lista

        Try

            tabela = objDados.ListaFornecedores

            objListas.Titulo = "Lista de Fornecedores"
            objListas.LarguraDaJanela = 605
            ' Lista_Prepara receives the table before the widths are set, and the two widths (150
            ' + 400 = 550) fit inside the 605 window width. If the grid has fewer than two
            ' columns, the indexing throws and the Catch returns "".
            objListas.Lista_Prepara(tabela)
            objListas.Grelha.TableDescriptor.Columns(0).Width = 150
            objListas.Grelha.TableDescriptor.Columns(1).Width = 400
            res = objListas.Lista_Mostra

            If IsNothing(res) Then
                retorno = ""
            Else
                ' A DBNull code becomes "" through ToString, the same value returned when no
                ' record comes back.
                retorno = res.GetValue("Código").ToString
            End If

        Catch ex As Exception
            retorno = ""
        End Try

        ' These assignments only drop the local references; neither object is disposed here.
        objListas = Nothing
        objDados = Nothing
        Return retorno

    End Function
    ''' <summary>
    ''' Same flow as Fornecedores, over the table returned by ListaArtigos.
    ''' </summary>
    Public Function Artigos() As String
        Dim objDados As New Cl_Dados
        Dim tabela As New DataTable
        Dim retorno As String = String.Empty
        Dim sOrdem As String = String.Empty

        Dim res As Syncfusion.Grouping.Record
        Dim objListas As New Geral.Lista

        Try

            tabela = objDados.ListaArtigos

            objListas.Titulo = "Lista de Artigos"
            objListas.LarguraDaJanela = 605
            objListas.Lista_Prepara(tabela)
            objListas.Grelha.TableDescriptor.Columns(0).Width = 150
            objListas.Grelha.TableDescriptor.Columns(1).Width = 400
            res = objListas.Lista_Mostra

            If IsNothing(res) Then
                retorno = ""
            Else
                retorno = res.GetValue("Código").ToString
            End If

        Catch ex As Exception
            retorno = ""
        End Try

        objListas = Nothing
        objDados = Nothing
        Return retorno

    End Function
    ''' <summary>
    ''' Same flow as Fornecedores, over the table returned by ListaArmazens.
    ''' </summary>
    Public Function Armazens() As String
        Dim objDados As New Cl_Dados
        Dim tabela As New DataTable
        Dim retorno As String = String.Empty
        Dim sOrdem As String = String.Empty

        Dim res As Syncfusion.Grouping.Record
        Dim objListas As New Geral.Lista

        Try

            tabela = objDados.ListaArmazens

            objListas.Titulo = "Lista de Armazéns"
            objListas.LarguraDaJanela = 605
            objListas.Lista_Prepara(tabela)
            objListas.Grelha.TableDescriptor.Columns(0).Width = 150
            objListas.Grelha.TableDescriptor.Columns(1).Width = 400
            res = objListas.Lista_Mostra

            If IsNothing(res) Then
                retorno = ""
            Else
                retorno = res.GetValue("Código").ToString
            End If

        Catch ex As Exception
            retorno = ""
        End Try

        objListas = Nothing
        objDados = Nothing
        Return retorno

    End Function
    ''' <summary>
    ''' Same flow as Fornecedores, over the table returned by ListaGrupos.
    ''' </summary>
    Public Function Grupos() As String
        Dim objDados As New Cl_Dados
        Dim tabela As New DataTable
        Dim retorno As String = String.Empty
        Dim sOrdem As String = String.Empty

        Dim res As Syncfusion.Grouping.Record
        Dim objListas As New Geral.Lista

        Try

            tabela = objDados.ListaGrupos

            objListas.Titulo = "Lista de Grupos"
            objListas.LarguraDaJanela = 605
            objListas.Lista_Prepara(tabela)
            objListas.Grelha.TableDescriptor.Columns(0).Width = 150
            objListas.Grelha.TableDescriptor.Columns(1).Width = 400
            res = objListas.Lista_Mostra

            If IsNothing(res) Then
                retorno = ""
            Else
                retorno = res.GetValue("Código").ToString
            End If

        Catch ex As Exception
            retorno = ""
        End Try

        objListas = Nothing
        objDados = Nothing
        Return retorno

    End Function
    ''' <summary>
    ''' sGrupo goes unchanged to ListaFamilias, so which rows appear depends on how the data layer
    ''' filters by that group code. The picked "Código" is returned, or "" when there is no record
    ''' or an error occurs.
    ''' </summary>
    Public Function Familias(sGrupo As String) As String
        Dim objDados As New Cl_Dados
        Dim tabela As New DataTable
        Dim retorno As String = String.Empty
        Dim sOrdem As String = String.Empty

        Dim res As Syncfusion.Grouping.Record
        Dim objListas As New Geral.Lista

        Try

            tabela = objDados.ListaFamilias(sGrupo)

            objListas.Titulo = "Lista de Famílias"
            objListas.LarguraDaJanela = 605
            objListas.Lista_Prepara(tabela)
            objListas.Grelha.TableDescriptor.Columns(0).Width = 150
            objListas.Grelha.TableDescriptor.Columns(1).Width = 400
            res = objListas.Lista_Mostra

            If IsNothing(res) Then
                retorno = ""
            Else
                retorno = res.GetValue("Código").ToString
            End If

        Catch ex As Exception
            retorno = ""
        End Try

        objListas = Nothing
        objDados = Nothing
        Return retorno

    End Function
    ''' <summary>
    ''' sGrupo and sFam go unchanged to ListaSubFamilias, which sets the rows listed. The result
    ''' follows the same "Código" or "" rule as the other lists.
    ''' </summary>
    Public Function SubFamilias(sGrupo As String, sFam As String) As String
        Dim objDados As New Cl_Dados
        Dim tabela As New DataTable
        Dim retorno As String = String.Empty
        Dim sOrdem As String = String.Empty

        Dim res As Syncfusion.Grouping.Record
        Dim objListas As New Geral.Lista

        Try

            tabela = objDados.ListaSubFamilias(sGrupo, sFam)

            objListas.Titulo = "Lista de SubFamílias"
            objListas.LarguraDaJanela = 605
            objListas.Lista_Prepara(tabela)
            objListas.Grelha.TableDescriptor.Columns(0).Width = 150
            objListas.Grelha.TableDescriptor.Columns(1).Width = 400
            res = objListas.Lista_Mostra

            If IsNothing(res) Then
                retorno = ""
            Else
                retorno = res.GetValue("Código").ToString
            End If

        Catch ex As Exception
            retorno = ""
        End Try

        objListas = Nothing
        objDados = Nothing
        Return retorno

    End Function

End Class
