Imports System.Reflection

''' <summary>
''' Test helper: runs the program's code and answers the windows it opens modally, so that no test
''' waits on a message box. Message boxes are recorded and answered; any other modal window is
''' handed to a callback that runs inside that window's modal loop.
''' </summary>
Public Module Ui
    Public ReadOnly Messages As New List(Of String)
    ''' <summary>The other modal windows LoggedIn met and closed, by type name.</summary>
    Public ReadOnly Closed As New List(Of String)
    Private m_Replies As New Queue(Of MsgBoxResult)
    Private m_OnDialog As Action(Of Form)
    Private m_Failure As Exception
    Private ReadOnly m_Seen As New HashSet(Of Form)
    Private WithEvents m_Watch As New Timer With {.Interval = 40}

    ''' <summary>
    ''' Runs action; each message box it shows is recorded in Messages and answered with the next
    ''' reply (Yes or OK when none is left).
    ''' </summary>
    Public Function Run(action As Action, ParamArray replies() As MsgBoxResult) As List(Of String)
        Return RunWith(action, Nothing, replies)
    End Function

    ''' <summary>As Run; onDialog gets each other modal window and must close it.</summary>
    Public Function RunWith(action As Action, onDialog As Action(Of Form), ParamArray replies() As MsgBoxResult) As List(Of String)
        ' A run inside another (in a LoggedIn body) leaves the outer one's answers in force after it.
        Dim outer = (m_Replies, m_OnDialog, m_Watch.Enabled)
        Messages.Clear()
        m_Replies = New Queue(Of MsgBoxResult)(replies)
        m_OnDialog = If(onDialog, outer.Item2)
        m_Failure = Nothing
        m_Watch.Start()
        Try
            action()
            Application.DoEvents()
        Finally
            m_Watch.Enabled = outer.Item3
            m_Replies = outer.Item1
            m_OnDialog = outer.Item2
        End Try
        If m_Failure IsNot Nothing Then Throw New Exception("In a modal window: " & m_Failure.Message, m_Failure)
        Return Messages
    End Function

    ''' <summary>
    ''' Logs in through LoginForm1 (server box localhost) and runs body while the main window is
    ''' open, then leaves it through 退出. Returns the messages shown.
    ''' </summary>
    Public Function LoggedIn(user As String, password As String, body As Action(Of Form1), ParamArray replies() As MsgBoxResult) As List(Of String)
        Dim login = LoginWindow(user, password)
        Closed.Clear()
        Dim result = RunWith(Sub() login.OK.PerformClick(),
                             Sub(f)
                                 Dim main = TryCast(f, Form1)
                                 If main Is Nothing Then Closed.Add(f.GetType().Name) : f.Close() : Return
                                 Try
                                     body(main)
                                 Finally
                                     main.退出ToolStripMenuItem.PerformClick()
                                 End Try
                             End Sub, replies)
        If Not login.IsDisposed Then login.Dispose()
        Return result
    End Function

    ''' <summary>A login window on screen, filled in with the server box localhost.</summary>
    Public Function LoginWindow(user As String, password As String) As LoginForm1
        Dim login As New LoginForm1
        login.Show()
        login.txtDomain.Text = "localhost"
        login.UsernameTextBox.Text = user
        login.PasswordTextBox.Text = password
        Return login
    End Function

    ''' <summary>Raises a control's protected On... method, as the windowing system does on user input.</summary>
    Public Sub Raise(c As Control, method As String, e As EventArgs)
        GetType(Control).GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {e})
        Application.DoEvents()
    End Sub

    ''' <summary>A user's key press on a control (a grid or its cell editor).</summary>
    Public Sub Press(c As Control, key As Keys)
        Raise(c, "OnKeyDown", New KeyEventArgs(key))
    End Sub

    ''' <summary>Moves the current cell with the keyboard: Ctrl+Home, Home, then Down and Right.</summary>
    Public Sub GoToCell(grid As FlexCell.Grid, row As Integer, col As Integer)
        Press(grid, Keys.Control Or Keys.Home) : Press(grid, Keys.Home)
        For i = grid.FixedRows + 1 To row : Press(grid, Keys.Down) : Next
        For i = grid.FixedCols + 1 To col : Press(grid, Keys.Right) : Next
        Assert.AreEqual(row, grid.Selection.FirstRow, "current row")
    End Sub

    ''' <summary>Types path into Mono's file dialog (its file name box) and presses its Save or Open button.</summary>
    Public Sub ChooseFile(dialog As Form, path As String)
        Dim all As New List(Of Control)
        Dim walk As Action(Of Control) = Sub(c)
                                             all.Add(c)
                                             For Each child As Control In c.Controls : walk(child) : Next
                                         End Sub
        walk(dialog)
        all.OfType(Of ComboBox)().First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = path
        ' Mono's dialog rewrites ~/.recently-used in place and leaves a broken file when the list
        ' shrinks (its files deleted), then throws on the next save: it starts from no list.
        IO.File.Delete(IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), ".recently-used"))
        all.OfType(Of Button)().First(Function(b) b.Text = "Save" OrElse b.Text = "Open").PerformClick()
    End Sub

    Private Sub m_Watch_Tick(sender As Object, e As EventArgs) Handles m_Watch.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If Not f.Visible OrElse Not f.Modal OrElse m_Seen.Contains(f) Then Continue For
            If f.GetType().Name = "MessageBoxForm" Then
                Dim field = Function(name As String) f.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)
                Messages.Add(CStr(field("msgbox_text")))
                Dim yesNo = CType(field("msgbox_buttons"), MessageBoxButtons) >= MessageBoxButtons.YesNoCancel
                Dim reply = If(m_Replies.Count > 0, m_Replies.Dequeue(), If(yesNo, MsgBoxResult.Yes, MsgBoxResult.Ok))
                f.DialogResult = CType(reply, DialogResult)
            ElseIf m_OnDialog IsNot Nothing Then
                m_Seen.Add(f)
                Dim handler = m_OnDialog
                ' Run outside the timer's tick, so that message boxes the handler opens are answered too.
                f.BeginInvoke(New MethodInvoker(Sub()
                                                    Try
                                                        handler(f)
                                                    Catch ex As Exception
                                                        m_Failure = ex
                                                        If f.Visible Then f.DialogResult = DialogResult.Cancel
                                                    End Try
                                                End Sub))
            End If
        Next
    End Sub
End Module
