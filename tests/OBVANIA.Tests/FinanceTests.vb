Imports System.Drawing
Imports DevCols = OBVANIA.Form_FinancialRecords_Development.COLS

''' <summary>Financial records: 财务管理 -> 录入/查询 (开发部, 销售部), tables 收支明细表_开发 and 收支明细表_销售.</summary>
Public Class FinanceTests
    ''' <summary>
    ''' Prefix for the 单据编号 of every row a test creates, so that TearDown can find and delete
    ''' exactly those rows with a LIKE match.
    ''' </summary>
    Private m_Tag As String

    ''' <summary>The rows a test makes carry 单据编号 m_Tag & n and are removed after it.</summary>
    <SetUp>
    Public Sub NewTag()
        ' A fresh GUID per test gives a 10-character tag: "T9" and 8 hex digits. Fill appends a
        ' row suffix to it, for example m_Tag & "1", and the query test stores the bare tag.
        m_Tag = "T9" & Guid.NewGuid().ToString("N").Substring(0, 8)
    End Sub

    ''' <summary>
    ''' NUnit runs TearDown even after a failed assertion, so rows saved by a failing test are still
    ''' removed.
    ''' </summary>
    <TearDown>
    Public Sub RemoveRows()
        ' Both department tables are cleaned, because the parameterised tests may write to either
        ' one.
        For Each t In {Form_FinancialRecords_Development.cst_TABLE_NAME, Form_FinancialRecords_Sales.cst_TABLE_NAME}
            ' The trailing % matches the bare tag inserted by the query test as well as every
            ' tag-plus-suffix written through Fill.
            Db.Scalar("DELETE FROM `" & t & "` WHERE `单据编号` LIKE @p0", m_Tag & "%")
        Next
    End Sub

    ''' <summary>One entry screen as the menu opens it.</summary>
    Private Class Entry
        ''' <summary>
        ''' The sales and development forms expose controls with the same names, so one Entry lets
        ''' the tests drive both screens alike.
        ''' </summary>
        Public Form As Form, Grid As FlexCell.Grid, Table As String
        Public Save, NewList, AddRow, DeleteRow As ToolStripButton
    End Class

    ''' <summary>
    ''' Clicks the menu item, then takes the one live MDI child of that form type. Single throws if
    ''' none or more than one is open.
    ''' </summary>
    Private Shared Function Open(main As Form1, sales As Boolean) As Entry
        If sales Then
            main.tsmi_录入_销售部.PerformClick()
            ' Skipping disposed forms lets a test close the screen and reopen it in the same
            ' session.
            Dim s = main.MdiChildren.OfType(Of Form_FinancialRecords_Sales)().Single(Function(f) Not f.IsDisposed)
            Return New Entry With {.Form = s, .Grid = s.Grid1, .Table = Form_FinancialRecords_Sales.cst_TABLE_NAME, .Save = s.保存SToolStripButton,
                                   .NewList = s.新建NToolStripButton, .AddRow = s.ToolStripButton1, .DeleteRow = s.ToolStripButton2}
        End If
        ' The development entry is reached through 录入ToolStripMenuItem3. The sales grid is also
        ' addressed with DevCols indices in these tests, so both grids share that column layout.
        main.录入ToolStripMenuItem3.PerformClick()
        Dim d = main.MdiChildren.OfType(Of Form_FinancialRecords_Development)().Single(Function(f) Not f.IsDisposed)
        Return New Entry With {.Form = d, .Grid = d.Grid1, .Table = Form_FinancialRecords_Development.cst_TABLE_NAME, .Save = d.保存SToolStripButton,
                               .NewList = d.新建NToolStripButton, .AddRow = d.ToolStripButton1, .DeleteRow = d.ToolStripButton2}
    End Function

    ''' <summary>Types a row: 日期, 收入, 支出, then every required text column, 单据编号 last (m_Tag & no).</summary>
    Private Sub Fill(g As FlexCell.Grid, row As Integer, day As String, income As String, expense As String, no As String, Optional category As String = "差旅")
        ' Values go into consecutive columns starting at 日期. Index 12, the tag, lands at 日期 + 12.
        ' Nothing leaves column 日期 + 3 as the grid set it. An empty string is still written, so
        ' passing day "" leaves the row undated.
        Dim values = {day, income, expense, Nothing, category, "住宿", "M1", "甲方", "研发", "出差", "王", "发票", m_Tag & no}
        For i = 0 To values.Length - 1
            If values(i) IsNot Nothing Then g.Cell(row, DevCols.日期 + i).Text = values(i)
        Next
    End Sub

    ''' <summary>The 余额 a save starts from: that of the table's last row.</summary>
    Private Shared Function LastBalance(table As String) As Double
        ' ExecuteScalar returns Nothing when the table has no rows. If() turns that into 0, so a
        ' save into an empty table starts its balance at 0.
        Return CDbl(If(Db.Scalar("SELECT `余额` FROM `" & table & "` ORDER BY `序号` DESC LIMIT 1"), 0))
    End Function

    ''' <summary>收入|支出|余额|操作人 of the rows this test stored, in order.</summary>
    Private Function Stored(table As String) As String
        ' One row is rendered as 收入|支出|余额|操作人, and rows are joined with ";" in 序号 order.
        ' GROUP_CONCAT yields NULL when nothing matches, and IFNULL turns that into "". CONCAT_WS
        ' drops NULL fields rather than leaving an empty slot.
        Return CStr(Db.Scalar("SELECT IFNULL(GROUP_CONCAT(CONCAT_WS('|', `收入`, `支出`, `余额`, `操作人`) ORDER BY `序号` SEPARATOR ';'), '') FROM `" & table &
                              "` WHERE `单据编号` LIKE @p0", m_Tag & "%"))
    End Function

    '---- 1. Entry: the grid and its buttons -------------------------------------------------------

    <Test>
    Public Sub EntryGridHasTheNineteenColumnsAndItsRowButtonsWork()
        Ui.LoggedIn("admin", "admin",
            Sub(main)
                Dim e = Open(main, False), g = e.Grid
                ' CollectionAssert also compares counts, so this checks that the grid has exactly
                ' 19 columns as well as their header names.
                CollectionAssert.AreEqual(Enumerable.Range(0, 19).Select(Function(c) Form_FinancialRecords_Development.m_COLS_NAME(c, 0)),
                                          Enumerable.Range(0, g.Cols).Select(Function(c) g.Cell(0, c).Text))
                Assert.AreEqual(FlexCell.CellTypeEnum.Calendar, g.Column(DevCols.日期).CellType)
                Assert.AreEqual(FlexCell.CellTypeEnum.ComboBox, g.Column(DevCols.收支子类别).CellType)
                ' Column 0 numbers the rows, and the data rows run from 1 to 499 below the header.
                Assert.AreEqual({"1", "499"}, {g.Cell(1, 0).Text, g.Cell(499, 0).Text})
                Fill(g, 2, "2024-05-01", "1", "", "1")
                ' After the two Down presses, AddRow inserts a blank row at row 2. The filled row
                ' moves to row 3 and the numbering runs on to 500.
                Press(g, Keys.Down) : Press(g, Keys.Down)
                e.AddRow.PerformClick()
                Assert.AreEqual({"", m_Tag & "1", "3", "500"}, {g.Cell(2, DevCols.单据编号).Text, g.Cell(3, DevCols.单据编号).Text, g.Cell(3, 0).Text, g.Cell(500, 0).Text})
                ' Deleting the blank row brings the filled row back to row 2 and the row count
                ' back to 499 data rows.
                e.DeleteRow.PerformClick()
                Assert.AreEqual({m_Tag & "1", "2", "499"}, {g.Cell(2, DevCols.单据编号).Text, g.Cell(2, 0).Text, CStr(g.Rows - 1)})
                e.NewList.PerformClick()
                ' DoEvents lets the grid finish the work queued by 新建 before it is inspected.
                Application.DoEvents()
                Assert.AreEqual({"", "2", "19", "500"}, {g.Cell(2, DevCols.单据编号).Text, g.Cell(2, 0).Text, CStr(g.Cols), CStr(g.Rows)})
            End Sub)
    End Sub

    ''' <summary>
    ''' Recent values come from earlier saves; a category's sub-categories are offered from the session
    ''' after the category was first saved (CGirdInfo keeps sub-lists only for categories known at load).
    ''' </summary>
    <Test>
    Public Sub RecentValuesAndTheCategorysSubCategoriesAreOffered()
        ' A category unique to this test is not yet known when the form first loads in session 1.
        Dim category = m_Tag & "类"
        Dim shown = Ui.LoggedIn("admin", "admin",
            Sub(main)
                ' Each pass opens a fresh screen, saves one row with the category and sub-category
                ' 子1 or 子2, then closes the screen. Only the second pass checks what is offered.
                For session = 1 To 2
                    Dim e = Open(main, False), g = e.Grid
                    Fill(g, 1, "2024-05-01", "1", "", CStr(session), category)
                    g.Cell(1, DevCols.收支子类别).Text = "子" & session
                    e.Save.PerformClick()
                    If session = 2 Then
                        Assert.That(g.ComboBox(DevCols.收支类别).DataSource, Has.Member(category))
                        ' The user picks the category in row 2; that clears the row's sub-category.
                        g.Cell(2, DevCols.收支子类别).Text = "旧"
                        Press(g, Keys.Down) : Press(g, Keys.Down)
                        ' This loop presses Right 收支类别 − 1 times to move from the start column to
                        ' the category column.
                        For i = 2 To DevCols.收支类别 : Press(g, Keys.Right) : Next
                        ' Typing the category's first character opens the grid's combo editor.
                        ' That editor is the only visible ComboBox among the grid's controls.
                        Ui.Raise(g, "OnKeyPress", New KeyPressEventArgs(category(0)))
                        Dim editor = g.Controls.OfType(Of System.Windows.Forms.ComboBox)().Single(Function(c) c.Visible)
                        editor.Text = category
                        ' Tab commits the editor text to the cell, which triggers the sub-category
                        ' reset checked below.
                        Press(editor, Keys.Tab)
                        Assert.AreEqual("", g.Cell(2, DevCols.收支子类别).Text)
                        ' Only 子2 is offered, not the 子1 saved in session 1.
                        CollectionAssert.AreEqual({"子2"}, g.ComboBox(DevCols.收支子类别).DataSource)
                    End If
                    ' Closing the screen keeps exactly one live form, as Open requires on the next
                    ' pass.
                    e.Form.Close()
                Next
            End Sub)
        ' Ui.LoggedIn returns the messages shown, one per save in the two sessions.
        CollectionAssert.AreEqual({"保存成功!", "保存成功!"}, shown)
    End Sub

    '---- 2. 保存 ----------------------------------------------------------------------------------

    <Test>
    Public Sub SaveStoresTheDatedRowsAndTheBalanceRunsOnAcrossSaves(<Values(False, True)> sales As Boolean)
        Dim shown = Ui.LoggedIn("admin", "admin",
            Sub(main)
                Dim e = Open(main, sales), g = e.Grid
                ' Read before saving, because a save continues the running balance from the
                ' table's last row.
                Dim start = LastBalance(e.Table)
                Fill(g, 1, "2024-05-01", "100.5", "", "1")
                ' Row 2 has no date, so it is not stored. Stored lists only the three dated rows
                ' across both saves.
                Fill(g, 2, "", "7", "", "x")
                Fill(g, 3, "2024-05-02", "", "30", "2")
                e.Save.PerformClick()
                ' Worked example: row 1 gives start + 100.5. Row 3, with an expense of 30, gives
                ' start + 70.5. Its blank 收入 is shown as "0", and 记录日期 becomes today.
                Assert.AreEqual({CStr(start + 100.5), "0", CStr(start + 70.5), Now.ToString("yyyy-MM-dd")},
                                {g.Cell(1, DevCols.余额).Text, g.Cell(3, DevCols.收入).Text, g.Cell(3, DevCols.余额).Text, g.Cell(3, DevCols.记录日期).Text})
                e.NewList.PerformClick()
                Fill(g, 1, "2024-05-03", "5.25", "0", "3")
                ' The second list starts from the balance left by the first save: start + 70.5 +
                ' 5.25 = start + 75.75.
                e.Save.PerformClick()
                Assert.AreEqual(String.Format("100.5|0|{0}|admin;0|30|{1}|admin;5.25|0|{2}|admin", start + 100.5, start + 70.5, start + 75.75), Stored(e.Table))
            End Sub)
        CollectionAssert.AreEqual({"保存成功!", "保存成功!"}, shown)
    End Sub

    <Test>
    Public Sub RowsNeedExactlyOneOfIncomeAndExpenseAndEveryRequiredField(<Values(False, True)> sales As Boolean)
        Ui.LoggedIn("admin", "admin",
            Sub(main)
                Dim e = Open(main, sales), g = e.Grid
                Fill(g, 1, "2024-05-01", "10", "5", "1")  ' both
                ' Each row breaks one rule except row 5. The check shows that one bad row stops
                ' the whole save: Stored stays empty, even for valid row 5.
                Fill(g, 2, "2024-05-01", "0", "", "2")    ' neither: "0" counts as none
                Fill(g, 3, "2024-05-01", "abc", "", "3")  ' not a number
                Fill(g, 4, "2024-05-01", "", "7", "4")    ' no 事由
                g.Cell(4, DevCols.事由).Text = ""
                Fill(g, 5, "2024-05-01", "", "7", "5")    ' valid
                Fill(g, 6, "2024-05-01", "abc", "7", "6") ' a bad amount beside a good one stays as typed
                CollectionAssert.AreEqual({"输入信息存在错误!"}, Ui.Run(Sub() e.Save.PerformClick()))
                Dim red = Function(r As Integer, c As Integer) g.Cell(r, c).BackColor = Color.Red
                ' Bad cells are painted red: both amounts when both are given or neither is, a
                ' non-numeric 收入, an empty 事由, and row 6's "abc".
                Assert.That(red(1, DevCols.收入) And red(1, DevCols.支出) And red(2, DevCols.收入) And red(2, DevCols.支出) And red(3, DevCols.收入) And red(4, DevCols.事由) And red(6, DevCols.收入))
                ' An empty amount beside a valid one is rewritten as "0", while row 6's invalid
                ' text is left unchanged.
                Assert.AreEqual({"0", "0", "abc"}, {g.Cell(4, DevCols.收入).Text, g.Cell(5, DevCols.收入).Text, g.Cell(6, DevCols.收入).Text})
                ' The row-number cell turns green only for the row that passed, and stays white
                ' for rows with errors.
                Assert.AreEqual({Color.White, Color.Green, Color.White}, {g.Cell(4, 0).BackColor, g.Cell(5, 0).BackColor, g.Cell(6, 0).BackColor})
                Assert.AreEqual("", Stored(e.Table))
            End Sub)
    End Sub

    <Test>
    Public Sub WithoutADatedRowTheListIsEmpty()
        Ui.LoggedIn("admin", "admin",
            Sub(main)
                Dim e = Open(main, True)
                Fill(e.Grid, 1, "", "10", "", "1")
                ' A list with no dated row reports two messages, in this order, and stores
                ' nothing.
                CollectionAssert.AreEqual({"列表为空！", "输入信息存在错误!"}, Ui.Run(Sub() e.Save.PerformClick()))
                Assert.AreEqual("", Stored(e.Table))
            End Sub)
    End Sub

    '---- 3. Query and export ----------------------------------------------------------------------

    <Test>
    Public Sub QueryListsTheDepartmentsTableAndExportWritesIt(<Values(False, True)> sales As Boolean)
        Dim table = If(sales, Form_FinancialQuery_Sales.cst_TABLE_NAME, Form_FinancialQuery_Development.cst_TABLE_NAME)
        ' The row is inserted directly, bypassing the entry screen, so the query is tested on its
        ' own.
        Db.Scalar("INSERT INTO `" & table & "` (`日期`, `收入`, `余额`, `单据编号`, `操作人`) VALUES ('2024-05-01', 12.5, 99.5, @p0, 'admin')", m_Tag)
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), m_Tag & ".xls")
        Ui.LoggedIn("admin", "admin",
            Sub(main)
                Dim g As FlexCell.Grid, query, export As ToolStripButton
                If sales Then
                    main.tsmi_查询_销售部.PerformClick()
                    Dim q = main.MdiChildren.OfType(Of Form_FinancialQuery_Sales)().Single()
                    g = q.Grid1 : query = q.tsb_Query : export = q.tsb_ExportToExcel
                Else
                    main.查询ToolStripMenuItem2.PerformClick()
                    Dim q = main.MdiChildren.OfType(Of Form_FinancialQuery_Development)().Single()
                    g = q.Grid1 : query = q.tsb_Query : export = q.tsb_ExportToExcel
                End If
                query.PerformClick()
                ' Query grid columns sit one place right of the entry grid's, so DevCols indices
                ' are shifted by 1. 操作人 is the last column. Single requires the tagged row to
                ' appear exactly once.
                Dim row = Enumerable.Range(1, g.Rows - 1).Single(Function(r) g.Cell(r, DevCols.单据编号 + 1).Text = m_Tag)
                Assert.AreEqual({"12.5", "99.5", "admin"}, {g.Cell(row, DevCols.收入 + 1).Text, g.Cell(row, DevCols.余额 + 1).Text, g.Cell(row, g.Cols - 1).Text})
                ' The second delegate answers the save dialog with the temp path.
                CollectionAssert.AreEqual({"导出为Excel OK！"}, Ui.RunWith(Sub() export.PerformClick(), Sub(d) Ui.ChooseFile(d, path)))
            End Sub)
        Dim text = IO.File.ReadAllText(path)
        IO.File.Delete(path)
        ' The tag and the header appear as element text between > and <, so the exported file
        ' carries both the data and its column headers.
        StringAssert.Contains(">" & m_Tag & "<", text)
        StringAssert.Contains(">单据编号<", text)
    End Sub
End Class
