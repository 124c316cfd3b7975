''' <summary>
''' Drives the login window and the main window through Ui and checks the outcome against the
''' messages shown, the window title, the menus enabled and rows of uts_DMS. Accounts are seeded
''' with Db.Account under names made unique by Now.Ticks, so each test counts only its own 系统记录表
''' rows. Ui.LoggedIn logs in and passes the main form to a callback. Ui.RunWith runs an action and
''' hands each form that appears to a handler, which is how these tests press 注销 or 退出 on the main
''' window. The remembered-login test changes persisted My.Settings and restores them in Finally
''' whatever the outcome.
''' </summary>
Public Class LoginTests
    <Test>
    Public Sub SeededAccountLogsInAndLeavesLoginAndExitRows()
        Dim name = "login_" & Now.Ticks
        Db.Account(name, "pw")
        Dim title As String = ""
        Dim shown = Ui.LoggedIn(name, "pw", Sub(main) title = main.Text)
        CollectionAssert.IsEmpty(shown)
        StringAssert.Contains("(Build:" & My.Application.Info.Version.ToString, title)
        StringAssert.EndsWith("用户:" & name, title)
        ' Exactly one 登入 and one 退出 row exist for the fresh name, so leaving the main window after
        ' the callback is recorded too.
        Assert.AreEqual(1L, Db.Scalar("SELECT COUNT(*) FROM `系统记录表` WHERE `帐号` = @p0 AND `操作内容` = '登入'", name))
        Assert.AreEqual(1L, Db.Scalar("SELECT COUNT(*) FROM `系统记录表` WHERE `帐号` = @p0 AND `操作内容` = '退出'", name))
    End Sub

    <Test>
    Public Sub RefusedLoginsSayWhy()
        Dim name = "refused_" & Now.Ticks
        Db.Account(name, "pw", login:="禁止")
        Dim fail As Action(Of Form1) = Sub(main) Assert.Fail("logged in")
        CollectionAssert.AreEqual({"用户密码不正确"}, Ui.LoggedIn("admin", "wrong", fail))
        ' The password comparison is case-sensitive: "ADMIN" is refused like a wrong password.
        CollectionAssert.AreEqual({"用户密码不正确"}, Ui.LoggedIn("admin", "ADMIN", fail))
        CollectionAssert.AreEqual({"用户名不能为空"}, Ui.LoggedIn("", "", fail))
        ' The password is correct here, so the message comes from the account's 登录 = 禁止.
        CollectionAssert.AreEqual({"无登录权限"}, Ui.LoggedIn(name, "pw", fail))
    End Sub

    <Test>
    Public Sub RightsEnableTheMenus()
        Dim name = "reader_" & Now.Ticks
        ' The rights string sets the 料号管理 column to 只读. This enables that area's 查询 but not its
        ' 录入, and leaves the other menus disabled.
        Db.Account(name, "pw", rights:="料号管理=只读")
        Ui.LoggedIn(name, "pw", Sub(main)
                                    Assert.IsTrue(main.查询ToolStripMenuItem3.Enabled, "料号 查询")
                                    Assert.IsFalse(main.录入ToolStripMenuItem2.Enabled, "料号 录入")
                                    Assert.IsFalse(main.系统记录ToolStripMenuItem.Enabled, "系统记录")
                                    Assert.IsFalse(main.财务管理ToolStripMenuItem.Enabled, "财务管理")
                                End Sub)
        ' Read-only on 财务管理 reaches its 查询 through the 财务管理 menu.
        Db.Account(name, "pw", rights:="财务管理=只读")
        Ui.LoggedIn(name, "pw", Sub(main)
                                    Assert.IsTrue(main.财务管理ToolStripMenuItem.Enabled, "财务管理")
                                    Assert.IsTrue(main.查询ToolStripMenuItem2.Enabled, "财务 查询")
                                    Assert.IsFalse(main.录入ToolStripMenuItem3.Enabled, "财务 录入")
                                    Assert.IsFalse(main.tsmi_录入_销售部.Enabled, "销售部 录入")
                                End Sub)
        Ui.LoggedIn("admin", "admin", Sub(main)
                                          Assert.IsTrue(main.录入ToolStripMenuItem2.Enabled, "料号 录入")
                                          Assert.IsTrue(main.系统记录ToolStripMenuItem.Enabled, "系统记录")
                                      End Sub)
    End Sub
End Class

Public Class MainWindowTests
    <Test>
    Public Sub LogoutReturnsToTheLoginWindowAndExitEndsIt()
        Dim login = Ui.LoginWindow("admin", "admin")
        ' The handler receives the main form once login succeeds. 注销 closes it and brings back the
        ' same login window, still undisposed.
        Ui.RunWith(Sub() login.OK.PerformClick(), Sub(f) DirectCast(f, Form1).注销ToolStripMenuItem.PerformClick())
        Assert.IsTrue(login.Visible, "注销")
        ' The password is typed again before the second login through the same window.
        login.PasswordTextBox.Text = "admin"
        Ui.RunWith(Sub() login.OK.PerformClick(), Sub(f) DirectCast(f, Form1).退出ToolStripMenuItem.PerformClick())
        ' 退出 ends the login window as well, not just the main form.
        Assert.IsTrue(login.IsDisposed, "退出")
    End Sub

    <Test>
    Public Sub AboutOpensTheAboutBox()
        Ui.LoggedIn("admin", "admin", Sub(main) main.关于ToolStripMenuItem.PerformClick())
        CollectionAssert.AreEqual({"AboutBox1"}, Ui.Closed)
    End Sub

    <Test>
    Public Sub RememberedNameAndAutoLoginAreKept()
        ' These are the persisted user settings, shared with later runs. The Finally block below
        ' restores them.
        Dim settings = OBVANIA.My.MySettings.Default
        Try
            ' A login with both boxes ticked keeps the name, the server box and the password.
            Dim first = Ui.LoginWindow("admin", "admin")
            first.chk_SaveUserName.Checked = True
            first.chk_AutoLogin.Checked = True
            first.PasswordTextBox.Text = "admin"
            Ui.RunWith(Sub() first.OK.PerformClick(), Sub(f) DirectCast(f, Form1).退出ToolStripMenuItem.PerformClick())
            ' The login stored "localhost" in strDomain, which the test checks as the saved server
            ' box.
            Assert.AreEqual("localhost", settings.strDomain)
            Dim loggedIn = False
            Ui.RunWith(Sub()
                           Dim again As New LoginForm1
                           again.Show()
                           Assert.AreEqual("admin", again.UsernameTextBox.Text)
                           Dim until = Now.AddSeconds(10)
                           ' The new window is expected to log in by itself. Pumping messages for
                           ' up to 10 seconds gives it time to open Form1 and dispose itself.
                           Do While Not again.IsDisposed AndAlso Now < until
                               Application.DoEvents()
                           Loop
                       End Sub, Sub(f)
                                    loggedIn = TypeOf f Is Form1
                                    DirectCast(f, Form1).退出ToolStripMenuItem.PerformClick()
                                End Sub)
            Assert.IsTrue(loggedIn, "auto-login")
            ' Unticking auto-login forgets the saved password.
            Dim last As New LoginForm1
            last.Show()
            last.chk_AutoLogin.Checked = False
            ' Unticking auto-login clears the saved password at once, without another login.
            Assert.AreEqual("", settings.TXT_PASSWORD)
            last.Dispose()
        Finally
            ' The boxes are unticked and the password cleared so that no later run auto-logs in.
            settings.CHK_AUTOLOGIN = False
            settings.CHK_SAVEUSERNAME = False
            settings.TXT_PASSWORD = ""
            settings.Save()
        End Try
    End Sub
End Class
