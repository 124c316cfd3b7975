''' <summary>
''' Tests the 备份管理 screen: the label showing the last backup time, 立即备份 copying BOM and fixed
''' tables, and a failed copy. A helper makes real parts, each with a BOM table built from `bom_模板`,
''' and another helper drops them again inside Finally. A third helper lists a table's rows so a
''' source can be compared with its bak_ copy. Times are stored as yyyyMMddHHmmss through
''' CBackupManage.SetBackupTime or the 备份记录表 row, and the label shows them in the Shown format.
''' Reopening the screen reads the stored time back, which shows that a backup wrote it.
''' </summary>
Public Class BackupTests
    ''' <summary>
    ''' The label's format: the stored "20240102030405" is shown as "2024年01月02日03:04:05", and
    ''' ParseExact with the same pattern turns the label back into a Date.
    ''' </summary>
    Private Const Shown As String = "yyyy年MM月dd日HH:mm:ss"

    ''' <summary>A new part (through CPartNumber) with a two-row BOM table made as the BOM screen makes it.</summary>
    Private Shared Function PartWithBom(child As String) As String
        ' The part number is "BK" plus ten upper-case hex digits of a new GUID, so each call gets
        ' its own `bom_` table name.
        Dim pn = "BK" & Guid.NewGuid().ToString("N").Substring(0, 10).ToUpper()
        Assert.AreEqual(ERROR_CODE.SUCCESS, New CPartNumber().AddItem(pn, "备份测试", "", "个", 1.5, "01"))
        Db.Scalar("CREATE TABLE `bom_" & pn & "` LIKE `bom_模板`")
        ' Two BOM rows: the given child on SMT, and a DIP row whose 料号PN is the new part itself
        ' (@p1 is pn).
        Db.Scalar("INSERT INTO `bom_" & pn & "` (工艺流程, 料号PN, 用量, 使用位置) VALUES ('SMT', @p0, 2, 'R1,R2'), ('DIP', @p1, 1, 'J1')", child, pn)
        Return pn
    End Function

    Private Shared Sub Remove(pn As String)
        ' The callers assign a or b only after PartWithBom returns, so a failure there leaves
        ' Nothing to clean up.
        If pn Is Nothing Then Return
        ' Drops both the BOM and any copy a backup made; a `bak_bom_` view left by the failure
        ' test is dropped on the next line.
        Db.Scalar("DROP TABLE IF EXISTS `bom_" & pn & "`, `bak_bom_" & pn & "`")
        Db.Scalar("DROP VIEW IF EXISTS `bak_bom_" & pn & "`")
        Db.Scalar("DELETE FROM `料号表` WHERE `料号PN` = @p0", pn)
    End Sub

    Private Shared Function Rows(table As String) As String
        Dim t As New DataTable
        Assert.That(m_SQL.Query("SELECT * FROM `" & table & "` ORDER BY 1", t), table)
        ' Rows are ordered by their first column, with fields joined by "," and rows by ";", so a
        ' source and its copy compare as a single string.
        Return String.Join(";", t.Rows.Cast(Of DataRow)().Select(Function(r) String.Join(",", r.ItemArray)))
    End Function

    Private Shared Function OpenBackup(main As Form1) As Form_备份管理
        main.备份管理ToolStripMenuItem1.PerformClick()
        ' Not IsDisposed picks the live screen when an earlier one was closed and the menu opens a
        ' new one.
        Return main.MdiChildren.OfType(Of Form_备份管理)().Single(Function(f) Not f.IsDisposed)
    End Function

    <Test>
    Public Sub OpeningShowsTheLastBackupTimeFromTheRecordTable()
        Dim label As String = Nothing
        Ui.LoggedIn("admin", "admin", Sub(main)
                                          Assert.That(New CBackupManage().SetBackupTime("20240102030405"))
                                          label = OpenBackup(main).lbl_LatestTime.Text
                                      End Sub)
        Assert.AreEqual("2024年01月02日03:04:05", label)
    End Sub

    <Test>
    Public Sub BackupNowCopiesFixedAndBomTablesAndRecordsItsTime()
        Dim a As String = Nothing, b As String = Nothing
        Ui.LoggedIn("admin", "admin",
            Sub(main)
                Try
                    b = PartWithBom("R-0402")
                    a = PartWithBom(b)
                    Dim form = OpenBackup(main)
                    ' The label has whole seconds, so the lower bound goes back one second: a
                    ' backup at 10:00:00.7 shows 10:00:00, which is still at or after a start of
                    ' 09:59:59.5.
                    Dim before = Date.Now.AddSeconds(-1)
                    CollectionAssert.AreEqual({"备份完成"}, Ui.Run(Sub() form.bt_BackupNow.PerformClick()))
                    Dim taken = Date.ParseExact(form.lbl_LatestTime.Text, Shown, Nothing)
                    Assert.That(taken >= before AndAlso taken <= Date.Now, form.lbl_LatestTime.Text)
                    Assert.That(form.ProgressBar1.Value = form.ProgressBar1.Maximum AndAlso Not form.ProgressBar1.Visible)
                    For Each pn In {a, b}
                        Assert.AreEqual(Rows("bom_" & pn), Rows("bak_bom_" & pn))
                        ' COUNT(*) comes back as a Long, so the expected value is 1L for the
                        ' Object comparison.
                        Assert.AreEqual(1L, Db.Scalar("SELECT COUNT(*) FROM `bak_料号表` WHERE `料号PN` = @p0", pn))
                    Next
                    form.Close()
                    ' A fresh screen reads the time from the record table, so an equal label shows
                    ' the backup stored it.
                    Assert.AreEqual(taken.ToString(Shown), OpenBackup(main).lbl_LatestTime.Text)
                Finally
                    Remove(a)
                    Remove(b)
                End Try
            End Sub)
    End Sub

    <Test>
    Public Sub AFailedCopyStopsWithTheTableNameAndKeepsTheOldTime()
        ' A bom table whose old copy can't be dropped (a view holds the bak_ name).
        Dim pn As String = Nothing
        Ui.LoggedIn("admin", "admin",
            Sub(main)
                Try
                    pn = PartWithBom("R-0603")
                    ' A view holding the `bak_bom_` name makes this table's copy fail. The click
                    ' then shows the table-specific message first and the general one after it,
                    ' and the label keeps the time set just before.
                    Db.Scalar("CREATE VIEW `bak_bom_" & pn & "` AS SELECT 1 AS x")
                    Assert.That(New CBackupManage().SetBackupTime("20230405060708"))
                    Dim form = OpenBackup(main)
                    CollectionAssert.AreEqual({"备份失败,文件:bom_" & pn, "备份失败"}, Ui.Run(Sub() form.bt_BackupNow.PerformClick()))
                    Assert.AreEqual("2023年04月05日06:07:08", form.lbl_LatestTime.Text)
                Finally
                    Remove(pn)
                End Try
            End Sub)
        ' A user who may only read 用户管理 can't copy the first fixed table.
        Dim name = "backup_" & Now.Ticks
        Db.Account(name, "pw", rights:="用户管理=只读,BOM管理=读写")
        Try
            Dim shown = Ui.LoggedIn(name, "pw", Sub(main) OpenBackup(main).bt_BackupNow.PerformClick())
            CollectionAssert.AreEqual({"备份失败,文件:帐号表", "备份失败"}, shown)
            ' Row 序号 1 still holds the time stored in the first half of this test, so neither
            ' failure wrote a new time.
            Assert.AreEqual("20230405060708", Db.Scalar("SELECT `备份时间` FROM `备份记录表` WHERE `序号` = 1"))
        Finally
            Db.Scalar("DELETE FROM `帐号表` WHERE `帐号` = @p0", name)
        End Try
    End Sub
End Class
