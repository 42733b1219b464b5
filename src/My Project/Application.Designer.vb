Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.Launcher_2._1.mainForm
        End Sub
    End Class
End Namespace
