Namespace My
    ' The application framework (MyType WindowsForms) starts the program with the login window.
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.OBVANIA.LoginForm1
        End Sub
    End Class
End Namespace
