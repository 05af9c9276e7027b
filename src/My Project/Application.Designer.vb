Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.租税法令参照パレット３.パレット
        End Sub
    End Class
End Namespace
