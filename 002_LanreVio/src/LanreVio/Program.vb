Namespace LanreVio
Friend NotInheritable Class Program
    Private Sub New()
    End Sub

    ''' <summary>
    ''' The main entry point for the application.
    ''' </summary>
    <STAThread()> _
    Public Shared Sub Main()
        Application.EnableVisualStyles()
        ' Must run before any window is created, or it throws.
        Application.SetCompatibleTextRenderingDefault(False)
        Application.Run(New Form3())
    End Sub
End Class
End Namespace
