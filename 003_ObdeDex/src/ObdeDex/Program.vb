Namespace ObdeDex
Friend NotInheritable Class Program

  Private Sub New()
  End Sub

  ''' <summary>
  ''' The main entry point for the application.
  ''' </summary>
  <STAThread()> _
   Public Shared Sub Main()

    ' Both calls must run before the first form is created.
    Application.EnableVisualStyles()

    Application.SetCompatibleTextRenderingDefault(False)

    Application.Run(New FrmMain)


  End Sub

End Class
End Namespace
