Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.Picture_Capture.Form6
        End Sub
    End Class
End Namespace
