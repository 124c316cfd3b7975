Public Class BackupTests
    Private Shared Function Rows(sql As String) As DataTable
        Dim t As New DataTable
        Assert.That(m_SQL.Query(sql, t), sql)
        Return t
    End Function

    Private Shared Function Exec(sql As String, ParamArray values() As Object) As Boolean
        Dim names = values.Select(Function(v, i) "@p" & i).ToArray()
        Return m_SQL.ExeCommandWithParamters(sql, names, values)
    End Function

    ''' <summary>Makes a part with a BOM (bom_&lt;pn&gt; like the BOM screen's) and returns its number.</summary>
    Private Shared Function PartWithBom(child As String) As String
        Dim pn = "BK" & Guid.NewGuid().ToString("N").Substring(0, 10)
        Assert.AreEqual(ERROR_CODE.SUCCESS, New CPartNumber().AddItem(pn, "备份测试", "", "个", 1.5, "01"))
        Assert.That(Exec("CREATE TABLE `bom_" & pn & "` LIKE `bom_模板`"))
        Assert.That(Exec("INSERT INTO `bom_" & pn & "` (工艺流程, 料号PN, 用量, 使用位置) VALUES ('SMT', @p0, 2, 'R1,R2'), ('DIP', @p1, 1, 'J1')", child, pn))
        Return pn
    End Function

    Private Shared Sub Remove(pn As String)
        Exec("DROP TABLE IF EXISTS `bom_" & pn & "`")
        Exec("DROP TABLE IF EXISTS `bak_bom_" & pn & "`")
        Exec("DROP VIEW IF EXISTS `bak_bom_" & pn & "`")
        Exec("DELETE FROM 料号表 WHERE 料号PN = @p0", pn)
    End Sub

    Private Shared Function OpenBackup(main As Form1) As Form_备份管理
        main.备份管理ToolStripMenuItem1.PerformClick()
        Return main.MdiChildren.OfType(Of Form_备份管理)().Single()
    End Function

    <Test>
    Public Sub OpeningShowsTheLastBackupTimeFromTheRecordTable()
        Dim shown As String = Nothing
        Ui.LoggedIn("admin", "admin",
                    Sub(main)
                        Assert.That(New CBackupManage().SetBackupTime("20240102030405"))
                        shown = OpenBackup(main).lbl_LatestTime.Text
                    End Sub)
        Assert.AreEqual("2024年01月02日03:04:05", shown)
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
                    Dim before = Date.Now.AddSeconds(-1)
                    CollectionAssert.AreEqual({"备份完成"}, Ui.Run(Sub() form.bt_BackupNow.PerformClick()))
                    Dim taken = Date.ParseExact(form.lbl_LatestTime.Text, "yyyy年MM月dd日HH:mm:ss", Nothing)
                    Assert.That(taken >= before AndAlso taken <= Date.Now, form.lbl_LatestTime.Text)
                    Assert.That(form.ProgressBar1.Value = form.ProgressBar1.Maximum And Not form.ProgressBar1.Visible)
                    For Each pn In {a, b}
                        Dim same = "SELECT 序号, 工艺流程, 料号PN, 用量, 使用位置 FROM `{0}bom_" & pn & "` ORDER BY 序号"
                        Assert.AreEqual(Dump(Rows(String.Format(same, ""))), Dump(Rows(String.Format(same, "bak_"))))
                        Assert.AreEqual(1, Rows("SELECT * FROM bak_料号表 WHERE 料号PN = '" & pn & "'").Rows.Count)
                    Next
                    form.Close()
                    Assert.AreEqual(form.lbl_LatestTime.Text, OpenBackup(main).lbl_LatestTime.Text)
                Finally
                    If a IsNot Nothing Then Remove(a)
                    If b IsNot Nothing Then Remove(b)
                End Try
            End Sub)
    End Sub

    Private Shared Function Dump(t As DataTable) As String
        Return String.Join(";", t.Rows.Cast(Of DataRow)().Select(Function(r) String.Join(",", r.ItemArray)))
    End Function
End Class
