Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.AutoUpdater.Main
        End Sub
    End Class
End Namespace
