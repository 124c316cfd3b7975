' Provides a grid-based entry form for sales income and payout records that are appended to the
' 收支明细表_销售 table. On load, recent-value lists are read through CGirdInfo. The grid is then rebuilt
' from the COLS, m_COLS_NAME and m_ColsType tables, and saved column widths and form size are
' applied. Saving runs in a fixed order: CheckAllRowValid colours cells and marks each accepted
' row by painting its column-0 cell green, GetLatestBalance reads the last stored balance, running
' balances and one timestamp are written into the marked rows, SaveFinancialRecordItems inserts
' them, and SaveRecentList feeds entered values back into the dropdown lists. The green header
' colour is the only flag the later steps use to pick rows, so validation must run first.
Imports MySql.Data.MySqlClient
Imports FlexCell

Public Class Form_FinancialRecords_Sales

#Region "Local Constant Declarations"

    ''' <summary>
    ''' Indexes the second dimension of m_COLS_NAME: the column name, whether the column is written
    ''' by the INSERT, and whether it is shown in the grid.
    ''' </summary>
    Enum COLS_PROP
        Name = 0
        Insert = 1
        Visible = 2
    End Enum

    ''' <summary>
    ''' Each value is a row of m_COLS_NAME, an entry of m_ColsType and a grid column index at once;
    ''' max (19) is the column count. Adding a column means changing this enum, both tables and the
    ''' width settings together.
    ''' </summary>
    Enum COLS
        序号 = 0
        日期
        收入
        支出
        余额
        收支类别
        收支子类别
        机种
        交易方
        业务类型
        事由
        经手人
        单据类型
        单据编号
        备注1
        备注2
        备注3
        记录日期
        记录时间
        max
    End Enum

    Public Shared cst_TABLE_NAME As String = "收支明细表_销售"
    ''' <summary>
    ''' Flags are the strings "1" and "0" and are compared as text. 序号 has Insert "0", so the serial
    ''' number is never sent to the database. Every Visible flag is "1", which keeps grid column
    ''' numbers equal to the COLS values the rest of the class indexes with directly.
    ''' </summary>
    Public Shared m_COLS_NAME(,) As String = {
        {"序号", "0", "1"},
        {"日期", "1", "1"},
        {"收入", "1", "1"},
        {"支出", "1", "1"},
        {"余额", "1", "1"},
        {"收支类别", "1", "1"},
        {"收支子类别", "1", "1"},
        {"机种", "1", "1"},
        {"交易方", "1", "1"},
        {"业务类型", "1", "1"},
        {"事由", "1", "1"},
        {"经手人", "1", "1"},
        {"单据类型", "1", "1"},
        {"单据编号", "1", "1"},
        {"备注1", "1", "1"},
        {"备注2", "1", "1"},
        {"备注3", "1", "1"},
        {"记录日期", "1", "1"},
        {"记录时间", "1", "1"}
    }

    ''' <summary>
    ''' Scratch table reused by GetLatestBalance, which clears it before each query.
    ''' </summary>
    Private m_Table As New DataTable
    Private m_InitOver As Boolean = False
    ''' <summary>
    ''' Cell type per column in COLS order; 日期 gets a DateTime cell, and the list-backed columns get
    ''' ComboBox cells that SetGridDataSource binds.
    ''' </summary>
    Private m_ColsType() As FlexCell.CellTypeEnum = {
                CellTypeEnum.String,
                CellTypeEnum.DateTime,
                CellTypeEnum.String,
                CellTypeEnum.String,
                CellTypeEnum.String,
                CellTypeEnum.ComboBox,
                CellTypeEnum.ComboBox,
                CellTypeEnum.ComboBox,
                CellTypeEnum.ComboBox,
                CellTypeEnum.ComboBox,
                CellTypeEnum.String,
                CellTypeEnum.String,
                CellTypeEnum.ComboBox,
                CellTypeEnum.String,
                CellTypeEnum.String,
                CellTypeEnum.String,
                CellTypeEnum.String,
                CellTypeEnum.String,
                CellTypeEnum.String
                }
    ''' <summary>
    ''' Recent-value lists: loaded when the form opens, extended after each save, written back on
    ''' close, and bound as dropdown sources.
    ''' </summary>
    Private gridItemRecords_收支类别 As New AutoCompleteStringCollection
    Private gridItemRecords_机种 As New AutoCompleteStringCollection
    Private gridItemRecords_交易方 As New AutoCompleteStringCollection
    Private gridItemRecords_业务类型 As New AutoCompleteStringCollection
    Private gridItemRecords_单据类型 As New AutoCompleteStringCollection
    ''' <summary>
    ''' Holds category-to-sub-category associations; CGirdInfo.GetRecentSubList reads it to build
    ''' the sub-category dropdown for one category.
    ''' </summary>
    Private gridSubList_收支类别 As New System.Collections.ArrayList
    ''' <summary>
    ''' Load sets this to Nothing; Grid1_RowColChange passes it to CGirdInfo.GetRecentSubList before
    ''' rebinding.
    ''' </summary>
    Private gridItemRecords_收支子类别 As New AutoCompleteStringCollection

#End Region

    ''' <summary>
    ''' Rebuilds the grid from scratch, so every entered row is discarded; used both at load and by
    ''' the New button.
    ''' </summary>
    Private Sub FillGridHeaderByDataTable()

        '设置flexcell控件
        Grid1.NewFile()
        ' Sorting stays off while columns are defined and is re-enabled near the end of setup.
        Grid1.AllowUserSort = False
        Grid1.DisplayFocusRect = False
        Grid1.ExtendLastCol = True
        Grid1.DisplayRowArrow = True
        Grid1.BoldFixedCell = False
        Grid1.SortIndicatorStyle = SortIndicatorStyleEnum.Triangle

        '初始化flexcell控件的列数、定义列头
        Grid1.Cols = COLS.max

        ' lCol counts only visible columns, so a hidden entry would shift later grid columns left;
        ' with every flag "1" it always equals lColOffset.
        Dim lCol As Integer = 0
        Dim lColOffset As Integer = 0

        For lColOffset = 0 To COLS.max - 1

            '只有_COLS_NAME中设置为“可见”的列才加入到表格中
            If (m_COLS_NAME(lColOffset, COLS_PROP.Visible) = "1") Then

                Grid1.Cell(0, lCol).Text = m_COLS_NAME(lColOffset, COLS_PROP.Name)
                Grid1.Column(lCol).CellType = m_ColsType(lColOffset)
                lCol = lCol + 1

            End If

        Next lColOffset

        '从数据库中查询列表项资料+配置
        SetGridDataSource()

        '从注册表中恢复列宽
        Grid1.Column(COLS.序号).Width = My.Settings.FORM_FINAN_RECORD_COL_WIDTH_序号
        Grid1.Column(COLS.日期).Width = My.Settings.FORM_FINAN_RECORD_COL_WIDTH_日期
        Grid1.Column(COLS.收入).Width = My.Settings.FORM_FINAN_RECORD_COL_WIDTH_收入
        Grid1.Column(COLS.支出).Width = My.Settings.FORM_FINAN_RECORD_COL_WIDTH_支出
        Grid1.Column(COLS.余额).Width = My.Settings.FORM_FINAN_RECORD_COL_WIDTH_余额
        Grid1.Column(COLS.收支类别).Width = My.Settings.FORM_FINAN_RECORD_COL_WIDTH_收支类别
        Grid1.Column(COLS.收支子类别).Width = My.Settings.FORM_FINAN_RECORD_COL_WIDTH_收支子类别
        Grid1.Column(COLS.机种).Width = My.Settings.FORM_FINAN_RECORD_COL_WIDTH_机种
        Grid1.Column(COLS.交易方).Width = My.Settings.FORM_FINAN_RECORD_COL_WIDTH_交易方
        Grid1.Column(COLS.业务类型).Width = My.Settings.FORM_FINAN_RECORD_COL_WIDTH_业务类型
        Grid1.Column(COLS.事由).Width = My.Settings.FORM_FINAN_RECORD_COL_WIDTH_事由
        Grid1.Column(COLS.经手人).Width = My.Settings.FORM_FINAN_RECORD_COL_WIDTH_经手人
        Grid1.Column(COLS.单据类型).Width = My.Settings.FORM_FINAN_RECORD_COL_WIDTH_单据类型
        Grid1.Column(COLS.单据编号).Width = My.Settings.FORM_FINAN_RECORD_COL_WIDTH_单据编号
        Grid1.Column(COLS.备注1).Width = My.Settings.FORM_FINAN_RECORD_COL_WIDTH_备注1
        Grid1.Column(COLS.备注2).Width = My.Settings.FORM_FINAN_RECORD_COL_WIDTH_备注2
        Grid1.Column(COLS.备注3).Width = My.Settings.FORM_FINAN_RECORD_COL_WIDTH_备注3

        ' Form size is restored here too, so pressing New also resets the window to the last saved
        ' size.
        Me.Height = My.Settings.FORM_FINAN_RECORD_HEIGHT
        Me.Width = My.Settings.FORM_FINAN_RECORD_WIDTH

        '禁止用户修改余额、记录日期、记录时间
        Grid1.Column(COLS.余额).Locked = True
        Grid1.Column(COLS.记录日期).Locked = True
        Grid1.Column(COLS.记录时间).Locked = True

        Grid1.AllowUserSort = True
        Grid1.Locked = False
        ' Column 0 holds the serial number written by UpdateItemSN and doubles as the valid-row
        ' marker, so users cannot edit it.
        Grid1.Column(0).Locked = True
        ' Fixed at 500 rows including header row 0, giving 499 entry rows; validation, saving and
        ' numbering all loop over every one of them.
        Grid1.Rows = 500

        UpdateItemSN()

        ' Lets pending window messages run so the rebuilt grid is painted before the handler
        ' returns.
        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Each call clears and then reassigns the dropdown sources; it is called again after
    ''' SaveRecentList and after the sub-category list is rebuilt, so changed lists reach the grid.
    ''' </summary>
    Private Sub SetGridDataSource()
        With Grid1.ComboBox(COLS.收支类别)
            .DataSource = Nothing
            .DataSource = gridItemRecords_收支类别
            .Locked = False
            .AutoComplete = True
        End With

        ' The source for this column changes per row, depending on the category entered in that
        ' row.
        With Grid1.ComboBox(COLS.收支子类别)
            .DataSource = Nothing
            .DataSource = gridItemRecords_收支子类别
            .Locked = False
            .AutoComplete = True
        End With

        With Grid1.ComboBox(COLS.机种)
            .DataSource = Nothing
            .DataSource = gridItemRecords_机种
            .Locked = False
            .AutoComplete = True
        End With

        With Grid1.ComboBox(COLS.交易方)
            .DataSource = Nothing
            .DataSource = gridItemRecords_交易方
            .Locked = False
            .AutoComplete = True
        End With

        With Grid1.ComboBox(COLS.业务类型)
            .DataSource = Nothing
            .DataSource = gridItemRecords_业务类型
            .Locked = False
            .AutoComplete = True
        End With

        With Grid1.ComboBox(COLS.单据类型)
            .DataSource = Nothing
            .DataSource = gridItemRecords_单据类型
            .Locked = False
            .AutoComplete = True
        End With

    End Sub

    ''' <summary>
    ''' Stores column widths and window size in user settings and writes the recent lists back under
    ''' the same keys used at load; widths for 记录日期 and 记录时间 are neither saved nor restored.
    ''' </summary>
    Private Sub Form_FinancialRecords_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        '记住各列的宽度
        My.Settings.FORM_FINAN_RECORD_COL_WIDTH_序号 = Grid1.Column(COLS.序号).Width
        My.Settings.FORM_FINAN_RECORD_COL_WIDTH_日期 = Grid1.Column(COLS.日期).Width
        My.Settings.FORM_FINAN_RECORD_COL_WIDTH_收入 = Grid1.Column(COLS.收入).Width
        My.Settings.FORM_FINAN_RECORD_COL_WIDTH_支出 = Grid1.Column(COLS.支出).Width
        My.Settings.FORM_FINAN_RECORD_COL_WIDTH_余额 = Grid1.Column(COLS.余额).Width
        My.Settings.FORM_FINAN_RECORD_COL_WIDTH_收支类别 = Grid1.Column(COLS.收支类别).Width
        My.Settings.FORM_FINAN_RECORD_COL_WIDTH_收支子类别 = Grid1.Column(COLS.收支子类别).Width
        My.Settings.FORM_FINAN_RECORD_COL_WIDTH_机种 = Grid1.Column(COLS.机种).Width
        My.Settings.FORM_FINAN_RECORD_COL_WIDTH_交易方 = Grid1.Column(COLS.交易方).Width
        My.Settings.FORM_FINAN_RECORD_COL_WIDTH_业务类型 = Grid1.Column(COLS.业务类型).Width
        My.Settings.FORM_FINAN_RECORD_COL_WIDTH_事由 = Grid1.Column(COLS.事由).Width
        My.Settings.FORM_FINAN_RECORD_COL_WIDTH_经手人 = Grid1.Column(COLS.经手人).Width
        My.Settings.FORM_FINAN_RECORD_COL_WIDTH_单据类型 = Grid1.Column(COLS.单据类型).Width
        My.Settings.FORM_FINAN_RECORD_COL_WIDTH_单据编号 = Grid1.Column(COLS.单据编号).Width
        My.Settings.FORM_FINAN_RECORD_COL_WIDTH_备注1 = Grid1.Column(COLS.备注1).Width
        My.Settings.FORM_FINAN_RECORD_COL_WIDTH_备注2 = Grid1.Column(COLS.备注2).Width
        My.Settings.FORM_FINAN_RECORD_COL_WIDTH_备注3 = Grid1.Column(COLS.备注3).Width
        My.Settings.FORM_FINAN_RECORD_HEIGHT = Me.Height
        My.Settings.FORM_FINAN_RECORD_WIDTH = Me.Width

        My.Settings.Save()

        CGirdInfo.SaveRecentList("财务_收支类别_销售", gridItemRecords_收支类别)
        CGirdInfo.SaveRecentList("财务_机种_销售", gridItemRecords_机种)
        CGirdInfo.SaveRecentList("财务_交易方_销售", gridItemRecords_交易方)
        CGirdInfo.SaveRecentList("财务_业务类型_销售", gridItemRecords_业务类型)
        CGirdInfo.SaveRecentList("财务_单据类型_销售", gridItemRecords_单据类型)
        ' The sub-list save takes no key, while the load and add calls use "财务_收支类别_销售".
        CGirdInfo.SaveRecentSubList(gridSubList_收支类别)
    End Sub

    ''' <summary>
    ''' Recent lists must be loaded before FillGridHeaderByDataTable, which binds them as dropdown
    ''' sources.
    ''' </summary>
    Private Sub Form_FinancialRecords_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        CGirdInfo.LoadRecentList("财务_收支类别_销售", gridItemRecords_收支类别)
        CGirdInfo.LoadRecentList("财务_机种_销售", gridItemRecords_机种)
        CGirdInfo.LoadRecentList("财务_交易方_销售", gridItemRecords_交易方)
        CGirdInfo.LoadRecentList("财务_业务类型_销售", gridItemRecords_业务类型)
        CGirdInfo.LoadRecentList("财务_单据类型_销售", gridItemRecords_单据类型)
        CGirdInfo.LoadRecentSubList("财务_收支类别_销售", gridSubList_收支类别)

        ' The sub-category dropdown has no list until the user enters that column in a row with a
        ' category.
        gridItemRecords_收支子类别 = Nothing

        '填充并初始化表头
        FillGridHeaderByDataTable()


    End Sub

    ''' <summary>
    ''' Inserting shifts the rows below, so serial numbers are recomputed from row positions
    ''' afterwards.
    ''' </summary>
    Private Sub ToolStripButton1_Click(sender As Object, e As EventArgs) Handles ToolStripButton1.Click
        '插入行
        Grid1.Selection.InsertRows()
        UpdateItemSN()
    End Sub

    Private Sub ToolStripButton2_Click(sender As Object, e As EventArgs) Handles ToolStripButton2.Click   '删除行
        ' Deleting shifts rows up, so numbering is rebuilt the same way.
        Grid1.Selection.DeleteByRow()
        UpdateItemSN()
    End Sub

    Private Sub 新建NToolStripButton_Click(sender As Object, e As EventArgs) Handles 新建NToolStripButton.Click

        ' New simply rebuilds the grid, which drops all unsaved rows without asking.
        Call FillGridHeaderByDataTable()

    End Sub

    Private Sub 保存SToolStripButton_Click(sender As Object, e As EventArgs) Handles 保存SToolStripButton.Click
        '保存到数据库
        If (CheckAllRowValid() = False) Then

            ' Nothing is saved when any dated row fails a check or when no row is dated.
            MsgBox("输入信息存在错误!")
            Exit Sub

        Else

            ' The starting balance comes from the last stored record; each valid row then adds its
            ' income and subtracts its payout in grid order. For example, a stored 1000, then row
            ' 1 with income 200 and payout 0, gives 1200; row 2 with income 0 and payout 50 gives
            ' 1150.
            Dim lLatestBalance As Double = 0
            If (GetLatestBalance(lLatestBalance) = False) Then
                '查询余额失败！
                MsgBox("查询余额失败!")
                Exit Sub
            End If

            Dim lRowIncome As Double = 0
            Dim lRowPayout As Double = 0

            Dim lRow As Integer = 0
            For lRow = 1 To Grid1.Rows - 1

                ' A green column-0 cell marks a row accepted by CheckAllRowValid; empty rows are
                ' never marked.
                If (Grid1.Cell(lRow, 0).BackColor = Color.Green) Then
                    '此行为有效行
                    lRowIncome = Grid1.Cell(lRow, COLS.收入).Text
                    ' Text converts implicitly to Double; CheckRowValid has already turned a blank
                    ' side into "0" and checked the other side with isDoubleValue.
                    lRowPayout = Grid1.Cell(lRow, COLS.支出).Text
                    '计算本行的余额
                    lLatestBalance = lLatestBalance + lRowIncome
                    lLatestBalance = lLatestBalance - lRowPayout
                    Grid1.Cell(lRow, COLS.余额).Text = lLatestBalance
                End If
            Next

            '填写所有行的“入账日期”和“入账时间”
            Dim lInfoTime As DateTime = Now()
            ' A single Now() value is used, so all rows of one save share the same record date and
            ' time.
            For lRow = 1 To Grid1.Rows - 1
                If (Grid1.Cell(lRow, 0).BackColor = Color.Green) Then
                    Grid1.Cell(lRow, COLS.记录日期).Text = lInfoTime.ToString("yyyy-MM-dd")
                    Grid1.Cell(lRow, COLS.记录时间).Text = lInfoTime.ToString("HH:mm:ss")
                End If
            Next

            '将有效行存入数据表
            If (SaveFinancialRecordItems() = True) Then
                MsgBox("保存成功!")
            Else
                MsgBox("保存失败!")
            End If

            ' Runs whether the insert succeeded or not.
            SaveRecentList()

        End If
    End Sub

    ''' <summary>
    ''' Adds the values of every grid row, not only the saved ones, to the recent lists through
    ''' CGirdInfo.AddToRecentList, then rebinds the dropdowns; it always returns True.
    ''' </summary>
    Private Function SaveRecentList() As Boolean

        Dim lRow As Integer = 0

        For lRow = 1 To Grid1.Rows - 1

            CGirdInfo.AddToRecentList(Grid1.Cell(lRow, COLS.机种).Text, gridItemRecords_机种)
            CGirdInfo.AddToRecentList(Grid1.Cell(lRow, COLS.交易方).Text, gridItemRecords_交易方)
            CGirdInfo.AddToRecentList(Grid1.Cell(lRow, COLS.业务类型).Text, gridItemRecords_业务类型)
            CGirdInfo.AddToRecentList(Grid1.Cell(lRow, COLS.单据类型).Text, gridItemRecords_单据类型)
            CGirdInfo.AddToRecentList(Grid1.Cell(lRow, COLS.收支类别).Text, gridItemRecords_收支类别)
            '只有当“收支类别”和“收支子类别”都不为空时，才更新二者的关联性
            '---在用户将鼠标移动到“收支子类别”列时，会刷新该列的下拉列表
            '---下拉列表。
            '关联内容的更新
            If ((Grid1.Cell(lRow, COLS.收支类别).Text.Length > 0) AndAlso (Grid1.Cell(lRow, COLS.收支子类别).Text.Length > 0)) Then
                ' Records the category and sub-category pair, so the next time that category is
                ' chosen its sub-categories are offered.
                CGirdInfo.AddToRecentSubList("财务_收支类别_销售", Grid1.Cell(lRow, COLS.收支类别).Text, Grid1.Cell(lRow, COLS.收支子类别).Text, gridSubList_收支类别)
            End If

        Next

        ' Rebinds so values added above appear in the dropdowns straight away.
        SetGridDataSource()

        Return True
    End Function

    ''' <summary>
    ''' Colours each checked cell green or red and returns False if any check fails; every check
    ''' runs even after a failure, so all bad cells of the row get marked. The 备注 and record time
    ''' columns are not checked.
    ''' </summary>
    Private Function CheckRowValid(ByVal rowIndex As Integer) As Boolean

        Dim lIsValid As Boolean = True
        '检查单据日期

        If (Grid1.Cell(rowIndex, COLS.日期).Text.Length = 0) Then
            ' An empty date alone makes the row invalid.
            Grid1.Cell(rowIndex, COLS.日期).BackColor = Color.Red
            lIsValid = False
        Else
            Grid1.Cell(rowIndex, COLS.日期).BackColor = Color.Green
        End If

        '检查“收入”、“支出”值
        Dim lRowIncome As String = Grid1.Cell(rowIndex, COLS.收入).Text
        Dim lRowPayout As String = Grid1.Cell(rowIndex, COLS.支出).Text
        Dim lIsIncomeValid As Boolean = False
        Dim lIsPayoutValid As Boolean = False

        ' A blank value or the exact text "0" counts as not entered; only other text is tested
        ' with isDoubleValue.
        If ((lRowIncome.Length > 0) AndAlso (lRowIncome <> "0")) Then

            lIsIncomeValid = isDoubleValue(lRowIncome)
            If (lIsIncomeValid = False) Then
                Grid1.Cell(rowIndex, COLS.收入).BackColor = Color.Red
                lIsValid = False
            Else
                Grid1.Cell(rowIndex, COLS.收入).BackColor = Color.Green
            End If
        End If
        If ((lRowPayout.Length > 0) AndAlso (lRowPayout <> "0")) Then

            lIsPayoutValid = isDoubleValue(lRowPayout)
            If (lIsPayoutValid = False) Then
                Grid1.Cell(rowIndex, COLS.支出).BackColor = Color.Red
                lIsValid = False
            Else
                Grid1.Cell(rowIndex, COLS.支出).BackColor = Color.Green
            End If
        End If

        '对于“收入”/“支出”，二者都有效或二者都无效（如二者都为0）时，本行输入无效
        '只有其中一者有效时，另一者置为0
        If ((lIsIncomeValid = True) AndAlso (lIsPayoutValid = True)) OrElse ((lIsIncomeValid = False) AndAlso (lIsPayoutValid = False)) Then

            ' Exactly one of income and payout must be entered. For example, income "500" with
            ' payout "" passes and payout becomes "0", while both blank or both "300" mark both
            ' cells red.
            Grid1.Cell(rowIndex, COLS.收入).BackColor = Color.Red
            Grid1.Cell(rowIndex, COLS.支出).BackColor = Color.Red
            lIsValid = False

        Else

            ' Only a blank or "0" side is set to "0"; a side holding non-numeric text stays red
            ' from the test above.
            If (lIsIncomeValid = False) AndAlso ((lRowIncome.Length = 0) OrElse (lRowIncome = "0")) Then
                Grid1.Cell(rowIndex, COLS.收入).Text = "0"
                Grid1.Cell(rowIndex, COLS.收入).BackColor = Color.Green
            End If
            If (lIsPayoutValid = False) AndAlso ((lRowPayout.Length = 0) OrElse (lRowPayout = "0")) Then
                Grid1.Cell(rowIndex, COLS.支出).Text = "0"
                Grid1.Cell(rowIndex, COLS.支出).BackColor = Color.Green
            End If

        End If

        '检查“收支类别”
        If (Grid1.Cell(rowIndex, COLS.收支类别).Text.Length = 0) Then
            ' The remaining required columns follow the same rule: empty text is red and fails the
            ' row, anything else is green.
            Grid1.Cell(rowIndex, COLS.收支类别).BackColor = Color.Red
            lIsValid = False
        Else
            Grid1.Cell(rowIndex, COLS.收支类别).BackColor = Color.Green
        End If

        '检查“收支子类别”
        If (Grid1.Cell(rowIndex, COLS.收支子类别).Text.Length = 0) Then
            Grid1.Cell(rowIndex, COLS.收支子类别).BackColor = Color.Red
            lIsValid = False
        Else
            Grid1.Cell(rowIndex, COLS.收支子类别).BackColor = Color.Green
        End If


        '检查“机种”
        If (Grid1.Cell(rowIndex, COLS.机种).Text.Length = 0) Then
            Grid1.Cell(rowIndex, COLS.机种).BackColor = Color.Red
            lIsValid = False
        Else
            Grid1.Cell(rowIndex, COLS.机种).BackColor = Color.Green
        End If

        '检查“交易方”
        If (Grid1.Cell(rowIndex, COLS.交易方).Text.Length = 0) Then
            Grid1.Cell(rowIndex, COLS.交易方).BackColor = Color.Red
            lIsValid = False
        Else
            Grid1.Cell(rowIndex, COLS.交易方).BackColor = Color.Green
        End If

        '检查“业务类型”
        If (Grid1.Cell(rowIndex, COLS.业务类型).Text.Length = 0) Then
            Grid1.Cell(rowIndex, COLS.业务类型).BackColor = Color.Red
            lIsValid = False
        Else
            Grid1.Cell(rowIndex, COLS.业务类型).BackColor = Color.Green
        End If

        '检查“事由”
        If (Grid1.Cell(rowIndex, COLS.事由).Text.Length = 0) Then
            Grid1.Cell(rowIndex, COLS.事由).BackColor = Color.Red
            lIsValid = False
        Else
            Grid1.Cell(rowIndex, COLS.事由).BackColor = Color.Green
        End If

        '检查“经手人”
        If (Grid1.Cell(rowIndex, COLS.经手人).Text.Length = 0) Then
            Grid1.Cell(rowIndex, COLS.经手人).BackColor = Color.Red
            lIsValid = False
        Else
            Grid1.Cell(rowIndex, COLS.经手人).BackColor = Color.Green
        End If

        '检查“单据类型”
        If (Grid1.Cell(rowIndex, COLS.单据类型).Text.Length = 0) Then
            Grid1.Cell(rowIndex, COLS.单据类型).BackColor = Color.Red
            lIsValid = False
        Else
            Grid1.Cell(rowIndex, COLS.单据类型).BackColor = Color.Green
        End If

        '检查“单据编号”
        If (Grid1.Cell(rowIndex, COLS.单据编号).Text.Length = 0) Then
            Grid1.Cell(rowIndex, COLS.单据编号).BackColor = Color.Red
            lIsValid = False
        Else
            Grid1.Cell(rowIndex, COLS.单据编号).BackColor = Color.Green
        End If

        Return lIsValid
    End Function

    ''' <summary>
    ''' Resets every cell to white, so marks from an earlier save don't linger. It then validates
    ''' only the rows whose 日期 column (column 1) has text; a row with other data but no date is
    ''' skipped without a message.
    ''' </summary>
    Private Function CheckAllRowValid() As Boolean
        Dim lAllRowValid As Boolean
        Dim lListEmpty As Boolean

        For lRow = 1 To Grid1.Rows - 1
            For lCol = 0 To Grid1.Cols - 1
                Grid1.Cell(lRow, lCol).BackColor = Color.White
            Next
        Next

        lAllRowValid = True
        lListEmpty = True
        For lRow = 1 To Grid1.Rows - 1
            If (Grid1.Cell(lRow, 1).Text.Length > 0) Then
                '该行不为空！

                lListEmpty = False

                ' Only rows passing every check get the green header that the save steps look for.
                If (CheckRowValid(lRow) = False) Then
                    lAllRowValid = False
                Else
                    '将有效行的标题栏置为绿色
                    Grid1.Cell(lRow, 0).BackColor = Color.Green

                End If
            End If
        Next

        ' With no dated rows it shows a message and returns False; Exit Function leaves the
        ' implicit result False.
        If (lListEmpty = True) Then
            lAllRowValid = False
            MsgBox("列表为空！")
            Exit Function
        End If

        Return lAllRowValid
    End Function
    ''' <summary>
    ''' Builds one INSERT whose column list comes from the Insert flags plus 操作人, with one value
    ''' tuple per green row. It returns True without running SQL when no row is green, and False
    ''' only when SQL_ExeCommand reports failure.
    ''' </summary>
    Private Function SaveFinancialRecordItems() As Boolean
        '将所有有效行存入数据表
        Dim lRow As Integer
        Dim lCol As Integer
        Dim lSql As String = ""
        Dim lItemValue As String = ""
        Dim lSaveOK As Boolean = True
        Dim lCommand As String = "INSERT INTO `" + cst_TABLE_NAME + "` "

        '生成表的列标题部分（除序号外）
        For lCol = 0 To COLS.max - 1
            '只有_COLS_NAME中设置为“插入”的列才加入到语句中
            If (m_COLS_NAME(lCol, COLS_PROP.Insert) = "1") Then

                If (lItemValue.Length > 0) Then
                    lItemValue += ","
                End If
                ' Column names are wrapped in backticks, matching the quoting of the table name.
                lItemValue += "`" + m_COLS_NAME(lCol, COLS_PROP.Name) + "`"
            End If
        Next
        '增加一列：操作人
        lItemValue += ",`操作人`"

        '依次存入每个有效行的数据到表中
        For lRow = 1 To Grid1.Rows - 1

            ' Non-green rows, including blank ones, add nothing to the statement.
            If (Grid1.Cell(lRow, 0).BackColor = Color.Green) Then

                Dim lValue As String = ""

                For lCol = 0 To COLS.max - 1
                    '只有_COLS_NAME中设置为“插入”的列才加入到语句中

                    If (m_COLS_NAME(lCol, COLS_PROP.Insert) = "1") Then

                        If (lValue.Length > 0) Then
                            lValue += ","
                        End If

                        If (Grid1.Column(lCol).CellType = FlexCell.CellTypeEnum.CheckBox) Then
                            If (Grid1.Cell(lRow, lCol).BooleanValue = True) Then
                                lValue += "'1'"
                            Else
                                lValue += "'0'"
                            End If
                        Else
                            ' Each value is sent as a quoted string escaped with
                            ' MySqlHelper.EscapeString, and a Nothing cell text becomes an empty
                            ' string; for example, 收入 "200" becomes '200'. 余额 and the record date
                            ' and time are included because the save handler filled them just
                            ' before.
                            lValue += "'" + MySqlHelper.EscapeString(If(Grid1.Cell(lRow, lCol).Text, "")) + "'"
                        End If


                    End If
                Next
                '增加一列：操作人
                lValue += ",'" + MySqlHelper.EscapeString(If(Current_UserName, "")) + "'"


                ' Tuples are comma-joined, e.g. ('a',…),('b',…), after the single VALUES keyword.
                If (lSql.Length > 0) Then
                    lSql += ","
                End If
                lSql += "(" + lValue + ")"

            End If

        Next

        ' All rows go in one multi-row INSERT, so a failed save stores none of them.
        '执行sql查询操作
        If (lSql.Length > 0) Then
            ' Runs under the 财务管理 rights; the statement is only executed when at least one tuple
            ' was built.
            If (SQL_ExeCommand(COL_RIGHTS.财务管理, lCommand + "(" + lItemValue + ") values" + lSql) = False) Then
                lSaveOK = False
            End If
        End If

        SaveFinancialRecordItems = lSaveOK

    End Function

    '更新序列号(从1开始)
    Private Sub UpdateItemSN()
        ' Writes the row position into column 0 of all 499 data rows, including empty ones.
        For lRow As Integer = 1 To Grid1.Rows - 1
            '加一行后，需要把id修改为自增的形式
            Grid1.Cell(lRow, 0).Text = lRow
        Next
    End Sub

    ''' <summary>
    ''' Editing a category clears that row's sub-category, because the valid sub-categories depend
    ''' on the category.
    ''' </summary>
    Private Sub Grid1_CellChange(Sender As Object, e As FlexCell.Grid.CellChangeEventArgs) Handles Grid1.CellChange

        If (e.Row >= 1) Then

            If (e.Col = COLS.收支类别) Then

                Grid1.Cell(e.Row, COLS.收支子类别).Text = ""

            End If

        End If

    End Sub

    ''' <summary>
    ''' On entering the sub-category column, rebuilds its dropdown from the associations stored for
    ''' that row's category; with a blank category the previous list stays bound.
    ''' </summary>
    Private Sub Grid1_RowColChange(Sender As Object, e As FlexCell.Grid.RowColChangeEventArgs) Handles Grid1.RowColChange
        If (e.Row >= 1) Then

            If (e.Col = COLS.收支子类别) Then
                '设置“收支子类别”的可选数据源
                If (Grid1.Cell(e.Row, COLS.收支类别).Text.Length > 0) Then
                    CGirdInfo.GetRecentSubList("财务_收支类别_销售", Grid1.Cell(e.Row, COLS.收支类别).Text, gridSubList_收支类别, gridItemRecords_收支子类别)
                    '将数据源设置到控件上
                    SetGridDataSource()
                End If

            End If

        End If
    End Sub

    ''' <summary>
    ''' Reads 余额 from the row with the highest 序号. It returns False only when SQL_Query fails; an
    ''' empty table or an unreadable first cell leaves rBalance at 0 and still returns True, so the
    ''' first save starts from zero.
    ''' </summary>
    Private Function GetLatestBalance(ByRef rBalance As Double) As Boolean
        Dim lResult As Boolean = False

        '查询最新一笔（序号最大的）的累计余额
        Dim lSQL As String = "SELECT `" + m_COLS_NAME(COLS.余额, COLS_PROP.Name) + "` FROM `" + cst_TABLE_NAME + "` " & "WHERE `" &
            m_COLS_NAME(COLS.序号, COLS_PROP.Name) & "`= (SELECT max(`" & m_COLS_NAME(COLS.序号, COLS_PROP.Name) & "`) FROM `" & cst_TABLE_NAME & "`)"

        rBalance = 0

        ' Both rows and columns are cleared so the previous result doesn't mix with this one.
        m_Table.Rows.Clear()
        m_Table.Columns.Clear()
        If (SQL_Query(COL_RIGHTS.财务管理, lSQL, m_Table) = True) Then
            Try
                ' Any failure reading or converting the first cell is caught here, and the balance
                ' stays 0.
                rBalance = m_Table.Rows(0)(0)
            Catch ex As Exception

            End Try
            lResult = True
        End If

        Return lResult

    End Function

End Class
