' Provides a part-number lookup window over the CPartNumber table. It offers two searches: a quick
' search built from comma-separated keyword boxes and two type checkboxes, and an advanced
' single-condition search built from operator, field and value inputs. Either query fills m_Table,
' which SetDataBinding binds to a FlexCell grid. Clicking a data cell remembers it for deletion
' and can load the part's stored image, while double-clicking copies a row or a cell to the
' clipboard. In edit mode, changed rows are flagged red in column 1, and the save button writes
' every red row back through CPartNumber.UpdateItem. Window size, window position and column
' widths are saved to settings.
Option Explicit On

Imports FlexCell.Grid

Public Class form_QuerySim

    ''' <summary>
    ''' Query result owned by this form; SetDataBinding disposes it and creates a new one before
    ''' every query.
    ''' </summary>
    Private m_Table As New DataTable
    ''' <summary>
    ''' Chooses which builder SetDataBinding runs: True for QueryData_Quick, False for QueryData.
    ''' </summary>
    Private m_QuickMode As Boolean = True
    ''' <summary>
    ''' Table statistics filled by GetTableInformation and shown by ShowCurrSelectInformation; all
    ''' three are zeroed when the lookup fails.
    ''' </summary>
    Private m_TotalCount As Integer = 0
    Private m_MaxIndex As Integer = 0
    Private m_MinIndex As Integer = 0

    ''' <summary>
    ''' Grid cell remembered by the last left click on a data cell, or -1 after any other click;
    ''' bt_Del_Click deletes only when both are at least 1.
    ''' </summary>
    Private m_CurSelItem_Col As Integer = 0
    Private m_CurSelItem_Row As Integer = 0
    ''' <summary>
    ''' Stays False until Load has restored the saved geometry, so the Resize and LocationChanged
    ''' handlers don't overwrite settings with half-restored values.
    ''' </summary>
    Private m_InitOver As Boolean = False

    Private m_Cell_Enable_Edit As Boolean = False   '是否允许编辑单元格

    ''' <summary>
    ''' Used only by btn_SaveChange_Click to write edited rows back.
    ''' </summary>
    Dim m_PartNumber As New CPartNumber

    '-- 根据用户输入的单个查询关键词, 得到SQL LIKE的关键词
    '-- 需要转换为LIKE 的通配符, 增加对通配符的转义
    Public Function GetLikeString(ByVal likestr As String) As String
        Dim ch As Char
        Dim res As String

        res = ""
        For index As Integer = 1 To likestr.Length
            ch = GetChar(likestr, index)
            If ch = "%" Or ch = "_" Or ch = "/" Then
                res = res & "/"
            End If
            res = res + ch
        Next

        Return res
    End Function

    '-- 转义SQL字符串中的引号和反斜杠
    Private Function EscapeSqlValue(ByVal value As String) As String
        ' Doubles backslashes and single quotes so the value can sit inside a '...' literal.
        ' Example: O'N\x becomes O''N\\x.
        Return Replace(Replace(value, "\", "\\"), "'", "''")
    End Function

    ''' <summary>
    ''' Advanced query: selects columns 1, 2, 3, 4, 5 and 7 of CPartNumber.m_COLS_NAME and adds a
    ''' WHERE clause only when the operator, field and value are all non-empty; otherwise every row
    ''' is returned.
    ''' </summary>
    Private Sub QueryData()
        Dim sql As String
        Dim szCmp As Integer
        Dim bLike As Boolean
        Dim szOperator As String
        Dim szValue As String

        sql = "SELECT " & _
              "`" & CPartNumber.m_COLS_NAME(1) & "`" & _
              ",`" & CPartNumber.m_COLS_NAME(2) & "`" & _
              ",`" & CPartNumber.m_COLS_NAME(3) & "`" & _
              ",`" & CPartNumber.m_COLS_NAME(4) & "`" & _
              ",`" & CPartNumber.m_COLS_NAME(5) & "`" & _
              ",`" & CPartNumber.m_COLS_NAME(7) & "`"

        sql = sql & _
              " FROM `" & CPartNumber.cst_TABLE_NAME & "`"

        ' Each rel_Operator row is used as follows: column 0 is the combo label filled in Load,
        ' column 1 is the text placed before the value, column 2 the text after it, and column 3
        ' whether the value is LIKE-escaped.
        szCmp = combo_Operate.SelectedIndex
        If combo_Operate.Text.Length > 0 AndAlso combo_Section.Text.Length > 0 AndAlso tb_Value.Text.Length > 0 Then
            szOperator = rel_Operator(szCmp, 1)
            bLike = rel_Operator(szCmp, 3)
            szValue = tb_Value.Text
            If bLike Then
                szValue = GetLikeString(tb_Value.Text)
            End If
            ' This runs after GetLikeString, so the "/" escapes added there are kept and only
            ' quotes and backslashes are doubled.
            szValue = EscapeSqlValue(szValue)
            ' The field name comes straight from the combo text and is wrapped in backticks. The
            ' gbk_chinese_ci collation makes the comparison case-insensitive under GBK.
            sql = sql + _
                  " WHERE " & _
                  "`" & combo_Section.Text & "` " & _
                  " COLLATE gbk_chinese_ci " & _
                  rel_Operator(szCmp, 1) & _
                  szValue & _
                  rel_Operator(szCmp, 2)
            If bLike Then
                sql = sql & " escape '/'"
            End If
        End If

        Call SQL_Query(RIGHTS.READ_WRITE, sql, m_Table)

    End Sub

    ''' <summary>
    ''' Runs the selected query into a fresh table, binds it to the grid, numbers the rows and
    ''' restores the saved column layout.
    ''' </summary>
    Private Sub SetDataBinding()
        Dim row As Integer

        If m_Table IsNot Nothing Then
            m_Table.Dispose()
        End If
        m_Table = New DataTable

        If m_QuickMode Then
            '-- 快速查询
            QueryData_Quick()
        Else
            '-- 高级查询
            QueryData()
        End If

        Grid1.AllowUserSort = True
        Grid1.DisplayFocusRect = False
        Grid1.ExtendLastCol = True
        Grid1.DisplayRowArrow = True
        Grid1.BoldFixedCell = False
        Grid1.SortIndicatorStyle = CType(1, FlexCell.SortIndicatorStyleEnum)
        Grid1.SetDataBinding(m_Table, "", True, 1)

        ' Column 0 is the fixed row-header column; it gets 1-based row numbers, so grid row 3
        ' shows "3".
        For row = 1 To Grid1.Rows - 1
            Grid1.Cell(row, 0).Text = CStr(row)
        Next row

        ' Uses the same key that Grid1_ColWidthChange saves under, so saved column widths come
        ' back after each rebinding.
        CGirdInfo.LoadGridInfo("料号查询", Grid1)
        Grid1.AllowUserSort = True

        ' The grid is locked after every rebinding, whatever the state of the edit toggle.
        Grid1.Locked = True
    End Sub

    Private Sub bt_Query_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_Query.Click
        m_QuickMode = False
        Call SetDataBinding()
    End Sub

    '把窗体大小和位置初始化为上一次关闭时的状态
    Private Sub form_QuerySim_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Setting these properties fires Resize and LocationChanged, which save nothing here
        ' because m_InitOver is still False.
        Me.Width = My.Settings.FORM_QUERYSIM_WIDHT
        Me.Height = My.Settings.FORM_QUERYSIM_HEIGHT
        Me.WindowState = My.Settings.FORM_QUERYSIM_WINSTATE
        Me.Left = My.Settings.FORM_QUERYSIM_X
        Me.Top = My.Settings.FORM_QUERYSIM_Y

        lbl_ImageReading.Visible = False
        lbl_NoImage.Visible = False
        bt_Del.Enabled = False
        ' Without the READ bit for right slot 3, both query buttons are disabled; the MANAGE bit
        ' alone enables delete.
        If (Current_Rights(3) And RIGHTS.READ) = 0 Then
            bt_Query.Enabled = False
            bt_QueryQuick.Enabled = False
        End If
        If (Current_Rights(3) And RIGHTS.MANAGE) Then
            bt_Del.Enabled = True
        End If

        combo_Operate.Items.Clear()
        ' Treats rel_Operator as rows of four entries. For example, 12 elements give rows 0 to 2,
        ' and each row's column-0 text becomes one combo item.
        For index As Integer = 0 To rel_Operator.Length / 4 - 1
            combo_Operate.Items.Add(rel_Operator(index, 0))
        Next index

        m_InitOver = True
    End Sub

    ''' <summary>
    ''' Quick query: adds column 0 as a seventh selected field, which is the column the grid reads
    ''' as the sequence number at index 7. Every condition is joined with AND, using bWhere as a
    ''' "first condition still pending" flag that suppresses the leading AND.
    ''' </summary>
    Private Sub QueryData_Quick()
        Dim sql As String
        Dim bWhere As Boolean
        Dim array() As String
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer

        sql = "SELECT " & _
              "`" & CPartNumber.m_COLS_NAME(1) & "`" & _
              ",`" & CPartNumber.m_COLS_NAME(2) & "`" & _
              ",`" & CPartNumber.m_COLS_NAME(3) & "`" & _
              ",`" & CPartNumber.m_COLS_NAME(4) & "`" & _
              ",`" & CPartNumber.m_COLS_NAME(5) & "`" & _
              ",`" & CPartNumber.m_COLS_NAME(7) & "`" & _
              ", `" & CPartNumber.m_COLS_NAME(0) & "`"

        sql = sql & _
              " FROM `" & CPartNumber.cst_TABLE_NAME & "`"

        ' ckb_Pn_Ralnovex and ckb_PnBelnerio start checked, so by default a WHERE clause is always
        ' built.
        If tb_PartNumber.Text.Length > 0 OrElse tb_Name.Text.Length > 0 OrElse tb_Desc.Text.Length > 0 OrElse _
           ckb_Pn_Ralnovex.Checked OrElse ckb_PnBelnerio.Checked Then

            sql = sql & " WHERE "
            bWhere = True

            If tb_PartNumber.Text.Length > 0 Then
                ' Each comma-separated term becomes its own substring match. For example,
                ' "R10,0603" gives `col` LIKE '%R10%' escape '/' AND `col` LIKE '%0603%' escape
                ' '/'. An empty term, as after a trailing comma, gives LIKE '%%'.
                array = Split(tb_PartNumber.Text, ",")
                For i = 0 To array.Length - 1
                    If bWhere Then
                        bWhere = False
                    Else
                        sql = sql & " AND "
                    End If

                    sql = sql & "`" & CPartNumber.m_COLS_NAME(1) & "`"
                    sql = sql & " COLLATE gbk_chinese_ci "
                    sql = sql & " LIKE '%"
                    sql = sql & EscapeSqlValue(GetLikeString(array(i))) & "%'"
                    sql = sql & " escape '/'"

                Next i
            End If

            If tb_Name.Text.Length > 0 Then
                array = Split(tb_Name.Text, ",")
                For j = 0 To array.Length - 1
                    If bWhere Then
                        bWhere = False
                    Else
                        sql = sql & " AND "
                    End If

                    sql = sql & "`" & CPartNumber.m_COLS_NAME(2) & "`"
                    sql = sql & " COLLATE gbk_chinese_ci "
                    sql = sql & " LIKE '%"
                    sql = sql & EscapeSqlValue(GetLikeString(array(j))) & "%'"
                    sql = sql & " escape '/'"

                Next j
            End If

            If tb_Desc.Text.Length > 0 Then
                array = Split(tb_Desc.Text, ",")
                For k = 0 To array.Length - 1
                    If bWhere Then
                        bWhere = False
                    Else
                        sql = sql & " AND "
                    End If

                    sql = sql & "`" & CPartNumber.m_COLS_NAME(3) & "`"
                    sql = sql & " COLLATE gbk_chinese_ci "
                    sql = sql & " LIKE '%"
                    sql = sql & EscapeSqlValue(GetLikeString(array(k))) & "%'"
                    sql = sql & " escape '/'"

                Next k
            End If

            ' Column 7 type filter: '02' for ckb_Pn_Ralnovex, '01' for ckb_PnBelnerio.
            If ckb_Pn_Ralnovex.Checked Then
                If bWhere Then
                    bWhere = False
                Else
                    sql = sql & " AND "
                End If
                If ckb_PnBelnerio.Checked Then
                    ' When both boxes are ticked, the two equalities are joined by OR inside
                    ' parentheses, so the OR does not break out of the surrounding AND chain:
                    ' (`c7` = '02' or `c7` ='01').
                    sql = sql & "("
                End If
                sql = sql & "`" & CPartNumber.m_COLS_NAME(7) & "` = '02'"

            End If

            If ckb_PnBelnerio.Checked Then
                If bWhere Then
                    bWhere = False
                Else
                    If ckb_Pn_Ralnovex.Checked Then
                        sql = sql + " or "
                    Else
                        sql = sql + " AND "
                    End If
                End If
                sql = sql & "`" & CPartNumber.m_COLS_NAME(7) & "` ='01'"
                If ckb_Pn_Ralnovex.Checked Then
                    sql = sql & ")"
                End If

            End If

        End If

        Call SQL_Query(RIGHTS.READ_WRITE, sql, m_Table)

    End Sub

    ''' <summary>
    ''' Passes the three statistic fields to CPartNumber.QueryInformation and returns True only on
    ''' SUCCESS. On failure it zeroes them, and the label stays blank because lbl_Information is
    ''' cleared first.
    ''' </summary>
    Private Function GetTableInformation() As Boolean
        Dim part As New CPartNumber

        lbl_Information.Text = ""

        If part.QueryInformation(m_TotalCount, m_MinIndex, m_MaxIndex) = ERROR_CODE.SUCCESS Then
            GetTableInformation = True
        Else
            m_TotalCount = 0
            m_MinIndex = 0
            m_MaxIndex = 0

            GetTableInformation = False
        End If

    End Function

    ''' <summary>
    ''' Shows the result and table counts. An index of -1 clears the selection line; otherwise it
    ''' shows the grid row and the sequence number from grid column 7.
    ''' </summary>
    Private Sub ShowCurrSelectInformation(ByVal index As Integer)
        lbl_Information.Text = "查询条数: " & m_Table.Rows.Count
        lbl_Information.Text = lbl_Information.Text & ", 总条数: " & m_TotalCount
        lbl_Information.Text = lbl_Information.Text & ", 最小序号: " & m_MinIndex
        lbl_Information.Text = lbl_Information.Text & ", 最大序号:" & m_MaxIndex

        If index >= 0 Then
            lbl_Select.Text = "当前条: " & index
            lbl_Select.Text = lbl_Select.Text & ", 当前序号: " & Grid1.Cell(index, 7).Text
        Else
            lbl_Select.Text = ""
        End If

    End Sub

    Private Sub bt_QueryQuick_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_QueryQuick.Click
        Dim index As Integer = 0

        ' Redraw is suspended while the grid is rebound and recoloured, then refreshed once at the
        ' end.
        Grid1.AutoRedraw = False
        m_QuickMode = True
        SetDataBinding()

        If GetTableInformation() Then
            Call ShowCurrSelectInformation(-1)
        End If

        '恢复所有改动的颜色
        For index = 0 To Grid1.Rows - 1
            Grid1.Cell(index, 0).ForeColor = Color.Black
            Grid1.Cell(index, 1).ForeColor = Color.Black
            Grid1.Cell(index, 1).FontBold = False
        Next index
        Grid1.Refresh()
        Grid1.AutoRedraw = True


    End Sub

    Private Sub Grid1_CellChange(ByVal Sender As Object, ByVal e As FlexCell.Grid.CellChangeEventArgs) Handles Grid1.CellChange
        ' Runs only in edit mode. The edited cell turns red, and column 1 of its row turns red and
        ' bold, which marks the row for saving.
        If m_Cell_Enable_Edit Then
            Grid1.Cell(e.Row, e.Col).ForeColor = System.Drawing.Color.Red

            Grid1.Cell(e.Row, 1).ForeColor = System.Drawing.Color.Red
            Grid1.Cell(e.Row, 1).FontBold = True

        End If
    End Sub

    '双击事件, 将选中的记录信息复制到系统剪切板
    Private Sub Grid1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Grid1.MouseDoubleClick

        Try
            If e.Button = Windows.Forms.MouseButtons.Left Then
                Dim bSelRow As Boolean
                Dim nCol As Integer, nWidth As Integer
                Dim row As Integer
                Dim col As Integer
                Dim copystr As String
                '- 判断选择的是第一列的时候, 才复制行内容, 否则只复制当前单元格

                bSelRow = False
                nCol = 0
                ' A hit on column 0 is found from X alone. The row is then computed as Y
                ' integer-divided by the height of row 0; for example, a height of 20 and Y=65
                ' give row 3.
                nWidth = nCol + Grid1.Column(0).Width

                If e.X >= nCol AndAlso e.X <= nWidth Then
                    If e.Y < Grid1.Height Then
                        row = e.Y \ (Grid1.Row(0).Height)
                        If row >= Grid1.Rows Then
                            Exit Sub
                        End If

                        If row >= 0 Then
                            bSelRow = True
                        End If
                    End If
                End If

                If bSelRow Then
                    copystr = ""
                    For col = 0 To Grid1.Cols - 1
                        ' Copies every column, including the row number in column 0, separated by
                        ' tabs, with a trailing tab.
                        copystr = copystr & Grid1.Cell(row, col).Text & vbTab
                    Next col
                    Windows.Forms.Clipboard.SetText(copystr)
                Else
                    row = Grid1.Selection.FirstRow
                    col = Grid1.Selection.FirstCol
                    Grid1.Selection.ClearAll()
                    ' Row 0 and column 0 are headers, so only a data cell is copied.
                    If row >= 1 AndAlso col >= 1 Then
                        Windows.Forms.Clipboard.SetText(Grid1.Cell(row, col).Text)
                    End If

                End If

            End If

        Catch ex As Exception

        End Try

    End Sub

    '鼠标单击事件
    Private Sub Grid1_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Grid1.MouseClick

        Dim bSelRow As Boolean
        Dim nCol As Integer, nWidth As Integer
        Dim row As Integer
        Dim col As Integer

        ' Reset on every click, so a click that misses a data cell leaves nothing selected for
        ' bt_Del_Click.
        m_CurSelItem_Col = -1
        m_CurSelItem_Row = -1

        If e.Button = Windows.Forms.MouseButtons.Left Then
            bSelRow = False
            nCol = 0
            nWidth = nCol + Grid1.Column(0).Width
            If e.X >= nCol AndAlso e.X <= nWidth Then
                If e.Y < Grid1.Height Then
                    row = e.Y \ (Grid1.Row(0).Height)
                    If row >= Grid1.Rows Then
                        Exit Sub
                    End If
                    If row >= 0 Then
                        bSelRow = True
                    End If
                End If
            End If
            If bSelRow = False Then
                row = Grid1.Selection.FirstRow
                col = Grid1.Selection.FirstCol
                Grid1.Selection.ClearAll()
                If row >= 1 AndAlso col >= 1 Then
                    m_CurSelItem_Col = col
                    m_CurSelItem_Row = row

                    If chkShowImage.Checked Then
                        PictureBox1.BackgroundImage = Nothing
                        lbl_ImageReading.Visible = True
                        lbl_NoImage.Visible = False

                        ' Lets the "reading" label paint before the blocking image query runs.
                        Application.DoEvents()
                        ' The part number is taken from column 1. The "no image" label shows only
                        ' when the query succeeded but produced no image.
                        If GetItemImage(Grid1.Cell(row, 1).Text) = ERROR_CODE.SUCCESS Then
                            If PictureBox1.BackgroundImage Is Nothing Then
                                lbl_NoImage.Visible = True
                            End If
                        End If

                        lbl_ImageReading.Visible = False
                    End If

                End If
            End If
        End If
    End Sub

    Private Sub Grid1_SelChange(ByVal Sender As Object, ByVal e As FlexCell.Grid.SelChangeEventArgs) Handles Grid1.SelChange
        ' Row 0 is the header row, so selections that start there are ignored.
        If e.FirstRow >= 1 Then
            ShowCurrSelectInformation(e.FirstRow)
        End If
    End Sub

    '保存栏宽
    Private Sub Grid1_ColWidthChange(ByVal Sender As Object, ByVal e As FlexCell.Grid.ColWidthChangeEventArgs) Handles Grid1.ColWidthChange
        Call CGirdInfo.SaveGirdInfo("料号查询", Grid1)
    End Sub

    '保存窗体大小
    Private Sub form_QuerySim_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        If m_InitOver Then
            My.Settings.FORM_QUERYSIM_WIDHT = Me.Width
            My.Settings.FORM_QUERYSIM_HEIGHT = Me.Height
            My.Settings.FORM_QUERYSIM_WINSTATE = Me.WindowState
            My.Settings.Save()
        End If

    End Sub

    '保存窗体位置
    Private Sub form_QuerySim_LocationChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LocationChanged
        If m_InitOver Then
            My.Settings.FORM_QUERYSIM_X = Me.Left
            My.Settings.FORM_QUERYSIM_Y = Me.Top
            My.Settings.Save()
        End If
    End Sub

    ''' <summary>
    ''' Loads the 图片 column for the row whose column-1 value equals strPN. It returns SUCCESS only
    ''' when SQL_DataReader returns True, and otherwise returns ACCESS. It also clears tb_Name, the
    ''' quick-search name box.
    ''' </summary>
    Private Function GetItemImage(ByVal strPN As String) As ERROR_CODE
        Dim [sql] As String
        Dim sqlcmd() As Object

        tb_Name.Text = ""

        PictureBox1.BackgroundImage = Nothing


        sql = "SELECT 图片" & _
              " FROM " & CPartNumber.cst_TABLE_NAME & _
              " WHERE "
        sql = sql & CPartNumber.m_COLS_NAME(1) & " = '" & EscapeSqlValue(strPN) & "'"


        Dim ImageBuff() As Byte = New Byte(0) {}
        ' A one-element array that receives the first field read; that field is cast to a byte
        ' array and decoded into the picture box.
        sqlcmd = New Object(0) {}
        If SQL_DataReader(RIGHTS.READ_WRITE, sql, sqlcmd) Then
            ImageBuff = CType(sqlcmd(0), Byte())
            PictureBox1.BackgroundImage = GetImageFromBytes(ImageBuff)
            Return ERROR_CODE.SUCCESS
        End If

        Return ERROR_CODE.ACCESS

    End Function

    ''' <summary>
    ''' Deletes every row whose column-1 value equals strPN. It returns SUCCESS when SQL_ExeCommand
    ''' reports True, and ACCESS otherwise.
    ''' </summary>
    Private Function DeleteItem(ByVal strPN As String) As ERROR_CODE
        Dim sql As String

        tb_Name.Text = ""
        PictureBox1.BackgroundImage = Nothing

        sql = "DELETE FROM " & CPartNumber.cst_TABLE_NAME & _
              " WHERE "
        sql = sql & CPartNumber.m_COLS_NAME(1) & " = '" & EscapeSqlValue(strPN) & "'"

        If SQL_ExeCommand(RIGHTS.READ_WRITE, sql) Then
            Return ERROR_CODE.SUCCESS
        End If

        Return ERROR_CODE.ACCESS

    End Function

    '显示图片 CheckBox选中状态变化
    Private Sub chkShowImage_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowImage.CheckedChanged
        If chkShowImage.Checked = False Then
            PictureBox1.BackgroundImage = Nothing
        End If
    End Sub

    Private Sub bt_Del_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_Del.Click
        Dim strPN As String
        Dim strinformation As String

        ' Depends on the cell remembered by Grid1_MouseClick, and deletes the part number in
        ' column 1 of that row.
        If m_CurSelItem_Col >= 1 AndAlso m_CurSelItem_Row >= 1 Then
            strPN = Grid1.Cell(m_CurSelItem_Row, 1).Text
            strinformation = "请确认删除料号: " & "'" & strPN & "'"
            If MessageBox.Show(strinformation, "料号删除", MessageBoxButtons.OKCancel) = DialogResult.OK Then
                If DeleteItem(strPN) = ERROR_CODE.SUCCESS Then
                    MsgBox("删除料号: " & "'" & strPN & "'" & " 成功!")
                Else
                    MsgBox("删除料号: " & "'" & strPN & "'" & " 失败!")
                End If
                ' Reruns the quick query whether or not the delete succeeded. The rebinding
                ' replaces m_Table and clears the edit marks.
                bt_QueryQuick.PerformClick()
            End If
        End If
    End Sub

    Private Sub btn_Avtive_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Avtive.Click
        ' Toggles edit mode. When editing is on, the whole grid is unlocked first and then columns
        ' 1 (part number, the update key) and 7 (sequence number) are locked again.
        If Grid1.Locked Then
            Grid1.Locked = False

            btn_Avtive.Text = "锁定编辑"
            btn_Avtive.BackColor = System.Drawing.Color.Green

            m_Cell_Enable_Edit = True

            Grid1.Column(1).Locked = True   '料号不允许编辑
            Grid1.Column(7).Locked = True   '序号不允许编辑
        Else
            Grid1.Locked = True

            btn_Avtive.Text = "激活编辑"
            btn_Avtive.BackColor = System.Drawing.Color.Red

            m_Cell_Enable_Edit = False
        End If
    End Sub

    ''' <summary>
    ''' Writes back every row whose column 1 is red, meaning edited since the last query or save.
    ''' </summary>
    Private Sub btn_SaveChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_SaveChange.Click
        Dim row As Integer = 0

        Dim RetCode As ERROR_CODE
        Dim strPN_N As String = ""
        Dim strName_N As String = ""
        Dim strDesc_N As String = ""
        Dim szVendor_N As String = ""
        Dim strCost_N As String = ""
        Dim strPNtype_N As String = ""
        Dim RowChanged_Total As Integer = 0

        Dim RowChanged_SaveAll As Integer = 0

        ' Starts at row 0 but relies only on the red flag, which Grid1_CellChange sets for edited
        ' rows.
        For row = 0 To Grid1.Rows - 1
            If Grid1.Cell(row, 1).ForeColor = Color.Red Then

                RowChanged_Total = RowChanged_Total + 1

                strPN_N = Grid1.Cell(row, 1).Text
                strName_N = Grid1.Cell(row, 2).Text
                strDesc_N = Grid1.Cell(row, 3).Text
                szVendor_N = Grid1.Cell(row, 4).Text

                strCost_N = Grid1.Cell(row, 5).Text
                strPNtype_N = Grid1.Cell(row, 6).Text

                ' Columns 1 to 6 are sent in order, with the locked part number as the key. The
                ' cost text is converted with CDbl, so it must be numeric.
                RetCode = m_PartNumber.UpdateItem(strPN_N, strName_N, strDesc_N, szVendor_N, CDbl(strCost_N), Nothing, strPNtype_N)

                If RetCode = ERROR_CODE.SUCCESS Then
                    If chk_MsgForSaveItembyItem.Checked Then
                        MsgBox("第 " & row & " 行保存成功！")
                    End If
                    ' Green clears the red flag, so a second save skips this row. A failed row
                    ' stays red and is retried on the next save.
                    Grid1.Cell(row, 1).ForeColor = Color.Green
                    RowChanged_SaveAll = RowChanged_SaveAll + 1
                Else
                    If RetCode = ERROR_CODE.NORIGHT Then
                        MsgBox("保存失败： " & Chr(34) & "无访问权限!" & Chr(34))
                    Else
                        MsgBox("保存失败: 请检查网络连接或联系管理员!")
                    End If
                End If
            End If
        Next

        ' Reports flagged rows against saved rows. For example, 3 red rows with 1 failure report 3
        ' changes and 2 saves.
        MsgBox("保存完成，共有 " & RowChanged_Total & " 项修改！共有 " & RowChanged_SaveAll & " 项保存成功！")

    End Sub

End Class
