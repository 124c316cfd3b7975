' Shows a FlexCell grid where income and expense entries are typed in, checked, given running
' balances and added to a MySQL table with one INSERT. The shared constructor builds a table of
' database name, insert flag and visibility for each column. The header, the INSERT column list
' and the balance query all read that table, and COLS values double as grid column indexes. Load
' restores saved recent-value lists and then builds the grid; closing writes widths, form size and
' those lists back. Save validates first, which paints the 序号 cell of each valid row green, and
' that green mark is what the balance pass, the timestamp pass and the INSERT use to pick rows.
Imports FlexCell
Imports MySql.Data.MySqlClient

Public Class Form_FinancialRecords_Development

    ''' <summary>
    ''' Fills m_COLS_NAME once, before any instance uses it. The array has COLS.max rows (one per
    ''' column, 19) and three property slots, each holding the text "1" or "0" except Name.
    ''' </summary>
    Shared Sub New()
        ReDim m_COLS_NAME(COLS.max - 1, COLS_PROP.Visible)

        m_COLS_NAME(COLS.序号, COLS_PROP.Name) = "序号"
        ' 序号 is the only column left out of the INSERT. The grid shows a row position there, and
        ' GetLatestBalance reads the stored 序号 to find the newest record.
        m_COLS_NAME(COLS.序号, COLS_PROP.Insert) = "0"
        m_COLS_NAME(COLS.序号, COLS_PROP.Visible) = "1"

        m_COLS_NAME(COLS.日期, COLS_PROP.Name) = "日期"
        m_COLS_NAME(COLS.日期, COLS_PROP.Insert) = "1"
        m_COLS_NAME(COLS.日期, COLS_PROP.Visible) = "1"

        m_COLS_NAME(COLS.收入, COLS_PROP.Name) = "收入"
        m_COLS_NAME(COLS.收入, COLS_PROP.Insert) = "1"
        m_COLS_NAME(COLS.收入, COLS_PROP.Visible) = "1"

        m_COLS_NAME(COLS.支出, COLS_PROP.Name) = "支出"
        m_COLS_NAME(COLS.支出, COLS_PROP.Insert) = "1"
        m_COLS_NAME(COLS.支出, COLS_PROP.Visible) = "1"

        m_COLS_NAME(COLS.余额, COLS_PROP.Name) = "余额"
        m_COLS_NAME(COLS.余额, COLS_PROP.Insert) = "1"
        m_COLS_NAME(COLS.余额, COLS_PROP.Visible) = "1"

        m_COLS_NAME(COLS.收支类别, COLS_PROP.Name) = "收支类别"
        m_COLS_NAME(COLS.收支类别, COLS_PROP.Insert) = "1"
        m_COLS_NAME(COLS.收支类别, COLS_PROP.Visible) = "1"

        m_COLS_NAME(COLS.收支子类别, COLS_PROP.Name) = "收支子类别"
        m_COLS_NAME(COLS.收支子类别, COLS_PROP.Insert) = "1"
        m_COLS_NAME(COLS.收支子类别, COLS_PROP.Visible) = "1"

        m_COLS_NAME(COLS.机种, COLS_PROP.Name) = "机种"
        m_COLS_NAME(COLS.机种, COLS_PROP.Insert) = "1"
        m_COLS_NAME(COLS.机种, COLS_PROP.Visible) = "1"

        m_COLS_NAME(COLS.交易方, COLS_PROP.Name) = "交易方"
        m_COLS_NAME(COLS.交易方, COLS_PROP.Insert) = "1"
        m_COLS_NAME(COLS.交易方, COLS_PROP.Visible) = "1"

        m_COLS_NAME(COLS.业务类型, COLS_PROP.Name) = "业务类型"
        m_COLS_NAME(COLS.业务类型, COLS_PROP.Insert) = "1"
        m_COLS_NAME(COLS.业务类型, COLS_PROP.Visible) = "1"

        m_COLS_NAME(COLS.事由, COLS_PROP.Name) = "事由"
        m_COLS_NAME(COLS.事由, COLS_PROP.Insert) = "1"
        m_COLS_NAME(COLS.事由, COLS_PROP.Visible) = "1"

        m_COLS_NAME(COLS.经手人, COLS_PROP.Name) = "经手人"
        m_COLS_NAME(COLS.经手人, COLS_PROP.Insert) = "1"
        m_COLS_NAME(COLS.经手人, COLS_PROP.Visible) = "1"

        m_COLS_NAME(COLS.单据类型, COLS_PROP.Name) = "单据类型"
        m_COLS_NAME(COLS.单据类型, COLS_PROP.Insert) = "1"
        m_COLS_NAME(COLS.单据类型, COLS_PROP.Visible) = "1"

        m_COLS_NAME(COLS.单据编号, COLS_PROP.Name) = "单据编号"
        m_COLS_NAME(COLS.单据编号, COLS_PROP.Insert) = "1"
        m_COLS_NAME(COLS.单据编号, COLS_PROP.Visible) = "1"

        m_COLS_NAME(COLS.备注1, COLS_PROP.Name) = "备注1"
        m_COLS_NAME(COLS.备注1, COLS_PROP.Insert) = "1"
        m_COLS_NAME(COLS.备注1, COLS_PROP.Visible) = "1"

        m_COLS_NAME(COLS.备注2, COLS_PROP.Name) = "备注2"
        m_COLS_NAME(COLS.备注2, COLS_PROP.Insert) = "1"
        m_COLS_NAME(COLS.备注2, COLS_PROP.Visible) = "1"

        m_COLS_NAME(COLS.备注3, COLS_PROP.Name) = "备注3"
        m_COLS_NAME(COLS.备注3, COLS_PROP.Insert) = "1"
        m_COLS_NAME(COLS.备注3, COLS_PROP.Visible) = "1"

        m_COLS_NAME(COLS.记录日期, COLS_PROP.Name) = "记录日期"
        m_COLS_NAME(COLS.记录日期, COLS_PROP.Insert) = "1"
        m_COLS_NAME(COLS.记录日期, COLS_PROP.Visible) = "1"

        m_COLS_NAME(COLS.记录时间, COLS_PROP.Name) = "记录时间"
        m_COLS_NAME(COLS.记录时间, COLS_PROP.Insert) = "1"
        m_COLS_NAME(COLS.记录时间, COLS_PROP.Visible) = "1"
    End Sub
    ''' <summary>
    ''' Each member's value is a grid column index and also a row of m_COLS_NAME and m_ColsType, so
    ''' adding, removing or reordering a member shifts all three together. max is a count, not a
    ''' column.
    ''' </summary>
    Public Enum COLS
        序号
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
    ''' <summary>
    ''' Second index of m_COLS_NAME. Name is both header text and database column name, Insert marks
    ''' columns written by SaveFinancialRecordItems, and Visible marks columns given a header.
    ''' </summary>
    Public Enum COLS_PROP
        Name
        Insert
        Visible
    End Enum

    ''' <summary>
    ''' Table that both the INSERT and the latest-balance query target.
    ''' </summary>
    Public Shared cst_TABLE_NAME As String = "收支明细表_开发"
    Public Shared m_COLS_NAME(,) As String
    ''' <summary>
    ''' Indexed by COLS, so the Calendar entry lands on 日期. The ComboBox entries land on 收支类别,
    ''' 收支子类别, 机种, 交易方, 业务类型 and 单据类型, the columns SetGridDataSource binds to recent-value lists.
    ''' </summary>
    Dim m_ColsType() As CellTypeEnum = {CellTypeEnum.TextBox, CellTypeEnum.Calendar, CellTypeEnum.TextBox,
                                        CellTypeEnum.TextBox, CellTypeEnum.TextBox, CellTypeEnum.ComboBox, CellTypeEnum.ComboBox, CellTypeEnum.ComboBox, _
                                        CellTypeEnum.ComboBox, CellTypeEnum.ComboBox, CellTypeEnum.TextBox, CellTypeEnum.TextBox, CellTypeEnum.ComboBox, _
                                        CellTypeEnum.TextBox, CellTypeEnum.TextBox, CellTypeEnum.TextBox, CellTypeEnum.TextBox, CellTypeEnum.TextBox, _
                                        CellTypeEnum.TextBox} 'COLS.max个元素，用于设置每列的数据类型

    ''' <summary>
    ''' Reused as the result buffer of GetLatestBalance, which clears it before each query.
    ''' </summary>
    Dim m_Table As New DataTable
    Dim m_InitOver As Boolean = False
    ''' <summary>
    ''' Rebuilds the grid from scratch. NewFile discards any entered rows, and then headers, cell
    ''' types, combo sources, saved column widths and form size are applied, and the 500 rows
    ''' (header row 0 included) are numbered.
    ''' </summary>
    Private Sub FillGridHeaderByDataTable()
        Grid1.NewFile()

        ' Sorting stays off while the layout is built and is switched on near the end.
        Grid1.AllowUserSort = False

        Grid1.DisplayFocusRect = False
        Grid1.ExtendLastCol = True
        Grid1.DisplayRowArrow = True
        Grid1.BoldFixedCell = False
        Grid1.SortIndicatorStyle = SortIndicatorStyleEnum.Triangle
        Grid1.Cols = COLS.max

        ' nCol only advances for visible columns, while the rest of the form addresses cells by
        ' COLS value. The two match only while every column is visible, as all are now.
        Dim nCol As Integer = 0
        For nIndex = 0 To COLS.记录时间
            If m_COLS_NAME(nIndex, COLS_PROP.Visible) = "1" Then
                Grid1.Cell(0, nCol).Text = m_COLS_NAME(nIndex, COLS_PROP.Name)
                Grid1.Column(nCol).CellType = m_ColsType(nIndex)
                nCol = nCol + 1
            End If
        Next

        ' Bound after the cell types are set, since the lists belong to the ComboBox columns.
        SetGridDataSource()

        ' Widths come from user settings saved on close. 记录日期 and 记录时间 have no setting and keep
        ' the grid's default width.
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

        Me.Height = My.Settings.FORM_FINAN_RECORD_HEIGHT
        Me.Width = My.Settings.FORM_FINAN_RECORD_WIDTH

        ' These cells are written by code: 余额 and the record date and time on save, and 序号 by
        ' UpdateItemSN.
        Grid1.Column(COLS.余额).Locked = True
        Grid1.Column(COLS.记录日期).Locked = True
        Grid1.Column(COLS.记录时间).Locked = True

        Grid1.AllowUserSort = True

        Grid1.Locked = False
        Grid1.Column(COLS.序号).Locked = True
        ' Fixed row count. Rows the user leaves with an empty 日期 are skipped by validation and
        ' saving.
        Grid1.Rows = 500

        UpdateItemSN()

        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Recent-value lists behind the ComboBox columns. They are loaded on Load, extended by
    ''' SaveRecentList and written back on close.
    ''' </summary>
    Dim gridItemRecords_收支类别 As New AutoCompleteStringCollection()
    Dim gridItemRecords_机种 As New AutoCompleteStringCollection()
    Dim gridItemRecords_交易方 As New AutoCompleteStringCollection()
    Dim gridItemRecords_业务类型 As New AutoCompleteStringCollection()
    Dim gridItemRecords_单据类型 As New AutoCompleteStringCollection()

    ''' <summary>
    ''' Holds category and subcategory pairs. gridItemRecords_收支子类别 is refilled from it for the
    ''' current row's category when a subcategory cell is entered.
    ''' </summary>
    Dim gridSubList_收支类别 As New ArrayList()
    Dim gridItemRecords_收支子类别 As New AutoCompleteStringCollection()
    ''' <summary>
    ''' Binds each ComboBox column to its recent-value collection. DataSource is set to Nothing
    ''' before being reassigned, and the method runs again after the collections change
    ''' (SaveRecentList, Grid1_RowColChange), so each call rebinds even when the same collection
    ''' object is passed.
    ''' </summary>
    Private Sub SetGridDataSource()
        With Grid1.ComboBox(COLS.收支类别)
            .DataSource = Nothing
            .DataSource = gridItemRecords_收支类别
            .Locked = False
            .AutoComplete = True
        End With
        ' The subcategory collection is Nothing right after Load, so this column has no list until
        ' Grid1_RowColChange builds one for a row's category.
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

        '交易方
        With Grid1.ComboBox(COLS.交易方)
            .DataSource = Nothing
            .DataSource = gridItemRecords_交易方
            .Locked = False
            .AutoComplete = True
        End With

        '业务类型
        With Grid1.ComboBox(COLS.业务类型)
            .DataSource = Nothing
            .DataSource = gridItemRecords_业务类型
            .Locked = False
            .AutoComplete = True
        End With

        '单据类型
        With Grid1.ComboBox(COLS.单据类型)
            .DataSource = Nothing
            .DataSource = gridItemRecords_单据类型
            .Locked = False
            .AutoComplete = True
        End With
    End Sub

    ''' <summary>
    ''' Persists layout first: 17 column widths and the form size, written with My.Settings.Save. It
    ''' then persists the recent-value lists through CGirdInfo, so the next Load can restore both.
    ''' </summary>
    Private Sub Form_FinancialRecords_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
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
    ''' Recent lists are loaded before FillGridHeaderByDataTable because that call binds them to the
    ''' combo columns.
    ''' </summary>
    Private Sub Form_FinancialRecords_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        CGirdInfo.LoadRecentList("财务_收支类别", gridItemRecords_收支类别)
        CGirdInfo.LoadRecentList("财务_机种", gridItemRecords_机种)
        CGirdInfo.LoadRecentList("财务_交易方", gridItemRecords_交易方)
        CGirdInfo.LoadRecentList("财务_业务类型", gridItemRecords_业务类型)
        CGirdInfo.LoadRecentList("财务_单据类型", gridItemRecords_单据类型)

        CGirdInfo.LoadRecentSubList("财务_收支类别", gridSubList_收支类别)
        ' Starts with no subcategory list; one is built per category when a subcategory cell is
        ' entered.
        gridItemRecords_收支子类别 = Nothing

        FillGridHeaderByDataTable()
    End Sub
    ''' <summary>
    ''' Inserts rows at the selection and renumbers 序号 so the shown numbers stay consecutive.
    ''' </summary>
    Private Sub ToolStripButton1_Click(sender As Object, e As System.EventArgs) Handles ToolStripButton1.Click
        Grid1.Selection.InsertRows()
        UpdateItemSN()
    End Sub

    ''' <summary>
    ''' Deletes the selected rows and renumbers 序号 so no gap is left.
    ''' </summary>
    Private Sub ToolStripButton2_Click(sender As Object, e As System.EventArgs) Handles ToolStripButton2.Click
        Grid1.Selection.DeleteByRow()
        UpdateItemSN()
    End Sub
    ''' <summary>
    ''' Starts a fresh entry sheet; the rebuild discards everything typed but not saved.
    ''' </summary>
    Private Sub 新建NToolStripButton_Click(sender As Object, e As System.EventArgs) Handles 新建NToolStripButton.Click
        FillGridHeaderByDataTable()

    End Sub

    ''' <summary>
    ''' Save runs in a fixed order. It validates (which marks rows green), reads the stored balance,
    ''' fills running balances and timestamps into the marked rows, inserts them, and then records
    ''' their values in the recent lists. Any invalid row stops the whole save before the database
    ''' is touched.
    ''' </summary>
    Private Sub 保存SToolStripButton_Click(sender As Object, e As System.EventArgs) Handles 保存SToolStripButton.Click
        If CheckAllRowValid() = False Then
            MsgBox("输入信息存在错误!")
            Exit Sub
        End If

        ' Balance of the newest stored record, or 0 when the table has no rows.
        Dim rBlance = 0.0#
        If GetLatestBalance(rBlance) = False Then
            MsgBox("查询余额失败!")
            Exit Sub
        End If

        '重新计算余额
        Dim rIncome = 0.0#
        Dim rExpenses = 0.0#
        ' Running balance in grid order. Example: a stored balance of 1000 and a row with 收入 200
        ' and 支出 0 gives 1200, and a next row with 收入 0 and 支出 50 gives 1150. The conversions
        ' succeed because validation has written "0" into the absent one of the two amounts.
        For nIndex = 1 To Grid1.Rows - 1
            If Grid1.Cell(nIndex, COLS.序号).BackColor = Color.Green Then
                rIncome = CType(Grid1.Cell(nIndex, COLS.收入).Text, Double)
                rExpenses = CType(Grid1.Cell(nIndex, COLS.支出).Text, Double)

                rBlance = rBlance + rIncome
                rBlance = rBlance - rExpenses

                Grid1.Cell(nIndex, COLS.余额).Text = rBlance
            End If
        Next

        ' Taken once, so every row in the batch gets the same record date and time.
        Dim nowDateTime As Date = Now
        '更新记录日期和时间.
        For nIndex = 1 To Grid1.Rows - 1
            If Grid1.Cell(nIndex, COLS.序号).BackColor = Color.Green Then
                Grid1.Cell(nIndex, COLS.记录日期).Text = nowDateTime.ToString("yyyy-MM-dd")
                Grid1.Cell(nIndex, COLS.记录时间).Text = nowDateTime.ToString("HH:mm:ss")
            End If
        Next

        If SaveFinancialRecordItems() = True Then
            MsgBox("保存成功!")
        Else
            MsgBox("保存失败!")
        End If

        ' Runs whether or not the insert succeeded.
        SaveRecentList()
    End Sub

    ''' <summary>
    ''' Adds each row's combo values to their recent lists, and adds category and subcategory pairs
    ''' only when both are filled. It then rebinds the combos. It reads every grid row, not just the
    ''' saved ones, and always returns True.
    ''' </summary>
    Private Function SaveRecentList() As Boolean
        For nIndex = 1 To Grid1.Rows - 1
            CGirdInfo.AddToRecentList(Grid1.Cell(nIndex, COLS.机种).Text, gridItemRecords_机种)
            CGirdInfo.AddToRecentList(Grid1.Cell(nIndex, COLS.交易方).Text, gridItemRecords_交易方)
            CGirdInfo.AddToRecentList(Grid1.Cell(nIndex, COLS.业务类型).Text, gridItemRecords_业务类型)
            CGirdInfo.AddToRecentList(Grid1.Cell(nIndex, COLS.单据类型).Text, gridItemRecords_单据类型)

            CGirdInfo.AddToRecentList(Grid1.Cell(nIndex, COLS.收支类别).Text, gridItemRecords_收支类别)

            If (Grid1.Cell(nIndex, COLS.收支类别).Text.Length > 0 AndAlso
            Grid1.Cell(nIndex, COLS.收支子类别).Text.Length > 0) Then
                CGirdInfo.AddToRecentSubList("财务_收支类别",
                                   Grid1.Cell(nIndex, COLS.收支类别).Text,
                                   Grid1.Cell(nIndex, COLS.收支子类别).Text,
                                   gridSubList_收支类别)
            End If
        Next

        SetGridDataSource()
        Return True
    End Function

    ''' <summary>
    ''' Checks one row and paints each checked cell red or green. Checking continues after a failure
    ''' so every bad cell is marked, and any failure makes the result False. 余额, 序号 and the three 备注
    ''' columns are not checked.
    ''' </summary>
    Private Function CheckRowValid(ByVal rowIndex As Integer) As Boolean
        Dim bReturn = True

        If Grid1.Cell(rowIndex, COLS.日期).Text.Length = 0 Then
            Grid1.Cell(rowIndex, COLS.日期).BackColor = Color.Red
            bReturn = False
        Else
            Grid1.Cell(rowIndex, COLS.日期).BackColor = Color.Green
        End If

        ' Exactly one of 收入 and 支出 must hold a non-zero number. Empty text and the exact text "0"
        ' count as absent; any other text, including "0.00", goes to isDoubleValue.
        Dim strInCome As String = Grid1.Cell(rowIndex, COLS.收入).Text
        Dim strExpenses As String = Grid1.Cell(rowIndex, COLS.支出).Text

        Dim bIncomeValid As Boolean = False
        Dim bExpensesValid As Boolean = False

        If strInCome.Length > 0 AndAlso strInCome <> "0" Then
            bIncomeValid = isDoubleValue(strInCome)
            If bIncomeValid = False Then
                Grid1.Cell(rowIndex, COLS.收入).BackColor = Color.Red
                bReturn = False
            Else
                Grid1.Cell(rowIndex, COLS.收入).BackColor = Color.Green
            End If
        End If

        If strExpenses.Length > 0 AndAlso strExpenses <> "0" Then
            bExpensesValid = isDoubleValue(strExpenses)
            If bExpensesValid = False Then
                Grid1.Cell(rowIndex, COLS.支出).BackColor = Color.Red
                bReturn = False
            Else
                Grid1.Cell(rowIndex, COLS.支出).BackColor = Color.Green
            End If
        End If

        ' Cases: 收入 "200" with 支出 "" gives True/False and passes, and 支出 is set to "0". "200" with
        ' "50" gives True/True and fails, and "" with "" gives False/False and fails. "abc" with
        ' "50" also reaches Else, but bReturn is already False and 收入 stays red because its text
        ' is neither empty nor "0".
        If (bIncomeValid = True AndAlso bExpensesValid = True) OrElse (bIncomeValid = False AndAlso bExpensesValid = False) Then
            '两个为true 或者两个为false
            Grid1.Cell(rowIndex, COLS.收入).BackColor = Color.Red
            Grid1.Cell(rowIndex, COLS.支出).BackColor = Color.Red
            bReturn = False
        Else
            ' Writing "0" back is what lets the save handler convert both amounts to Double.
            If strInCome.Length = 0 OrElse strInCome = "0" Then
                Grid1.Cell(rowIndex, COLS.收入).Text = "0"
                Grid1.Cell(rowIndex, COLS.收入).BackColor = Color.Green
            End If
            If strExpenses.Length = 0 OrElse strExpenses = "0" Then
                Grid1.Cell(rowIndex, COLS.支出).Text = "0"
                Grid1.Cell(rowIndex, COLS.支出).BackColor = Color.Green
            End If
        End If

        If Grid1.Cell(rowIndex, COLS.收支类别).Text.Length = 0 Then
            Grid1.Cell(rowIndex, COLS.收支类别).BackColor = Color.Red
            bReturn = False
        Else
            Grid1.Cell(rowIndex, COLS.收支类别).BackColor = Color.Green
        End If

        If Grid1.Cell(rowIndex, COLS.收支子类别).Text.Length = 0 Then
            Grid1.Cell(rowIndex, COLS.收支子类别).BackColor = Color.Red
            bReturn = False
        Else
            Grid1.Cell(rowIndex, COLS.收支子类别).BackColor = Color.Green
        End If

        If Grid1.Cell(rowIndex, COLS.机种).Text.Length = 0 Then
            Grid1.Cell(rowIndex, COLS.机种).BackColor = Color.Red
            bReturn = False
        Else
            Grid1.Cell(rowIndex, COLS.机种).BackColor = Color.Green
        End If

        If Grid1.Cell(rowIndex, COLS.交易方).Text.Length = 0 Then
            Grid1.Cell(rowIndex, COLS.交易方).BackColor = Color.Red
            bReturn = False
        Else
            Grid1.Cell(rowIndex, COLS.交易方).BackColor = Color.Green
        End If

        If Grid1.Cell(rowIndex, COLS.业务类型).Text.Length = 0 Then
            Grid1.Cell(rowIndex, COLS.业务类型).BackColor = Color.Red
            bReturn = False
        Else
            Grid1.Cell(rowIndex, COLS.业务类型).BackColor = Color.Green
        End If

        If Grid1.Cell(rowIndex, COLS.事由).Text.Length = 0 Then
            Grid1.Cell(rowIndex, COLS.事由).BackColor = Color.Red
            bReturn = False
        Else
            Grid1.Cell(rowIndex, COLS.事由).BackColor = Color.Green
        End If

        If Grid1.Cell(rowIndex, COLS.经手人).Text.Length = 0 Then
            Grid1.Cell(rowIndex, COLS.经手人).BackColor = Color.Red
            bReturn = False
        Else
            Grid1.Cell(rowIndex, COLS.经手人).BackColor = Color.Green
        End If

        If Grid1.Cell(rowIndex, COLS.单据类型).Text.Length = 0 Then
            Grid1.Cell(rowIndex, COLS.单据类型).BackColor = Color.Red
            bReturn = False
        Else
            Grid1.Cell(rowIndex, COLS.单据类型).BackColor = Color.Green
        End If

        If Grid1.Cell(rowIndex, COLS.单据编号).Text.Length = 0 Then
            Grid1.Cell(rowIndex, COLS.单据编号).BackColor = Color.Red
            bReturn = False
        Else
            Grid1.Cell(rowIndex, COLS.单据编号).BackColor = Color.Green
        End If

        Return bReturn
    End Function
    ''' <summary>
    ''' Validates every row whose 日期 is filled and marks each valid row by painting its 序号 cell
    ''' green. Rows with an empty 日期 are treated as blank and skipped. Returns False if any filled
    ''' row fails or if no row is filled.
    ''' </summary>
    Private Function CheckAllRowValid() As Boolean
        Dim bReturn = True

        ' All colors are reset first, so green marks from an earlier save attempt cannot select
        ' rows that no longer pass.
        For nRow = 1 To Grid1.Rows - 1
            For nCol = 0 To Grid1.Cols - 1
                Grid1.Cell(nRow, nCol).BackColor = Color.White
            Next
        Next

        Dim bEmpty = True
        For nIndex = 1 To Grid1.Rows - 1
            If Grid1.Cell(nIndex, COLS.日期).Text.Length > 0 Then
                bEmpty = False
                If CheckRowValid(nIndex) = False Then
                    bReturn = False
                Else
                    Grid1.Cell(nIndex, COLS.序号).BackColor = Color.Green
                End If
            End If
        Next

        If bEmpty = True Then
            bReturn = False
            MsgBox("列表为空！")
        End If

        Return bReturn
    End Function
    ''' <summary>
    ''' Builds one INSERT from the Insert-flagged names plus 操作人, with one value tuple per green
    ''' row. With the current flags the column list has 18 names from m_COLS_NAME plus 操作人, so each
    ''' tuple holds 19 quoted values.
    ''' </summary>
    Private Function SaveFinancialRecordItems() As Boolean
        Dim bReturn = True

        Dim strSQLHeader = "INSERT INTO `" & cst_TABLE_NAME & "` "
        Dim strFields = ""
        Dim strValues As String
        Dim strRows As String = ""
        'strFields写入列名
        For nIndex = 0 To COLS.记录时间
            If m_COLS_NAME(nIndex, COLS_PROP.Insert) = "1" Then
                If strFields.Length > 0 Then
                    strFields = strFields & ","
                End If
                strFields = strFields & "`" & m_COLS_NAME(nIndex, COLS_PROP.Name) & "`"
            End If
        Next

        '写入数据库的时候， 加入操作人
        strFields = strFields & ",`操作人`"


        For nRow = 1 To Grid1.Rows - 1
            If Grid1.Cell(nRow, COLS.序号).BackColor = Color.Green Then
                strValues = ""
                For nCol = 0 To COLS.记录时间
                    If m_COLS_NAME(nCol, COLS_PROP.Insert) = "1" Then
                        If strValues.Length > 0 Then
                            strValues = strValues & ","
                        End If

                        ' Checkbox columns would be stored as '1' or '0'. Every other value,
                        ' numbers and dates included, is sent as quoted text escaped with
                        ' MySqlHelper.EscapeString.
                        If Grid1.Column(nCol).CellType = CellTypeEnum.CheckBox Then
                            If Grid1.Cell(nRow, nCol).BooleanValue = True Then
                                strValues = strValues & "'1'"
                            Else
                                strValues = strValues & "'0'"
                            End If

                        Else
                            strValues = strValues & "'" & MySqlHelper.EscapeString(Grid1.Cell(nRow, nCol).Text) & "'"
                        End If

                    End If
                Next

                '"Current_UserName()" from mdl_SQLAccessManage.vb
                strValues = strValues & ",'" & MySqlHelper.EscapeString(Current_UserName) & "'"

                If strRows.Length > 0 Then
                    strRows = strRows & ","
                End If
                strRows = strRows & "(" & strValues & ")"
            End If
        Next

        ' All rows go in one multi-row INSERT, so a failed save stores none of them.
        If strRows.Length > 0 Then
            ' With no green row, no command is sent and the result stays True.
            If SQL_ExeCommand(RIGHTS.ManageFinancilaRecords, strSQLHeader & "(" & strFields & ") values" & strRows) = False Then
                bReturn = False
            End If
        End If

        Return bReturn
    End Function
    ''' <summary>
    ''' Writes the grid row position (1, 2, 3 and so on) into 序号. It is a display number only and is
    ''' not inserted.
    ''' </summary>
    Private Sub UpdateItemSN()
        For nIndex = 1 To Grid1.Rows - 1
            Grid1.Cell(nIndex, COLS.序号).Text = nIndex
        Next
    End Sub

    ''' <summary>
    ''' A row's subcategory depends on its category, so changing 收支类别 clears 收支子类别 in the same row.
    ''' </summary>
    Private Sub Grid1_CellChange(ByVal Sender As Object, ByVal e As FlexCell.Grid.CellChangeEventArgs) Handles Grid1.CellChange
        If e.Row > 0 AndAlso e.Col = COLS.收支类别 Then
            Grid1.Cell(e.Row, COLS.收支子类别).Text = ""
        End If
    End Sub
    ''' <summary>
    ''' Entering the subcategory cell of a row whose category is set rebuilds gridItemRecords_收支子类别
    ''' from gridSubList_收支类别 for that category. It then rebinds the combos, so the dropdown follows
    ''' the row's category.
    ''' </summary>
    Private Sub Grid1_RowColChange(ByVal Sender As Object, ByVal e As FlexCell.Grid.RowColChangeEventArgs) Handles Grid1.RowColChange

        If e.Row > 0 AndAlso e.Col = COLS.收支子类别 Then
            If Grid1.Cell(e.Row, COLS.收支类别).Text.Length > 0 Then
                CGirdInfo.GetRecentSubList("财务_收支类别", Grid1.Cell(e.Row, COLS.收支类别).Text, gridSubList_收支类别, gridItemRecords_收支子类别)
                SetGridDataSource()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads 余额 from the record with the greatest stored 序号, which is the newest row. Returns True
    ''' whenever the query runs. On an empty table Rows(0) throws, the exception is caught and
    ''' rBalance keeps 0, so the first save starts the running balance at 0.
    ''' </summary>
    Private Function GetLatestBalance(ByRef rBalance As Double) As Boolean
        Dim bReturn = False

        Dim strSQL = "SELECT `" & m_COLS_NAME(COLS.余额, COLS_PROP.Name) & "` FROM `" & cst_TABLE_NAME & "` WHERE `" & m_COLS_NAME(COLS.序号, COLS_PROP.Name) & _
            "`= (SELECT max(`" & m_COLS_NAME(COLS.序号, COLS_PROP.Name) & "`) FROM `" & cst_TABLE_NAME & "`)"

        rBalance = 0.0#

        ' m_Table keeps the previous query's result, so its rows and columns are cleared before
        ' SQL_Query fills it.
        m_Table.Rows.Clear()
        m_Table.Columns.Clear()
        If SQL_Query(RIGHTS.ManageFinancilaRecords, strSQL, m_Table) = True Then
            Try
                rBalance = m_Table.Rows(0)(0)
            Catch ex As Exception

            End Try
            bReturn = True
        End If

        Return bReturn
    End Function
End Class
