''' <summary>
''' Builds SQL text for single-table lookups, saves, updates and deletes against the company
''' database and runs each one through a new Geral.AcessoDados. That object's connection string is
''' copied from Variaveis.mySession on every call, so the session must be set up before any method
''' here is used. Read methods return the DataTable from DataTable_Get. The Grava methods pass a
''' caller-filled DataTable, together with a SELECT on the same key, to DataTable_Set. Update and
''' delete methods put a single statement in a list for ExecutaSqlEmTransacao, and the class keeps
''' no state between calls.
''' </summary>
Public Class Cl_Dados

    ''' <summary>
    ''' Doubles every single quote so a value can sit inside a quoted SQL literal without closing it
    ''' early: d'agua becomes d''agua, and the literal N'd''agua' reads back as d'agua. Every string
    ''' argument in this class passes through here before concatenation, while numeric keys are
    ''' appended as plain digits.
    ''' </summary>
    Private Function SqlTexto(ByVal sValor As String) As String
        Return Replace(sValor, "'", "''")
    End Function

#Region "Ler Tabelas"

    ''' <summary>
    ''' Matches Codigo by plain equality, and the N prefix marks the literal as Unicode text.
    ''' </summary>
    Public Function LerCliente(ByVal sCodigo As String) As DataTable

        Dim sSql As String = String.Empty
        Dim dt As DataTable

        sSql = "SELECT * "
        sSql += " From Clientes"
        sSql += " WHERE Codigo = N'" & SqlTexto(sCodigo) & "' "

        Dim BS As New Geral.AcessoDados
        With BS
            .ConectionString = Variaveis.mySession.ConnectionString.ToString
            dt = .DataTable_Get(sSql)
        End With
        BS = Nothing

        Return dt

    End Function

    ''' <summary>
    ''' Reads the same Fornec table as LerForn but matches on nContrib instead of Codigo. Nothing
    ''' here limits the result to one row if several suppliers carry the same value.
    ''' </summary>
    Public Function LerForn_NIF(ByVal sCodigo As String) As DataTable

        Dim sSql As String = String.Empty
        Dim dt As DataTable

        sSql = "SELECT * "
        sSql += " From Fornec"
        sSql += " WHERE nContrib = N'" & SqlTexto(sCodigo) & "' "

        Dim BS As New Geral.AcessoDados
        With BS
            .ConectionString = Variaveis.mySession.ConnectionString.ToString
            dt = .DataTable_Get(sSql)
        End With
        BS = Nothing

        Return dt

    End Function

    Public Function LerForn(ByVal sCodigo As String) As DataTable

        Dim sSql As String = String.Empty
        Dim dt As DataTable

        sSql = "SELECT * "
        sSql += " From Fornec"
        sSql += " WHERE Codigo = N'" & SqlTexto(sCodigo) & "' "

        Dim BS As New Geral.AcessoDados
        With BS
            .ConectionString = Variaveis.mySession.ConnectionString.ToString
            dt = .DataTable_Get(sSql)
        End With
        BS = Nothing

        Return dt

    End Function

    ''' <summary>
    ''' Same single-key lookup as LerCliente, against RgIva.
    ''' </summary>
    Public Function LerRegimeIva(ByVal sCodigo As String) As DataTable

        Dim sSql As String = String.Empty
        Dim dt As DataTable

        sSql = "SELECT * "
        sSql += " From RgIva"
        sSql += " WHERE Codigo = N'" & SqlTexto(sCodigo) & "' "

        Dim BS As New Geral.AcessoDados
        With BS
            .ConectionString = Variaveis.mySession.ConnectionString.ToString
            dt = .DataTable_Get(sSql)
        End With
        BS = Nothing

        Return dt

    End Function

    ''' <summary>
    ''' Returns any Artigos row with this code, whatever its ArtouDes value, unlike LerDescritor.
    ''' </summary>
    Public Function LerArtigo(ByVal sCodigo As String) As DataTable

        Dim sSql As String = String.Empty
        Dim dt As DataTable

        sSql = "SELECT * "
        sSql += " From Artigos"
        sSql += " WHERE Codigo = N'" & SqlTexto(sCodigo) & "' "

        Dim BS As New Geral.AcessoDados
        With BS
            .ConectionString = Variaveis.mySession.ConnectionString.ToString
            dt = .DataTable_Get(sSql)
        End With
        BS = Nothing

        Return dt

    End Function

    ''' <summary>
    ''' Both conditions must hold, so the key is the article and warehouse pair; a known article
    ''' with no row for that warehouse gives no rows.
    ''' </summary>
    Public Function LerArtArm(ByVal sCodigo As String, ByVal sArm As String) As DataTable

        Dim sSql As String = String.Empty
        Dim dt As DataTable

        sSql = "SELECT * "
        sSql += " From ArtArm"
        sSql += " WHERE Artigo = N'" & SqlTexto(sCodigo) & "' and Armazem ='" & SqlTexto(sArm) & "' "

        Dim BS As New Geral.AcessoDados
        With BS
            .ConectionString = Variaveis.mySession.ConnectionString.ToString
            dt = .DataTable_Get(sSql)
        End With
        BS = Nothing

        Return dt

    End Function

    ''' <summary>
    ''' Adds ArtouDes = -1 to the LerArtigo filter, so a code that exists in Artigos with any other
    ''' ArtouDes value returns no rows here.
    ''' </summary>
    Public Function LerDescritor(ByVal sCodigo As String) As DataTable

        Dim sSql As String = String.Empty
        Dim dt As DataTable

        sSql = "SELECT * "
        sSql += " From Artigos"
        sSql += " WHERE Codigo = N'" & SqlTexto(sCodigo) & "' and ArtouDes=-1 "

        Dim BS As New Geral.AcessoDados
        With BS
            .ConectionString = Variaveis.mySession.ConnectionString.ToString
            dt = .DataTable_Get(sSql)
        End With
        BS = Nothing

        Return dt

    End Function

    ''' <summary>
    ''' Key is year, document type, series, number and line. For iAno 24, "FT", "A", 17, 3 the
    ''' filter reads WHERE Ano = 24 and TpDoc='FT' and Serie='A' and NumDoc=17 and Linha=3. The
    ''' Int16 parameters limit year and line to -32768..32767, and a larger value fails in the
    ''' caller's conversion, before this runs.
    ''' </summary>
    Public Function LerValorMedida(ByVal iAno As Int16, ByVal sTpDoc As String, ByVal sSerie As String, ByVal lNoDoc As Long, ByVal iLinha As Int16) As DataTable

        Dim sSql As String = String.Empty
        Dim dt As DataTable

        sSql = "SELECT * "
        sSql += " From VlMedida"
        sSql += " WHERE Ano = " & CStr(iAno) & " and TpDoc='" & SqlTexto(sTpDoc) & "' and Serie='" & SqlTexto(sSerie) & "' and NumDoc=" & lNoDoc & " and Linha=" & CStr(iLinha) & ""

        Dim BS As New Geral.AcessoDados
        With BS
            .ConectionString = Variaveis.mySession.ConnectionString.ToString
            dt = .DataTable_Get(sSql)
        End With
        BS = Nothing

        Return dt

    End Function

    ''' <summary>
    ''' Builds the same WHERE as LerValorMedida. The key arguments must match the ones used to read
    ''' dtIn, otherwise the SELECT handed to DataTable_Set describes a different row set from the
    ''' rows the table holds. The Boolean from DataTable_Set is returned unchanged.
    ''' </summary>
    Public Function GravaValorMedida(ByVal dtIn As DataTable, ByVal iAno As Int16, ByVal sTpDoc As String, ByVal sSerie As String, ByVal lNoDoc As Long, ByVal iLinha As Int16) As Boolean

        Dim sSql As String = String.Empty
        Dim bResul As Boolean = False

        sSql = "SELECT * "
        sSql += " From VlMedida"
        sSql += " WHERE Ano = " & CStr(iAno) & " and TpDoc='" & SqlTexto(sTpDoc) & "' and Serie='" & SqlTexto(sSerie) & "' and NumDoc=" & lNoDoc & " and Linha=" & CStr(iLinha) & ""

        Dim BS As New Geral.AcessoDados
        With BS
            .ConectionString = Variaveis.mySession.ConnectionString.ToString
            bResul = .DataTable_Set(dtIn, sSql)
        End With

        Return bResul

    End Function

    ''' <summary>
    ''' Same five key values as LerValorMedida, but U_ISI_VNDLIN names its columns TpDocum, NNumDoc
    ''' and NumLinha, so the two filters are not interchangeable.
    ''' </summary>
    Public Function LerExtensaoRAL(ByVal iAno As Int16, ByVal sTpDoc As String, ByVal sSerie As String, ByVal lNoDoc As Long, ByVal iLinha As Int16) As DataTable

        Dim sSql As String = String.Empty
        Dim dt As DataTable

        sSql = "SELECT * "
        sSql += " From U_ISI_VNDLIN"
        sSql += " WHERE Ano = " & CStr(iAno) & " and TpDocum='" & SqlTexto(sTpDoc) & "' and Serie='" & SqlTexto(sSerie) & "' and NNumDoc=" & lNoDoc & " and NumLinha=" & CStr(iLinha) & ""

        Dim BS As New Geral.AcessoDados
        With BS
            .ConectionString = Variaveis.mySession.ConnectionString.ToString
            dt = .DataTable_Get(sSql)
        End With
        BS = Nothing

        Return dt

    End Function

    ''' <summary>
    ''' Mirrors LerExtensaoRAL's WHERE, with the same column names, so the row set given to
    ''' DataTable_Set is the one that method reads.
    ''' </summary>
    Public Function GravaExtensaoRAL(ByVal dtIn As DataTable, ByVal iAno As Int16, ByVal sTpDoc As String, ByVal sSerie As String, ByVal lNoDoc As Long, ByVal iLinha As Int16) As Boolean

        Dim sSql As String = String.Empty
        Dim bResul As Boolean = False

        sSql = "SELECT * "
        sSql += " From U_ISI_VNDLIN"
        sSql += " WHERE Ano = " & CStr(iAno) & " and TpDocum='" & SqlTexto(sTpDoc) & "' and Serie='" & SqlTexto(sSerie) & "' and NNumDoc=" & lNoDoc & " and NumLinha=" & CStr(iLinha) & ""

        Dim BS As New Geral.AcessoDados
        With BS
            .ConectionString = Variaveis.mySession.ConnectionString.ToString
            bResul = .DataTable_Set(dtIn, sSql)
        End With

        Return bResul

    End Function

    ''' <summary>
    ''' Finds header rows for a document type, third party and the external number in VNumDoc within
    ''' one year. The nvias &lt;&gt; -1 test drops rows whose nvias is -1, and, under SQL comparison
    ''' rules, also rows where nvias is NULL. Any row returned means such a document already exists
    ''' for that year.
    ''' </summary>
    Public Function LerDocumento_Importar(ByVal sTp As String, ByVal sFor As String, ByVal sVNum As String, ByVal iAno As Int16) As DataTable

        Dim sSql As String = String.Empty
        Dim dt As DataTable

        sSql = "SELECT * "
        sSql += " From DocGcCab"
        sSql += " WHERE TpDoc = N'" & SqlTexto(sTp) & "' and Terceiro='" & SqlTexto(sFor) & "' and VNumDoc='" & SqlTexto(sVNum) & "' and Ano=" & CStr(iAno) & " and nvias<>-1 "

        Dim BS As New Geral.AcessoDados
        With BS
            .ConectionString = Variaveis.mySession.ConnectionString.ToString
            dt = .DataTable_Get(sSql)
        End With
        BS = Nothing

        Return dt

    End Function


    ''' <summary>
    ''' Looks up a code by the Cod column. This is the value written to RubOrc by
    ''' AtualizaCTB_RU_CC_CU.
    ''' </summary>
    Public Function LerRubrica(ByVal sCodigo As String) As DataTable

        Dim sSql As String = String.Empty
        Dim dt As DataTable

        sSql = "SELECT * "
        sSql += " From RubrOrc"
        sSql += " WHERE Cod = N'" & SqlTexto(sCodigo) & "' "

        Dim BS As New Geral.AcessoDados
        With BS
            .ConectionString = Variaveis.mySession.ConnectionString.ToString
            dt = .DataTable_Get(sSql)
        End With
        BS = Nothing

        Return dt

    End Function

    ''' <summary>
    ''' Looks up a code by the Cod column. This is the value written to CCustOrc by
    ''' AtualizaCTB_RU_CC_CU.
    ''' </summary>
    Public Function LerCCusto(ByVal sCodigo As String) As DataTable

        Dim sSql As String = String.Empty
        Dim dt As DataTable

        sSql = "SELECT * "
        sSql += " From CCusto"
        sSql += " WHERE Cod = N'" & SqlTexto(sCodigo) & "' "

        Dim BS As New Geral.AcessoDados
        With BS
            .ConectionString = Variaveis.mySession.ConnectionString.ToString
            dt = .DataTable_Get(sSql)
        End With
        BS = Nothing

        Return dt

    End Function

    ''' <summary>
    ''' Here the key column has the same name as the table, Custeio, not Cod as in the two lookups
    ''' above.
    ''' </summary>
    Public Function LerCusteio(ByVal sCodigo As String) As DataTable

        Dim sSql As String = String.Empty
        Dim dt As DataTable

        sSql = "SELECT * "
        sSql += " From Custeio"
        sSql += " WHERE Custeio = N'" & SqlTexto(sCodigo) & "' "

        Dim BS As New Geral.AcessoDados
        With BS
            .ConectionString = Variaveis.mySession.ConnectionString.ToString
            dt = .DataTable_Get(sSql)
        End With
        BS = Nothing

        Return dt

    End Function


    ''' <summary>
    ''' Has no line filter, so it returns every MovCTB line of the document. AtualizaCTB_RU_CC_CU
    ''' then targets one line at a time through NumLinha.
    ''' </summary>
    Public Function LerMovCTB(ByVal iAno As Int16, ByVal sTpDoc As String, ByVal sSerie As String, ByVal lNumeroFinal As Long) As DataTable

        Dim sSql As String = String.Empty
        Dim dt As DataTable

        sSql = "SELECT * "
        sSql += " From MovCTB"
        sSql += " WHERE TpDoc = N'" & SqlTexto(sTpDoc) & "' and Ano=" & CStr(iAno) & " and Serie='" & SqlTexto(sSerie) & "' and NumDoc=" & lNumeroFinal & " "


        Dim BS As New Geral.AcessoDados
        With BS
            .ConectionString = Variaveis.mySession.ConnectionString.ToString
            dt = .DataTable_Get(sSql)
        End With
        BS = Nothing

        Return dt

    End Function


#End Region

    Public Function AtualizaCTB_RU_CC_CU(ByVal iAno As Int16, ByVal sTpDoc As String, ByVal sSerie As String, ByVal lNoDoc As Long, ByVal iLinha As Int16, ByVal sRu As String, ByVal sCC As String, ByVal sCu As String) As Boolean

        Dim sSql As String = String.Empty
        Dim bResul As Boolean = False
        Dim ListaSQLExec As New List(Of String)

        sSql = " UPDATE MovCtb "
        sSql += " SET RubOrc='" & SqlTexto(sRu) & "', CCustOrc='" & SqlTexto(sCC) & "',  Custeio='" & SqlTexto(sCu) & "' "
        sSql += " WHERE Ano = " & CStr(iAno) & " and TpDoc='" & SqlTexto(sTpDoc) & "' and Serie='" & SqlTexto(sSerie) & "' and NumDoc=" & lNoDoc & " and NumLinha=" & CStr(iLinha) & ""
        ListaSQLExec.Add(sSql)

        Dim BS As New Geral.AcessoDados
        With BS
            .ConectionString = Variaveis.mySession.ConnectionString.ToString
            bResul = .ExecutaSqlEmTransacao(ListaSQLExec)
        End With
        BS = Nothing

        Return bResul

    End Function

#Region "ler Unidades"

    ''' <summary>
    ''' Single-key lookup on Unid.Cod, in the same pattern as LerRubrica.
    ''' </summary>
    Public Function LerUnidade(ByVal sCodigo As String) As DataTable

        Dim sSql As String = String.Empty
        Dim dt As DataTable

        sSql = "SELECT * "
        sSql += " From Unid"
        sSql += " WHERE Cod = N'" & SqlTexto(sCodigo) & "' "

        Dim BS As New Geral.AcessoDados
        With BS
            .ConectionString = Variaveis.mySession.ConnectionString.ToString
            dt = .DataTable_Get(sSql)
        End With
        BS = Nothing

        Return dt

    End Function

    ''' <summary>
    ''' Returns one row with the highest Numero in Artigos, in a column aliased Numero. Over an
    ''' empty table, SQL MAX gives NULL, so the caller receives DBNull and has to handle it before
    ''' doing arithmetic. The next number is not reserved, so two callers reading at the same moment
    ''' get the same maximum.
    ''' </summary>
    Public Function PrxNumeroArtigo() As DataTable

        Dim sSql As String = String.Empty
        Dim dt As DataTable

        sSql = "SELECT Max(Numero) as Numero "
        sSql += " From Artigos"

        Dim BS As New Geral.AcessoDados
        With BS
            .ConectionString = Variaveis.mySession.ConnectionString.ToString
            dt = .DataTable_Get(sSql)
        End With
        BS = Nothing

        Return dt

    End Function

    ''' <summary>
    ''' Keys the SELECT for DataTable_Set on the article code, so dtIn is matched against the rows
    ''' LerArtigo would return for sCodigo.
    ''' </summary>
    Public Function GravarArtigo(ByVal dtIn As DataTable, ByVal sCodigo As String) As Boolean

        Dim sSql As String = String.Empty
        Dim bResul As Boolean = False

        sSql = "SELECT * "
        sSql += " From Artigos "
        sSql += " WHERE (Codigo = N'" & SqlTexto(sCodigo) & "')"

        Dim BS As New Geral.AcessoDados
        With BS
            .ConectionString = Variaveis.mySession.ConnectionString.ToString
            bResul = .DataTable_Set(dtIn, sSql)
        End With

        Return bResul

    End Function

#End Region

#Region "ler Empresa"

    ''' <summary>
    ''' Has no WHERE, so every Empresa row is returned and the caller picks which one to use.
    ''' </summary>
    Public Function LerEmpresa() As DataTable

        Dim sSql As String = String.Empty
        Dim dt As DataTable

        sSql = "SELECT * "
        sSql += " From Empresa"

        Dim BS As New Geral.AcessoDados
        With BS
            .ConectionString = Variaveis.mySession.ConnectionString.ToString
            dt = .DataTable_Get(sSql)
        End With
        BS = Nothing

        Return dt

    End Function

#End Region

#Region "Jalization"

    ''' <summary>
    ''' Sets JaLiq to -1 on the header identified by NNumDoc. This column differs from the VNumDoc
    ''' searched in LerDocumento_Importar, so the two methods take different document numbers.
    ''' </summary>
    Public Function AtualizaJaliq(ByVal iAno As Int16, ByVal sTpDoc As String, ByVal sSerie As String, ByVal lNoDoc As Long) As Boolean

        Dim sSql As String = String.Empty
        Dim bResul As Boolean = False
        Dim ListaSQLExec As New List(Of String)

        sSql = " UPDATE DocGcCab "
        sSql += " SET JaLiq=-1"
        sSql += " WHERE Ano = " & CStr(iAno) & " and TpDoc='" & SqlTexto(sTpDoc) & "' and Serie='" & SqlTexto(sSerie) & "' and NNumDoc=" & lNoDoc & " "
        ListaSQLExec.Add(sSql)

        Dim BS As New Geral.AcessoDados
        With BS
            .ConectionString = Variaveis.mySession.ConnectionString.ToString
            bResul = .ExecutaSqlEmTransacao(ListaSQLExec)
        End With
        BS = Nothing

        Return bResul

    End Function


    ''' <summary>
    ''' Removes every Pendente row for the document key. When nothing matches, the DELETE affects no
    ''' rows, and the result still depends only on what ExecutaSqlEmTransacao returns.
    ''' </summary>
    Public Function AnulaPendente(ByVal iAno As Int16, ByVal sTpDoc As String, ByVal sSerie As String, ByVal lNoDoc As Long) As Boolean

        Dim sSql As String = String.Empty
        Dim bResul As Boolean = False
        Dim ListaSQLExec As New List(Of String)

        sSql = " Delete from Pendente"
        sSql += " WHERE Ano = " & CStr(iAno) & " and TpDoc='" & SqlTexto(sTpDoc) & "' and Serie='" & SqlTexto(sSerie) & "' and NNumDoc=" & lNoDoc & " "
        ListaSQLExec.Add(sSql)

        Dim BS As New Geral.AcessoDados
        With BS
            .ConectionString = Variaveis.mySession.ConnectionString.ToString
            bResul = .ExecutaSqlEmTransacao(ListaSQLExec)
        End With
        BS = Nothing

        Return bResul

    End Function

#End Region

End Class
