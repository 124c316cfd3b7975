''' <summary>
''' Opens the login and main windows, pumps messages, checks both are visible and the title holds
''' "(Build:", then closes them.
''' </summary>
Public Class StartTests
    <Test>
    Public Sub StartShowsTheLoginWindowAndTheMainWindow()
        Dim login As New LoginForm1
        login.Show()
        Dim main As New Form1
        main.Show()
        Application.DoEvents()
        Assert.That(login.Visible And main.Visible)
        StringAssert.Contains("(Build:", main.Text)
        main.Close()
        login.Close()
    End Sub
End Class
