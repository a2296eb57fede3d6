Namespace My

    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.SolvaTix.AutoBackup
        End Sub
    End Class
End Namespace
