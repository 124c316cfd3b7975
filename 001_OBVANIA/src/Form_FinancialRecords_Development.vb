' Edits rows of income and expense records in a grid and appends them to a MySQL table. On load,
' the form restores the recent-value lists and builds the grid. On save, the steps run in order:
' validate rows, read the last stored balance, compute a running balance, stamp the record date
' and time, insert everything in one statement, then refresh the recent lists. A green back colour
' on a row's serial cell is the shared marker. Validation sets it, and both the balance loop and
' the INSERT builder only touch rows that carry it. Closing the form writes column widths, window
' size and the recent lists back to storage.
Imports FlexCell
Imports MySql.Data.MySqlClient
Public Class Form_FinancialRecords_Development

    'mysql 数据库中的表单名
    Public Shared cst_TABLE_NAME As String = "收支明细表_开发"

    ''' <summary>
    ''' The order must match the rows of m_COLS_NAME and the entries of m_ColsType. Values are also
    ''' used directly as grid column numbers, which agrees with the header loop only while every
    ''' column's Visible flag is "1", as they all are now.
    ''' </summary>
    Public Enum COLS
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

        ''' <summary>
        ''' Equals 19, the column count, so the loops over columns run from 0 to 18.
        ''' </summary>
        max
    End Enum

    ''' <summary>
    ''' Second index into m_COLS_NAME. Insert "1" puts the column into the INSERT field list, and
    ''' Visible "1" gives it a grid header. 序号 has Insert "0", so the grid's row numbers are never
    ''' stored.
    ''' </summary>
    Public Enum COLS_PROP
        Name = 0
        Insert = 1
        Visible = 2
    End Enum


    '列名称, 是否插入数据库, 是否显示
    Public Shared m_COLS_NAME(,) As String = _
     {{"序号", "0", "1"}, _
      {"日期", "1", "1"}, _
      {"收入", "1", "1"}, _
      {"支出", "1", "1"}, _
      {"余额", "1", "1"}, _
      {"收支类别", "1", "1"}, _
      {"收支子类别", "1", "1"}, _
      {"机种", "1", "1"}, _
      {"交易方", "1", "1"}, _
      {"业务类型", "1", "1"}, _
      {"事由", "1", "1"}, _
      {"经手人", "1", "1"}, _
      {"单据类型", "1", "1"}, _
      {"单据编号", "1", "1"}, _
      {"备注1", "1", "1"}, _
      {"备注2", "1", "1"}, _
      {"备注3", "1", "1"}, _
      {"记录日期", "1", "1"}, _
      {"记录时间", "1", "1"}}

    ''' <summary>
    ''' Scratch result table for GetLatestBalance, which empties it before each query.
    ''' </summary>
    Dim m_Table As New DataTable
    Dim m_InitOver As Boolean = False

    ''' <summary>
    ''' Editor type per column, parallel to COLS. Each ComboBox column gets its suggestion list
    ''' bound in SetGridDataSource.
    ''' </summary>
    Dim m_ColsType() As CellTypeEnum = {CellTypeEnum.TextBox, _
                                        CellTypeEnum.Calendar, _
                                        CellTypeEnum.TextBox, _
                                        CellTypeEnum.TextBox, _
                                        CellTypeEnum.TextBox, _
                                        CellTypeEnum.ComboBox, _
                                        CellTypeEnum.ComboBox, _
                                        CellTypeEnum.ComboBox, _
                                        CellTypeEnum.ComboBox, _
                                        CellTypeEnum.ComboBox, _
                                        CellTypeEnum.TextBox, _
                                        CellTypeEnum.TextBox, _
                                        CellTypeEnum.ComboBox, _
                                        CellTypeEnum.TextBox, _
                                        CellTypeEnum.TextBox, _
                                        CellTypeEnum.TextBox, _
                                        CellTypeEnum.TextBox, _
                                        CellTypeEnum.TextBox, _
                                        CellTypeEnum.TextBox}


    ''' <summary>
    ''' Recent values offered by the combo columns. They are loaded in Load, extended after each
    ''' save, and written back in FormClosing.
    ''' </summary>
    Dim gridItemRecords_收支类别 As New AutoCompleteStringCollection
    Dim gridItemRecords_机种 As New AutoCompleteStringCollection
    Dim gridItemRecords_交易方 As New AutoCompleteStringCollection
    Dim gridItemRecords_业务类型 As New AutoCompleteStringCollection
    Dim gridItemRecords_单据类型 As New AutoCompleteStringCollection

    ''' <summary>
    ''' Category/subcategory pairs. The subcategory suggestions below are rebuilt from these pairs
    ''' for whichever category the current row holds.
    ''' </summary>
    Dim gridSubList_收支类别 As ArrayList = New ArrayList
    Dim gridItemRecords_收支子类别 As New AutoCompleteStringCollection

    '初始化表单
    Private Sub FillGridHeaderByDataTable()
        '先新建Grid
        Grid1.NewFile()

        ' Sorting stays off while the layout is built and is switched back on further down.
        Grid1.AllowUserSort = False
        Grid1.DisplayFocusRect = False

        Grid1.ExtendLastCol = True
        Grid1.DisplayRowArrow = True
        Grid1.BoldFixedCell = False

        Grid1.SortIndicatorStyle = SortIndicatorStyleEnum.Image

        '设置显示的列数
        Grid1.Cols = COLS.max

        '依次添加各个不隐藏的列
        Dim colIndex As Integer = 0
        ' Writes header row 0 and the editor type for each visible column, packing them left to
        ' right.
        For i As Integer = 0 To COLS.max - 1
            If m_COLS_NAME(i, COLS_PROP.Visible) = "1" Then
                Grid1.Cell(0, colIndex).Text = m_COLS_NAME(i, COLS_PROP.Name)
                Grid1.Column(colIndex).CellType = m_ColsType(i)
                colIndex += 1
            End If
        Next

        'grid中添加数据源
        SetGridDataSource()

        '设置各个列的宽度
        Grid1.Column(COLS.序号).Width = My.Settings.FORM_FINAN_RECORD_COL_WIDTH_序号
        ' These widths are the ones FormClosing saved, so the layout persists between sessions.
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

        '设置窗体宽高
        Me.Height = My.Settings.FORM_FINAN_RECORD_HEIGHT
        Me.Width = My.Settings.FORM_FINAN_RECORD_WIDTH

        '余额列锁定
        Grid1.Column(COLS.余额).Locked = True

        '设置时间锁定
        Grid1.Column(COLS.记录日期).Locked = True
        ' Record date and time are not user-editable; the save handler fills them.
        Grid1.Column(COLS.记录时间).Locked = True

        Grid1.AllowUserSort = True
        Grid1.Locked = False

        '第一列锁定
        Grid1.Column(COLS.序号).Locked = True

        '声明 500行， 所以下面重新设置。
        Grid1.Rows = 500

        ' With Rows = 500 (row 0 is the header), data rows 1 to 499 get serial numbers equal to
        ' their row index.
        UpdateItemSN()

        '处理消息。
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Rebinds each combo column to its collection. It is called again after the collections change
    ''' (SaveRecentList, RowColChange), so the dropdowns show the updated entries.
    ''' </summary>
    Private Sub SetGridDataSource()
        '收支类别
        Dim cbc As FlexCell.ComboBox

        cbc = Grid1.ComboBox(COLS.收支类别)
        cbc.DataSource = Nothing
        cbc.DataSource = gridItemRecords_收支类别
        cbc.Locked = False
        cbc.AutoComplete = True
        cbc = Nothing

        '收支子类别
        cbc = Grid1.ComboBox(COLS.收支子类别)
        cbc.DataSource = Nothing
        ' Load sets this collection to Nothing, so the subcategory combo has no list until
        ' RowColChange fills it for a row.
        cbc.DataSource = gridItemRecords_收支子类别
        cbc.Locked = False
        cbc.AutoComplete = True
        cbc = Nothing

        cbc = Grid1.ComboBox(COLS.机种)
        cbc.DataSource = Nothing
        cbc.DataSource = gridItemRecords_机种
        cbc.Locked = False
        cbc.AutoComplete = True
        cbc = Nothing

        cbc = Grid1.ComboBox(COLS.交易方)
        cbc.DataSource = Nothing
        cbc.DataSource = gridItemRecords_交易方
        cbc.Locked = False
        cbc.AutoComplete = True
        cbc = Nothing

        cbc = Grid1.ComboBox(COLS.业务类型)
        cbc.DataSource = Nothing
        cbc.DataSource = gridItemRecords_业务类型
        cbc.Locked = False
        cbc.AutoComplete = True
        cbc = Nothing

        cbc = Grid1.ComboBox(COLS.单据类型)
        cbc.DataSource = Nothing
        cbc.DataSource = gridItemRecords_单据类型
        cbc.Locked = False
        cbc.AutoComplete = True
        cbc = Nothing

    End Sub

    ''' <summary>
    ''' Writes the current column widths and form size to settings and saves them, then persists the
    ''' recent lists. The keys must match the ones used in Load.
    ''' </summary>
    Private Sub Form_FinancialRecords_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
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

        CGirdInfo.SaveRecentList("财务_收支类别", gridItemRecords_收支类别)
        CGirdInfo.SaveRecentList("财务_机种", gridItemRecords_机种)
        CGirdInfo.SaveRecentList("财务_交易方", gridItemRecords_交易方)
        CGirdInfo.SaveRecentList("财务_业务类型", gridItemRecords_业务类型)
        CGirdInfo.SaveRecentList("财务_单据类型", gridItemRecords_单据类型)
        CGirdInfo.SaveRecentSubList(gridSubList_收支类别)

    End Sub


    ''' <summary>
    ''' The recent lists must be loaded before FillGridHeaderByDataTable, because its
    ''' SetGridDataSource call binds these same collections to the combos.
    ''' </summary>
    Private Sub Form_FinancialRecords_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        CGirdInfo.LoadRecentList("财务_收支类别", gridItemRecords_收支类别)
        CGirdInfo.LoadRecentList("财务_机种", gridItemRecords_机种)
        CGirdInfo.LoadRecentList("财务_交易方", gridItemRecords_交易方)
        CGirdInfo.LoadRecentList("财务_业务类型", gridItemRecords_业务类型)
        CGirdInfo.LoadRecentList("财务_单据类型", gridItemRecords_单据类型)
        CGirdInfo.LoadRecentSubList("财务_收支类别", gridSubList_收支类别)

        ' The subcategory list starts empty and is only filled per row from the category entered
        ' there.
        gridItemRecords_收支子类别 = Nothing

        FillGridHeaderByDataTable()
    End Sub

    ''' <summary>
    ''' Inserting shifts the rows below, so serial numbers are rewritten to match row indexes again.
    ''' </summary>
    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
        Grid1.Selection.InsertRows()
        UpdateItemSN()
    End Sub

    ''' <summary>
    ''' Deleting shifts rows up, so serial numbers are renumbered the same way.
    ''' </summary>
    Private Sub ToolStripButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton2.Click
        Grid1.Selection.DeleteByRow()
        UpdateItemSN()
    End Sub

    ''' <summary>
    ''' Rebuilds the grid through NewFile, which discards every row currently entered, saved or not.
    ''' </summary>
    Private Sub 新建NToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 新建NToolStripButton.Click
        FillGridHeaderByDataTable()
    End Sub


    ''' <summary>
    ''' If any dated row fails validation, nothing is saved. All red cells stay visible so the user
    ''' can correct them.
    ''' </summary>
    Private Sub 保存SToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 保存SToolStripButton.Click
        '检验
        If (Not CheckAllRowValid()) Then
            MsgBox("输入信息存在错误!")
            Return
        End If

        ' Starting point for the running balance: the 余额 of the stored row with the highest
        ' serial, or 0 when none can be read.
        Dim dLatestBalance As Double = 0.0
        If (Not GetLatestBalance(dLatestBalance)) Then
            MsgBox("查询余额失败!")
            Return
        End If

        Dim income As Double = 0.0
        Dim ExpensI As Double = 0.0

        ' Only rows marked green by CheckAllRowValid take part. CDbl cannot fail here, because
        ' validation left one field a number and set the other to "0". Example: stored balance
        ' 1000; a row with income 200 and expense 0 gives 1200; the next row with income 0 and
        ' expense 50 gives 1150.
        For i As Integer = 1 To Grid1.Rows - 1 Step 1
            If Grid1.Cell(i, COLS.序号).BackColor <> Color.Green Then
                Continue For
            End If

            income = CDbl(Grid1.Cell(i, COLS.收入).Text)
            ExpensI = CDbl(Grid1.Cell(i, COLS.支出).Text)
            dLatestBalance = dLatestBalance + income
            dLatestBalance = dLatestBalance - ExpensI

            Grid1.Cell(i, COLS.余额).Text = CStr(dLatestBalance)
        Next i

        ' A single timestamp taken once, so every row inserted by this save shares the same record
        ' date and time.
        Dim lTime As DateTime = Now()
        For i As Integer = 1 To Grid1.Rows - 1 Step 1
            If Grid1.Cell(i, COLS.序号).BackColor <> Color.Green Then
                Continue For
            End If
            Grid1.Cell(i, COLS.记录日期).Text = lTime.ToString("yyyy-MM-dd")
            Grid1.Cell(i, COLS.记录时间).Text = lTime.ToString("HH:mm:ss")
        Next

        '执行保存
        If (SaveFinancialRecordItems()) Then
            MsgBox("保存成功!")
        Else
            ' The recent-value lists below are updated whether or not the insert succeeded.
            MsgBox("保存失败!")
        End If

        '保存最近history
        SaveRecentList()
    End Sub

    ''' <summary>
    ''' Walks every grid row, empty ones included, and offers each combo column's text to its recent
    ''' list. A category/subcategory pair is recorded only when both are non-empty. The combos are
    ''' then rebound. The function always returns True.
    ''' </summary>
    Private Function SaveRecentList() As Boolean
        For i As Integer = 1 To Grid1.Rows - 1 Step 1
            CGirdInfo.AddToRecentList(Grid1.Cell(i, COLS.机种).Text, gridItemRecords_机种)
            CGirdInfo.AddToRecentList(Grid1.Cell(i, COLS.交易方).Text, gridItemRecords_交易方)
            CGirdInfo.AddToRecentList(Grid1.Cell(i, COLS.业务类型).Text, gridItemRecords_业务类型)
            CGirdInfo.AddToRecentList(Grid1.Cell(i, COLS.单据类型).Text, gridItemRecords_单据类型)
            CGirdInfo.AddToRecentList(Grid1.Cell(i, COLS.收支类别).Text, gridItemRecords_收支类别)

            If Grid1.Cell(i, COLS.收支类别).Text.Length > 0 AndAlso Grid1.Cell(i, COLS.收支子类别).Text.Length > 0 Then
                CGirdInfo.AddToRecentSubList("财务_收支类别", Grid1.Cell(i, COLS.收支类别).Text, Grid1.Cell(i, COLS.收支子类别).Text, gridSubList_收支类别)
            End If
        Next i
        Call SetGridDataSource()
        Return True
    End Function


    '检验一行数据的有效性
    Private Function CheckRowValid(ByVal rowIndex As Integer) As Boolean
        ' Every check runs even after a failure, so every bad cell in the row is painted red, not
        ' just the first.
        Dim bValid As Boolean = True

        '日期为空
        If (Grid1.Cell(rowIndex, COLS.日期).Text.Length = 0) Then
            Grid1.Cell(rowIndex, COLS.日期).BackColor = Color.Red
            bValid = False
        Else
            Grid1.Cell(rowIndex, COLS.日期).BackColor = Color.Green
        End If

        Dim incomeText As String = Grid1.Cell(rowIndex, COLS.收入).Text
        Dim expenseText As String = Grid1.Cell(rowIndex, COLS.支出).Text

        '收支必须且只能有一列不为0
        Dim bIncomeFlag As Boolean = False
        Dim bExpenseFlag As Boolean = False

        '首先检查不为空的时候可不可以转换为double类型
        If incomeText.Length > 0 AndAlso incomeText <> "0" Then
            bIncomeFlag = mdl_Common.isDoubleValue(incomeText)
            If Not bIncomeFlag Then
                Grid1.Cell(rowIndex, COLS.收入).BackColor = Color.Red
                bValid = False
            Else
                Grid1.Cell(rowIndex, COLS.收入).BackColor = Color.Green
            End If
        End If

        '首先检查不为空的时候可不可以转换为double类型
        If expenseText.Length > 0 AndAlso expenseText <> "0" Then
            bExpenseFlag = mdl_Common.isDoubleValue(expenseText)
            If Not bExpenseFlag Then
                Grid1.Cell(rowIndex, COLS.支出).BackColor = Color.Red
                bValid = False
            Else
                Grid1.Cell(rowIndex, COLS.支出).BackColor = Color.Green
            End If
        End If

        ' Exactly one of income and expense must hold a valid non-zero number. Examples: "200" and
        ' "" pass; "200" and "50" fail; "0" and "" fail. Both cells turn red on failure.
        If (bIncomeFlag AndAlso bExpenseFlag) OrElse (Not bIncomeFlag AndAlso Not bExpenseFlag) Then
            Grid1.Cell(rowIndex, COLS.收入).BackColor = Color.Red
            Grid1.Cell(rowIndex, COLS.支出).BackColor = Color.Red
            bValid = False
        Else
            ' The empty side is written as "0", so the save handler's CDbl and the INSERT get a
            ' number instead of blank text.
            If Not bIncomeFlag AndAlso (incomeText.Length = 0 OrElse incomeText = "0") Then
                Grid1.Cell(rowIndex, COLS.收入).Text = "0"
                Grid1.Cell(rowIndex, COLS.收入).BackColor = Color.Green
            End If
            If Not bExpenseFlag AndAlso (expenseText.Length = 0 OrElse expenseText = "0") Then
                Grid1.Cell(rowIndex, COLS.支出).Text = "0"
                Grid1.Cell(rowIndex, COLS.支出).BackColor = Color.Green
            End If
        End If

        ' The remaining descriptive fields are all required. The three 备注 columns and the time
        ' columns are not checked.
        If (Grid1.Cell(rowIndex, COLS.收支类别).Text.Length = 0) Then
            Grid1.Cell(rowIndex, COLS.收支类别).BackColor = Color.Red
            bValid = False
        Else
            Grid1.Cell(rowIndex, COLS.收支类别).BackColor = Color.Green
        End If

        If (Grid1.Cell(rowIndex, COLS.收支子类别).Text.Length = 0) Then
            Grid1.Cell(rowIndex, COLS.收支子类别).BackColor = Color.Red
            bValid = False
        Else
            Grid1.Cell(rowIndex, COLS.收支子类别).BackColor = Color.Green
        End If

        If (Grid1.Cell(rowIndex, COLS.机种).Text.Length = 0) Then
            Grid1.Cell(rowIndex, COLS.机种).BackColor = Color.Red
            bValid = False
        Else
            Grid1.Cell(rowIndex, COLS.机种).BackColor = Color.Green
        End If

        If (Grid1.Cell(rowIndex, COLS.交易方).Text.Length = 0) Then
            Grid1.Cell(rowIndex, COLS.交易方).BackColor = Color.Red
            bValid = False
        Else
            Grid1.Cell(rowIndex, COLS.交易方).BackColor = Color.Green
        End If

        If (Grid1.Cell(rowIndex, COLS.业务类型).Text.Length = 0) Then
            Grid1.Cell(rowIndex, COLS.业务类型).BackColor = Color.Red
            bValid = False
        Else
            Grid1.Cell(rowIndex, COLS.业务类型).BackColor = Color.Green
        End If

        If (Grid1.Cell(rowIndex, COLS.事由).Text.Length = 0) Then
            Grid1.Cell(rowIndex, COLS.事由).BackColor = Color.Red
            bValid = False
        Else
            Grid1.Cell(rowIndex, COLS.事由).BackColor = Color.Green
        End If

        If (Grid1.Cell(rowIndex, COLS.经手人).Text.Length = 0) Then
            Grid1.Cell(rowIndex, COLS.经手人).BackColor = Color.Red
            bValid = False
        Else
            Grid1.Cell(rowIndex, COLS.经手人).BackColor = Color.Green
        End If

        If (Grid1.Cell(rowIndex, COLS.单据类型).Text.Length = 0) Then
            Grid1.Cell(rowIndex, COLS.单据类型).BackColor = Color.Red
            bValid = False
        Else
            Grid1.Cell(rowIndex, COLS.单据类型).BackColor = Color.Green
        End If

        If (Grid1.Cell(rowIndex, COLS.单据编号).Text.Length = 0) Then
            Grid1.Cell(rowIndex, COLS.单据编号).BackColor = Color.Red
            bValid = False
        Else
            Grid1.Cell(rowIndex, COLS.单据编号).BackColor = Color.Green
        End If

        Return bValid
    End Function

    ''' <summary>
    ''' Clears every cell colour first, so a green serial marker left by an earlier save does not
    ''' carry over. Only rows that pass in this pass get marked.
    ''' </summary>
    Private Function CheckAllRowValid() As Boolean
        Dim i As Integer
        Dim j As Integer
        For i = 1 To Grid1.Rows - 1 Step 1
            For j = 0 To Grid1.Cols - 1 Step 1
                Grid1.Cell(i, j).BackColor = Color.White
            Next
        Next

        Dim bRet As Boolean = True
        Dim bEmpty As Boolean = True
        For i = 1 To Grid1.Rows - 1 Step 1
            '日期项目填写了，才检查行数据的有效性
            If (Grid1.Cell(i, COLS.日期).Text.Length > 0) Then
                bEmpty = False
                If Not CheckRowValid(i) Then
                    bRet = False
                Else
                    ' Green on the serial cell marks the row for the balance loop and for
                    ' SaveFinancialRecordItems.
                    Grid1.Cell(i, COLS.序号).BackColor = Color.Green
                End If
            End If

        Next

        ' A grid with no dated rows also counts as a failure. The user then sees this message
        ' followed by the save handler's general error message.
        If bEmpty Then
            bRet = False
            MsgBox("列表为空！")
        End If

        Return bRet
    End Function


    ''' <summary>
    ''' Builds one multi-row INSERT. The field list holds every column with Insert "1" (18 here)
    ''' plus 操作人, giving 19 quoted values per marked row. Each text value is passed through
    ''' MySqlHelper.EscapeString before being quoted.
    ''' </summary>
    Private Function SaveFinancialRecordItems() As Boolean
        Dim retBool As Boolean = True

        Dim i As Integer
        Dim j As Integer

        Dim sql As String = "INSERT INTO `" & cst_TABLE_NAME & "` "

        Dim sqlField As String = ""
        Dim sqlRows As String = ""

        For j = 0 To COLS.max - 1 Step 1
            If (m_COLS_NAME(j, COLS_PROP.Insert) = "1") Then
                If (sqlField.Length > 0) Then
                    sqlField = sqlField & ","
                End If
                sqlField = sqlField & "`" & m_COLS_NAME(j, COLS_PROP.Name) & "`"
            End If
        Next

        '输入操作人。
        sqlField = sqlField & ",`操作人`"

        For i = 1 To Grid1.Rows - 1 Step 1
            If Grid1.Cell(i, COLS.序号).BackColor <> Color.Green Then
                Continue For
            End If

            Dim sqlValue As String = ""
            For j = 0 To COLS.max - 1 Step 1
                If (m_COLS_NAME(j, COLS_PROP.Insert) = "1") Then
                    If (sqlValue.Length > 0) Then
                        sqlValue = sqlValue & ","
                    End If

                    If Grid1.Column(j).CellType = CellTypeEnum.CheckBox Then
                        If Grid1.Cell(i, j).BooleanValue = True Then
                            sqlValue = sqlValue & "'1'"
                        Else
                            sqlValue = sqlValue & "'0'"
                        End If
                    Else
                        sqlValue = sqlValue & "'" & MySqlHelper.EscapeString(Grid1.Cell(i, j).Text) & "'"
                    End If
                End If
            Next
            '输入操作人
            sqlValue = sqlValue & ",'" & MySqlHelper.EscapeString(mdl_SQLAccessManage.Current_UserName) & "'"

            If (sqlRows.Length > 0) Then
                sqlRows = sqlRows & ","
            End If
            sqlRows = sqlRows & "(" & sqlValue & ")"

        Next i

        ' All rows go in one multi-row INSERT, so a failed save stores none of them.
        If sqlRows.Length > 0 Then
            ' When no row is marked green, no statement is sent and the result stays True.
            If Not mdl_SQLAccessManage.SQL_ExeCommand(COL_RIGHTS.财务管理, sql & "(" & sqlField & ") " & "values" & sqlRows) Then
                retBool = False
            End If
        End If
        Return retBool
    End Function


    ''' <summary>
    ''' Sets each data row's serial text to its row index, from 1 to Rows - 1.
    ''' </summary>
    Private Sub UpdateItemSN()
        For i As Integer = 1 To Grid1.Rows - 1 Step 1
            Grid1.Cell(i, COLS.序号).Text = CStr(i)
        Next
    End Sub

    ''' <summary>
    ''' Changing the category empties the row's subcategory, because the valid subcategories depend
    ''' on the category. Header row 0 is ignored.
    ''' </summary>
    Private Sub Grid1_CellChange(ByVal Sender As Object, ByVal e As FlexCell.Grid.CellChangeEventArgs) Handles Grid1.CellChange
        If e.Row <= 0 Then
            Return
        End If

        If e.Col = COLS.收支类别 Then
            Grid1.Cell(e.Row, COLS.收支子类别).Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Entering a subcategory cell reloads the suggestions for that row's category and rebinds the
    ''' combos. When the category is blank, the previous list stays bound.
    ''' </summary>
    Private Sub Grid1_RowColChange(ByVal Sender As Object, ByVal e As FlexCell.Grid.RowColChangeEventArgs) Handles Grid1.RowColChange
        If e.Row <= 0 Then Return

        If e.Col = COLS.收支子类别 Then
            If Grid1.Cell(e.Row, COLS.收支类别).Text.Length > 0 Then
                CGirdInfo.GetRecentSubList("财务_收支类别", Grid1.Cell(e.Row, COLS.收支类别).Text, gridSubList_收支类别, gridItemRecords_收支子类别)
                Call SetGridDataSource()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The nested SELECT picks the 余额 of the row with the largest 序号. If the table is empty,
    ''' Rows(0) throws and is caught, and a null value fails CDbl and is caught too; in both cases
    ''' rBalance stays 0. The function returns False only when the query itself fails.
    ''' </summary>
    Private Function GetLatestBalance(ByRef rBalance As Double) As Boolean

        Dim bRet As Boolean = False

        Dim sql As String = "SELECT `" & m_COLS_NAME(COLS.余额, COLS_PROP.Name) & "` FROM `" & cst_TABLE_NAME & "` WHERE `" & m_COLS_NAME(COLS.序号, COLS_PROP.Name) & "`= (SELECT max(`" & m_COLS_NAME(COLS.序号, COLS_PROP.Name) & "`) FROM `" & cst_TABLE_NAME & "`)"

        rBalance = 0
        m_Table.Rows.Clear()
        m_Table.Columns.Clear()

        If mdl_SQLAccessManage.SQL_Query(COL_RIGHTS.财务管理, sql, m_Table) Then
            Try
                rBalance = CDbl(m_Table.Rows(0).Item(0))
            Catch ex As Exception
            End Try

            bRet = True
        End If

        Return bRet
    End Function

End Class
