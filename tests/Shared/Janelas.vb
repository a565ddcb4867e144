' What the program tests' harnesses (Programa.vb) share: the culture and ERP API settings the program
' starts with, every message box answered and its text kept, a window answered once it shows (the file
' dialog among them), and the end of the API session a program keeps in its Variaveis module. Include it
' as a linked Compile item, with ../Shared/SqlStandIn.vb.

Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit

' The windows are modal and WinForms runs on one thread at a time under Mono.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class Janelas
    Implements IDisposable

    ''' <summary>The text of each message box, in the order shown.</summary>
    Public ReadOnly Mensagens As New List(Of String)

    Private ReadOnly mVistas As New HashSet(Of Form)

    ''' <summary>
    ''' pt-PT as the program's culture (as LANG=pt_PT gives it), the ERP API stand-in on this server, and
    ''' from now on every message box answered with its first button (OK, or Yes: Mono puts Yes first).
    ''' </summary>
    Public Sub New(ByVal oSql As SqlStandIn)
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("pt-PT")
        Environment.SetEnvironmentVariable("ERPAPI_SERVER", oSql.Servidor)
        Environment.SetEnvironmentVariable("ERPAPI_USER", SqlStandIn.Utilizador)
        Environment.SetEnvironmentVariable("ERPAPI_PASSWORD", SqlStandIn.Password)
        AddHandler Application.Idle, AddressOf ResponderMensagens
    End Sub

    Private Sub ResponderMensagens(ByVal sender As Object, ByVal e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If f.Visible AndAlso f.GetType().Name = "MessageBoxForm" AndAlso mVistas.Add(f) Then
                Mensagens.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                Dim oBotao As Button = f.Controls.OfType(Of Button).First()
                f.BeginInvoke(Sub() oBotao.PerformClick())
            End If
        Next
    End Sub

    ''' <summary>Once a window of this class shows, runs the action on it from its message loop.</summary>
    Public Shared Sub Quando(ByVal sTipo As String, ByVal acao As Action(Of Form))
        Dim h As EventHandler = Nothing
        h = Sub(s, e)
                Dim f As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(x) x.Visible AndAlso x.GetType().Name = sTipo)
                If f IsNot Nothing Then
                    RemoveHandler Application.Idle, h
                    f.BeginInvoke(Sub() acao(f))
                End If
            End Sub
        AddHandler Application.Idle, h
    End Sub

    ''' <summary>Answers the next file dialog with this file.</summary>
    Public Shared Sub EscolherFicheiro(ByVal sFicheiro As String)
        Quando("DialogForm", Sub(f) ResponderDialogo(f, sFicheiro))
    End Sub

    ''' <summary>Types the file's name into an open file dialog and presses Open.</summary>
    Public Shared Sub ResponderDialogo(ByVal f As Form, ByVal sFicheiro As String)
        ' Mono's dialog opens on the desktop folder and, once its list is read, refuses Open while that
        ' folder is missing ("... does not exist"), as it is on a new machine.
        IO.Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.Desktop))
        Todos(f).OfType(Of ComboBox).First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = sFicheiro
        Todos(f).OfType(Of Button).First(Function(b) b.Text = "Open").PerformClick()
    End Sub

    ''' <summary>The controls inside this one, at every depth.</summary>
    Public Shared Function Todos(ByVal c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control).SelectMany(Function(x) {x}.Concat(Todos(x)))
    End Function

    ''' <summary>Ends the API session that lives in the program's module (its mApiXGCO) for the whole process, as the program's exit does.</summary>
    Public Shared Sub TerminarApi(ByVal oModulo As Type)
        Dim oCampo As FieldInfo = oModulo.GetField("mApiXGCO")
        Dim oApi As brileVex.BaseXGCOApi = CType(oCampo.GetValue(Nothing), brileVex.BaseXGCOApi)
        If oApi IsNot Nothing Then oApi.Terminar()
        oCampo.SetValue(Nothing, Nothing)
    End Sub

    ''' <summary>Message boxes are no longer answered.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        RemoveHandler Application.Idle, AddressOf ResponderMensagens
    End Sub

End Class
