' Stand-in for the ERP's COM API, written from 010_brileVex's calls: the session object (Base100C,
' BaseBusiness, BaseNext) and the application parameters. Iniciar opens the company database; when
' it cannot, it writes the error to the diagnostics file <PercLOG>\<name>.xml (ERRO/NUM, ERRO/MSG)
' that brileVex reads.
Imports System.Data.SqlClient
Imports System.Xml.Linq

Public MustInherit Class Sessao

    Public Property PercLOG As String = String.Empty
    Public Property PercIni As String = String.Empty
    Public Property Empresa As String = String.Empty
    Public Property Login As String = String.Empty
    Public Property Password As String = String.Empty
    Public Property Api_Debug As Boolean = False
    Private mAberta As Boolean = False

    ''' <summary>
    ''' Name of the diagnostics file of this library.
    ''' </summary>
    Protected MustOverride ReadOnly Property FicheiroDiagnostico As String

    ''' <summary>
    ''' 0 when the company database opens for this user; otherwise the error number, with the
    ''' diagnostics file written.
    ''' </summary>
    Public Function Iniciar() As Integer
        Dim sLigacao As String

        If String.IsNullOrWhiteSpace(Empresa) Then Return Diagnostico(1, "Empresa não indicada.")
        If String.IsNullOrWhiteSpace(Login) Then Return Diagnostico(2, "Utilizador não indicado.")

        sLigacao = LigacaoEmpresa(Empresa)
        Try
            Using cn As New SqlConnection(sLigacao)
                cn.Open()
            End Using
        Catch ex As Exception
            Return Diagnostico(3, "Não foi possível abrir a empresa " & Empresa & ": " & ex.Message)
        End Try

        Ligacao = sLigacao
        SessoesAbertas += 1
        mAberta = True
        Return 0
    End Function

    ''' <summary>
    ''' The documents work while any session of the program is open.
    ''' </summary>
    Public Function Terminar() As Integer
        If mAberta Then SessoesAbertas -= 1
        mAberta = False
        If SessoesAbertas <= 0 Then Ligacao = String.Empty
        Return 0
    End Function

    Private Function Diagnostico(ByVal iNum As Integer, ByVal sMsg As String) As Integer
        Try
            Dim xml As New XDocument(New XElement("DIAGNOSTICO", New XElement("ERRO", New XElement("NUM", iNum), New XElement("MSG", sMsg))))
            ' The file brileVex reads: the log folder and the file name.
            xml.Save(IO.Path.Combine(PercLOG, FicheiroDiagnostico))
        Catch ex As Exception
        End Try
        Return iNum
    End Function

End Class

Public Class Base100C
    Inherits Sessao
    Protected Overrides ReadOnly Property FicheiroDiagnostico As String = "Sage1GCOApi.xml"
End Class

Public Class BaseBusiness
    Inherits Sessao
    Protected Overrides ReadOnly Property FicheiroDiagnostico As String = "SageBGCOApi.xml"
End Class

Public Class BaseNext
    Inherits Sessao
    Protected Overrides ReadOnly Property FicheiroDiagnostico As String = "SageNGCOApi.xml"
End Class

''' <summary>
''' The company's national currency and VAT regime, from its parameters table (PARAMAPL).
''' </summary>
Public Class ParametrosAplicacao

    Public ReadOnly Property MoedaNacional As String
        Get
            Return Parametro("MOEDANACIONAL")
        End Get
    End Property

    Public ReadOnly Property RegIvaNacional As String
        Get
            Return Parametro("REGIVANACIONAL")
        End Get
    End Property

    Private Function Parametro(ByVal sColuna As String) As String
        Using cn As New SqlConnection(Ligacao)
            cn.Open()
            Dim dt As DataTable = Ler(cn, Nothing, "SELECT * FROM PARAMAPL")
            If dt.Rows.Count = 0 Then Return String.Empty
            Return Campo(dt.Rows(0), sColuna, String.Empty).ToString()
        End Using
    End Function

End Class
