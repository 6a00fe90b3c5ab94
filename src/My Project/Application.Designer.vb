Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.Assist.FrmAssist
        End Sub
    End Class
End Namespace
