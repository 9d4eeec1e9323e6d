Namespace My

    ''' <summary>
    ''' The program's start: the My application, whose main form is frm_Main.
    ''' </summary>
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.SYVOTRO_UserPro.frm_Main
        End Sub
    End Class

End Namespace
