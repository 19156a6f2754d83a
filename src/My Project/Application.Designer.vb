Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.Yb6q9.q2EH
        End Sub
    End Class
End Namespace
