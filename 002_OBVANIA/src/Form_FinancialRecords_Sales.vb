' Lets the user enter sales income and expense rows in a FlexCell grid, check them, give each a
' running balance and insert them into a MySQL table. On load the recent-value lists are read
' first and then the grid is built, because the grid binds its combo columns to those lists.
' Saving runs in a fixed order: validate, read the last stored balance, fill in balances and
' timestamps, insert, then update the recent lists. A green back colour on a row's 序号 cell is the
' shared marker that tells each later step which rows to process. On close, column widths, form
' size and the recent lists are written back.
Imports FlexCell
Public Class Form_FinancialRecords_Sales
    ''' <summary>
    ''' Indexes the second dimension of m_COLS_NAME: the column name, a "1"/"0" flag for including
    ''' it in the INSERT, and a "1"/"0" flag for showing it in the grid.
    ''' </summary>
    Enum COLS_PROP
        Name = 0
        Insert = 1
        Visible = 2
    End Enum
    ''' <summary>
    ''' One value per column, in the order used by the grid, by the rows of m_COLS_NAME and by
    ''' m_ColsType, so all three must be changed together.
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
        ''' <summary>
        ''' Must stay last: its value (19) is used as the column count, both for Grid1.Cols and as
        ''' the bound of every loop over the columns.
        ''' </summary>
        max
    End Enum

    ''' <summary>
    ''' Used both as the INSERT target and in the latest-balance query, so the two always refer to
    ''' the same table.
    ''' </summary>
    Public Shared cst_TABLE_NAME As String = "收支明细表_销售"
    ''' <summary>
    ''' Rows follow COLS order. 序号 has an Insert flag of "0", so the grid's row number is never
    ''' written; the stored 序号 is only read back, as a max, in GetLatestBalance. The header loop
    ''' packs visible columns into consecutive grid columns, but the rest of the form addresses grid
    ''' columns by COLS value, so the two line up only while every Visible flag is "1".
    ''' </summary>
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
    ''' Reused by GetLatestBalance and emptied before each query.
    ''' </summary>
    Private m_Table As New DataTable
    Private m_InitOver As Boolean = False
    ''' <summary>
    ''' Cell type per column in COLS order. The ComboBoxCell entries (收支类别, 收支子类别, 机种, 交易方, 业务类型,
    ''' 单据类型) are the columns that SetGridDataSource binds to lists.
    ''' </summary>
    Private m_ColsType() As CellTypeEnum = _
            {CellTypeEnum.GeneralCell, CellTypeEnum.CalendarCell, CellTypeEnum.GeneralCell, _
             CellTypeEnum.GeneralCell, CellTypeEnum.GeneralCell, CellTypeEnum.ComboBoxCell, _
             CellTypeEnum.ComboBoxCell, CellTypeEnum.ComboBoxCell, CellTypeEnum.ComboBoxCell, _
             CellTypeEnum.ComboBoxCell, CellTypeEnum.GeneralCell, CellTypeEnum.GeneralCell, _
             CellTypeEnum.ComboBoxCell, CellTypeEnum.GeneralCell, CellTypeEnum.GeneralCell, _
             CellTypeEnum.GeneralCell, CellTypeEnum.GeneralCell, CellTypeEnum.GeneralCell, _
             CellTypeEnum.GeneralCell}
    ''' <summary>
    ''' Recent-value lists: filled in Load, extended in SaveRecentList, persisted in FormClosing,
    ''' and bound as combo data sources.
    ''' </summary>
    Private gridItemRecords_收支类别 As New AutoCompleteStringCollection
    Private gridItemRecords_机种 As New AutoCompleteStringCollection
    Private gridItemRecords_交易方 As New AutoCompleteStringCollection
    Private gridItemRecords_业务类型 As New AutoCompleteStringCollection
    Private gridItemRecords_单据类型 As New AutoCompleteStringCollection
    ''' <summary>
    ''' Holds category-to-subcategory pairs. GetRecentSubList reads it to fill gridItemRecords_收支子类别
    ''' for one category.
    ''' </summary>
    Private gridSubList_收支类别 As New ArrayList
    Private gridItemRecords_收支子类别 As New AutoCompleteStringCollection

    ''' <summary>
    ''' Rebuilds the grid from scratch: NewFile discards every row, so the New button, which also
    ''' calls this, throws away unsaved input.
    ''' </summary>
    Private Sub FillGridHeaderByDataTable()

        Grid1.NewFile()

        Grid1.AllowUserSort = False
        Grid1.DisplayFocusRect = False
        Grid1.ExtendLastCol = True
        Grid1.DisplayRowArrow = True
        Grid1.BoldFixedCell = False
        Grid1.SortIndicatorStyle = FlexCell.SortIndicatorStyleEnum.Arrow

        ' Row 0 holds the header texts, and data rows start at 1 in every loop of this form.
        Grid1.Cols = COLS.max

        Dim nColCounter As Integer = 0

        For i As Integer = 0 To CInt(COLS.max) - 1
            If m_COLS_NAME(i, COLS_PROP.Visible) = "1" Then

                Grid1.Cell(0, nColCounter).Text = m_COLS_NAME(i, COLS_PROP.Name)
                Grid1.Column(nColCounter).CellType = m_ColsType(i)
                nColCounter += 1
            End If
        Next
        ' Must follow the cell-type loop, because the grid's combo controls belong to the columns
        ' that have just been made ComboBoxCell.
        SetGridDataSource()

        ' Only the first 17 columns have stored widths. The two record-time columns are neither
        ' restored nor saved.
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
        ' These columns are filled by the save button, not typed in.
        Grid1.Column(COLS.余额).Locked = True
        Grid1.Column(COLS.记录日期).Locked = True
        Grid1.Column(COLS.记录时间).Locked = True
        Grid1.AllowUserSort = True
        Grid1.Locked = False
        Grid1.Column(COLS.序号).Locked = True
        ' A fixed 500 rows. Later loops scan all of them and treat only rows with a date as
        ' entered.
        Grid1.Rows = 500
        UpdateItemSN()
        ' Lets the form process pending messages, such as repaints, before the handler returns.
        Application.DoEvents()


    End Sub

    ''' <summary>
    ''' Clears and then reassigns each combo's DataSource so it rebinds to the list's current
    ''' contents. It is called again after SaveRecentList and RowColChange change those lists.
    ''' </summary>
    Private Sub SetGridDataSource()
        Dim Combo1 As ComboBox
        Combo1 = Grid1.ComboBox(COLS.收支类别)
        Combo1.DataSource = Nothing
        Combo1.DataSource = gridItemRecords_收支类别
        Combo1.Locked = False
        Combo1.AutoComplete = True
        Combo1 = Nothing

        Combo1 = Grid1.ComboBox(COLS.收支子类别)
        Combo1.DataSource = Nothing
        Combo1.DataSource = gridItemRecords_收支子类别
        Combo1.Locked = False
        Combo1.AutoComplete = True
        Combo1 = Nothing

        Combo1 = Grid1.ComboBox(COLS.机种)
        Combo1.DataSource = Nothing
        Combo1.DataSource = gridItemRecords_机种
        Combo1.Locked = False
        Combo1.AutoComplete = True
        Combo1 = Nothing

        Combo1 = Grid1.ComboBox(COLS.交易方)
        Combo1.DataSource = Nothing
        Combo1.DataSource = gridItemRecords_交易方
        Combo1.Locked = False
        Combo1.AutoComplete = True
        Combo1 = Nothing

        Combo1 = Grid1.ComboBox(COLS.业务类型)
        Combo1.DataSource = Nothing
        Combo1.DataSource = gridItemRecords_业务类型
        Combo1.Locked = False
        Combo1.AutoComplete = True
        Combo1 = Nothing

        Combo1 = Grid1.ComboBox(COLS.单据类型)
        Combo1.DataSource = Nothing
        Combo1.DataSource = gridItemRecords_单据类型
        Combo1.Locked = False
        Combo1.AutoComplete = True
        Combo1 = Nothing
    End Sub
    ''' <summary>
    ''' Persists the layout through My.Settings.Save, then writes the recent lists back through
    ''' CGirdInfo. The sub-list is saved without the key that Load passes when reading it.
    ''' </summary>
    Private Sub Form_FinancialRecords_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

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
        CGirdInfo.SaveRecentSubList(gridSubList_收支类别)

    End Sub

    ''' <summary>
    ''' The lists must be loaded before FillGridHeaderByDataTable, because that method binds them to
    ''' the combo columns.
    ''' </summary>
    Private Sub Form_FinancialRecords_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        CGirdInfo.LoadRecentList("财务_收支类别_销售", gridItemRecords_收支类别)
        CGirdInfo.LoadRecentList("财务_机种_销售", gridItemRecords_机种)
        CGirdInfo.LoadRecentList("财务_交易方_销售", gridItemRecords_交易方)
        CGirdInfo.LoadRecentList("财务_业务类型_销售", gridItemRecords_业务类型)
        CGirdInfo.LoadRecentList("财务_单据类型_销售", gridItemRecords_单据类型)
        CGirdInfo.LoadRecentSubList("财务_收支类别_销售", gridSubList_收支类别)
        ' The subcategory combo therefore starts unbound. It gets its items only when RowColChange
        ' asks GetRecentSubList for a row's category.
        gridItemRecords_收支子类别 = Nothing
        FillGridHeaderByDataTable()
    End Sub

    ''' <summary>
    ''' After rows are inserted at the selection, UpdateItemSN renumbers every row so that 序号
    ''' matches the row position again.
    ''' </summary>
    Private Sub ToolStripButton1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
        Grid1.Selection.InsertRows()
        UpdateItemSN()
    End Sub

    Private Sub ToolStripButton2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton2.Click
        Grid1.Selection.DeleteByRow()
        UpdateItemSN()
    End Sub

    ''' <summary>
    ''' Rebuilding the grid gives an empty 500-row sheet with restored widths.
    ''' </summary>
    Private Sub 新建NToolStripButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 新建NToolStripButton.Click
        FillGridHeaderByDataTable()
    End Sub

    Private Sub 保存SToolStripButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 保存SToolStripButton.Click
        ' Validation marks each valid entered row by colouring its 序号 cell green. The balance,
        ' timestamp and insert steps below act only on those rows.
        If Not CheckAllRowValid() Then
            MsgBox("输入信息存在错误!")
            Exit Sub
        End If
        Dim Balance As Double = 0
        ' The starting balance is the one stored on the newest table row, or 0 when that query
        ' returns nothing usable.
        If Not GetLatestBalance(Balance) Then
            MsgBox("查询余额失败!")
            Exit Sub
        End If

        Dim inDetail As Double = 0
        Dim outDetail As Double = 0
        ' Balances run top to bottom over the marked rows. Example: a stored balance of 1000, then
        ' a row with 收入 200 and 支出 0, gives 1200; a next row with 收入 0 and 支出 50 gives 1150.
        For i As Integer = 1 To Grid1.Rows - 1
            If (Grid1.Cell(i, COLS.序号).BackColor = Color.Green) Then
                ' CDbl cannot fail here, because validation wrote "0" into an empty amount cell
                ' and accepted only numeric text in the other.
                inDetail = CDbl(Grid1.Cell(i, COLS.收入).Text)
                outDetail = CDbl(Grid1.Cell(i, COLS.支出).Text)
                Balance = Balance + inDetail
                Balance = Balance - outDetail
                Grid1.Cell(i, COLS.余额).Text = Balance
            End If
        Next

        ' One timestamp is taken for the whole batch, so every row saved together shares the same
        ' record date and time.
        Dim d As DateTime = Now
        For i As Integer = 1 To Grid1.Rows - 1
            If (Grid1.Cell(i, COLS.序号).BackColor = Color.Green) Then
                Grid1.Cell(i, COLS.记录日期).Text = d.ToString("yyyy-MM-dd")
                Grid1.Cell(i, COLS.记录时间).Text = d.ToString("HH:mm:ss")
            End If
        Next
        If SaveFinancialRecordItems() Then
            MsgBox("保存成功!")
        Else
            MsgBox("保存失败!")
        End If
        ' Runs whether or not the insert succeeded, so the lists gain values even from a failed
        ' save.
        SaveRecentList()
    End Sub
    ''' <summary>
    ''' Merges each row's combo values into the recent lists. A subcategory pair is added only when
    ''' both the category and the subcategory are non-empty. The combos are then rebound. It always
    ''' returns True.
    ''' </summary>
    Private Function SaveRecentList() As Boolean
        For i As Integer = 1 To Grid1.Rows - 1
            CGirdInfo.AddToRecentList(Grid1.Cell(i, COLS.机种).Text, gridItemRecords_机种)
            CGirdInfo.AddToRecentList(Grid1.Cell(i, COLS.交易方).Text, gridItemRecords_交易方)
            CGirdInfo.AddToRecentList(Grid1.Cell(i, COLS.业务类型).Text, gridItemRecords_业务类型)
            CGirdInfo.AddToRecentList(Grid1.Cell(i, COLS.单据类型).Text, gridItemRecords_单据类型)
            CGirdInfo.AddToRecentList(Grid1.Cell(i, COLS.收支类别).Text, gridItemRecords_收支类别)
            If Grid1.Cell(i, COLS.收支类别).Text.Length > 0 AndAlso Grid1.Cell(i, COLS.收支子类别).Text.Length > 0 Then
                CGirdInfo.AddToRecentSubList("财务_收支类别_销售", _
                    Grid1.Cell(i, COLS.收支类别).Text, _
                    Grid1.Cell(i, COLS.收支子类别).Text, _
                    gridSubList_收支类别)
            End If
        Next
        SetGridDataSource()
        Return True
    End Function

    ''' <summary>
    ''' Colours each checked cell red or green and returns False if any rule fails. The date and
    ''' every text field from 收支类别 to 单据编号 are required. Exactly one of 收入 and 支出 must hold a
    ''' number, and the empty side is set to "0". 余额 and the three 备注 columns are not checked.
    ''' </summary>
    Private Function CheckRowValid(ByVal rowIndex As Integer) As Boolean
        Dim bval As Boolean = True
        If (Grid1.Cell(rowIndex, COLS.日期).Text.Length = 0) Then
            Grid1.Cell(rowIndex, COLS.日期).BackColor = Color.Red
            bval = False
        Else
            Grid1.Cell(rowIndex, COLS.日期).BackColor = Color.Green
        End If

        '收入支出
        Dim InputStr As String = Grid1.Cell(rowIndex, COLS.收入).Text
        Dim OutputStr As String = Grid1.Cell(rowIndex, COLS.支出).Text
        Dim bIn As Boolean = False
        Dim bOut As Boolean = False
        ' An empty string or the exact text "0" counts as no amount, so bIn stays False without a
        ' numeric check.
        If (InputStr.Length > 0 AndAlso InputStr <> "0") Then
            bIn = mdl_Common.isDoubleValue(InputStr)
            If (Not bIn) Then
                Grid1.Cell(rowIndex, COLS.收入).BackColor = Color.Red
                bval = False
            Else
                Grid1.Cell(rowIndex, COLS.收入).BackColor = Color.Green
            End If
        End If


        If (OutputStr.Length > 0 AndAlso OutputStr <> "0") Then
            bOut = mdl_Common.isDoubleValue(OutputStr)
            If (Not bOut) Then
                Grid1.Cell(rowIndex, COLS.支出).BackColor = Color.Red
                bval = False
            Else
                Grid1.Cell(rowIndex, COLS.支出).BackColor = Color.Green
            End If
        End If

        ' Rejects a row where both sides have amounts or neither does. Example: 收入 "150" with 支出
        ' "" gives bIn True and bOut False, so it passes and 支出 becomes "0". 收入 "0" with 支出 ""
        ' fails.
        If (bIn = True AndAlso bOut = True) _
        OrElse (bIn = False AndAlso bOut = False) Then
            Grid1.Cell(rowIndex, COLS.收入).BackColor = Color.Red
            Grid1.Cell(rowIndex, COLS.支出).BackColor = Color.Red
            bval = False
        Else
            '填入0
            If bIn = False AndAlso (InputStr.Length = 0 OrElse InputStr = "0") Then
                Grid1.Cell(rowIndex, COLS.收入).Text = "0"
                Grid1.Cell(rowIndex, COLS.收入).BackColor = Color.Green
            End If
            If bOut = False AndAlso (OutputStr.Length = 0 OrElse OutputStr = "0") Then
                Grid1.Cell(rowIndex, COLS.支出).Text = "0"
                Grid1.Cell(rowIndex, COLS.支出).BackColor = Color.Green
            End If
        End If

        If (Grid1.Cell(rowIndex, COLS.收支类别).Text.Length = 0) Then
            Grid1.Cell(rowIndex, COLS.收支类别).BackColor = Color.Red
            bval = False
        Else
            Grid1.Cell(rowIndex, COLS.收支类别).BackColor = Color.Green
        End If
        If (Grid1.Cell(rowIndex, COLS.收支子类别).Text.Length = 0) Then
            Grid1.Cell(rowIndex, COLS.收支子类别).BackColor = Color.Red
            bval = False
        Else
            Grid1.Cell(rowIndex, COLS.收支子类别).BackColor = Color.Green
        End If
        If (Grid1.Cell(rowIndex, COLS.机种).Text.Length = 0) Then
            Grid1.Cell(rowIndex, COLS.机种).BackColor = Color.Red
            bval = False
        Else
            Grid1.Cell(rowIndex, COLS.机种).BackColor = Color.Green
        End If
        If (Grid1.Cell(rowIndex, COLS.交易方).Text.Length = 0) Then
            Grid1.Cell(rowIndex, COLS.交易方).BackColor = Color.Red
            bval = False
        Else
            Grid1.Cell(rowIndex, COLS.交易方).BackColor = Color.Green
        End If
        If (Grid1.Cell(rowIndex, COLS.业务类型).Text.Length = 0) Then
            Grid1.Cell(rowIndex, COLS.业务类型).BackColor = Color.Red
            bval = False
        Else
            Grid1.Cell(rowIndex, COLS.业务类型).BackColor = Color.Green
        End If
        If (Grid1.Cell(rowIndex, COLS.事由).Text.Length = 0) Then
            Grid1.Cell(rowIndex, COLS.事由).BackColor = Color.Red
            bval = False
        Else
            Grid1.Cell(rowIndex, COLS.事由).BackColor = Color.Green
        End If
        If (Grid1.Cell(rowIndex, COLS.经手人).Text.Length = 0) Then
            Grid1.Cell(rowIndex, COLS.经手人).BackColor = Color.Red
            bval = False
        Else
            Grid1.Cell(rowIndex, COLS.经手人).BackColor = Color.Green
        End If
        If (Grid1.Cell(rowIndex, COLS.单据类型).Text.Length = 0) Then
            Grid1.Cell(rowIndex, COLS.单据类型).BackColor = Color.Red
            bval = False
        Else
            Grid1.Cell(rowIndex, COLS.单据类型).BackColor = Color.Green
        End If
        If (Grid1.Cell(rowIndex, COLS.单据编号).Text.Length = 0) Then
            Grid1.Cell(rowIndex, COLS.单据编号).BackColor = Color.Red
            bval = False
        Else
            Grid1.Cell(rowIndex, COLS.单据编号).BackColor = Color.Green
        End If

        Return bval
    End Function

    ''' <summary>
    ''' Resets every cell to white first, so a green marker from an earlier save attempt cannot make
    ''' a row that now fails get saved. A row with an empty date is skipped entirely and is never
    ''' saved, even if its other cells are filled.
    ''' </summary>
    Private Function CheckAllRowValid() As Boolean
        For i As Integer = 1 To Grid1.Rows - 1
            For j As Integer = 0 To Grid1.Cols - 1
                Grid1.Cell(i, j).BackColor = Color.White
            Next
        Next

        Dim bval As Boolean = True
        Dim bEmpty As Boolean = True
        For i As Integer = 1 To Grid1.Rows - 1
            If (Grid1.Cell(i, COLS.日期).Text.Length > 0) Then
                bEmpty = False
                If (CheckRowValid(i) = False) Then
                    bval = False
                Else
                    Grid1.Cell(i, COLS.序号).BackColor = Color.Green
                End If
            End If
        Next
        ' With no dated row at all, the user is told the list is empty and the save stops.
        If (bEmpty) Then
            bval = False
            MsgBox("列表为空！")
        End If
        Return bval
    End Function

    ''' <summary>
    ''' Builds one INSERT with a row of values for each marked row, shaped like: INSERT INTO `table`
    ''' (`日期`,...,`记录时间`,`操作人`) values(...),(...). Returns True when there is nothing to send, and
    ''' False only when SQL_ExeCommand fails.
    ''' </summary>
    Private Function SaveFinancialRecordItems() As Boolean
        Dim bVal As Boolean = True
        Dim sqlPrefix As String = "INSERT INTO `" + cst_TABLE_NAME + "` "
        Dim sqlCalString As String
        Dim sqlCol As String
        Dim sqlRowString As String
        sqlCol = ""
        sqlRowString = ""
        Dim iCol As Integer = 0
        ' The column list comes from the Insert flags, so 序号 is left out, and the value loop below
        ' uses the same flags so that columns and values stay in the same order.
        For iCol = 0 To COLS.max - 1
            If (m_COLS_NAME(iCol, COLS_PROP.Insert) = "1") Then
                If (sqlCol.Length > 0) Then
                    sqlCol = sqlCol + ","
                End If
                sqlCol = sqlCol + "`" + m_COLS_NAME(iCol, COLS_PROP.Name) + "`"
            End If
        Next
        ' An extra column outside m_COLS_NAME records the logged-in user. Its value is appended
        ' last in each row.
        sqlCol = sqlCol + ",`操作人`"

        For i As Integer = 1 To Grid1.Rows - 1
            ' Column 0 is COLS.序号, whose green colour was set by CheckAllRowValid.
            If Grid1.Cell(i, 0).BackColor = Color.Green Then
                sqlCalString = ""
                For j As Integer = 0 To CInt(COLS.max) - 1
                    If (m_COLS_NAME(j, COLS_PROP.Insert) = "1") Then
                        If (sqlCalString.Length > 0) Then
                            sqlCalString = sqlCalString + ","
                        End If
                        If Grid1.Column(j).CellType = CellTypeEnum.CheckBoxCell Then
                            If Grid1.Cell(i, j).BooleanValue Then
                                sqlCalString = sqlCalString + "'1'"
                            Else
                                sqlCalString = sqlCalString + "'0'"
                            End If
                        Else
                            ' Every value goes in as a quoted string escaped with
                            ' MySqlHelper.EscapeString, including amounts and dates. The
                            ' conversion of that text is left to the database.
                            sqlCalString = sqlCalString + "'" + MySql.Data.MySqlClient.MySqlHelper.EscapeString(Grid1.Cell(i, j).Text) + "'"
                        End If
                    End If
                Next
                sqlCalString = sqlCalString + ",'" + MySql.Data.MySqlClient.MySqlHelper.EscapeString(Current_UserName) + "'"

                If (sqlRowString.Length > 0) Then
                    sqlRowString = sqlRowString + ","
                End If
                sqlRowString = sqlRowString + "(" + sqlCalString + ")"

            End If
        Next

        ' All rows are sent as one multi-row INSERT statement, so the batch is applied as a whole.
        If sqlRowString.Length > 0 Then
            If Not SQL_ExeCommand(RIGHTS.R_INPUT2, sqlPrefix + "(" + sqlCol + ") values" + sqlRowString) Then
                bVal = False
            End If
        End If
        Return bVal
    End Function

    ''' <summary>
    ''' A change of category empties that row's subcategory, so a subcategory picked under another
    ''' category cannot stay in place.
    ''' </summary>
    Private Sub Grid1_CellChange(ByVal Sender As Object, ByVal e As FlexCell.Grid.CellChangeEventArgs) Handles Grid1.CellChange
        If e.Row > 0 AndAlso e.Col = COLS.收支类别 Then
            '收支类别改变，清除收支子类
            Grid1.Cell(e.Row, COLS.收支子类别).Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Writes 1 to Rows-1 into the 序号 column. These numbers are only for display, because 序号 is not
    ''' inserted.
    ''' </summary>
    Private Sub UpdateItemSN()
        For i As Integer = 1 To Grid1.Rows - 1
            Grid1.Cell(i, COLS.序号).Text = CStr(i)
        Next
    End Sub

    ''' <summary>
    ''' Entering a subcategory cell loads the subcategories recorded for that row's category into
    ''' gridItemRecords_收支子类别 and rebinds the combos. With an empty category, the previous list
    ''' stays.
    ''' </summary>
    Private Sub Grid1_RowColChange(ByVal Sender As Object, ByVal e As FlexCell.Grid.RowColChangeEventArgs) Handles Grid1.RowColChange
        If e.Row > 0 AndAlso e.Col = COLS.收支子类别 Then
            If Grid1.Cell(e.Row, COLS.收支类别).Text.Length > 0 Then

                CGirdInfo.GetRecentSubList( _
                            "财务_收支类别_销售", _
                            Grid1.Cell(e.Row, COLS.收支类别).Text, _
                        gridSubList_收支类别, gridItemRecords_收支子类别)
                SetGridDataSource()
            End If
        End If
    End Sub

    '获取最新余额
    Private Function GetLatestBalance(ByRef rBalance As Double) As Boolean
        Dim bVal As Boolean = False
        ' Selects 余额 from the row whose 序号 equals the table's largest 序号, so the newest insert is
        ' taken to be the one with the highest 序号.
        Dim sqlstring As String = "SELECT `" + m_COLS_NAME(COLS.余额, COLS_PROP.Name) + _
            "` FROM `" + cst_TABLE_NAME + _
            "` WHERE `" + m_COLS_NAME(COLS.序号, COLS_PROP.Name) + _
            "`= (SELECT max(`" + m_COLS_NAME(COLS.序号, COLS_PROP.Name) + _
            "`) FROM `" + cst_TABLE_NAME + "`)"

        rBalance = 0
        ' Columns are cleared as well as rows, so the query result does not mix with the column
        ' layout left by an earlier call.
        m_Table.Rows.Clear()
        m_Table.Columns.Clear()
        If SQL_Query(RIGHTS.R_INPUT2, sqlstring, m_Table) Then
            Try
                rBalance = CDbl(m_Table.Rows(0).Item(0))
            Catch ex As Exception

            End Try
            bVal = True
        End If
        Return bVal
    End Function
End Class
