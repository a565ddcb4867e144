Imports System.Windows.Forms
Imports Xunit

' The forms are modal and WinForms runs on one thread at a time under Mono.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives the library's modal windows from a test: the action runs on the first window of type T
''' (that also passes bFiltro) once the window is shown and its message loop is idle.
''' </summary>
Friend Module Dialogos

    Public Sub AoAbrir(Of T As Form)(ByVal acao As Action(Of T), Optional ByVal bFiltro As Func(Of T, Boolean) = Nothing)
        Dim h As EventHandler = Nothing
        h = Sub(s, e)
                Dim f As T = Application.OpenForms.OfType(Of T).FirstOrDefault(Function(x) x.Visible AndAlso (bFiltro Is Nothing OrElse bFiltro(x)))
                If f IsNot Nothing Then
                    RemoveHandler Application.Idle, h
                    f.BeginInvoke(Sub() acao(f))
                End If
            End Sub
        AddHandler Application.Idle, h
    End Sub

    ''' <summary>Closes the next message box and keeps its title.</summary>
    Public Sub FecharMensagem(ByVal lTitulos As List(Of String))
        AoAbrir(Of Form)(Sub(f)
                             lTitulos.Add(f.Text)
                             f.Close()
                         End Sub, Function(f) f.GetType.Name.Contains("MessageBox"))
    End Sub

    ''' <summary>The form's control of that name (the designer's controls are Friend to the library).</summary>
    Public Function Campo(ByVal f As Form, ByVal sNome As String) As Control
        Return f.Controls.Find(sNome, True).Single
    End Function

    Public Sub Preencher(ByVal f As Form, ParamArray ByVal aValores() As String)
        For i As Integer = 0 To aValores.Length - 1 Step 2
            Campo(f, aValores(i)).Text = aValores(i + 1)
        Next
    End Sub

    Public Sub Carregar(ByVal f As Form, ByVal sBotao As String)
        CType(Campo(f, sBotao), Button).PerformClick()
    End Sub

    Public Function FicheiroTemp(ByVal sExtensao As String) As String
        Return IO.Path.Combine(IO.Path.GetTempPath(), "geral_" & Guid.NewGuid().ToString("N") & sExtensao)
    End Function

End Module
