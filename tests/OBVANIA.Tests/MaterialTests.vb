''' <summary>Material stock (原料库存管理): stock in and out, locations, stock query, movement records.</summary>
Public Class MaterialTests
    ''' <summary>
    ''' Every booking made by Book picks this store, and the 仓库 field of each movement row is
    ''' expected to equal it.
    ''' </summary>
    Private Const Store As String = "大岭山"
    Private Const LocTable As String = "库位表_大岭山"

    ' The parts and locations a test made, removed with their movements after it.
    Private ReadOnly m_Parts As New List(Of String), m_Locations As New List(Of String)

    ''' <summary>
    ''' Runs after each test: for every recorded part it deletes the movements and then the part
    ''' row, then deletes the recorded locations, and empties both lists so the next test starts
    ''' with none. Locations that a test creates through the grid are never added to m_Locations, so
    ''' that test has to remove them itself.
    ''' </summary>
    <TearDown>
    Public Sub RemoveTestData()
        For Each pn In m_Parts
            Db.Scalar("DELETE FROM `原料库存表` WHERE `料号PN` = @p0", pn)
            Db.Scalar("DELETE FROM `料号表` WHERE `料号PN` = @p0", pn)
        Next
        For Each location In m_Locations
            Db.Scalar("DELETE FROM `" & LocTable & "` WHERE `库位` = @p0", location)
        Next
        m_Parts.Clear()
        m_Locations.Clear()
    End Sub

    ''' <summary>
    ''' Returns the first ten hex digits of a new GUID in upper case, e.g. "3F2A9C0B1D"; callers add
    ''' a prefix ("T6-", "L6-", "NO6-").
    ''' </summary>
    Private Shared Function Unique() As String
        Return Guid.NewGuid().ToString("N").Substring(0, 10).ToUpper()
    End Function

    ''' <summary>A new part in 料号表 (with a picture when given).</summary>
    Private Function NewPart(Optional pn As String = Nothing, Optional picture As Byte() = Nothing) As String
        ' Without a pn a fresh one is made; a pn that is passed in, such as pn & "B", is used as
        ' is.
        pn = If(pn, "T6-" & Unique())
        ' The pn is recorded before the insert, so the teardown also deletes it if the insert
        ' throws.
        m_Parts.Add(pn)
        ' A missing picture is stored as an empty byte array, so 图片 is never NULL here. Supplier
        ' is always '01' and weight is always 1.5, and the name and spec are 名称 and 规格 followed by
        ' the pn, which the query test checks.
        Db.Scalar("INSERT INTO `料号表` (`料号PN`, `物料名称`, `规格描述`, `单位`, `单重`, `图片`, `供应商ID`) VALUES (@p0, @p1, @p2, 'pcs', 1.5, @p3, '01')",
                  pn, "名称" & pn, "规格" & pn, If(picture, New Byte() {}))
        Return pn
    End Function

    ''' <summary>A new location of 大岭山.</summary>
    Private Function NewLocation() As String
        Dim loc = "L6-" & Unique()
        ' Recorded before the insert so the teardown removes it.
        m_Locations.Add(loc)
        Db.Scalar("INSERT INTO `" & LocTable & "` (`库位`) VALUES (@p0)", loc)
        Return loc
    End Function

    ''' <summary>The movements of a part in 原料库存表, one "入库出库/数量/操作员ID/仓库/库位/库位库存" per row.</summary>
    Private Shared Function Movements(pn As String) As String
        ' GROUP_CONCAT joins one "/"-separated entry per row, in 序号 order, with commas. With no
        ' rows it yields NULL, which IFNULL turns into "", and that is the value the error test
        ' expects. Example: 10 in at a fresh location gives "0/10/admin/大岭山/<loc>/10".
        Return CStr(Db.Scalar("SELECT IFNULL(GROUP_CONCAT(CONCAT_WS('/', `入库出库`, `数量`, `操作员ID`, `仓库`, `库位`, `库位库存`) ORDER BY `序号`), '') FROM `原料库存表` WHERE `料号PN` = @p0", pn))
    End Function

    ''' <summary>
    ''' Single throws when no child of type T is open or when more than one is, so a test fails at
    ''' once unless the menu click left exactly one such window.
    ''' </summary>
    Private Shared Function Child(Of T As Form)(main As Form1) As T
        Return main.MdiChildren.OfType(Of T)().Single()
    End Function

    ''' <summary>Opens 入库 (or 出库) from the menu, fills the form and presses its 入库/出库 button.</summary>
    Private Shared Function Book(main As Form1, outStore As Boolean, pn As String, loc As String, count As Integer) As form_Material
        ' The exit form opens from 删除ToolStripMenuItem and the entry form from
        ' 录入ToolStripMenuItem.
        If outStore Then main.删除ToolStripMenuItem.PerformClick() Else main.录入ToolStripMenuItem.PerformClick()
        ' OutStore tells the two kinds apart; Single fails if there is none, or more than one, of
        ' the requested kind.
        Dim f = main.MdiChildren.OfType(Of form_Material)().Single(Function(m) m.OutStore = outStore)
        f.combo_StoreName.SelectedItem = Store
        f.combo_StoreLoc.SelectedItem = loc
        f.tb_PartNumber.Text = pn
        ' The order number is "PO-" plus the pn, which is the form the stock test expects in the
        ' log line.
        f.tb_OderNumber.Text = "PO-" & pn
        f.num_Count.Value = count
        f.tb_UseInfo.Text = "测试"
        ' The form is returned even when the save was refused, so callers can check its labels,
        ' log and colours.
        f.bt_Save.PerformClick()
        Return f
    End Function

    ''' <summary>Types text into the grid's current cell and presses Enter.</summary>
    Private Shared Sub TypeIn(g As FlexCell.Grid, text As String)
        ' OnKeyPress is protected on Control, so it is reached through reflection to feed the grid
        ' the first character as a keystroke.
        Dim m = GetType(Control).GetMethod("OnKeyPress", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        ' text(0) throws on an empty string, so text needs at least one character.
        m.Invoke(g, {New KeyPressEventArgs(text(0))})
        ' The code expects that keystroke to leave exactly one visible TextBox among the grid's
        ' controls. Its whole text is then replaced, so the first character isn't doubled.
        Dim editor = g.Controls.OfType(Of TextBox)().Single(Function(t) t.Visible)
        editor.Text = text
        Press(editor, Keys.Enter)
    End Sub

    Private Shared Function GridRowOf(g As FlexCell.Grid, col As Integer, text As String) As Integer
        ' Rows 1 to Rows-1 are searched, skipping row 0. Single throws unless exactly one row has
        ' the text in column col, so a call also asserts that the row exists.
        Return Enumerable.Range(1, g.Rows - 1).Single(Function(r) g.Cell(r, col).Text = text)
    End Function

    ''' <summary>Presses the export button and answers Mono's save dialog with a new file; returns the file's text.</summary>
    Private Shared Function ExportWith(button As Button) As String
        ' A new temp path for each call, so an export never meets an older file.
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), "obvania6-" & Unique() & ".xls")
        Dim shown = Ui.RunWith(Sub() button.PerformClick(),
            Sub(d) ChooseFile(d, path))
        ' The only message expected is the success text naming this path.
        CollectionAssert.AreEqual({"保存为Excel成功：" & path}, shown)
        Dim text = IO.File.ReadAllText(path)
        IO.File.Delete(path)
        Return text
    End Function

    <Test>
    Public Sub StockInAndOutLandInTheStockTable()
        Dim shown = Ui.LoggedIn("admin", "admin",
            Sub(main)
                Dim pn = NewPart(), loc = NewLocation()
                ' Stock at loc is 10 after the first entry and 15 after the second.
                Book(main, False, pn, loc, 10)
                Book(main, False, pn, loc, 5)
                ' 15 - 4 leaves 11 at loc.
                Dim f = Book(main, True, pn, loc, 4)
                StringAssert.StartsWith("总条数: ", f.lbl_QueryInfo.Text)
                ' The newest log line must hold the direction, pn, order number, count, store and
                ' location, separated by commas.
                StringAssert.Contains("出库," & pn & ",PO-" & pn & ",4," & Store & "," & loc, CStr(f.lstb_Log.Items(f.lstb_Log.Items.Count - 1)))
                ' 12 is more than the 11 left, so this exit is refused with the shortage message
                ' and adds no row.
                Book(main, True, pn, loc, 12)
                Dim at = "/admin/" & Store & "/" & loc & "/"
                ' Three rows: in 10 (balance 10), in 5 (15), out 4 (11). 入库出库 is 0 for in and 1
                ' for out, and the refused exit of 12 is absent.
                Assert.AreEqual("0/10" & at & "10,0/5" & at & "15,1/4" & at & "11", Movements(pn))
            End Sub)
        ' The refused exit gives the only message of the whole run.
        CollectionAssert.AreEqual({"当前库位库存量不足，出库失败！！"}, shown)
    End Sub

    <Test>
    Public Sub EntryErrorsAreMarkedRedAndNothingIsBooked()
        ' unknown is never inserted into 料号表, so booking it must fail.
        Dim unknown = "NO6-" & Unique()
        Dim shown = Ui.LoggedIn("admin", "admin",
            Sub(main)
                main.录入ToolStripMenuItem.PerformClick()
                Dim f = Child(Of form_Material)(main)
                ' No store is chosen yet, which produces "未选择仓库".
                f.bt_AddStoreLoc.PerformClick()
                f.bt_Save.PerformClick()
                ' Saving an empty form marks the part, count, store and location boxes red.
                Assert.AreEqual({Drawing.Color.Red, Drawing.Color.Red, Drawing.Color.Red, Drawing.Color.Red}, {f.tb_PartNumber.BackColor, f.num_Count.BackColor, f.combo_StoreName.BackColor, f.combo_StoreLoc.BackColor})
                Book(main, False, unknown, NewLocation(), 3)
                ' With an unknown pn only the part box stays red; the count of 3 is accepted.
                Assert.AreEqual({Drawing.Color.Red, Drawing.Color.White}, {f.tb_PartNumber.BackColor, f.num_Count.BackColor})
                ' Nothing was written for the unknown part.
                Assert.AreEqual("", Movements(unknown))
            End Sub)
        CollectionAssert.AreEqual({"未选择仓库", "物料属性存在错误！请见红色背景提示", "当前料号不存在: " & unknown}, shown)
    End Sub

    <Test>
    Public Sub QueryShowsThePartAndItsPictureAndNewClearsTheEntry()
        Dim png As New IO.MemoryStream
        ' A 4x4 PNG, whose size later identifies the picture shown.
        Using b As New Drawing.Bitmap(4, 4) : b.Save(png, Drawing.Imaging.ImageFormat.Png) : End Using
        Dim shown = Ui.LoggedIn("admin", "admin",
            Sub(main)
                Dim pn = NewPart(picture:=png.ToArray())
                main.录入ToolStripMenuItem.PerformClick()
                Dim f = Child(Of form_Material)(main)
                ' With preview off, the query fills the info text but leaves the picture empty.
                f.chk_Preview.Checked = False
                f.tb_PartNumber.Text = pn
                f.tb_OderNumber.Text = "PO"
                f.bt_Query.PerformClick()
                StringAssert.StartsWith("物料名称: 名称" & pn & vbCrLf & "规格描述: 规格" & pn, f.tb_PartNumberInfo.Text)
                Assert.IsNull(f.PictureBox1.BackgroundImage)
                f.chk_Preview.Checked = True
                f.bt_Query.PerformClick()
                ' A 4x4 image means the picture came from this part's 图片 column.
                Assert.AreEqual(New Drawing.Size(4, 4), f.PictureBox1.BackgroundImage.Size)
                f.chk_Preview.Checked = False
                ' Clear with preview off empties the fields, resets the count to 0 and drops the
                ' picture.
                f.bt_Clear.PerformClick()
                Assert.AreEqual({"", "", "", "0"}, {f.tb_PartNumber.Text, f.tb_OderNumber.Text, f.tb_PartNumberInfo.Text, f.num_Count.Value.ToString()})
                Assert.IsNull(f.PictureBox1.BackgroundImage)
            End Sub)
        CollectionAssert.IsEmpty(shown)
    End Sub

    <Test>
    Public Sub LocationsAreAddedChangedAndDeletedFromTheStockInWindow()
        ' loc2 extends loc with "X", so the single LIKE loc% at the end covers both names.
        Dim loc = "L6-" & Unique(), loc2 = loc & "X"
        Dim shown = Ui.LoggedIn("admin", "admin",
            Sub(main)
                main.录入ToolStripMenuItem.PerformClick()
                Dim f = Child(Of form_Material)(main)
                f.combo_StoreName.SelectedItem = Store
                f.bt_AddStoreLoc.PerformClick()
                Dim m = Child(Of form_StoreLocManage)(main)
                Dim g = m.Grid1
                ' Down, Ctrl+End and Right move to the cell where the new name is typed; GridRowOf
                ' later finds it in column 2.
                Press(g, Keys.Down)
                Press(g, Keys.End Or Keys.Control)
                Press(g, Keys.Right)
                TypeIn(g, loc)
                m.btSave.PerformClick()
                ' After saving, the entry form's location list already holds loc.
                CollectionAssert.Contains(f.combo_StoreLoc.Items, loc)
                GoToCell(g, GridRowOf(g, 2, loc), 2)
                ' Retyping the cell renames loc to loc2; after the save only loc2 is listed.
                TypeIn(g, loc2)
                m.btSave.PerformClick()
                CollectionAssert.Contains(f.combo_StoreLoc.Items, loc2)
                CollectionAssert.DoesNotContain(f.combo_StoreLoc.Items, loc)
                GoToCell(g, GridRowOf(g, 2, loc2), 2)
                ' The two Delete confirmations are answered in order with the answers passed to
                ' LoggedIn: Cancel first, so this row must survive.
                Press(g, Keys.Delete)
                ' Throws if the cancelled delete removed the row anyway.
                GridRowOf(g, 2, loc2)
                ' The second confirmation gets Ok; the save then removes the row.
                Press(g, Keys.Delete)
                m.btSave.PerformClick()
                CollectionAssert.DoesNotContain(f.combo_StoreLoc.Items, loc2)
                ' A count of 0 for both names shows that neither the rename nor the delete left a
                ' row behind.
                Assert.AreEqual(0L, Db.Scalar("SELECT COUNT(*) FROM `" & LocTable & "` WHERE `库位` LIKE @p0", loc & "%"))
            End Sub, MsgBoxResult.Cancel, MsgBoxResult.Ok)
        CollectionAssert.AreEqual({"确定要删除该行数据？", "确定要删除该行数据？"}, shown)
    End Sub

    <Test>
    Public Sub StockQueryShowsStockPerStoreAndLocationAndExportsIt()
        Ui.LoggedIn("admin", "admin",
            Sub(main)
                ' pn2 starts with pn and is never booked.
                Dim pn = NewPart(), pn2 = NewPart(pn & "B"), loc = NewLocation(), loc2 = NewLocation()
                Book(main, False, pn, loc, 10)
                Book(main, False, pn, loc2, 5)
                ' Stock is 10-4 = 6 at loc and 5 at loc2, 11 in total.
                Book(main, True, pn, loc, 4)
                main.查询ToolStripMenuItem.PerformClick()
                Dim q = Child(Of Form_QueryStorage)(main)
                Dim g = q.Grid1
                q.tb_PN.Text = pn
                ' The test expects adding pn to list every part starting with it (pn, pn2), then
                ' an empty row.
                q.bt_Add.PerformClick()
                Assert.AreEqual({pn, pn2, ""}, {g.Cell(1, 1).Text, g.Cell(2, 1).Text, g.Cell(3, 1).Text})
                q.bt_Query.PerformClick()
                ' Columns 4 and 5 both show the total of 11, and column 7 shows 0.
                Assert.AreEqual({"名称" & pn, "规格" & pn, "11", "11", "0"}, {g.Cell(1, 2).Text, g.Cell(1, 3).Text, g.Cell(1, 4).Text, g.Cell(1, 5).Text, g.Cell(1, 7).Text})
                ' Column 6 lists both locations separated by commas, in any order.
                CollectionAssert.AreEquivalent({loc, loc2}, g.Cell(1, 6).Text.Split(","c))
                Assert.AreEqual("0", g.Cell(2, 4).Text)
                ' The total counts every row but row 0; only pn and pn2 count as successful.
                Assert.AreEqual("查询完成: 共" & (g.Rows - 1) & "条, 成功2条", q.lbl_Result.Text)
                GoToCell(g, 2, 1)
                ' Row 2 is emptied, so the export holds pn but not pn2.
                q.bt_Delete.PerformClick()
                Assert.AreEqual("", g.Cell(2, 1).Text)
                Dim file = ExportWith(q.btn_SaveAs)
                StringAssert.Contains(pn, file)
                StringAssert.DoesNotContain(pn2, file)
                q.bt_Clear.PerformClick()
                ' Clear leaves only row 0.
                Assert.AreEqual(1, g.Rows)
            End Sub)
    End Sub

    <Test>
    Public Sub MovementRecordsShowEachInAndOutWithTheRunningBalance()
        Ui.LoggedIn("admin", "admin",
            Sub(main)
                Dim pn = NewPart(), loc = NewLocation(), loc2 = NewLocation()
                Book(main, False, pn, loc, 10)
                Book(main, False, pn, loc2, 5)
                Book(main, True, pn, loc, 4)
                main.出入库记录ToolStripMenuItem.PerformClick()
                Dim r = Child(Of Form_QueryStorageRecord)(main)
                ' Querying without a pn gives only the prompt.
                Assert.AreEqual({"请指定料号!"}, Ui.Run(Sub() r.bt_Query.PerformClick()))
                r.tb_PN.Text = pn
                r.bt_Query.PerformClick()
                Dim g = r.Grid1
                Assert.AreEqual("查询完成: 共3条", r.lbl_Result.Text)
                ' From the values below: location, in, out, stock at that location, running total
                ' and operator.
                Dim cols = {4, 5, 6, 7, 8, 10}
                Assert.AreEqual({loc, "10", "0", "10", "10", "admin"}, cols.Select(Function(c) g.Cell(1, c).Text).ToArray())
                Assert.AreEqual({loc2, "5", "0", "5", "15", "admin"}, cols.Select(Function(c) g.Cell(2, c).Text).ToArray())
                ' Row 3: loc has 10-4 = 6, and the total goes from 15 to 11.
                Assert.AreEqual({loc, "0", "4", "6", "11", "admin"}, cols.Select(Function(c) g.Cell(3, c).Text).ToArray())
                StringAssert.Contains(loc2, ExportWith(r.btn_SaveAs))
            End Sub)
    End Sub
End Class
