' Runs a modal login form first, and starts the main form's message loop only if the login set
' PodeSeguir.
Namespace sellaTo

    ''' <summary>
    ''' The main entry point for the application.
    ''' </summary>
    Friend NotInheritable Class Program

        Private Sub New()
        End Sub

        <STAThread()> _
        Public Shared Sub Main()
            Dim oFrm As FrmLogin
            Dim PodeSeguir As Boolean = False

            Application.EnableVisualStyles()
            Application.SetCompatibleTextRenderingDefault(False)

            oFrm = New FrmLogin
            ' The flag is forced to False before ShowDialog, so closing the login without setting
            ' it ends the program through End.
            oFrm.PodeSeguir = False
            oFrm.ShowDialog()

            PodeSeguir = oFrm.PodeSeguir
            oFrm = Nothing

            If PodeSeguir = True Then
                Application.Run(New FrmMain())
            Else
                End
            End If
        End Sub
    End Class

End Namespace
