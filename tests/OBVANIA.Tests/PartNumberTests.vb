Imports System.IO
Imports System.Reflection
Imports System.Drawing

''' <summary>Part numbers: 料号管理 -> 录入 (form_PartNumber) and 料号管理 -> 查询 (form_QuerySim).</summary>
Public Class PartNumberTests
    ''' <summary>
    ''' Holds the numbers handed out by NewPn; the teardown deletes every part starting with one of
    ''' them.
    ''' </summary>
    Private ReadOnly m_Made As New List(Of String)

    ''' <summary>A unique part number; the parts made under it are removed after the test.</summary>
    Private Function NewPn() As String
        ' "T5" plus eight upper-case hex digits, ten characters; tests append A, B, C or zeros for
        ' related parts.
        Dim pn = "T5" & Guid.NewGuid().ToString("N").Substring(0, 8).ToUpper()
        m_Made.Add(pn)
        Return pn
    End Function

    <TearDown>
    Public Sub RemoveParts()
        For Each pn In m_Made
            ' LIKE pn% also removes the suffixed parts and any long number a test tried to save.
            Db.Scalar("DELETE FROM `料号表` WHERE `料号PN` LIKE @p0", pn & "%")
        Next
        m_Made.Clear()
    End Sub

    ''' <summary>名称|规格|单位|单重|供应商ID of a part as the table holds it.</summary>
    Private Shared Function Part(pn As String) As Object
        ' CONCAT_WS skips NULL columns but keeps empty strings, so a part saved with an empty
        ' supplier ends in "|", as in "电感|1uH|pcs|2|".
        Return Db.Scalar("SELECT CONCAT_WS('|', `物料名称`, `规格描述`, `单位`, `单重`, `供应商ID`) FROM `料号表` WHERE `料号PN` = @p0", pn)
    End Function

    Private Shared Function Entry(main As Form1) As form_PartNumber
        main.录入ToolStripMenuItem2.PerformClick()
        ' Not IsDisposed skips windows already closed; Single still demands exactly one open entry
        ' form.
        Return main.MdiChildren.OfType(Of form_PartNumber)().Single(Function(f) Not f.IsDisposed)
    End Function

    Private Shared Function Lookup(main As Form1) As form_QuerySim
        main.查询ToolStripMenuItem3.PerformClick()
        ' Same filter for the query window.
        Return main.MdiChildren.OfType(Of form_QuerySim)().Single(Function(f) Not f.IsDisposed)
    End Function

    ''' <summary>新建, then the fields as a user fills them; the supplier is picked by its ID.</summary>
    Private Shared Sub Fill(f As form_PartNumber, pn As String, name As String, descr As String, supplier As String)
        ' 新建 comes first so the previous part's fields don't carry over.
        f.bt_New.PerformClick()
        f.tb_PartNumber.Text = pn : f.tb_Name.Text = name : f.tb_Descr.Text = descr
        ' Supplier items begin with the ID and a colon, as in "02:RALNOVEX"; FindString returns -1
        ' when no item starts with the text, which leaves no supplier selected.
        f.combo_Supplier.SelectedIndex = f.combo_Supplier.FindString(supplier & ":")
    End Sub

    ''' <summary>A left click (or double click) in grid cell (row, col).</summary>
    Private Shared Sub ClickCell(g As FlexCell.Grid, row As Integer, col As Integer, Optional clicks As Integer = 1)
        ' x ends 3 pixels inside column col: with columns 0 and 1 at widths 20 and 80, col 2 gives
        ' 3+20+80 = 103.
        Dim x = 3
        For i = 0 To col - 1 : x += g.Column(i).Width : Next
        ' y takes every row to be as high as row 0: row 2 at height 18 gives 2*18+3 = 39.
        Dim m As New MouseEventArgs(MouseButtons.Left, clicks, x, row * g.Row(0).Height + 3, 0)
        ' Raises the events of a real click in order: down, up, click, mouse click.
        Raise(g, "OnMouseDown", m) : Raise(g, "OnMouseUp", m) : Raise(g, "OnClick", m) : Raise(g, "OnMouseClick", m)
        If clicks = 2 Then Raise(g, "OnDoubleClick", m) : Raise(g, "OnMouseDoubleClick", m)
    End Sub

    Private Shared Function Listed(g As FlexCell.Grid) As String()
        ' Sorted, so the assertions don't depend on the order in which the grid lists parts.
        Return Enumerable.Range(1, g.Rows - 1).Select(Function(r) g.Cell(r, 1).Text).OrderBy(Function(s) s).ToArray()
    End Function

    Private Shared Function Picture(c As Color) As Byte()
        ' A solid 64x48 bitmap as BMP bytes; ToArray runs before the stream is disposed.
        Using bmp As New Bitmap(64, 48), g = Graphics.FromImage(bmp), ms As New MemoryStream()
            g.Clear(c)
            bmp.Save(ms, Imaging.ImageFormat.Bmp)
            Return ms.ToArray()
        End Using
    End Function

    '---- form_PartNumber --------------------------------------------------------------------------

    <Test>
    Public Sub NewClearsTheFieldsAndQueryFillsThemFromThePartTable()
        Dim pn = NewPn()
        Ui.LoggedIn("admin", "admin",
            Sub(main)
                ' Made directly rather than through the form, so Query has a known part with
                ' supplier 02 and weight 0.25.
                Assert.AreEqual(ERROR_CODE.SUCCESS, New CPartNumber().AddItem(pn, "电阻", "10k 0402", "个", 0.25, "02"))
                Dim f = Entry(main)
                Fill(f, "X", "名", "规", "01")
                f.num_Weight.Value = 3
                ' 新建 sets the unit to pcs and the weight to 0 and clears the rest.
                f.bt_New.PerformClick()
                CollectionAssert.AreEqual({"", "", "", "pcs", "0", ""}, {f.tb_PartNumber.Text, f.tb_Name.Text, f.tb_Descr.Text, f.combo_Unit.Text, CStr(f.num_Weight.Value), f.combo_Supplier.Text})
                f.tb_PartNumber.Text = pn
                f.bt_Query.PerformClick()
                CollectionAssert.AreEqual({"电阻", "10k 0402", "个", "0.25", "02:RALNOVEX"}, {f.tb_Name.Text, f.tb_Descr.Text, f.combo_Unit.Text, CStr(f.num_Weight.Value), f.combo_Supplier.Text})
                f.tb_PartNumber.Text = pn & "X"
                ' A number with no row clears name, supplier and weight.
                f.bt_Query.PerformClick()
                CollectionAssert.AreEqual({"", "", "0"}, {f.tb_Name.Text, f.combo_Supplier.Text, CStr(f.num_Weight.Value)})
            End Sub)
    End Sub

    <Test>
    Public Sub SaveAddsANewPartAndShowsItsNumberAndTheTableRange()
        Dim pn = NewPn()
        Dim shown = Ui.LoggedIn("admin", "admin",
            Sub(main)
                Dim f = Entry(main)
                Fill(f, pn, "电容", "100nF", "01")
                f.num_Weight.Value = 1.5D
                f.bt_Save.PerformClick()
                Assert.AreEqual("电容|100nF|pcs|1.5|01", Part(pn))
                Dim no = Db.Scalar("SELECT `序号` FROM `料号表` WHERE `料号PN` = @p0", pn)
                ' The 序号 just given to the part is reported as saved; the range figures change
                ' with the table, so they are only matched as digits.
                StringAssert.IsMatch("^保存序号: " & no & ", 最小序号: \d+, 最大序号: \d+, 总条数: \d+$", f.lbl_QueryInfo.Text)
                StringAssert.Contains("成功添加: " & no & "," & pn, CStr(f.lstb_Log.Items(0)))
                ' The saved number is offered by auto-complete.
                Assert.That(f.tb_PartNumber.AutoCompleteCustomSource.Contains(pn))
                ' 新建 forgets the supplier too, so the next part saved without one has none.
                Dim other = NewPn()
                Fill(f, other, "电感", "1uH", "")
                f.num_Weight.Value = 2
                f.bt_Save.PerformClick()
                Assert.AreEqual("电感|1uH|pcs|2|", Part(other))
                ' So does 查询: after a save with supplier 01, the part shown with none is saved with none.
                f.tb_PartNumber.Text = pn : f.bt_Query.PerformClick() : f.bt_Save.PerformClick()
                f.tb_PartNumber.Text = other : f.bt_Query.PerformClick() : f.bt_Save.PerformClick()
                Assert.AreEqual("电感|1uH|pcs|2|", Part(other))
            End Sub)
        Assert.That(shown, Has.Count.EqualTo(2) And Has.All.StartsWith("当前料号已经存在"))
    End Sub

    <Test>
    Public Sub SaveMarksEmptyFieldsAndAnUnknownSupplierRedAndSavesNothing()
        ' gone replaces the "T5" prefix with "S", so it is unique and matches no part.
        Dim pn = NewPn(), gone = "S" & pn.Substring(2)
        Const Refused = "输入属性存在错误！请见红色背景提示"
        Ui.LoggedIn("admin", "admin",
            Sub(main)
                ' The supplier is inserted before the form opens and deleted right after, so the
                ' supplier box lists an ID that the table no longer has.
                Db.Scalar("INSERT INTO `供应商信息表` (`供应商ID`, `中文名称`) VALUES (@p0, 'gone')", gone)
                Dim f = Entry(main)
                Db.Scalar("DELETE FROM `供应商信息表` WHERE `供应商ID` = @p0", gone)
                Dim colours = Function() String.Join(",", {f.tb_PartNumber, f.tb_Name, f.tb_Descr, f.combo_Supplier}.Select(Function(c) c.BackColor.Name))
                f.bt_New.PerformClick()
                CollectionAssert.AreEqual({Refused}, Ui.Run(Sub() f.bt_Save.PerformClick()))
                ' Empty number, name and spec turn red; an empty supplier does not.
                Assert.AreEqual("Red,Red,Red,White", colours())
                Fill(f, pn, "名", "规", gone)
                CollectionAssert.AreEqual({Refused}, Ui.Run(Sub() f.bt_Save.PerformClick()))
                ' Only the vanished supplier is red.
                Assert.AreEqual("White,White,White,Red", colours())
                ' A 40-character number with no supplier: only the number box turns red.
                f.tb_PartNumber.Text = pn & New String("0"c, 30)
                f.combo_Supplier.SelectedIndex = -1
                CollectionAssert.AreEqual({Refused}, Ui.Run(Sub() f.bt_Save.PerformClick()))
                Assert.AreEqual("Red,White,White,White", colours())
            End Sub)
        ' LIKE also catches the long number, so no attempt wrote a row.
        Assert.AreEqual(0L, Db.Scalar("SELECT COUNT(*) FROM `料号表` WHERE `料号PN` LIKE @p0", pn & "%"))
    End Sub

    <Test>
    Public Sub AnExistingPartInAnyCaseIsOverwrittenOnlyAfterOkOrWithAutoOverwrite()
        Dim pn = NewPn()
        Ui.LoggedIn("admin", "admin",
            Sub(main)
                ' The existing part is stored in lower case, yet saving the upper-case number
                ' meets it as existing.
                Assert.AreEqual(ERROR_CODE.SUCCESS, New CPartNumber().AddItem(pn.ToLower(), "旧", "old", "个", 1, "01"))
                Dim f = Entry(main)
                Fill(f, pn, "新", "new", "02")
                Dim ask = {"当前料号已经存在: " & pn & vbCrLf & "是否继续覆盖原数据?"}
                ' Cancel keeps the old values.
                CollectionAssert.AreEqual(ask, Ui.Run(Sub() f.bt_Save.PerformClick(), MsgBoxResult.Cancel))
                Assert.AreEqual("旧|old|个|1|01", Part(pn))
                CollectionAssert.AreEqual(ask, Ui.Run(Sub() f.bt_Save.PerformClick(), MsgBoxResult.Ok))
                ' Ok overwrites every field; weight is 0 because Fill went through 新建 and never
                ' set it.
                Assert.AreEqual("新|new|pcs|0|02", Part(pn))
                f.cb_AutoOverWrite.Checked = True
                f.tb_Name.Text = "新2"
                ' With auto-overwrite no question is asked.
                CollectionAssert.IsEmpty(Ui.Run(Sub() f.bt_Save.PerformClick()))
                Assert.AreEqual("新2|new|pcs|0|02", Part(pn))
            End Sub)
        ' A single matching row: the overwrite added no second one.
        Assert.AreEqual(1L, Db.Scalar("SELECT COUNT(*) FROM `料号表` WHERE `料号PN` = @p0", pn))
    End Sub

    <Test>
    Public Sub APictureChosenWithTheBrowseButtonIsStoredAndComesBackOnQuery()
        Dim pn = NewPn()
        Dim file = Path.Combine(Path.GetTempPath(), pn & ".bmp")
        ' The orange image file is named after pn, so each run gets its own.
        IO.File.WriteAllBytes(file, Picture(Color.Orange))
        Try
            Ui.LoggedIn("admin", "admin",
                Sub(main)
                    Dim f = Entry(main)
                    Fill(f, pn, "图", "pic", "01")
                    ' ChooseFile answers the dialog that the browse button opens with this file.
                    Ui.RunWith(Sub() f.bt_Browse.PerformClick(), Sub(dialog) ChooseFile(dialog, file))
                    f.bt_Save.PerformClick()
                    Assert.That(CLng(Db.Scalar("SELECT LENGTH(`图片`) FROM `料号表` WHERE `料号PN` = @p0", pn)) > 0)
                    f.bt_New.PerformClick()
                    ' 新建 drops the picture.
                    Assert.IsNull(f.PictureBox1.BackgroundImage)
                    f.tb_PartNumber.Text = pn
                    f.bt_Query.PerformClick()
                    Dim shown = CType(f.PictureBox1.BackgroundImage, Bitmap)
                    ' An orange centre pixel shows that the stored bitmap itself came back.
                    Assert.AreEqual(Color.Orange.ToArgb(), shown.GetPixel(shown.Width \ 2, shown.Height \ 2).ToArgb())
                End Sub)
        Finally
            ' Runs even when an assertion fails.
            IO.File.Delete(file)
        End Try
    End Sub

    <Test>
    Public Sub TheCameraFrameIsCapturedOnlyWhileTheCameraIsOnAndIsSaved()
        Dim pn = NewPn()
        Ui.LoggedIn("admin", "admin",
            Sub(main)
                Dim f = Entry(main)
                Fill(f, pn, "摄", "cam", "01")
                ' With the camera off, capture leaves no picture.
                f.bt_CaptureImage.PerformClick()
                Assert.IsNull(f.PictureBox1.BackgroundImage)
                f.chk_EnableCam.Checked = True
                f.bt_CaptureImage.PerformClick()
                ' The captured frame has the preview box's client size.
                Assert.AreEqual(f.picBox_Preview.ClientSize, f.PictureBox1.BackgroundImage.Size)
                f.bt_Save.PerformClick()
                f.chk_EnableCam.Checked = False
            End Sub)
        ' Checked after the windows have closed.
        Assert.That(CLng(Db.Scalar("SELECT LENGTH(`图片`) FROM `料号表` WHERE `料号PN` = @p0", pn)) > 0)
    End Sub

    <Test>
    Public Sub ImportSavesEachPastedRowWithSupplier01AndExportWritesTheGrid()
        Dim a = NewPn(), b = NewPn(), c = NewPn()
        Ui.LoggedIn("admin", "admin",
            Sub(main)
                Dim f = Entry(main)
                ' 02 is chosen here, yet the imported rows are saved with 01.
                f.combo_Supplier.SelectedIndex = f.combo_Supplier.FindString("02:")
                f.TabControl1.SelectedTab = f.TabPage2
                ' Lets the tab switch be processed before the grid is used.
                Application.DoEvents()
                Dim g = f.grid_ImportPartNoList
                ' ERP columns: 料号, 品名, 规格描述, 单位, 单重 (the weight column is the fifth).
                Clipboard.SetText(a & vbTab & "甲" & vbTab & "规甲" & vbTab & "个" & vbTab & "0.5" & vbCrLf & b & vbTab & "乙" & vbTab & "规乙" & vbTab & vbTab & "0.004" & vbCrLf &
                                  c & vbTab & vbTab & "规丙" & vbTab & "个" & vbTab & "1" & vbCrLf)
                ' Selects cell (1, 1) so that the paste starts at the first row and column.
                ClickCell(g, 1, 1)
                Raise(g, "OnKeyDown", New KeyEventArgs(Keys.Control Or Keys.V))
                ' Row 3 has no 品名: its save is refused and it is not marked OK.
                CollectionAssert.AreEqual({"输入属性存在错误！请见红色背景提示"}, Ui.Run(Sub() f.btn_ImportAll.PerformClick()))
                ' Column 7 holds the row number and column 8 "OK" for each saved row; row 3 gets
                ' no "OK".
                CollectionAssert.AreEqual({"1", "OK", "2", "OK", "3", ""}, {g.Cell(1, 7).Text, g.Cell(1, 8).Text, g.Cell(2, 7).Text, g.Cell(2, 8).Text, g.Cell(3, 7).Text, g.Cell(3, 8).Text})
                Assert.AreEqual("甲|规甲|pcs|0.5|01", Part(a))
                ' b has no unit and is stored with pcs; its 0.004 comes back as 0.01.
                Assert.AreEqual("乙|规乙|pcs|0.01|01", Part(b))
                ' c has no row, so Part returns nothing.
                Assert.IsNull(Part(c))
                ' A part then saved by hand with the supplier box empty doesn't get their 01.
                Dim d = NewPn()
                f.tb_PartNumber.Text = d : f.tb_Name.Text = "丁" : f.tb_Descr.Text = "规丁"
                f.bt_Save.PerformClick()
                Assert.AreEqual("丁|规丁|pcs|1|", Part(d))
                ' Under MONO_IOMAP=all the code's d:\import.xls is d:/import.xls below the working directory.
                Dim made = Not Directory.Exists("d:")
                Directory.CreateDirectory("d:")
                Try
                    f.Button1.PerformClick()
                    ' b wrapped in ">" and "<" shows it was written as a cell of the file.
                    StringAssert.Contains(">" & b & "<", IO.File.ReadAllText(Path.Combine("d:", "import.xls")))
                Finally
                    If made Then Directory.Delete("d:", True) Else IO.File.Delete(Path.Combine("d:", "import.xls"))
                End Try
            End Sub)
    End Sub

    '---- form_QuerySim ----------------------------------------------------------------------------

    <Test>
    Public Sub QuickAndAdvancedSearchListTheMatchingParts()
        Dim pn = NewPn()
        Dim cp As New CPartNumber
        Ui.LoggedIn("admin", "admin",
            Sub(main)
                ' A is M3 with supplier 01, B is M4 with 02, and C is M4 with no supplier.
                cp.AddItem(pn & "A", "螺丝", "M3 " & pn, "个", 1, "01")
                cp.AddItem(pn & "B", "螺丝", "M4 " & pn, "个", 1, "02")
                cp.AddItem(pn & "C", "螺丝", "M4 " & pn, "个", 1, "")
                Dim q = Lookup(main)
                ' Sets number and description, ticks ckb_PnBelnerio from s01 and ckb_Pn_Ralnovex
                ' from s02, runs the quick search and returns the sorted numbers.
                Dim quick = Function(pnText As String, desc As String, s01 As Boolean, s02 As Boolean)
                                q.tb_PartNumber.Text = pnText : q.tb_Desc.Text = desc
                                q.ckb_PnBelnerio.Checked = s01 : q.ckb_Pn_Ralnovex.Checked = s02
                                q.bt_QueryQuick.PerformClick()
                                Return Listed(q.Grid1)
                            End Function
                ' With both boxes ticked, C drops out because it has no supplier.
                CollectionAssert.AreEqual({pn & "A", pn & "B"}, quick(pn, "", True, True))
                StringAssert.StartsWith("查询条数: 2, 总条数: ", q.lbl_Information.Text)
                ' All comma-separated terms must match, regardless of case: "m4" and the
                ' lower-case pn leave B, since A lacks M4 and C has no supplier.
                CollectionAssert.AreEqual({pn & "B"}, quick("", "m4," & pn.ToLower(), True, True))
                CollectionAssert.AreEqual({pn & "A"}, quick(pn, "", True, False))
                ' With no box ticked there is no supplier filter, and all three are listed.
                CollectionAssert.AreEqual({pn & "A", pn & "B", pn & "C"}, quick(pn, "", False, False))
                q.TabControl1.SelectedTab = q.TabPage2
                Application.DoEvents()
                q.combo_Section.SelectedItem = "规格描述"
                q.combo_Operate.SelectedItem = "结束于"
                q.tb_Value.Text = "4 " & pn
                q.bt_Query.PerformClick()
                ' Spec ending with "4 " plus pn matches B and C, but not A with M3.
                CollectionAssert.AreEqual({pn & "B", pn & "C"}, Listed(q.Grid1))
            End Sub)
    End Sub

    <Test>
    Public Sub ClickingARowShowsItsPositionAndPictureAndDoubleClickCopiesTheCellOrTheRow()
        Dim pn = NewPn()
        Ui.LoggedIn("admin", "admin",
            Sub(main)
                ' A gets a blue picture; B has none.
                Call New CPartNumber().AddItem(pn & "A", "甲", "有图", "个", 2, Picture(Color.Blue), "01")
                Call New CPartNumber().AddItem(pn & "B", "乙", "无图", "个", 3, "01")
                Dim no = Db.Scalar("SELECT `序号` FROM `料号表` WHERE `料号PN` = @p0", pn & "A")
                Dim q = Lookup(main)
                q.tb_PartNumber.Text = pn
                q.chkShowImage.Checked = True
                q.bt_QueryQuick.PerformClick()
                ClickCell(q.Grid1, 1, 2)
                ' Clicking row 1 reports row 1 and A's 序号.
                Assert.AreEqual("当前条: 1, 当前序号: " & no, q.lbl_Select.Text)
                Assert.That(q.PictureBox1.BackgroundImage IsNot Nothing AndAlso Not q.lbl_NoImage.Visible)
                ClickCell(q.Grid1, 2, 2)
                ' Row 2 has no picture: the image is cleared and the no-image label is shown.
                Assert.That(q.PictureBox1.BackgroundImage Is Nothing AndAlso q.lbl_NoImage.Visible)
                ' Double-clicking column 3 copies that cell's text.
                ClickCell(q.Grid1, 2, 3, 2)
                Assert.AreEqual("无图", Clipboard.GetText())
                ClickCell(q.Grid1, 1, 0, 2)
                ' Double-clicking column 0 copies the whole row separated by tabs, ending in 序号
                ' and an empty last cell.
                StringAssert.EndsWith(vbTab & String.Join(vbTab, {pn & "A", "甲", "有图", "个", "2", "01", CStr(no), ""}), Clipboard.GetText())
            End Sub)
    End Sub

    <Test>
    Public Sub DeleteRemovesTheClickedPartAfterTheConfirmation()
        Dim pn = NewPn()
        Ui.LoggedIn("admin", "admin",
            Sub(main)
                Call New CPartNumber().AddItem(pn, "删", "del", "个", 1, "01")
                Dim q = Lookup(main)
                q.tb_PartNumber.Text = pn
                q.bt_QueryQuick.PerformClick()
                ClickCell(q.Grid1, 1, 2)
                ' Cancel keeps the part.
                CollectionAssert.AreEqual({"请确认删除料号: '" & pn & "'"}, Ui.Run(Sub() q.bt_Del.PerformClick(), MsgBoxResult.Cancel))
                Assert.AreEqual(1L, Db.Scalar("SELECT COUNT(*) FROM `料号表` WHERE `料号PN` = @p0", pn))
                ClickCell(q.Grid1, 1, 2)
                ' With no answer given the delete goes ahead and reports success.
                CollectionAssert.AreEqual({"请确认删除料号: '" & pn & "'", "删除料号: '" & pn & "' 成功!"}, Ui.Run(Sub() q.bt_Del.PerformClick()))
                ' Only row 0 remains.
                Assert.AreEqual(1, q.Grid1.Rows)
            End Sub)
        Assert.AreEqual(0L, Db.Scalar("SELECT COUNT(*) FROM `料号表` WHERE `料号PN` = @p0", pn))
    End Sub

    <Test>
    Public Sub DeleteIsOffWithoutManageOnPartNumbers()
        Dim name = "t5" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Db.Account(name, "pw", rights:="料号管理=读写")
        ' Starts True, so the assertion fails if the lambda never runs.
        Dim enabled As Boolean = True
        Try
            Ui.LoggedIn(name, "pw", Sub(main) enabled = Lookup(main).bt_Del.Enabled)
        Finally
            ' The account is removed whatever the outcome.
            Db.Scalar("DELETE FROM `帐号表` WHERE `帐号` = @p0", name)
        End Try
        Assert.IsFalse(enabled)
    End Sub

    <Test>
    Public Sub EditedRowsAreSavedAfterActivatingEditAndCounted()
        Dim pn = NewPn()
        Ui.LoggedIn("admin", "admin",
            Sub(main)
                Call New CPartNumber().AddItem(pn & "A", "旧", "old", "个", 1, "01")
                Call New CPartNumber().AddItem(pn & "B", "旧", "old", "个", 1, "01")
                Dim q = Lookup(main)
                q.tb_PartNumber.Text = pn
                q.bt_QueryQuick.PerformClick()
                ' btn_Avtive enables editing; the edits below depend on it.
                q.btn_Avtive.PerformClick()
                ClickCell(q.Grid1, 2, 3)
                ' Typing X into row 2, column 3 replaces "old".
                Raise(q.Grid1, "OnKeyPress", New KeyPressEventArgs("X"c))
                q.Grid1.EndCurrentEdit()
                ' The edited row's number turns red, then green once saved.
                Assert.AreEqual(Color.Red, q.Grid1.Cell(2, 1).ForeColor)
                CollectionAssert.AreEqual({"保存完成，共有 1 项修改！共有 1 项保存成功！"}, Ui.Run(Sub() q.btn_SaveChange.PerformClick()))
                Assert.AreEqual(Color.Green, q.Grid1.Cell(2, 1).ForeColor)
            End Sub)
        ' A is untouched; only B's spec changed, to X.
        Assert.AreEqual("旧|old|个|1|01", Part(pn & "A"))
        Assert.AreEqual("旧|X|个|1|01", Part(pn & "B"))
    End Sub
End Class
