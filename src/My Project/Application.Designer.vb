Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.ZenvoNor.UpdateForm
        End Sub
    End Class
End Namespace
