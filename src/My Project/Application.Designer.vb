Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.Slice.frmMain
        End Sub
    End Class
End Namespace
