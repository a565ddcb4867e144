''' <summary>
''' Provides pick lists. Each function loads a DataTable through Cl_Utilizadores or Cl_Dados, shows
''' it in a Geral.Lista window, and returns one column of the record that comes back. The order is
''' the same every time: set Titulo and LarguraDaJanela, call Lista_Prepara with the table, set
''' column widths on Grelha by position, then call Lista_Mostra. When Lista_Mostra gives Nothing, or
''' when anything throws, the result is an empty string, so callers cannot tell those cases apart.
''' ListaOrcamentos also fills a ByRef array, and ListaOrcamentosbyPedido returns an empty string in
''' every case.
''' </summary>
Public Class cl_Listas

    ''' <summary>
    ''' Returns the Código of the chosen user row, or "" when Lista_Mostra gives Nothing or any step
    ''' throws.
    ''' </summary>
    Public Function Utilizadores() As String

        Dim admUtil As New Cl_Utilizadores
        Dim Tabela As New DataTable
        Dim sSel As String = String.Empty
        Dim sPos As String = String.Empty
        Dim dg As Syncfusion.Grouping.Record
        Dim NewLista As Geral.Lista = New Geral.Lista()


        Try
            Tabela = admUtil.Lista(False)

            NewLista.Titulo = "Lista de Utilizadores"
            NewLista.LarguraDaJanela = 503
            ' Widths are set by column position after Lista_Prepara. If the table has fewer than
            ' two columns, the width lines throw and the function returns "".
            NewLista.Lista_Prepara(Tabela)
            ' The widths 100 and 350 add up to 450 of the 503-wide window.
            NewLista.Grelha.TableDescriptor.Columns(0).Width = 100
            NewLista.Grelha.TableDescriptor.Columns(1).Width = 350
            dg = NewLista.Lista_Mostra()

            If IsNothing(dg) Then
                sSel = ""
            Else
                ' The record must have a column named exactly Código; any other name throws and
                ' the function returns "".
                sSel = dg.GetValue("Código").ToString
            End If

        Catch ex As Exception
            sSel = ""
        End Try

        ' Setting these to Nothing only drops the local references; neither object is disposed
        ' here.
        NewLista = Nothing
        admUtil = Nothing
        Return sSel
    End Function

    ''' <summary>
    ''' Follows the same flow as Utilizadores, but with three column widths: 150 + 500 + 120 = 770
    ''' of an 825-wide window.
    ''' </summary>
    Public Function ListaClientes() As String

        Dim admDados As New Cl_Dados
        Dim Tabela As New DataTable
        Dim sSel As String = String.Empty
        Dim sPos As String = String.Empty
        Dim dg As Syncfusion.Grouping.Record
        Dim NewLista As Geral.Lista = New Geral.Lista()


        Try
            ' If ListaClientes returns fewer than three columns, setting Columns(2) throws and the
            ' result is "".
            Tabela = admDados.ListaClientes

            NewLista.Titulo = "Lista de Clientes"
            NewLista.LarguraDaJanela = 825
            NewLista.Lista_Prepara(Tabela)
            NewLista.Grelha.TableDescriptor.Columns(0).Width = 150
            NewLista.Grelha.TableDescriptor.Columns(1).Width = 500
            NewLista.Grelha.TableDescriptor.Columns(2).Width = 120
            dg = NewLista.Lista_Mostra()

            If IsNothing(dg) Then
                sSel = ""
            Else
                ' Like the user list, this one returns the Código column, so the customer query
                ' must expose a column with that exact name.
                sSel = dg.GetValue("Código").ToString
            End If

        Catch ex As Exception
            sSel = ""
        End Try

        NewLista = Nothing
        admDados = Nothing
        Return sSel
    End Function

    ''' <summary>
    ''' Returns the Código of the chosen postal-code row. Only the first two columns get a width
    ''' (150 + 450 = 600 of 655), and any further columns keep the grid's own width.
    ''' </summary>
    Public Function CPostais() As String

        Dim admDados As New Cl_Dados
        Dim Tabela As New DataTable
        Dim sSel As String = String.Empty
        Dim sPos As String = String.Empty
        Dim dg As Syncfusion.Grouping.Record
        Dim NewLista As Geral.Lista = New Geral.Lista()


        Try
            Tabela = admDados.ListaPostais

            NewLista.Titulo = "Lista de Códigos Postais"
            NewLista.LarguraDaJanela = 655
            NewLista.Lista_Prepara(Tabela)
            NewLista.Grelha.TableDescriptor.Columns(0).Width = 150
            NewLista.Grelha.TableDescriptor.Columns(1).Width = 450
            dg = NewLista.Lista_Mostra()

            If IsNothing(dg) Then
                sSel = ""
            Else
                sSel = dg.GetValue("Código").ToString
            End If

        Catch ex As Exception
            sSel = ""
        End Try

        NewLista = Nothing
        admDados = Nothing
        Return sSel
    End Function


    ''' <summary>
    ''' Unlike the Código lists, this one returns the Artigo column, so the table from
    ''' ListaArtigosbyCodigo must contain a column with that name.
    ''' </summary>
    Public Function ListaArtigos() As String

        Dim admDados As New Cl_Dados
        Dim Tabela As New DataTable
        Dim sSel As String = String.Empty
        Dim sPos As String = String.Empty
        Dim dg As Syncfusion.Grouping.Record
        Dim NewLista As Geral.Lista = New Geral.Lista()


        Try
            Tabela = admDados.ListaArtigosbyCodigo

            NewLista.Titulo = "Lista de Artigos"
            NewLista.LarguraDaJanela = 705
            NewLista.Lista_Prepara(Tabela)
            NewLista.Grelha.TableDescriptor.Columns(0).Width = 150
            NewLista.Grelha.TableDescriptor.Columns(1).Width = 400
            ' The three widths add up to 650 of the 705-wide window.
            NewLista.Grelha.TableDescriptor.Columns(2).Width = 100
            dg = NewLista.Lista_Mostra()

            If IsNothing(dg) Then
                sSel = ""
            Else
                sSel = dg.GetValue("Artigo").ToString
            End If

        Catch ex As Exception
            sSel = ""
        End Try

        NewLista = Nothing
        admDados = Nothing
        Return sSel
    End Function

    ''' <summary>
    ''' Returns the Descritor column of the chosen row. The widths 150 + 400 = 550 fit within the
    ''' 605-wide window.
    ''' </summary>
    Public Function ListaDescritores() As String

        Dim admDados As New Cl_Dados
        Dim Tabela As New DataTable
        Dim sSel As String = String.Empty
        Dim sPos As String = String.Empty
        Dim dg As Syncfusion.Grouping.Record
        Dim NewLista As Geral.Lista = New Geral.Lista()


        Try
            Tabela = admDados.ListaDescritoresbyCodigo

            NewLista.Titulo = "Lista de Descritores"
            NewLista.LarguraDaJanela = 605
            NewLista.Lista_Prepara(Tabela)
            NewLista.Grelha.TableDescriptor.Columns(0).Width = 150
            NewLista.Grelha.TableDescriptor.Columns(1).Width = 400
            dg = NewLista.Lista_Mostra()

            If IsNothing(dg) Then
                sSel = ""
            Else
                sSel = dg.GetValue("Descritor").ToString
            End If

        Catch ex As Exception
            sSel = ""
        End Try

        NewLista = Nothing
        admDados = Nothing
        Return sSel
    End Function

    ''' <summary>
    ''' Returns the Barras column. The three widths, 150 + 400 + 150 = 700, fall within a 755-wide
    ''' window.
    ''' </summary>
    Public Function ListaBarras() As String

        Dim admDados As New Cl_Dados
        Dim Tabela As New DataTable
        Dim sSel As String = String.Empty
        Dim sPos As String = String.Empty
        Dim dg As Syncfusion.Grouping.Record
        Dim NewLista As Geral.Lista = New Geral.Lista()


        Try
            Tabela = admDados.ListaBarras

            NewLista.Titulo = "Lista de Cod. Barras"
            NewLista.LarguraDaJanela = 755
            NewLista.Lista_Prepara(Tabela)
            NewLista.Grelha.TableDescriptor.Columns(0).Width = 150
            NewLista.Grelha.TableDescriptor.Columns(1).Width = 400
            NewLista.Grelha.TableDescriptor.Columns(2).Width = 150
            dg = NewLista.Lista_Mostra()

            If IsNothing(dg) Then
                sSel = ""
            Else
                sSel = dg.GetValue("Barras").ToString
            End If

        Catch ex As Exception
            sSel = ""
        End Try

        NewLista = Nothing
        admDados = Nothing
        Return sSel
    End Function

    ''' <summary>
    ''' Returns the Código of the chosen supplier. Two widths totalling 650 are set within a
    ''' 720-wide window.
    ''' </summary>
    Public Function ListaFornecedores() As String

        Dim admDados As New Cl_Dados
        Dim Tabela As New DataTable
        Dim sSel As String = String.Empty
        Dim sPos As String = String.Empty
        Dim dg As Syncfusion.Grouping.Record
        Dim NewLista As Geral.Lista = New Geral.Lista()


        Try
            Tabela = admDados.ListaFornec

            NewLista.Titulo = "Lista de Fornecedores"
            NewLista.LarguraDaJanela = 720
            NewLista.Lista_Prepara(Tabela)
            NewLista.Grelha.TableDescriptor.Columns(0).Width = 150
            NewLista.Grelha.TableDescriptor.Columns(1).Width = 500
            dg = NewLista.Lista_Mostra()

            If IsNothing(dg) Then
                sSel = ""
            Else
                sSel = dg.GetValue("Código").ToString
            End If


        Catch ex As Exception
            sSel = ""
        End Try

        NewLista = Nothing
        admDados = Nothing
        Return sSel
    End Function

    ''' <summary>
    ''' iTipo is passed unchanged to the query and also selects the title. A value of 0 gives the
    ''' internal-request title; any other value gives the order-request title.
    ''' </summary>
    Public Function ListaPedidos(ByVal iTipo As Int16) As String

        Dim admDados As New Cl_Dados
        Dim Tabela As New DataTable
        Dim sSel As String = String.Empty
        Dim sPos As String = String.Empty
        Dim dg As Syncfusion.Grouping.Record
        Dim NewLista As Geral.Lista = New Geral.Lista()


        Try
            Tabela = admDados.ListaPedidos(iTipo)
            If iTipo = 0 Then
                NewLista.Titulo = "Lista de Pedidos Internos"
            Else
                NewLista.Titulo = "Lista de Pedidos de Encomendas"
            End If

            NewLista.LarguraDaJanela = 720
            NewLista.Lista_Prepara(Tabela)
            NewLista.Grelha.TableDescriptor.Columns(0).Width = 100
            NewLista.Grelha.TableDescriptor.Columns(1).Width = 150
            NewLista.Grelha.TableDescriptor.Columns(2).Width = 400
            dg = NewLista.Lista_Mostra()

            If IsNothing(dg) Then
                sSel = ""
            Else
                ' Número comes back as text via ToString, and a caller that needs a number must
                ' convert it.
                sSel = dg.GetValue("Número").ToString
            End If

        Catch ex As Exception
            sSel = ""
        End Try

        NewLista = Nothing
        admDados = Nothing
        Return sSel
    End Function

    ''' <summary>
    ''' sForn, sTp, sSe and iAno go unchanged to ListaOrcamentos_New to filter the rows shown. After
    ''' a pick, indexes 1 to 3 of sOutraInf are written and index 0 is left as it was.
    ''' </summary>
    Public Function ListaOrcamentos(ByRef sOutraInf() As String, ByVal sForn As String, sTp As String, ByVal sSe As String, ByVal iAno As Int16) As String

        Dim admDados As New Cl_Dados
        Dim Tabela As New DataTable
        Dim sSel As String = String.Empty
        Dim sPos As String = String.Empty
        Dim dg As Syncfusion.Grouping.Record
        Dim NewLista As Geral.Lista = New Geral.Lista()
        Dim bTemAcesso As Boolean

        Try
            Tabela = admDados.ListaOrcamentos_New(sForn, sTp, sSe, iAno)

            NewLista.Titulo = "Lista de Orçamentos"
            NewLista.LarguraDaJanela = 740
            NewLista.Lista_Prepara(Tabela)
            NewLista.Grelha.TableDescriptor.Columns(0).Width = 90
            NewLista.Grelha.TableDescriptor.Columns(1).Width = 200
            NewLista.Grelha.TableDescriptor.Columns(2).Width = 90
            ' Four widths, 90 + 200 + 90 + 300 = 680, are set within a 740-wide window, so the
            ' query must return at least four columns.
            NewLista.Grelha.TableDescriptor.Columns(3).Width = 300

            dg = NewLista.Lista_Mostra()

            If IsNothing(dg) Then
                sSel = ""
            Else
                sSel = dg.GetValue("Pedido").ToString
                ' If sOutraInf is too short, the exception is caught and "" is returned, even
                ' though sSel was already set.
                sOutraInf(1) = dg.GetValue("Pedido").ToString
                ' Orç ERP, on the next line, is assigned without ToString and is converted
                ' implicitly to String.
                sOutraInf(2) = dg.GetValue("Fornecedor").ToString
                sOutraInf(3) = dg.GetValue("Orç ERP")
            End If

        Catch ex As Exception
            sSel = ""
        End Try

        NewLista = Nothing
        admDados = Nothing
        Return sSel
    End Function

    ''' <summary>
    ''' Shows the quotes for the request lNumero with the same layout as ListaOrcamentos.
    ''' </summary>
    Public Function ListaOrcamentosbyPedido(ByVal lNumero As Long) As String

        Dim admDados As New Cl_Dados
        Dim Tabela As New DataTable
        Dim sSel As String = String.Empty
        Dim sPos As String = String.Empty
        Dim dg As Syncfusion.Grouping.Record
        Dim NewLista As Geral.Lista = New Geral.Lista()
        Dim bTemAcesso As Boolean

        Try
            Tabela = admDados.ListaOrcamentosByPedido(lNumero)

            NewLista.Titulo = "Lista de Orçamentos"
            NewLista.LarguraDaJanela = 740
            NewLista.Lista_Prepara(Tabela)
            NewLista.Grelha.TableDescriptor.Columns(0).Width = 90
            NewLista.Grelha.TableDescriptor.Columns(1).Width = 200
            NewLista.Grelha.TableDescriptor.Columns(2).Width = 90
            NewLista.Grelha.TableDescriptor.Columns(3).Width = 300

            dg = NewLista.Lista_Mostra()

            If IsNothing(dg) Then
                sSel = ""
            Else
                ' Both branches set "", so a caller gets "" whether or not a record comes back,
                ' and the chosen row is never read.
                sSel = ""
            End If

        Catch ex As Exception
            sSel = ""
        End Try

        NewLista = Nothing
        admDados = Nothing
        Return sSel
    End Function
End Class
