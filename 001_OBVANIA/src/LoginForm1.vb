''' <summary>
''' Login dialog that checks a username and password against the account database, then runs the
''' main form as a modal child. OK_Click first stores any remembered values in My.Settings, then
''' calls LoginCheck. LoginCheck resolves the domain to a server, opens the database settings and
''' looks up the user's password and a 14-entry rights table in r_Right. On success the login is
''' logged, ConvertRights turns r_Right into Current_Rights, and Form1 is shown; afterwards
''' QuitReson decides whether this form closes or reappears for another login. m_InitOver keeps the
''' checkbox handlers idle until Load has filled the fields, and auto-login works through Shown,
''' which fills the saved password and starts Timer1, whose tick presses OK once.
''' </summary>
Public Class LoginForm1
    Dim pMainForm As Form1
    Dim m_Log As New CLogManage
    ''' <summary>
    ''' Assigned by OK_Click and Cancel_Click; the 0 initialiser converts to False.
    ''' </summary>
    Public LoginResult As Boolean = 0
    Dim m_LastError As String = ""
    Dim m_InitOver As Boolean = 0
    ''' <summary>
    ''' Bound 13 gives 14 slots, indices 0 to 13. QueryItem fills it, LoginCheck reads slot 0 as the
    ''' login-enabled flag, and ConvertRights converts every slot.
    ''' </summary>
    Dim r_Right(13) As String
    '角色
    Private Sub ConvertRights(ByRef strSrc() As String, ByRef rRight() As RIGHTS)
        Dim i As Integer
        ' Both arrays need at least 14 elements. Text that matches none of the three cases becomes
        ' NONE, and "管理" combines READ_WRITE with MANAGE as bit flags.
        For i = 0 To 13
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
        Next i
    End Sub
    ''' <summary>
    ''' Returns True only when the user is found, the password matches and r_Right(0) is "开启". Every
    ''' other path stores a reason in m_LastError for OK_Click to show.
    ''' </summary>
    Private Function LoginCheck(Optional domain As String = "") As Boolean
        Dim db_User As New CAccountManage
        Dim sUserName As String
        Dim sUserPwd As String

        '校验用户名
        sUserName = UsernameTextBox.Text
        sUserPwd = PasswordTextBox.Text
        Dim sSelectedPwd As String = ""
        Dim sRole As Integer = 0
        ' The box is emptied before any check, so each attempt, whether it passes or fails, needs
        ' the password typed again unless auto-login refills it.
        PasswordTextBox.Text = ""

        If sUserName.Length = 0 Then
            m_LastError = "用户名不能为空"
            Return 0
        End If

        Dim strIP As String

        Dim IsIpAddress As Boolean
        IsIpAddress = False

        ' An empty domain or one that does not parse cleanly as a host fails this test, so the
        ' fixed fallback server below is used.
        IsIpAddress = IsValidDomainUsingUri(Trim(domain))
        If IsIpAddress Then
            strIP = GetIPFromNetUrl(domain)
        Else
            MsgBox("域名无效，即将使用内网IP。")
            strIP = "172.16.4.185"
        End If

        SQL_ConnectionSetting(strIP, "uts_DMS", "uts_DMS_Manager", "YOUR_DB_PASSWORD")
        ' These are preset before QueryItem runs. After a successful login ConvertRights
        ' overwrites all 14 Current_Rights entries, including index 2.
        Current_Rights(2) = RIGHTS.READ
        CAccountManage.AccessRight = 1

        If db_User.QueryItem(sUserName, sSelectedPwd, sRole, r_Right) = ERROR_CODE.SUCCESS Then
            ' The binary comparison is case-sensitive, so "Abc" does not match "abc".
            If StrComp(sUserPwd, sSelectedPwd, CompareMethod.Binary) = 0 Then
                If r_Right(0) = "开启" Then
                    Return (1)
                Else
                    m_LastError = "无登录权限"
                End If
            Else
                m_LastError = "用户密码不正确"
            End If
        Else
            m_LastError = "数据库连接失败，或者用户名不正确"
        End If
        Return (0)
    End Function

    Private Sub OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK.Click

        ' 设置是否保存用户名、密码
        If My.Settings.CHK_SAVEUSERNAME Then
            My.Settings.TXT_USERNAME = UsernameTextBox.Text
            My.Settings.strDomain = txtDomain.Text
            If My.Settings.CHK_AUTOLOGIN Then
                ' This runs before LoginCheck, which clears PasswordTextBox, so it must stay ahead
                ' of the call below.
                My.Settings.TXT_PASSWORD = PasswordTextBox.Text
            End If
            My.Settings.Save()
        End If

        ' 数据库登录校验
        If txtDomain.TextLength > 0 Then
            LoginResult = LoginCheck(txtDomain.Text)
        Else
            LoginResult = LoginCheck("")
        End If

        If LoginResult Then
            ' 保存登录信息
            If m_Log.AddItem("系统", "登入", UsernameTextBox.Text) = ERROR_CODE.SUCCESS Then
                Me.Hide()

                ' 显示软件主体
                pMainForm = New Form1
                Current_UserName = UsernameTextBox.Text
                ' This must come before ShowDialog so the rights are in place while Form1 runs.
                ConvertRights(r_Right, Current_Rights)
                ' ShowDialog blocks until Form1 closes, so the exit log line below records the end
                ' of the session.
                pMainForm.ShowDialog()
                m_Log.AddItem("系统", "退出", UsernameTextBox.Text)

                If pMainForm.QuitReson = QUIT_RESON.close Then
                    Me.Close()
                Else
                    Me.Show()
                End If
                ' Disposed only after QuitReson has been read.
                pMainForm.Dispose()
            Else
                MsgBox("保存登录信息失败!")
            End If
        Else
            ' 显示登录失败原因
            MsgBox(m_LastError)
        End If

    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        LoginResult = 0
        Me.Close()
    End Sub

    Private Sub LoginForm1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' 设置是否保存用户名、密码
        If My.Settings.CHK_SAVEUSERNAME Then
            UsernameTextBox.Text = My.Settings.TXT_USERNAME
            txtDomain.Text = My.Settings.strDomain
        End If

        ' Set last, so any CheckedChanged raised earlier returns early and does not overwrite the
        ' stored settings.
        m_InitOver = 1
    End Sub

    Private Sub chk_SaveUserName_CheckedChanged(sender As Object, e As EventArgs) Handles chk_SaveUserName.CheckedChanged
        If Not m_InitOver Then Exit Sub

        My.Settings.CHK_SAVEUSERNAME = chk_SaveUserName.Checked
        If My.Settings.CHK_SAVEUSERNAME Then
            My.Settings.TXT_USERNAME = UsernameTextBox.Text
            My.Settings.Save()
        Else
            ' 自动登录时，不能取消自动登录
            If My.Settings.CHK_AUTOLOGIN Then
                ' Re-checking the box raises this handler again with Checked True, which puts
                ' CHK_SAVEUSERNAME back to True and saves the username.
                chk_SaveUserName.Checked = 1
            End If
        End If
    End Sub

    Private Sub LoginForm1_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        If UsernameTextBox.Text.Length > 0 Then
            PasswordTextBox.Focus()
        End If
        ' Login is deferred to Timer1's tick instead of running inside Shown.
        If My.Settings.CHK_AUTOLOGIN Then
            ' 自动登录
            PasswordTextBox.Text = My.Settings.TXT_PASSWORD
            PasswordTextBox.Refresh()
            Timer1.Start()
        End If
    End Sub

    Private Sub chk_AutoLogin_CheckedChanged(sender As Object, e As EventArgs) Handles chk_AutoLogin.CheckedChanged
        If Not m_InitOver Then Exit Sub

        My.Settings.CHK_AUTOLOGIN = chk_AutoLogin.Checked
        If My.Settings.CHK_AUTOLOGIN Then
            If Not chk_SaveUserName.Checked Then
                ' Checking this box raises chk_SaveUserName_CheckedChanged, which also saves the
                ' username.
                chk_SaveUserName.Checked = 1
            End If
            ' 打开自动登录功能，保存密码
            My.Settings.TXT_PASSWORD = PasswordTextBox.Text
            My.Settings.Save()
        Else
            ' 取消自动登录，清除保存的密码
            My.Settings.TXT_PASSWORD = ""
            My.Settings.Save()
        End If
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' The timer is stopped first so it fires only once. The checkbox is tested again so that
        ' unchecking auto-login before the tick cancels the login.
        Timer1.Stop()
        If chk_AutoLogin.Checked Then
            OK.PerformClick()
        End If
    End Sub

    Private Sub PasswordTextBox_TextChanged(sender As Object, e As EventArgs) Handles PasswordTextBox.TextChanged

    End Sub
End Class
