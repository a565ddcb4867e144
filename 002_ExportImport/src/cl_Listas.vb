Imports Syncfusion.Grouping
Imports Geral.Lista
Imports System.Windows.Forms


''' <summary>
''' Modal pick lists. Each returns the chosen "Código" as text, or "" when nothing is picked or
''' anything throws.
''' </summary>
Public Class cl_Listas
    ''' <summary>
    ''' Opens a modal list of the rows returned by Cl_Dados.Lista and hands back the picked row's
    ''' code. A fresh Cl_Dados and Lista are made on every call, so nothing carries over between
    ''' picks.
    ''' </summary>
    Public Function Clientes() As String
        Dim myCl_Dados As New Cl_Dados()
        Dim dTabela As New DataTable
        ' Starts empty and is set again on each path, so each exit returns a String, never
        ' Nothing.
        Dim sCodigo As String = String.Empty
        Dim sResultado As String = String.Empty


        Dim rsResultado As Syncfusion.Grouping.Record
        Dim myLista As New Geral.Lista

        Try

            ' If this query throws, the list is never shown and the Catch returns "", which the
            ' caller cannot tell apart from a cancelled pick.
            dTabela = myCl_Dados.Lista()

            ' Title and window width are set before Lista_Prepara receives the table, in the same
            ' order in all six methods here.
            myLista.Titulo = "Lista de Clientes"
            myLista.LarguraDaJanela = 610
            myLista.Lista_Prepara(dTabela)
            ' Indexes 0 and 1 are the two columns of the list query, the code and then the name or
            ' description. Adding a column in front shifts these widths.
            myLista.Grelha.TableDescriptor.Columns(0).Width = 150
            ' The two widths add up to 150 + 400 = 550, which leaves 60 of the 610 window width
            ' set above outside these two columns.
            myLista.Grelha.TableDescriptor.Columns(1).Width = 400

            ' Waits until the user picks a row or closes the list, and the returned record is read
            ' below only for its code.
            rsResultado = myLista.Lista_Mostra()

            ' A Nothing record means the list was closed without a choice, so the result is the
            ' same "" as an error.
            If IsNothing(rsResultado) Then
                sCodigo = ""
            Else
                ' Must match the "Código" alias in the Cl_Dados list queries. Another name would
                ' throw here and fall through to "".
                sCodigo = rsResultado.GetValue("Código").ToString
            End If

        Catch ex As Exception
            ' Any exception lands here, whether from the query, the grid setup or the field
            ' lookup, and it is neither logged nor rethrown.
            sCodigo = ""
        End Try

        ' Only clears the local references. Neither object is disposed here, and both go out of
        ' scope on return anyway.
        myLista = Nothing
        myCl_Dados = Nothing
        ' A DBNull code also ends as "", because DBNull.ToString gives an empty string. So ""
        ' covers a cancel, an error and an empty code alike.
        Return sCodigo
    End Function


    ''' <summary>
    ''' Customer-side document types, using the same filter as ListaTpDocCli.
    ''' </summary>
    Public Function TpDocs() As String
        Dim myCl_Dados As New Cl_Dados()
        Dim dTabela As New DataTable
        Dim sCodigo As String = String.Empty
        Dim sResultado As String = String.Empty


        Dim rsResultado As Syncfusion.Grouping.Record
        Dim myLista As New Geral.Lista

        Try

            ' Same flow as Clientes, and only the source query and the title differ.
            dTabela = myCl_Dados.ListaTpDoc

            ' This title is shared with TpDocsForn and TpDocsCli, so the window alone does not
            ' show which of the three queries filled the list.
            myLista.Titulo = "Lista de Tipos de Documento"
            myLista.LarguraDaJanela = 610
            myLista.Lista_Prepara(dTabela)
            myLista.Grelha.TableDescriptor.Columns(0).Width = 150
            myLista.Grelha.TableDescriptor.Columns(1).Width = 400

            rsResultado = myLista.Lista_Mostra()

            If IsNothing(rsResultado) Then
                sCodigo = ""
            Else
                ' The code comes back as text whatever the column's type, so a numeric code 7 is
                ' returned as "7".
                sCodigo = rsResultado.GetValue("Código").ToString
            End If

        Catch ex As Exception
            sCodigo = ""
        End Try

        myLista = Nothing
        myCl_Dados = Nothing
        Return sCodigo
    End Function

    ''' <summary>
    ''' Same pick-list flow as Clientes over ListaFornecedores, and only the query and title change.
    ''' </summary>
    Public Function Fornecedores() As String
        Dim myCl_Dados As New Cl_Dados()
        Dim dTabela As New DataTable
        Dim sCodigo As String = String.Empty
        Dim sResultado As String = String.Empty


        Dim rsResultado As Syncfusion.Grouping.Record
        Dim myLista As New Geral.Lista

        Try

            dTabela = myCl_Dados.ListaFornecedores

            myLista.Titulo = "Lista de Fornecedores"
            myLista.LarguraDaJanela = 610
            myLista.Lista_Prepara(dTabela)
            myLista.Grelha.TableDescriptor.Columns(0).Width = 150
            myLista.Grelha.TableDescriptor.Columns(1).Width = 400

            rsResultado = myLista.Lista_Mostra()

            If IsNothing(rsResultado) Then
                sCodigo = ""
            Else
                sCodigo = rsResultado.GetValue("Código").ToString
            End If

        Catch ex As Exception
            sCodigo = ""
        End Try

        myLista = Nothing
        myCl_Dados = Nothing
        Return sCodigo
    End Function


    ''' <summary>
    ''' Supplier-side document types, filtered with ENTIDADE 1 instead of 2.
    ''' </summary>
    Public Function TpDocsForn() As String
        ' Differs from TpDocs only in the query called below, so both show the same window but
        ' list different rows.
        Dim myCl_Dados As New Cl_Dados()
        Dim dTabela As New DataTable
        Dim sCodigo As String = String.Empty
        Dim sResultado As String = String.Empty


        Dim rsResultado As Syncfusion.Grouping.Record
        Dim myLista As New Geral.Lista

        Try

            dTabela = myCl_Dados.ListaTpDocForn

            myLista.Titulo = "Lista de Tipos de Documento"
            myLista.LarguraDaJanela = 610
            myLista.Lista_Prepara(dTabela)
            myLista.Grelha.TableDescriptor.Columns(0).Width = 150
            myLista.Grelha.TableDescriptor.Columns(1).Width = 400

            rsResultado = myLista.Lista_Mostra()

            If IsNothing(rsResultado) Then
                sCodigo = ""
            Else
                sCodigo = rsResultado.GetValue("Código").ToString
            End If

        Catch ex As Exception
            sCodigo = ""
        End Try

        myLista = Nothing
        myCl_Dados = Nothing
        Return sCodigo
    End Function

    ''' <summary>
    ''' Reads ListaTpDocCli directly, while TpDocs reaches the same filter through ListaTpDoc. A
    ''' change to one query has to be repeated in the other to keep both lists equal.
    ''' </summary>
    Public Function TpDocsCli() As String
        Dim myCl_Dados As New Cl_Dados()
        Dim dTabela As New DataTable
        Dim sCodigo As String = String.Empty
        Dim sResultado As String = String.Empty


        Dim rsResultado As Syncfusion.Grouping.Record
        Dim myLista As New Geral.Lista

        Try

            dTabela = myCl_Dados.ListaTpDocCli

            myLista.Titulo = "Lista de Tipos de Documento"
            myLista.LarguraDaJanela = 610
            myLista.Lista_Prepara(dTabela)
            myLista.Grelha.TableDescriptor.Columns(0).Width = 150
            myLista.Grelha.TableDescriptor.Columns(1).Width = 400

            rsResultado = myLista.Lista_Mostra()

            If IsNothing(rsResultado) Then
                sCodigo = ""
            Else
                sCodigo = rsResultado.GetValue("Código").ToString
            End If

        Catch ex As Exception
            sCodigo = ""
        End Try

        myLista = Nothing
        myCl_Dados = Nothing
        Return sCodigo
    End Function

    ''' <summary>
    ''' Same flow over ListaArmazens. The 150 and 400 widths assume its first two columns are the
    ''' code and a name, as in the other queries.
    ''' </summary>
    Public Function Armazens() As String
        Dim myCl_Dados As New Cl_Dados()
        Dim dTabela As New DataTable
        Dim sCodigo As String = String.Empty
        Dim sResultado As String = String.Empty


        Dim rsResultado As Syncfusion.Grouping.Record
        Dim myLista As New Geral.Lista

        Try

            dTabela = myCl_Dados.ListaArmazens

            myLista.Titulo = "Lista de Armazéns"
            myLista.LarguraDaJanela = 610
            myLista.Lista_Prepara(dTabela)
            myLista.Grelha.TableDescriptor.Columns(0).Width = 150
            myLista.Grelha.TableDescriptor.Columns(1).Width = 400

            rsResultado = myLista.Lista_Mostra()

            If IsNothing(rsResultado) Then
                sCodigo = ""
            Else
                sCodigo = rsResultado.GetValue("Código").ToString
            End If

        Catch ex As Exception
            sCodigo = ""
        End Try

        myLista = Nothing
        myCl_Dados = Nothing
        Return sCodigo
    End Function

    ''' <summary>
    ''' Same flow over ListaSetores, with the same 610 window and column widths as the other five
    ''' lists.
    ''' </summary>
    Public Function Setores() As String
        Dim myCl_Dados As New Cl_Dados()
        Dim dTabela As New DataTable
        Dim sCodigo As String = String.Empty
        Dim sResultado As String = String.Empty


        Dim rsResultado As Syncfusion.Grouping.Record
        Dim myLista As New Geral.Lista

        Try

            dTabela = myCl_Dados.ListaSetores

            myLista.Titulo = "Lista de Setores"
            myLista.LarguraDaJanela = 610
            myLista.Lista_Prepara(dTabela)
            myLista.Grelha.TableDescriptor.Columns(0).Width = 150
            myLista.Grelha.TableDescriptor.Columns(1).Width = 400

            rsResultado = myLista.Lista_Mostra()

            If IsNothing(rsResultado) Then
                sCodigo = ""
            Else
                sCodigo = rsResultado.GetValue("Código").ToString
            End If

        Catch ex As Exception
            sCodigo = ""
        End Try

        myLista = Nothing
        myCl_Dados = Nothing
        ' As in every method here, the return is "" for a cancel, an error or an empty code, so
        ' callers should test for "" before using the value.
        Return sCodigo
    End Function



End Class
