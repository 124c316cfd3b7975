Public Class LoginTests
    <Test>
    Public Sub SeededAccountLogsInToTheMainWindow()
        Dim title As String = ""
        Dim shown = Ui.LoggedIn("admin", "admin", Sub(main) title = main.Text)
        CollectionAssert.IsEmpty(shown)
        StringAssert.EndsWith("用户:admin", title)
    End Sub

    <Test>
    Public Sub WrongPasswordIsRefused()
        Dim shown = Ui.LoggedIn("admin", "wrong", Sub(main) Assert.Fail("logged in"))
        CollectionAssert.AreEqual({"用户密码不正确"}, shown)
    End Sub
End Class
