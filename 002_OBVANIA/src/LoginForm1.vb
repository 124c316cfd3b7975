Imports MySql.Data.MySqlClient

''' <summary>
''' Runs the login dialog: it checks the typed credentials against the account database, loads the
''' user's rights into globals, shows Form1 modally, and either closes or comes back for the next
''' login when Form1 returns.
''' </summary>
Public Class LoginForm1
    Private pMainForm As Form1
    Private m_Log As New CLogManage
    ''' <summary>
    ''' Set from LoginCheck in OK_Click and reset to False by Cancel, so it is True only after a
    ''' successful check.
    ''' </summary>
    Public LoginResult As Boolean = False
    Private m_LastError As String = ""
    ''' <summary>
    ''' Stays False until Load has run, so CheckedChanged events that fire before then do not
    ''' overwrite the saved settings.
    ''' </summary>
    Private m_InitOver As Boolean = False
    ''' <summary>
    ''' Holds 14 text entries (indexes 0 to 13) that QueryItem fills. Entry 0 controls whether the
    ''' user may log in, and ConvertRights maps all 14 entries into Current_Rights.
    ''' </summary>
    Private r_Right(13) As String

    ''' <summary>
    ''' Maps each right's text to RIGHTS flag values, for example "管理" becomes READ_WRITE Or MANAGE
    ''' = 3 Or 4 = 7. Any text it does not recognise becomes NONE. Both arrays need at least 14
    ''' entries.
    ''' </summary>
    Private Sub ConvertRights(ByRef strSrc() As String, ByRef rRight() As RIGHTS)
        For i As Integer = 0 To 13 Step 1
            Select Case strSrc(i)
                Case "只读"
                    rRight(i) = RIGHTS.READ
                Case "读写"
                    rRight(i) = RIGHTS.READ_WRITE
                Case "管理"
                    rRight(i) = RIGHTS.READ_WRITE Or RIGHTS.MANAGE
                Case Else
                    rRight(i) = RIGHTS.NONE
            End Select
        Next
    End Sub

    Private Function LoginCheck() As Boolean
        Dim newLogin As New CAccountManage
        Dim username As String = UsernameTextBox.Text
        Dim password1 As String = PasswordTextBox.Text
        Dim userPassword As String = ""
        Dim userRight As Integer = 0

        ' The password box is cleared before any check runs, so a failed attempt leaves it empty.
        ' OK_Click has already saved the typed text when auto-login is on.
        PasswordTextBox.Text = ""
        ''name未输入，检查参数中的用户名和密码,检查用户名是否正确

        If username.Length = 0 Then
            m_LastError = "用户名不能为空"
            Return False
        End If

        ' GetIPFromNetUrl shows a message and returns "" if the name cannot be resolved. That ""
        ' is still passed on, and the query below then fails.
        Dim strServer As String = GetIPFromNetUrl("dbserver.example")
        SQL_ConnectionSetting(strServer, "wt_database", "manage", "YOUR_DB_PASSWORD")
        ''登录前初始化权限
        Current_Rights(2) = mdl_Defs.RIGHTS.READ
        ' Both rights are set before QueryItem runs. The user's own rights replace Current_Rights
        ' only after a successful login.
        CAccountManage.AccessRight = 1

        ' QueryItem fills userPassword, userRight and r_Right. Any result other than SUCCESS gets
        ' the same message, whether the connection failed or the username was wrong.
        If newLogin.QueryItem(username, userPassword, userRight, r_Right) = ERROR_CODE.SUCCESS Then
            ''获取用户密码,检查密码是否正确
            If StrComp(password1, userPassword, CompareMethod.Binary) = 0 Then
                ' A correct password is still refused unless the first right entry is exactly
                ' "开启".
                If r_Right(0) = "开启" Then
                    ''登录检查成功,保存用户名,确定后记录登录信息到LOG
                    Return True
                Else
                    m_LastError = "无登录权限"
                End If
            Else
                m_LastError = "用户密码不正确"
            End If
        Else
            m_LastError = "数据库连接失败，或者用户名不正确"
        End If
        Return False
    End Function

    ''' <summary>
    ''' Settings are saved before LoginCheck, because LoginCheck clears the password box. The stored
    ''' password therefore holds what was typed, even if the login fails.
    ''' </summary>
    Private Sub OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK.Click
        If My.Settings.CHK_SAVEUSERNAME = True Then
            My.Settings.TXT_USERNAME = UsernameTextBox.Text
            If My.Settings.CHK_AUTOLOGIN Then
                My.Settings.TXT_PASSWORD = PasswordTextBox.Text
            End If
            My.Settings.Save()
        End If

        LoginResult = LoginCheck()
        If LoginResult Then
            ''保存登录信息到LOG
            If m_Log.AddItem("系统", "登入", UsernameTextBox.Text) = ERROR_CODE.SUCCESS Then
                '系统登录记录
                Me.Hide()
                pMainForm = New Form1
                ''加载用户权限到全局变量
                Current_UserName = UsernameTextBox.Text
                ' Rights are loaded only after the login has been logged, so a failed log write
                ' leaves the previous globals in place.
                ConvertRights(r_Right, Current_Rights)

                ' Blocks until the main form closes. The logout entry is written only after it
                ' returns.
                pMainForm.ShowDialog()
                m_Log.AddItem("系统", "退出", UsernameTextBox.Text)

                ' A close reason ends the application's login dialog. A logout shows this form
                ' again, and the next OK creates a fresh Form1.
                If pMainForm.QuitReson = QUIT_RESON.close Then
                    Close()
                Else
                    Me.Show()
                End If
            Else
                MsgBox("保存登录信息失败!")
            End If
        Else
            MsgBox(m_LastError)
        End If

    End Sub


    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        LoginResult = False
        Me.Close()
    End Sub

    Private Sub LoginForm1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        If My.Settings.CHK_SAVEUSERNAME Then
            UsernameTextBox.Text = My.Settings.TXT_USERNAME
        End If
        m_InitOver = True

    End Sub

    ''' <summary>
    ''' Unchecking save-username while auto-login is on ticks the box again. That re-enters this
    ''' handler, which saves the username.
    ''' </summary>
    Private Sub chk_SaveUserName_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_SaveUserName.CheckedChanged
        If m_InitOver = False Then
            Exit Sub
        End If

        My.Settings.CHK_SAVEUSERNAME = chk_SaveUserName.Checked
        If My.Settings.CHK_SAVEUSERNAME Then
            My.Settings.TXT_USERNAME = UsernameTextBox.Text
            My.Settings.Save()
        Else
            If My.Settings.CHK_AUTOLOGIN Then
                chk_SaveUserName.Checked = True
            End If
        End If
    End Sub

    Private Sub LoginForm1_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown

        If UsernameTextBox.Text.Length > 0 Then
            PasswordTextBox.Focus()
        End If

        ' The saved password is filled in, and the OK click is left to the timer so the form can
        ' paint first.
        If My.Settings.CHK_AUTOLOGIN Then
            PasswordTextBox.Text = My.Settings.TXT_PASSWORD
            PasswordTextBox.Refresh()
            Timer1.Start()
        End If

    End Sub

    ''' <summary>
    ''' Turning auto-login on forces save-username on and stores the current password text. Turning
    ''' it off erases the stored password.
    ''' </summary>
    Private Sub chk_AutoLogin_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_AutoLogin.CheckedChanged
        If m_InitOver = False Then
            Exit Sub
        End If

        My.Settings.CHK_AUTOLOGIN = chk_AutoLogin.Checked
        If My.Settings.CHK_AUTOLOGIN Then
            If chk_SaveUserName.Checked = False Then
                chk_SaveUserName.Checked = True
            End If

            My.Settings.TXT_PASSWORD = PasswordTextBox.Text
            My.Settings.Save()
        Else
            My.Settings.TXT_PASSWORD = ""
            My.Settings.Save()
        End If
    End Sub

    ''' <summary>
    ''' Stops at once, so there is one attempt per Shown event. Unticking auto-login before the tick
    ''' cancels that attempt.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Timer1.Stop()
        If chk_AutoLogin.Checked Then
            OK.PerformClick()
        End If
    End Sub
End Class
