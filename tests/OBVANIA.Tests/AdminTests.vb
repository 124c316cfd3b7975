Imports System.Reflection

''' <summary>Suppliers (供应商管理), accounts (用户管理) and the system log (系统记录), from the main window's menus.</summary>
Public Class AdminTests
    <Test>
    Public Sub SuppliersAreAddedThroughTheDialogDeletedAndCheckedByPartNumber()
        ' Unique gives each run its own supplier IDs, so rows left by earlier runs do not collide.
        ' Both a and b are added, a is then deleted through the screen, and b is deleted directly
        ' in the table.
        Dim a = Unique("A"), b = Unique("B")
        Ui.LoggedIn("admin", "admin",
            Sub(main)
                main.供应商管理ToolStripMenuItem.PerformClick()
                ' Single fails the test when the menu opened no supplier screen or more than one.
                Dim screen = main.MdiChildren.OfType(Of form_SupplierManage)().Single()
                Dim fields As New List(Of String)
                For Each id In {a, b}
                    ' RunWith clicks 添加 and hands the dialog that opens to the second lambda,
                    ' which fills it and confirms it.
                    Ui.RunWith(Sub() screen.bt_Add.PerformClick(),
                               Sub(f)
                                   Dim dlg = DirectCast(f, dlg_AddSupplier)
                                   ' Column 0 from row 1 down holds the dialog's field labels.
                                   ' They are captured on each pass and compared with
                                   ' CSupplier.m_COLS_NAME after the loop.
                                   fields = Enumerable.Range(1, dlg.Grid1.Rows - 1).Select(Function(r) dlg.Grid1.Cell(r, 0).Text).ToList()
                                   ' Row 2 takes the ID and row 3 the name; using "名" & id as the
                                   ' name makes the part screen's combo entry predictable: ID
                                   ' "A8…" becomes "A8…:名A8…".
                                   dlg.Grid1.Cell(2, 1).Text = id
                                   dlg.Grid1.Cell(3, 1).Text = "名" & id
                                   dlg.OK_Button.PerformClick()
                               End Sub)
                Next
                CollectionAssert.AreEqual(CSupplier.m_COLS_NAME, fields)
                ' Column 2 is 供应商ID; the check is a subset because other suppliers may already be
                ' listed.
                CollectionAssert.IsSubsetOf({a, b}, Column(screen.Grid1, 2))
                main.录入ToolStripMenuItem2.PerformClick() ' 料号管理 lists both suppliers
                Dim part = main.MdiChildren.OfType(Of form_PartNumber)().Single()
                CollectionAssert.IsSubsetOf({a & ":名" & a, b & ":名" & b}, part.combo_Supplier.Items)

                screen.bt_Del.PerformClick() ' no row selected: nothing is deleted
                CollectionAssert.IsSubsetOf({a, b}, Column(screen.Grid1, 2))
                ' 删除 acts on the row of the current cell, so the cursor is first put in a's row.
                GoToCell(screen.Grid1, RowOf(screen.Grid1, a), 2)
                screen.bt_Del.PerformClick()
                CollectionAssert.Contains(Column(screen.Grid1, 2), b)
                CollectionAssert.DoesNotContain(Column(screen.Grid1, 2), a)

                For Each id In {b, a} ' the part number's supplier check: b exists, a no longer
                    part.combo_Supplier.SelectedItem = id & ":名" & id
                    ' The save is refused with the same message for both suppliers, so only the
                    ' combo's back colour shows whether the supplier check passed.
                    CollectionAssert.AreEqual({"输入属性存在错误！请见红色背景提示"}, Ui.Run(Sub() part.bt_Save.PerformClick()))
                    Assert.AreEqual(If(id = b, System.Drawing.Color.White, System.Drawing.Color.Red), part.combo_Supplier.BackColor, id)
                Next

                Db.Scalar("DELETE FROM `供应商信息表` WHERE `供应商ID` = @p0", b) ' deleted elsewhere: 刷新 shows it gone
                ' The grid still lists b until 刷新 reloads it from the table.
                CollectionAssert.Contains(Column(screen.Grid1, 2), b)
                screen.bt_Refresh.PerformClick()
                CollectionAssert.DoesNotContain(Column(screen.Grid1, 2), b)
            End Sub)
    End Sub

    <Test>
    Public Sub AccountAddedInTheGridLogsInWithItsRights()
        Dim name = Unique("u")
        Ui.LoggedIn("admin", "admin",
            Sub(main)
                main.用户管理ToolStripMenuItem.PerformClick()
                Dim screen = main.MdiChildren.OfType(Of form_UserManage)().Single()
                Dim g = screen.Grid1 ' two header rows (权限 over the rights), then the accounts
                ' There are two fixed rows: row 0 carries 权限 over the rights, and row 1 names each
                ' right, starting with 登录 at column 5. Accounts therefore begin at row 2, with 帐号
                ' in column 2 and admin first.
                CollectionAssert.AreEqual({"2", "权限", "登录", "admin"}, {g.FixedRows.ToString(), g.Cell(0, 5).Text, g.Cell(1, 5).Text, g.Cell(2, 2).Text})
                GoToCell(screen.Grid1, screen.Grid1.Rows, 2) ' the blank new-record row
                ' 帐号, 密码, 员工ID, then the rights 登录 ... 财务管理: 只读 on 料号管理 only
                For Each value In {name, "pw", "8", "开启", "禁止", "禁止", "只读"}.Concat(Enumerable.Repeat("禁止", 10))
                    TypeIn(screen.Grid1, value)
                    Press(screen.Grid1, Keys.Right)
                Next
                screen.btSave.PerformClick()
            End Sub)
        ' The new account logs in with the password typed above. A read-only right on 料号管理 should
        ' enable its 查询 menu but not 录入, and the admin menus stay disabled.
        Dim shown = Ui.LoggedIn(name, "pw",
            Sub(main)
                StringAssert.EndsWith("用户:" & name, main.Text)
                Assert.That(main.查询ToolStripMenuItem3.Enabled And Not main.录入ToolStripMenuItem2.Enabled)
                Assert.That(Not main.用户管理ToolStripMenuItem.Enabled And Not main.供应商管理ToolStripMenuItem.Enabled)
            End Sub)
        ' No message may be shown while the new account logs in.
        CollectionAssert.IsEmpty(shown)
    End Sub

    <Test>
    Public Sub AccountsChangedOrDeletedInTheGridAreWrittenBySave()
        Dim name = Unique("u")
        Db.Account(name, "pw")
        ' The lambda reads the stored password again on each call, and gives Nothing once the row
        ' is gone.
        Dim password = Function() Db.Scalar("SELECT `密码` FROM `帐号表` WHERE `帐号` = @p0", name)
        Ui.LoggedIn("admin", "admin",
            Sub(main)
                main.用户管理ToolStripMenuItem.PerformClick()
                Dim screen = main.MdiChildren.OfType(Of form_UserManage)().Single()
                ' Column 3 of the account grid is 密码.
                GoToCell(screen.Grid1, RowOf(screen.Grid1, name), 3)
                TypeIn(screen.Grid1, "pw2")
                Assert.AreEqual("pw", password(), "written only by 保存")
                screen.btSave.PerformClick()
                Assert.AreEqual("pw2", password())

                GoToCell(screen.Grid1, RowOf(screen.Grid1, name), 2)
                ' Delete asks for confirmation first; answering Cancel must leave the row in the
                ' grid.
                CollectionAssert.AreEqual({"确定要删除该行数据？"}, Ui.Run(Sub() Press(screen.Grid1, Keys.Delete), MsgBoxResult.Cancel))
                CollectionAssert.Contains(Column(screen.Grid1, 2), name)
                ' Answering Ok removes the row from the grid only; the table keeps it until 保存.
                Ui.Run(Sub() Press(screen.Grid1, Keys.Delete), MsgBoxResult.Ok)
                CollectionAssert.DoesNotContain(Column(screen.Grid1, 2), name)
                Assert.AreEqual("pw2", password(), "deleted only by 保存")
                screen.btSave.PerformClick()
                Assert.IsNull(password())
            End Sub)
    End Sub

    <Test>
    Public Sub SysLogListsLoginsAndLoggedWritesAndRefreshes()
        ' Times are zero-padded 24-hour strings, so comparing them as strings orders them like
        ' times. The marker is a supplier ID found in no earlier log.
        Dim since = Now.ToString("HH:mm:ss"), marker = Unique("L")
        ' An empty session, so the log gains a 登入 and a 退出 entry for admin.
        Ui.LoggedIn("admin", "admin", Sub(main)
                                       End Sub)
        Ui.LoggedIn("admin", "admin",
            Sub(main)
                main.系统记录ToolStripMenuItem.PerformClick()
                Dim screen = main.MdiChildren.OfType(Of Form_SysLog)().Single()
                ' 序号, 日期, 时间, 操作对象, 操作内容, 帐号 of each listed row
                Dim rows = Function() Enumerable.Range(1, screen.Grid1.Rows - 1).Select(Function(r) Enumerable.Range(1, 6).Select(Function(c) screen.Grid1.Cell(r, c).Text).ToArray()).ToList()
                For Each what In {"登入", "退出"}
                    ' x(1) is the date, x(2) the time, x(3) 操作对象, x(4) 操作内容 and x(5) the account
                    ' of each row.
                    Assert.That(rows().Any(Function(x) x(1) = Now.ToString("yyyy-MM-dd") AndAlso x(2) >= since AndAlso x(3) = "系统" AndAlso x(4) = what AndAlso x(5) = "admin"), what)
                Next
                ' Deleting an ID that was never added still returns SUCCESS and writes a log row
                ' naming the marker.
                Assert.AreEqual(ERROR_CODE.SUCCESS, New CSupplier().DeleteItem(marker)) ' a logged write
                ' The open log grid does not show the new row until 刷新 reloads it.
                Assert.That(Not rows().Any(Function(x) x(4).Contains(marker)))
                screen.btRefresh.PerformClick()
                Assert.That(rows().Any(Function(x) x(3) = "供应商信息表" AndAlso x(4).Contains(marker) AndAlso x(5) = "admin"))
            End Sub)
    End Sub

    <Test>
    Public Sub AccountWithoutLogReadIsRefusedTheLog()
        Dim name = Unique("u")
        ' An account whose only right is reading 料号管理, with no right to read the system log.
        Db.Account(name, "pw", rights:="料号管理=只读")
        Dim shown = Ui.LoggedIn(name, "pw",
            Sub(main)
                Assert.IsFalse(main.系统记录ToolStripMenuItem.Enabled)
                main.系统记录ToolStripMenuItem.Enabled = True ' the menu's click checks the rights again
                main.系统记录ToolStripMenuItem.PerformClick()
                CollectionAssert.IsEmpty(main.MdiChildren)
            End Sub)
        ' The refusal message is the only one shown in the whole session.
        CollectionAssert.AreEqual({"权限不足，请联系管理员!"}, shown)
    End Sub

    ' ---- helpers: names, grid columns and the keyboard on a grid ----

    Private Shared Function Unique(prefix As String) As String
        ' Unique("u") gives "u8" followed by the first ten hex digits of a new GUID, twelve
        ' characters in all.
        Return prefix & "8" & Guid.NewGuid().ToString("N").Substring(0, 10)
    End Function

    ''' <summary>The texts of one grid column, indexed by grid row (fixed rows included).</summary>
    Private Shared Function Column(grid As FlexCell.Grid, col As Integer) As List(Of String)
        ' Row r of the list is grid row r, fixed rows included, so an index found here is already
        ' a grid row number.
        Return Enumerable.Range(0, grid.Rows).Select(Function(r) grid.Cell(r, col).Text).ToList()
    End Function

    ''' <summary>The grid row whose column 2 (供应商ID, 帐号) holds text; fails when there is none.</summary>
    Private Shared Function RowOf(grid As FlexCell.Grid, text As String) As Integer
        ' IndexOf gives -1 when the text is absent and the first match when it is listed twice.
        ' The assert rejects -1 and a match inside the fixed rows.
        Dim row = Column(grid, 2).IndexOf(text)
        Assert.That(row >= grid.FixedRows, text & " listed")
        Return row
    End Function

    ''' <summary>Types into the current cell: a key opens its editor, the text is typed or picked from the list, the edit is committed.</summary>
    Private Shared Sub TypeIn(grid As FlexCell.Grid, text As String)
        ' OnKeyPress is protected, so reflection calls it. The first character opens the cell's
        ' editor as a typed key would, so the text must not be empty.
        grid.GetType().GetMethod("OnKeyPress", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(grid, {New KeyPressEventArgs(text(0))})
        ' Single fails unless exactly one text box or combo box is visible on the grid.
        Dim editor = grid.Controls.Cast(Of Control)().Single(Function(c) c.Visible AndAlso (TypeOf c Is TextBoxBase OrElse TypeOf c Is ComboBox))
        ' A combo is set by selecting the item equal to the text; a text box takes the whole text,
        ' replacing the first character the key press typed.
        If TypeOf editor Is ComboBox Then DirectCast(editor, ComboBox).SelectedItem = text Else editor.Text = text
        ' Committing here puts the value in the cell before the caller's next key moves on.
        grid.EndCurrentEdit()
    End Sub
End Class
