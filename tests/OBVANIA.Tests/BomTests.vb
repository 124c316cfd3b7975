Imports System.Reflection
Imports FlexCell

''' <summary>
''' BOM管理 -> BOM管理 (form_BomManage, its AD BOM wizard tab, dlgImage) and BOM管理 -> 合并备料查询, used from
''' the main window on parts, stock and BOMs each test makes. Names carry this run's tag; the
''' fixture removes them at the end.
''' </summary>
Public Class BomTests
    ''' <summary>
    ''' The run tag is fixed once per run: at 14:03:07.25 it is "B714030725". It prefixes every
    ''' name, so the clean-up at the end finds all of this run's data with a single LIKE.
    ''' </summary>
    Private Shared ReadOnly RunTag As String = "B7" & DateTime.Now.ToString("HHmmssff")
    ''' <summary>
    ''' Counts the tests started in this run; SetUp turns the count into the letter that ends s_Tag.
    ''' </summary>
    Private Shared s_Tests As Integer
    Private Shared s_Tag As String
    ''' <summary>
    ''' A blank 8x8 PNG used as R1's picture.
    ''' </summary>
    Private Shared ReadOnly Pic As Byte() = PngBytes()

    Private Shared Function Pn(name As String) As String
        ' With s_Tag "B714030725A", Pn("R1") is "B714030725A-R1", so every test has part names of
        ' its own.
        Return s_Tag & "-" & name
    End Function

#Region "Jobs"
    <Test>
    Public Sub QueryLoadsABomOrOffersAnEmptyOne()
        Ui.LoggedIn("admin", "admin", Sub(main)
                                          Parts("TOP", "R1", "SUB")
                                          ' Each row is a raw SQL tuple in the column order
                                          ' MakeBom inserts: 工艺流程, 料号PN, 用量, 使用位置, 父料号, 备注.
                                          MakeBom("TOP", "('SMT','" & Pn("R1") & "',2,'R1,R2',0,'note')", "('DIP','" & Pn("SUB") & "',1,'J1',1,'')")
                                          Dim f = OpenBoms(main)
                                          CollectionAssert.IsEmpty(Query(f, Pn("TOP")))
                                          ' Columns 1, 2, 6, 7, 8 and 10 hold the six stored
                                          ' fields, and the stored 父料号 value 0 shows as False.
                                          Assert.AreEqual("SMT|" & Pn("R1") & "|2|R1,R2|False|note", GridRow(f.Grid1, 1, 1, 2, 6, 7, 8, 10))
                                          Assert.IsTrue(f.Grid1.Cell(2, form_BomManage.COLS.父料号).BooleanValue)
                                          ' SUB is a known part with no BOM table, so the query
                                          ' offers to create one. Afterwards the grid is empty
                                          ' below its header and the label names SUB.
                                          CollectionAssert.AreEqual({"输入料号BOM不存在,是否新建BOM?" & vbCrLf & "选择""是""新建, 否则""取消"""}, Query(f, Pn("SUB")))
                                          Assert.AreEqual("", f.Grid1.Cell(1, form_BomManage.COLS.料号PN).Text)
                                          Assert.AreEqual("料号PN", f.Grid1.Cell(0, form_BomManage.COLS.料号PN).Text)
                                          StringAssert.EndsWith(Pn("SUB"), f.lbl_CurrentPN.Text)
                                          ' Enter in the part-number box queries too.
                                          f.tbBomPN.Text = Pn("TOP")
                                          Ui.Run(Sub() Press(f.tbBomPN, Keys.Enter))
                                          Assert.AreEqual(Pn("R1"), f.Grid1.Cell(1, form_BomManage.COLS.料号PN).Text)
                                      End Sub)
    End Sub

    <Test>
    Public Sub RowsAreEditedAndUpdatedAsAUserWould()
        Ui.LoggedIn("admin", "admin", Sub(main)
                                          Parts("TOP", "R1", "C1")
                                          Dim f = OpenBoms(main)
                                          Query(f, Pn("TOP"))
                                          Dim g = f.Grid1
                                          ' The part number is typed in lower case; after Enter
                                          ' the cell holds the upper-case part number.
                                          TypeInto(g, 1, form_BomManage.COLS.料号PN, Pn("R1").ToLower())
                                          TypeInto(g, 1, form_BomManage.COLS.用量, "4")
                                          TypeInto(g, 2, form_BomManage.COLS.料号PN, Pn("C1"))
                                          TypeInto(g, 2, form_BomManage.COLS.用量, "10")
                                          ' An unknown part number is kept, in upper case, but its
                                          ' cell turns red.
                                          TypeInto(g, 3, form_BomManage.COLS.料号PN, "nosuch-" & s_Tag)
                                          Assert.AreEqual(Pn("R1"), g.Cell(1, form_BomManage.COLS.料号PN).Text)
                                          Assert.AreEqual(Drawing.Color.Red, g.Cell(3, form_BomManage.COLS.料号PN).BackColor)
                                          Assert.AreEqual(("NOSUCH-" & s_Tag), g.Cell(3, form_BomManage.COLS.料号PN).Text)
                                          PickCombo(g, 1, form_BomManage.COLS.工艺流程, "SMT")
                                          g.Cell(1, form_BomManage.COLS.父料号).SetFocus()
                                          ' Space on the focused 父料号 cell toggles its check box
                                          ' on.
                                          Press(g, Keys.Space)
                                          Assert.AreEqual("SMT", g.Cell(1, form_BomManage.COLS.工艺流程).Text)
                                          Assert.IsTrue(g.Cell(1, form_BomManage.COLS.父料号).BooleanValue)
                                          ' Insert a row before row 1, then delete it again.
                                          g.Cell(1, 2).SetFocus()
                                          f.btInsertRow.PerformClick()
                                          ' 插入行 adds an empty row before the current one, which
                                          ' moves R1 down to row 2; 删除行 on row 1 brings it back
                                          ' up.
                                          Assert.AreEqual("|" & Pn("R1"), GridRow(g, 1, 2) & "|" & GridRow(g, 2, 2))
                                          g.Cell(1, 2).SetFocus()
                                          f.btDeleteRow.PerformClick()
                                          Assert.AreEqual(Pn("R1"), g.Cell(1, 2).Text)
                                          f.btUpdate.PerformClick()
                                          ' 单价 is the part's 单重 (0.5 and 0.25); the lookup stops at the unknown row 3,
                                          ' which takes the total 0.5 x 4 + 0.25 x 10.
                                          Assert.AreEqual("名R1|规格R1 " & s_Tag & " 10K 0603|个|0.5|2", GridRow(g, 1, 3, 4, 5, 11, 12))
                                          Assert.AreEqual("Total : |4.5", GridRow(g, 3, 11, 12))
                                          Dim seen As String = Nothing
                                          g.Cell(1, form_BomManage.COLS.图片).SetFocus()
                                          ' The double click is raised on the picture cell of row
                                          ' 1; RunWith hands the dialog that opens to the lambda,
                                          ' which records its type, title and image and then
                                          ' closes it.
                                          Ui.RunWith(Sub() Raise(g, "OnMouseDoubleClick", New MouseEventArgs(MouseButtons.Left, 2, 0, 0, 0)),
                                                     Sub(d)
                                                         seen = d.GetType().Name & ":" & d.Text & ":" & (d.BackgroundImage IsNot Nothing)
                                                         d.Close()
                                                     End Sub)
                                          ' The dialog's title is the row's part number, and it
                                          ' has a background image because R1 was saved with a
                                          ' picture.
                                          Assert.AreEqual("dlgImage:" & Pn("R1") & ":True", seen)
                                      End Sub)
    End Sub

    <Test>
    Public Sub SaveWalkExportAndDeleteTheBoms()
        ' The file name starts with the run tag, so the clean-up at the end deletes it.
        Dim file = IO.Path.Combine(IO.Path.GetTempPath(), s_Tag & "-bom.xls")
        Ui.LoggedIn("admin", "admin", Sub(main)
                                          Parts("TOP", "R1", "SUB", "C1")
                                          Dim f = OpenBoms(main)
                                          Query(f, Pn("TOP"))
                                          SetRow(f.Grid1, 1, "SMT", Pn("R1"), "2", "R1,R2", "0", "a")
                                          SetRow(f.Grid1, 2, "DIP", Pn("SUB"), "1", "J1", "1", "")
                                          ' Saving creates `bom_` + TOP from the two typed rows.
                                          CollectionAssert.AreEqual({"保存料表:" & Pn("TOP") & "成功"}, Ui.Run(Sub() f.btSave.PerformClick()))
                                          CollectionAssert.AreEqual({"SMT|" & Pn("R1") & "|2|R1,R2|False|a", "DIP|" & Pn("SUB") & "|1|J1|True|"},
                                                                    Sql("SELECT 工艺流程,料号PN,用量,使用位置,父料号,备注 FROM `bom_" & Pn("TOP") & "` ORDER BY 序号"))
                                          ' In LIKE, "_" matches any one character, so it is
                                          ' escaped to match only a literal underscore; no `_temp`
                                          ' table may be left behind after the save.
                                          CollectionAssert.IsEmpty(Sql("SHOW TABLES LIKE 'bom\_" & Pn("TOP") & "\_temp'"))
                                          ' Walk down into the sub-assembly: a new BOM there, saved, then back up.
                                          f.Grid1.Cell(2, form_BomManage.COLS.料号PN).SetFocus()
                                          ' A click on a row whose 父料号 is set, here SUB in row 2,
                                          ' enables 打开下级.
                                          Raise(f.Grid1, "OnMouseClick", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
                                          Assert.IsTrue(f.btOpenNext.Enabled)
                                          ' SUB has no BOM yet, so opening it goes through the
                                          ' create prompt inside Ui.Run; the new BOM is filled and
                                          ' saved.
                                          Ui.Run(Sub() f.btOpenNext.PerformClick())
                                          SetRow(f.Grid1, 1, "SMT", Pn("C1"), "3", "C1", "0", "")
                                          Ui.Run(Sub() f.btSave.PerformClick())
                                          ' The path label joins the BOM part numbers from the top
                                          ' down with "\".
                                          Assert.AreEqual(Pn("TOP") & "\" & Pn("SUB"), f.lblBomPath.Text)
                                          f.btOpenBack.PerformClick()
                                          Assert.AreEqual(Pn("R1") & "|" & Pn("SUB"), GridRow(f.Grid1, 1, 2) & "|" & GridRow(f.Grid1, 2, 2))
                                          Assert.AreEqual(Pn("TOP"), f.lblBomPath.Text)
                                          ' ChooseFile answers the save dialog with the file path;
                                          ' the message must name that path.
                                          CollectionAssert.AreEqual({"保存为Excel成功：" & file}, Ui.RunWith(Sub() f.bt_Export.PerformClick(), Sub(d) ChooseFile(d, file)))
                                          StringAssert.Contains(Pn("SUB"), IO.File.ReadAllText(file))
                                          ' 删除 asks first; OK drops the table.
                                          Dim shown = Ui.Run(Sub() f.btDelete.PerformClick(), MsgBoxResult.Ok, MsgBoxResult.Ok)
                                          CollectionAssert.AreEqual({"确认删除指定BOM:" & Pn("TOP") & "，删除后无法恢复！", "删除料表:" & Pn("TOP") & "成功"}, shown)
                                          CollectionAssert.IsEmpty(Sql("SHOW TABLES LIKE 'bom\_" & Pn("TOP") & "'"))
                                      End Sub)
    End Sub

    <Test>
    Public Sub WizardSearchesFillsAndChecksRows()
        Ui.LoggedIn("admin", "admin", Sub(main)
                                          Parts("TOP", "R1", "C1")
                                          ' The context rows give, in order, 注释, 使用位置, 型号, 用量, 校验,
                                          ' 工艺流程 and 料号PN, as MakeContext inserts them.
                                          MakeContext("TOP", "('" & s_Tag & " 10K','R1','R0603','1','','','')", "('100nF','C1','C0603','2','','','')")
                                          Dim f = OpenWizard(main, "TOP")
                                          Dim g = f.GrdSourceBom
                                          ' Opening the BOM in the wizard fills its source grid
                                          ' from the `_context` table, with 注释, 使用位置, 型号 and 用量 in
                                          ' columns 1 to 4.
                                          Assert.AreEqual(s_Tag & " 10K|R1|R0603|1", GridRow(g, 1, 1, 2, 3, 4))
                                          ' 快速查询 by 料号 right after the BOM was opened lists the part query's own columns.
                                          f.tb_PartNumber.Text = Pn("C1")
                                          f.bt_QueryQuick.PerformClick()
                                          g.Cell(2, form_BomManage.SourceGridCols.注释).SetFocus()
                                          f.GrdQueueResult.Cell(1, 1).SetFocus()
                                          ' A double click on a result row fills the focused
                                          ' source row, here row 2, with the part's number, name,
                                          ' spec, unit and 单重 in columns 7 to 11.
                                          Raise(f.GrdQueueResult, "OnDoubleClick", EventArgs.Empty)
                                          Assert.AreEqual(Pn("C1") & "|名C1|规格C1|个|0.25", GridRow(g, 2, 7, 8, 9, 10, 11))
                                          f.tb_PartNumber.Text = ""
                                          ' Search row 1 by its 注释 and the number in its 型号: only R1 ("<tag> 10K 0603") matches.
                                          g.Cell(1, form_BomManage.SourceGridCols.注释).SetFocus()
                                          f.查询ToolStripMenuItem.PerformClick()
                                          ' The query text joins the row's 注释 with the digits
                                          ' taken from its 型号 R0603, giving "<tag> 10K,0603".
                                          Assert.AreEqual(s_Tag & " 10K,0603", f.tb_Desc.Text)
                                          ' Two rows are the header and a single match, R1.
                                          Assert.AreEqual(2, f.GrdQueueResult.Rows)
                                          f.GrdQueueResult.Cell(1, 1).SetFocus()
                                          Raise(f.GrdQueueResult, "OnDoubleClick", EventArgs.Empty)
                                          Assert.AreEqual(Pn("R1") & "|名R1|规格R1 " & s_Tag & " 10K 0603|个|0.5", GridRow(g, 1, 7, 8, 9, 10, 11))
                                          ' 校验 locks the row: a later fill from the results leaves it alone.
                                          g.Cell(1, form_BomManage.SourceGridCols.校验).SetFocus()
                                          Press(g, Keys.Space)
                                          ' A checked row's 注释 turns light green.
                                          Assert.AreEqual(Drawing.Color.LightGreen, g.Cell(1, form_BomManage.SourceGridCols.注释).BackColor)
                                          g.Cell(1, form_BomManage.SourceGridCols.料号PN).Text = ""
                                          g.Cell(1, form_BomManage.SourceGridCols.注释).SetFocus()
                                          Raise(f.GrdQueueResult, "OnDoubleClick", EventArgs.Empty)
                                          ' With 料号PN cleared and the row checked, filling from
                                          ' the results again must leave the cell empty.
                                          Assert.AreEqual("", g.Cell(1, form_BomManage.SourceGridCols.料号PN).Text)
                                      End Sub)
    End Sub

    <Test>
    Public Sub WizardSavesTheContextAndTheBomAndExports()
        Dim file = IO.Path.Combine(IO.Path.GetTempPath(), s_Tag & "-wizard.xls")
        Ui.LoggedIn("admin", "admin", Sub(main)
                                          Parts("TOP", "R1", "C1")
                                          ' Answering Yes creates a new BOM for TOP, since it has
                                          ' none.
                                          Dim f = OpenWizard(main, "TOP", MsgBoxResult.Yes)
                                          Dim g = f.GrdSourceBom
                                          ' SetCells fills from column 1: 注释, 使用位置, 型号, 用量, 校验,
                                          ' 工艺流程 and then 料号PN in column 7.
                                          SetCells(g, 1, "10K", "R1,R2", "R0603", "2", "1", "SMT", Pn("R1"))
                                          SetCells(g, 2, "100nF", "C1", "C0603", "3", "", "DIP", Pn("C1"))
                                          ' 更新物料信息 looks up every row's part, so names and weights
                                          ' are filled before saving and exporting.
                                          f.更新物料信息ToolStripMenuItem.PerformClick()
                                          CollectionAssert.AreEqual({"保存料表:" & Pn("TOP") & "成功"}, Ui.Run(Sub() f.保存至数据库ToolStripMenuItem.PerformClick()))
                                          CollectionAssert.AreEqual({"10K|R1,R2|R0603|2|1|SMT|" & Pn("R1"), "100nF|C1|C0603|3||DIP|" & Pn("C1")},
                                                                    Sql("SELECT 注释,使用位置,型号,用量,校验,工艺流程,料号PN FROM `bom_" & Pn("TOP") & "_context` ORDER BY ID"))
                                          ' The context save also writes an XML file under the
                                          ' program's Context folder; Single requires exactly one
                                          ' for this BOM, and the file is deleted after the check.
                                          Dim xml = IO.Directory.GetFiles(IO.Path.Combine(Application.StartupPath, "Context"), Pn("TOP") & "_context_*.xml").Single()
                                          StringAssert.Contains(Pn("C1"), IO.File.ReadAllText(xml))
                                          IO.File.Delete(xml)
                                          ' The second save writes only 使用位置, 用量, 工艺流程 and 料号PN of
                                          ' each row into `bom_` + TOP.
                                          CollectionAssert.AreEqual({"保存料表:" & Pn("TOP") & "成功"}, Ui.Run(Sub() f.保存至数据库BOM表ToolStripMenuItem.PerformClick()))
                                          CollectionAssert.AreEqual({"R1,R2|2|SMT|" & Pn("R1"), "C1|3|DIP|" & Pn("C1")},
                                                                    Sql("SELECT 使用位置,用量,工艺流程,料号PN FROM `bom_" & Pn("TOP") & "` ORDER BY 序号"))
                                          CollectionAssert.AreEqual({"导出BOM至" & file & "完成！"}, Ui.RunWith(Sub() f.导出ToolStripMenuItem.PerformClick(), Sub(d) ChooseFile(d, file)))
                                          ' 2 x 0.5 + 3 x 0.25 = 1.75 on the first total row.
                                          Dim text = IO.File.ReadAllText(file)
                                          StringAssert.Contains(Pn("C1"), text)
                                          ' The export is Excel XML, and the total row's label is
                                          ' spelled "Totel:" by the export.
                                          StringAssert.Contains(">Totel:</Data></Cell><Cell><Data ss:Type=""Number"">1.75<", text)
                                      End Sub)
    End Sub

    <Test>
    Public Sub MergedQueryTotalsEachPartOverTheBoms()
        Dim file = IO.Path.Combine(IO.Path.GetTempPath(), s_Tag & "-merged.xls")
        Ui.LoggedIn("admin", "admin", Sub(main)
                                          Parts("TOP", "SUB", "R1", "C1")
                                          ' Two of TOP's rows name R1, one in lower case; both
                                          ' still count toward R1, as does the lower-case R1 row
                                          ' of SUB's BOM.
                                          MakeBom("TOP", "('SMT','" & Pn("R1") & "',2,'',0,'')", "('SMT','" & Pn("C1") & "',1,'',0,'')", "('DIP','" & Pn("SUB") & "',1,'',1,'')", "('DIP','" & Pn("R1").ToLower() & "',1,'',0,'')")
                                          MakeBom("SUB", "('SMT','" & Pn("R1").ToLower() & "',3,'',0,'')")
                                          ' 入库出库 0 adds to stock and 1 takes from it, so R1 has
                                          ' 100 - 20 = 80 in stock and C1 has 5.
                                          Exec("INSERT INTO 原料库存表 (入库出库,料号PN,数量) VALUES (0,'" & Pn("R1") & "',100),(1,'" & Pn("R1") & "',20),(0,'" & Pn("C1") & "',5)")
                                          Dim f = OpenMerged(main)
                                          ' Input pairs are a BOM part and a build count: TOP x 10
                                          ' and SUB x 5.
                                          Input(f, Pn("TOP"), "10", Pn("SUB"), "5")
                                          CollectionAssert.AreEqual({"查询完成."}, Ui.Run(Sub() f.bt_Go.PerformClick()))
                                          Dim q = f.Grid_QueryInfo
                                          ' The header cells of columns 8 and 9 name the two BOMs,
                                          ' one column per input row.
                                          Assert.AreEqual(Pn("TOP") & "|" & Pn("SUB"), GridRow(q, 0, 8, 9))
                                          ' R1, on two rows of TOP: (2 + 1) x 10 + 3 x 5 = 45 of a stock of 100 - 20.
                                          Assert.AreEqual(Pn("R1") & "|名R1|规格R1 " & s_Tag & " 10K 0603|个|45|80|35|30|15", GridRow(q, 1, 1, 2, 3, 4, 5, 6, 7, 8, 9))
                                          ' C1 needs 1 x 10 against a stock of 5, leaving -5, all
                                          ' from TOP; SUB's column is empty.
                                          Assert.AreEqual(Pn("C1") & "|10|5|-5|10|", GridRow(q, 2, 1, 5, 6, 7, 8, 9))
                                          ' SUB appears as a part of TOP, 1 x 10 with no stock.
                                          ' Its own count of 5 only multiplies its BOM.
                                          Assert.AreEqual(Pn("SUB") & "|10|0|-10", GridRow(q, 3, 1, 5, 6, 7))
                                          ' The header plus three part rows; each part is listed
                                          ' once, whatever the case of its number in the BOMs.
                                          Assert.AreEqual(4, q.Rows)
                                          CollectionAssert.AreEqual({"保存为Excel成功：" & file}, Ui.RunWith(Sub() f.bt_ExportResult.PerformClick(), Sub(d) ChooseFile(d, file)))
                                          StringAssert.Contains(Pn("R1"), IO.File.ReadAllText(file))
                                      End Sub)
    End Sub
#End Region

#Region "Rules, branches and error paths"
    <Test>
    Public Sub QueryRefusesAnEmptyOrUnknownPartAndNoLeavesNoBomToSave()
        Ui.LoggedIn("admin", "admin", Sub(main)
                                          Parts("SUB")
                                          Dim f = OpenBoms(main)
                                          CollectionAssert.AreEqual({"输入料号不能为空"}, Query(f, ""))
                                          CollectionAssert.AreEqual({"输入料号不存在!"}, Query(f, "NOSUCH-" & s_Tag))
                                          ' Answering No to the create prompt leaves no current
                                          ' BOM, so 保存 is refused and no table is made.
                                          Query(f, Pn("SUB"), MsgBoxResult.No)
                                          CollectionAssert.AreEqual({"未指定当前BOM料号!"}, Ui.Run(Sub() f.btSave.PerformClick()))
                                          CollectionAssert.IsEmpty(Sql("SHOW TABLES LIKE 'bom\_" & Pn("SUB") & "'"))
                                      End Sub)
    End Sub

    <Test>
    Public Sub SaveRefusesAnUnknownPartOrABadQuantityAndDeleteCanBeCancelledAndNeedsASavedBom()
        Ui.LoggedIn("admin", "admin", Sub(main)
                                          Parts("TOP", "R1", "SUB")
                                          MakeBom("TOP", "('SMT','" & Pn("R1") & "',2,'',0,'')")
                                          Dim f = OpenBoms(main)
                                          Query(f, Pn("TOP"))
                                          ' Row 2 names an unknown part; the save is refused.
                                          SetRow(f.Grid1, 2, "", "NOSUCH-" & s_Tag, "1", "", "0", "")
                                          CollectionAssert.AreEqual({"输入信息存在错误，不能进行保存!"}, Ui.Run(Sub() f.btSave.PerformClick()))
                                          ' A known part with the quantity "x" is refused too, and
                                          ' its 用量 cell turns red.
                                          SetRow(f.Grid1, 2, "", Pn("R1"), "x", "", "0", "")
                                          CollectionAssert.AreEqual({"输入信息存在错误，不能进行保存!"}, Ui.Run(Sub() f.btSave.PerformClick()))
                                          Assert.AreEqual(Drawing.Color.Red, f.Grid1.Cell(2, form_BomManage.COLS.用量).BackColor)
                                          ' The stored BOM still holds only its original row after
                                          ' both refusals.
                                          CollectionAssert.AreEqual({"SMT|" & Pn("R1") & "|2"}, Sql("SELECT 工艺流程,料号PN,用量 FROM `bom_" & Pn("TOP") & "`"))
                                          Ui.Run(Sub() f.btDelete.PerformClick(), MsgBoxResult.Cancel)
                                          ' Cancelling the delete confirmation keeps the table.
                                          Assert.AreEqual(1, Sql("SHOW TABLES LIKE 'bom\_" & Pn("TOP") & "'").Count)
                                          ' A new BOM that was never saved has no table to delete.
                                          Query(f, Pn("SUB"))
                                          ' SUB was opened as a new BOM but never saved, so 删除
                                          ' finds no table.
                                          CollectionAssert.AreEqual({"指定料号对应BOM不存在！"}, Ui.Run(Sub() f.btDelete.PerformClick()))
                                      End Sub)
    End Sub

    <Test>
    Public Sub WizardSavesCheckTheWizardRowsNotTheBomGrid()
        Ui.LoggedIn("admin", "admin", Sub(main)
                                          Parts("TOP", "R1")
                                          Dim f = OpenWizard(main, "TOP", MsgBoxResult.Yes)
                                          Dim g = f.GrdSourceBom
                                          ' Grid1 gets a bad row on purpose: the wizard saves must
                                          ' ignore it.
                                          SetRow(f.Grid1, 1, "", "NOSUCH-" & s_Tag, "1", "", "0", "")
                                          SetCells(g, 1, "10K", "R1", "R0603", "x", "", "SMT", "NOSUCH-" & s_Tag)
                                          ' Row 2 has only 注释 and 使用位置; it must not block the
                                          ' later save.
                                          SetCells(g, 2, "NC", "R2")
                                          CollectionAssert.AreEqual({"输入信息存在错误，不能进行保存!"}, Ui.Run(Sub() f.保存至数据库ToolStripMenuItem.PerformClick()))
                                          CollectionAssert.AreEqual({"输入信息存在错误，不能进行保存!"}, Ui.Run(Sub() f.保存至数据库BOM表ToolStripMenuItem.PerformClick()))
                                          Assert.AreEqual(Drawing.Color.Red, g.Cell(1, form_BomManage.SourceGridCols.料号PN).BackColor)
                                          Assert.AreEqual(Drawing.Color.Red, g.Cell(1, form_BomManage.SourceGridCols.用量).BackColor)
                                          ' Neither wizard save created a `bom_` or `_context`
                                          ' table for TOP.
                                          CollectionAssert.IsEmpty(Sql("SHOW TABLES LIKE 'bom\_" & Pn("TOP") & "%'"))
                                          ' Good wizard rows, and row 2 with only 注释, save whatever the BOM grid holds.
                                          SetCells(g, 1, "10K", "R1", "R0603", "2", "", "SMT", Pn("R1"))
                                          CollectionAssert.AreEqual({"保存料表:" & Pn("TOP") & "成功"}, Ui.Run(Sub() f.保存至数据库BOM表ToolStripMenuItem.PerformClick()))
                                          ' After a good save, the marked cell goes back to the
                                          ' grid's normal colour.
                                          Assert.AreEqual(g.BackColor1, g.Cell(1, form_BomManage.SourceGridCols.料号PN).BackColor)
                                      End Sub)
    End Sub

    <Test>
    Public Sub WizardUpdatesMergesInsertsDeletesAndClearsRows()
        Ui.LoggedIn("admin", "admin", Sub(main)
                                          Parts("TOP", "R1", "C1")
                                          Dim f = OpenWizard(main, "TOP", MsgBoxResult.Yes)
                                          Dim g = f.GrdSourceBom
                                          SetCells(g, 1, "a", "R1", "", "2", "", "", Pn("R1"))
                                          SetCells(g, 2, "b", "C1", "", "1", "", "", Pn("C1"))
                                          SetCells(g, 3, "c", "R2", "", "5", "", "", Pn("R1"))
                                          g.Cell(2, 1).SetFocus()
                                          ' 更新当前物料 looks up only the current row, row 2, so row
                                          ' 1's name stays empty.
                                          f.更新当前物料ToolStripMenuItem.PerformClick()
                                          Assert.AreEqual("|名C1", g.Cell(1, 8).Text & "|" & g.Cell(2, 8).Text)
                                          f.更新物料信息ToolStripMenuItem.PerformClick()
                                          Assert.AreEqual("名R1|名R1", g.Cell(1, 8).Text & "|" & g.Cell(3, 8).Text)
                                          f.合并相同料号ToolStripMenuItem.PerformClick()
                                          ' Rows 1 and 3 both name R1: they merge into row 1 with
                                          ' 注释 "a,c" and 用量 2 + 5 = 7, row 2 keeps b, and row 3 is
                                          ' emptied.
                                          Assert.AreEqual("a,c|7|" & Pn("R1"), GridRow(g, 1, 1, 4, 7))
                                          Assert.AreEqual("b|", g.Cell(2, 1).Text & "|" & g.Cell(3, 1).Text)
                                          g.Cell(1, 1).SetFocus()
                                          f.插入行ToolStripMenuItem.PerformClick()
                                          Assert.AreEqual("|a,c", g.Cell(1, 1).Text & "|" & g.Cell(2, 1).Text)
                                          g.Cell(1, 1).SetFocus()
                                          ' 删除行 asks first; Ok removes the empty row 插入行 just
                                          ' added.
                                          CollectionAssert.AreEqual({"是否删除选中行?"}, Ui.Run(Sub() f.删除行ToolStripMenuItem.PerformClick(), MsgBoxResult.Ok))
                                          Assert.AreEqual("a,c", g.Cell(1, 1).Text)
                                          ' Cancel keeps the grid's contents; Ok clears them.
                                          Ui.Run(Sub() f.清空表格ToolStripMenuItem.PerformClick(), MsgBoxResult.Cancel)
                                          Assert.AreEqual("a,c", g.Cell(1, 1).Text)
                                          Ui.Run(Sub() f.清空表格ToolStripMenuItem.PerformClick(), MsgBoxResult.Ok)
                                          Assert.AreEqual("", g.Cell(1, 1).Text)
                                      End Sub)
    End Sub

    <Test>
    Public Sub MergedQueryRefusesAnEmptyOrBadList()
        Ui.LoggedIn("admin", "admin", Sub(main)
                                          Parts("TOP", "SUB")
                                          MakeBom("TOP", "('SMT','" & Pn("SUB") & "',1,'',0,'')")
                                          Dim f = OpenMerged(main)
                                          CollectionAssert.AreEqual({"输入不能为空"}, Ui.Run(Sub() f.bt_Go.PerformClick()))
                                          ' Three bad second entries: a count that is not a
                                          ' number, a part with no BOM (SUB), and an unknown part.
                                          ' Each one is refused with the same message.
                                          For Each bad In {New String() {Pn("TOP"), "x"}, New String() {Pn("SUB"), "1"}, New String() {"NOSUCH-" & s_Tag, "1"}}
                                              Input(f, Pn("TOP"), "1", bad(0), bad(1))
                                              CollectionAssert.AreEqual({"输入BOM料号列表存在错误"}, Ui.Run(Sub() f.bt_Go.PerformClick()), bad(0))
                                          Next
                                          ' The second input row's part cell is left red.
                                          Assert.AreEqual(Drawing.Color.Red, f.Grid_Input.Cell(2, 1).BackColor)
                                      End Sub)
    End Sub
#End Region

#Region "Helpers"
    ' An exception inside a window message (a paint) would open Mono's error window and stop the
    ' test there: record it instead and fail the test with it.
    Private ReadOnly m_WindowErrors As New List(Of String)

    <SetUp>
    Public Sub CatchWindowErrors()
        ' The count turns into the letter that ends s_Tag: A for the first test, B for the second,
        ' and so on.
        s_Tests += 1
        s_Tag = RunTag & Chr(64 + s_Tests)
        m_WindowErrors.Clear()
        ' Window messages raise Application.ThreadException, so recording those exceptions lets
        ' the test carry on; TearDown fails it with what was recorded.
        AddHandler Application.ThreadException, AddressOf OnWindowError
    End Sub

    <TearDown>
    Public Sub FailOnWindowErrors()
        ' The handler is removed before the assertion, so a failing check does not leave it
        ' attached for the next test.
        RemoveHandler Application.ThreadException, AddressOf OnWindowError
        CollectionAssert.IsEmpty(m_WindowErrors, "exceptions in window messages")
    End Sub

    Private Sub OnWindowError(sender As Object, e As Threading.ThreadExceptionEventArgs)
        ' Each entry holds the exception type and the first line of its stack trace, which is
        ' enough to tell which handler threw.
        m_WindowErrors.Add(e.Exception.GetType().Name & " in " & e.Exception.StackTrace.Split({vbLf}, StringSplitOptions.None)(0).Trim())
    End Sub

    <OneTimeTearDown>
    Public Sub RemoveThisRunsData()
        ' This collects every `bom_` table of the run, `_context` tables included, into a single
        ' list for DROP TABLE; with none, the result converts to "" and nothing is dropped.
        Dim tables = Convert.ToString(Db.Scalar("SELECT GROUP_CONCAT(CONCAT('`', table_name, '`')) FROM information_schema.tables WHERE table_schema = 'uts_DMS' AND table_name LIKE @p0", "bom\_" & RunTag & "%"))
        If tables <> "" Then Db.Scalar("DROP TABLE " & tables)
        ' Part and stock rows all begin with the run tag, so one prefix match removes the data of
        ' every test in the run.
        Db.Scalar("DELETE FROM 料号表 WHERE 料号PN LIKE @p0", RunTag & "%")
        Db.Scalar("DELETE FROM 原料库存表 WHERE 料号PN LIKE @p0", RunTag & "%")
        ' Exported files were named with s_Tag, which starts with RunTag.
        For Each exported In IO.Directory.GetFiles(IO.Path.GetTempPath(), RunTag & "*.xls")
            IO.File.Delete(exported)
        Next
    End Sub

    ''' <summary>Parts named Pn(name): 物料名称 名name, 规格描述 规格name (R1 also "tag 10K 0603"), unit 个, 单重 0.5 for R1 and 0.25 otherwise; R1 has a picture.</summary>
    Private Shared Sub Parts(ParamArray names() As String)
        For Each n In names
            Dim spec = "规格" & n & If(n = "R1", " " & s_Tag & " 10K 0603", "")
            ' R1 gets the picture and 单重 0.5; the other parts get an empty picture and 0.25.
            Assert.AreEqual(ERROR_CODE.SUCCESS, New CPartNumber().AddItem(Pn(n), "名" & n, spec, "个", If(n = "R1", 0.5, 0.25), If(n = "R1", Pic, New Byte() {}), "01"))
        Next
    End Sub

    Private Shared Sub MakeBom(name As String, ParamArray rows() As String)
        ' The table is made like `bom_模板`, as the BOM screen makes it, and the rows are raw SQL
        ' tuples joined by commas.
        Exec("CREATE TABLE `bom_" & Pn(name) & "` LIKE `bom_模板`")
        Exec("INSERT INTO `bom_" & Pn(name) & "` (工艺流程,料号PN,用量,使用位置,父料号,备注) VALUES " & String.Join(",", rows))
    End Sub

    Private Shared Sub MakeContext(name As String, ParamArray rows() As String)
        ' The wizard's stored rows go into `bom_` + name + `_context`, made like `bom_模板_context`.
        Exec("CREATE TABLE `bom_" & Pn(name) & "_context` LIKE `bom_模板_context`")
        Exec("INSERT INTO `bom_" & Pn(name) & "_context` (注释,使用位置,型号,用量,校验,工艺流程,料号PN) VALUES " & String.Join(",", rows))
    End Sub

    Private Shared Sub Exec(text As String)
        Db.Scalar(text)
    End Sub

    ''' <summary>Each result row as its fields joined by "|".</summary>
    Private Shared Function Sql(text As String) As List(Of String)
        Dim t As New DataTable
        ' The query must succeed; null fields become "" through Convert.ToString.
        Assert.IsTrue(SQL_Query(RIGHTS.READ_WRITE, text, t), text)
        Return t.Rows.Cast(Of DataRow)().Select(Function(r) String.Join("|", r.ItemArray.Select(Function(v) Convert.ToString(v)))).ToList()
    End Function

    Private Shared Function OpenBoms(main As Form1) As form_BomManage
        main.BOMToolStripMenuItem.PerformClick()
        Dim f = main.MdiChildren.OfType(Of form_BomManage)().Single()
        ' The BOM screen is put in a fixed state: part info off, part images on.
        f.chk_ShowPnInfo.Checked = False
        f.chk_ShowPnImage.Checked = True
        Return f
    End Function

    Private Shared Function OpenWizard(main As Form1, name As String, ParamArray replies() As MsgBoxResult) As form_BomManage
        Dim f = OpenBoms(main)
        ' Tab index 2 is the wizard tab, where a query loads the BOM's context into the wizard
        ' grids.
        f.TabControl1.SelectedIndex = 2
        Query(f, Pn(name), replies)
        Return f
    End Function

    Private Shared Function OpenMerged(main As Form1) As Form_合并备料查询
        main.合并备料查询ToolStripMenuItem.PerformClick()
        Return main.MdiChildren.OfType(Of Form_合并备料查询)().Single()
    End Function

    Private Shared Function Query(f As form_BomManage, part As String, ParamArray replies() As MsgBoxResult) As List(Of String)
        f.tbBomPN.Text = part
        ' The messages the query shows are returned; replies answer its prompts in order.
        Return Ui.Run(Sub() f.btQueryBom.PerformClick(), replies).ToList()
    End Function

    Private Shared Sub Input(f As Form_合并备料查询, ParamArray pairs() As String)
        ' Rows are filled from 1 in pairs: Input(f, a, "10", b, "5") puts a and 10 in row 1 and b
        ' and 5 in row 2; an odd last value is left out.
        For i = 0 To pairs.Length \ 2 - 1
            f.Grid_Input.Cell(i + 1, 1).Text = pairs(2 * i)
            f.Grid_Input.Cell(i + 1, 2).Text = pairs(2 * i + 1)
        Next
    End Sub

    ''' <summary>A BOM row as typed: 工艺流程, 料号PN, 用量, 使用位置, 父料号, 备注.</summary>
    Private Shared Sub SetRow(g As Grid, r As Integer, ParamArray v() As String)
        ' The grid columns of the six typed fields; v must hold exactly six values.
        Dim cols = {1, 2, 6, 7, 8, 10}
        For i = 0 To cols.Length - 1
            g.Cell(r, cols(i)).Text = v(i)
        Next
    End Sub

    ''' <summary>Wizard cells from column 1 (注释) on.</summary>
    Private Shared Sub SetCells(g As Grid, r As Integer, ParamArray v() As String)
        For i = 0 To v.Length - 1
            g.Cell(r, i + 1).Text = v(i)
        Next
    End Sub

    Private Shared Function GridRow(g As Grid, r As Integer, ParamArray cols() As Integer) As String
        ' Cells are joined with "|": GridRow(g, 1, 2, 6) gives "<料号PN>|<用量>".
        Return String.Join("|", cols.Select(Function(c) g.Cell(r, c).Text))
    End Function

    ''' <summary>Types text into a cell and presses Enter, as a user would.</summary>
    Private Shared Sub TypeInto(g As Grid, r As Integer, c As Integer, text As String)
        g.Cell(r, c).SetFocus()
        ' Raise calls the grid's key handler with the first character, which opens the cell's text
        ' editor, so the text must not be empty.
        Raise(g, "OnKeyPress", New KeyPressEventArgs(text(0)))
        Dim editor = g.Controls.OfType(Of TextBox)().Single(Function(t) t.Visible)
        editor.Text = text
        ' Enter commits inside Ui.Run, so any message the commit shows is answered and does not
        ' stop the test.
        Ui.Run(Sub() Press(editor, Keys.Enter))
    End Sub

    Private Shared Sub PickCombo(g As Grid, r As Integer, c As Integer, text As String)
        g.Cell(r, c).SetFocus()
        ' F2 opens the cell's combo editor.
        Press(g, Keys.F2)
        Dim editor = g.Controls.OfType(Of System.Windows.Forms.ComboBox)().Single(Function(t) t.Visible)
        ' FindStringExact returns -1 when no item matches, which leaves nothing selected.
        editor.SelectedIndex = editor.FindStringExact(text)
        Press(editor, Keys.Enter)
    End Sub

    Private Shared Function PngBytes() As Byte()
        ' Using disposes the bitmap and the stream once the bytes are copied out.
        Using bmp As New Drawing.Bitmap(8, 8), ms As New IO.MemoryStream()
            bmp.Save(ms, Drawing.Imaging.ImageFormat.Png)
            Return ms.ToArray()
        End Using
    End Function
#End Region
End Class
