Imports wt.utils

Public Class form_QuerySim
    ''' <summary>
    ''' Holds the result of the most recent query. SetDataBinding disposes and replaces it before
    ''' each query, QueryData or QueryData_Quick fills it, and the grid is bound to it.
    ''' ShowCurrSelectInformation reads its row count.
    ''' </summary>
    Private m_Table As New DataTable
    ''' <summary>
    ''' Chooses which query SetDataBinding runs. The two query buttons set it before calling
    ''' SetDataBinding.
    ''' </summary>
    Private m_QuickMode As Boolean = True
    Private m_TotalCount As Integer = 0
    ''' <summary>
    ''' m_TotalCount, m_MinIndex and m_MaxIndex are filled by GetTableInformation and reset to 0
    ''' when that lookup fails.
    ''' </summary>
    Private m_MaxIndex As Integer = 0
    Private m_MinIndex As Integer = 0
    ''' <summary>
    ''' The cell picked by the last left click, or -1 when the click did not land on a data cell.
    ''' bt_Del_Click only acts when both values are at least 1.
    ''' </summary>
    Private m_CurSelItem_Col As Integer = 0
    Private m_CurSelItem_Row As Integer = 0
    ''' <summary>
    ''' Stays False until form_QuerySim_Load has restored the saved size and position. The Resize
    ''' and LocationChanged handlers check it so they do not write settings while that restore is
    ''' still running.
    ''' </summary>
    Private m_InitOver As Boolean = False
    ''' <summary>
    ''' True while editing is switched on by btn_Avtive. Only then does Grid1_CellChange mark edited
    ''' rows red.
    ''' </summary>
    Private m_Cell_Enable_Edit As Boolean = False
    Private m_PartNumber As New CPartNumber

    ''' <summary>
    ''' Prefixes each %, _ and / with "/", so the text matches literally under the " escape '/'"
    ''' clause the queries append. For example, "5%_a/b" becomes "5/%/_a//b". An empty input returns
    ''' "". GetChar is 1-based, so the loop runs from 1 to the length.
    ''' </summary>
    Public Function GetLikeString(ByVal likestr As String) As String
        Dim strReturn As String = ""
        Dim ch As Char
        Dim str_Len As Integer = likestr.Length
        For i As Integer = 1 To str_Len
            ch = GetChar(likestr, i)
            If ch = "%" Or ch = "_" Or ch = "/" Then
                strReturn += "/"
            End If
            strReturn += ch
        Next
        Return strReturn
    End Function

    ''' <summary>
    ''' Doubles backslashes and single quotes so the value can sit inside a quoted SQL literal. For
    ''' example, O'Ne\il becomes O''Ne\\il. Nothing is returned unchanged. It runs after
    ''' GetLikeString, so the "/" escapes added there pass through untouched.
    ''' </summary>
    Private Function EscapeSqlValue(ByVal value As String) As String
        If value Is Nothing Then
            Return value
        End If
        Return value.Replace("\", "\\").Replace("'", "''")
    End Function

    Private Sub QueryData()
        Dim strQuery As String
        Dim nOperate As Integer
        Dim strValue As String
        Dim bIsLike As Boolean


        ' Selects six columns by index: 1, 2, 3, 4, 5 and 7. The quick query selects the same
        ' columns plus column 0 as a seventh.
        strQuery = "SELECT `" & CPartNumber.m_COLS_NAME(1) & "`,`" & CPartNumber.m_COLS_NAME(2) & "`,`" & CPartNumber.m_COLS_NAME(3) & "`,`" & CPartNumber.m_COLS_NAME(4) & "`,`" & CPartNumber.m_COLS_NAME(5) & "`,`" & CPartNumber.m_COLS_NAME(7) & "`"
        strQuery += " FROM `" + CPartNumber.cst_TABLE_NAME + "`"

        nOperate = combo_Operate.SelectedIndex()

        ' A WHERE clause is added only when an operator, a column and a value are all given.
        ' Otherwise every row is returned.
        If combo_Operate.Text.Length > 0 _
            And combo_Section.Text.Length > 0 _
            And tb_Value.Text.Length > 0 Then
            Dim strOperator As String
            ' rel_Operator rows have four entries: 0 is the text shown in combo_Operate, 1 is the
            ' text put before the value, 2 is the text put after it, and 3 says whether the
            ' operator is a LIKE. Entries 1 and 2 must therefore supply the quotes and any
            ' wildcards around the value.
            strOperator = rel_Operator(nOperate, 1)
            bIsLike = rel_Operator(nOperate, 3)
            strValue = tb_Value.Text
            ' LIKE escaping runs before quote escaping. The "/" characters it adds are not touched
            ' by EscapeSqlValue.
            If bIsLike Then
                strValue = GetLikeString(tb_Value.Text)
            End If
            strValue = EscapeSqlValue(strValue)
            strQuery += " WHERE `" + combo_Section.Text + "`  COLLATE gbk_chinese_ci " + rel_Operator(nOperate, 1) + strValue + rel_Operator(nOperate, 2)
            If bIsLike Then
                strQuery += " escape '/'"
            End If
        End If
        SQL_Query(RIGHTS.READ_WRITE, strQuery, m_Table)
    End Sub

    ''' <summary>
    ''' Rebuilds the grid from a fresh query. It replaces m_Table, runs the query chosen by
    ''' m_QuickMode, binds the grid, reapplies the saved layout and locks the grid.
    ''' </summary>
    Private Sub SetDataBinding()
        If m_Table IsNot Nothing Then
            m_Table.Dispose()
        End If
        m_Table = New DataTable
        If m_QuickMode Then
            QueryData_Quick()
        Else
            QueryData()
        End If

        'Configure the grid
        Grid1.DisplayRowNumber = True
        Grid1.AllowUserSort = True
        Grid1.DisplayFocusRect = False
        Grid1.ExtendLastCol = True
        Grid1.DisplayRowArrow = True
        Grid1.BoldFixedCell = False
        Grid1.SortIndicatorStyle = FlexCell.SortIndicatorStyleEnum.Advanced
        ' Binding replaces the grid's rows and columns, so the saved column widths under the key
        ' "料号查询" are loaded afterwards. Grid1_ColWidthChange saves them under the same key.
        Grid1.SetDataBinding(m_Table, "", True, 1)
        CGirdInfo.LoadGridInfo("料号查询", Grid1)
        Grid1.AllowUserSort = True
        ' Each new query leaves the grid read-only until btn_Avtive unlocks it.
        Grid1.Locked = True
    End Sub

    Private Sub bt_Query_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_Query.Click
        m_QuickMode = False
        SetDataBinding()
    End Sub

    Private Sub form_QuerySim_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Setting these values fires Resize and LocationChanged. m_InitOver is still False here,
        ' so those handlers return early. Without that check, setting Width would save the current
        ' Height before the next line reads the stored one.
        Width = My.Settings.FORM_QUERYSIM_WIDHT
        Height = My.Settings.FORM_QUERYSIM_HEIGHT
        WindowState = My.Settings.FORM_QUERYSIM_WINSTATE
        Left = My.Settings.FORM_QUERYSIM_X
        Top = My.Settings.FORM_QUERYSIM_Y
        lbl_ImageReading.Visible = False
        lbl_NoImage.Visible = False

        bt_Del.Enabled = False
        ' Current_Rights(3) is tested bit by bit. Without the READ bit both query buttons are
        ' disabled, and only the MANAGE bit enables deleting.
        If (Current_Rights(3) And RIGHTS.READ) = 0 Then
            bt_Query.Enabled = False
            bt_QueryQuick.Enabled = False
        End If
        If (Current_Rights(3) And RIGHTS.MANAGE) <> 0 Then
            bt_Del.Enabled = True
        End If

        combo_Operate.Items.Clear()
        ' Each operator row has four entries, so Length / 4 is the number of operators. The combo
        ' index therefore matches the row index that QueryData uses.
        For i As Integer = 0 To (rel_Operator.Length() / 4) - 1
            combo_Operate.Items.Add(rel_Operator(i, 0))
        Next

        m_InitOver = True
    End Sub

    Private Sub QueryData_Quick()
        Dim strQuery As String
        Dim nOperate As Integer
        Dim strValue As String
        Dim strFilter As String
        Dim sp_Strings() As String
        Dim bFirst As Boolean

        strQuery = "SELECT `" & CPartNumber.m_COLS_NAME(1) & "`,`" & CPartNumber.m_COLS_NAME(2) & "`,`" & CPartNumber.m_COLS_NAME(3) & "`,`" & CPartNumber.m_COLS_NAME(4) & "`,`" & CPartNumber.m_COLS_NAME(5) & "`,`" & CPartNumber.m_COLS_NAME(7) & "`, `" & CPartNumber.m_COLS_NAME(0) & "`"
        strQuery += " FROM `" + CPartNumber.cst_TABLE_NAME + "`"

        ' A WHERE clause is added unless all three text boxes are empty and ckb_Pn_Ralnovex is
        ' unchecked, or whenever ckb_PnBelnerio is checked. In every case that adds WHERE, at
        ' least one condition follows.
        If Not (tb_PartNumber.Text.Length <= 0 And tb_Name.Text.Length <= 0 _
            And tb_Desc.Text.Length <= 0 And Not ckb_Pn_Ralnovex.Checked) Or (ckb_PnBelnerio.Checked = True) Then
            strQuery += " WHERE "
            ' bFirst puts " AND " between conditions but not before the first one.
            bFirst = True
            If tb_PartNumber.Text.Length > 0 Then
                ' Comma-separated terms are ANDed, so "ab,cd" finds rows whose column 1 contains
                ' both "ab" and "cd". An empty term, as in "ab,", gives LIKE '%%'.
                sp_Strings = Split(tb_PartNumber.Text, ",")
                For i As Integer = 0 To sp_Strings.Length - 1
                    If bFirst Then
                        bFirst = False
                    Else
                        strQuery += " AND "
                    End If
                    strQuery += "`" + CPartNumber.m_COLS_NAME(1) + "`"
                    strQuery += " COLLATE gbk_chinese_ci "
                    strQuery += " LIKE '%"
                    strQuery += EscapeSqlValue(GetLikeString(sp_Strings(i))) + "%'"
                    strQuery += " escape '/'"
                Next
            End If
            If tb_Name.Text.Length > 0 Then
                sp_Strings = Split(tb_Name.Text, ",")
                For i As Integer = 0 To sp_Strings.Length - 1
                    If bFirst Then
                        bFirst = False
                    Else
                        strQuery += " AND "
                    End If
                    strQuery += "`" + CPartNumber.m_COLS_NAME(2) + "`"
                    strQuery += " COLLATE gbk_chinese_ci "
                    strQuery += " LIKE '%"
                    strQuery += EscapeSqlValue(GetLikeString(sp_Strings(i))) + "%'"
                    strQuery += " escape '/'"
                Next
            End If
            If tb_Desc.Text.Length > 0 Then
                sp_Strings = Split(tb_Desc.Text, ",")
                For i As Integer = 0 To sp_Strings.Length - 1
                    If bFirst Then
                        bFirst = False
                    Else
                        strQuery += " AND "
                    End If
                    strQuery += "`" + CPartNumber.m_COLS_NAME(3) + "`"
                    strQuery += " COLLATE gbk_chinese_ci "
                    strQuery += " LIKE '%"
                    strQuery += EscapeSqlValue(GetLikeString(sp_Strings(i))) + "%'"
                    strQuery += " escape '/'"
                Next
            End If
            strFilter = ""
            If ckb_Pn_Ralnovex.Checked Then
                ' Filters column 7 on literal values. With both boxes checked the result is
                ' "(`col` = '02' OR `col` ='01')". The parentheses stop the OR from splitting the
                ' AND chain built above.
                strFilter += "`" + CPartNumber.m_COLS_NAME(7) + "` = '02'"
            End If
            If Me.ckb_PnBelnerio.Checked Then
                If Not String.IsNullOrEmpty(strFilter) Then
                    strFilter += " OR "
                    strFilter += "`" + CPartNumber.m_COLS_NAME(7) + "` ='01'"
                    strFilter = $"({strFilter})"
                Else
                    strFilter += "`" + CPartNumber.m_COLS_NAME(7) + "` ='01'"
                End If
            End If
            If Not String.IsNullOrEmpty(strFilter) Then
                If bFirst Then
                    bFirst = False
                Else
                    strQuery += " AND "
                End If
                strQuery += strFilter
            End If
        End If
        SQL_Query(RIGHTS.READ_WRITE, strQuery, m_Table)
    End Sub

    ''' <summary>
    ''' Asks a new CPartNumber for the table's total count and its minimum and maximum index. It
    ''' returns False and zeroes all three on any result other than SUCCESS. It clears
    ''' lbl_Information first, so a failure leaves the label empty.
    ''' </summary>
    Private Function GetTableInformation() As Boolean
        Dim tb1 As New CPartNumber

        lbl_Information.Text = ""

        If tb1.QueryInformation(m_TotalCount, m_MinIndex, m_MaxIndex) = ERROR_CODE.SUCCESS Then
            Return True
        Else
            m_TotalCount = 0
            m_MinIndex = 0
            m_MaxIndex = 0
            Return False
        End If

    End Function

    ''' <summary>
    ''' Pass -1 to clear the selection label. Otherwise index is a grid row, and its column 7 is
    ''' shown as the current index. In quick mode that column holds the extra column 0 of the query.
    ''' </summary>
    Private Sub ShowCurrSelectInformation(index As Integer)
        lbl_Information.Text = ("查询条数: " & m_Table.Rows.Count)
        lbl_Information.Text += (", 总条数: " & m_TotalCount)
        lbl_Information.Text += (", 最小序号: " & m_MinIndex)
        lbl_Information.Text += (", 最大序号:" & m_MaxIndex)
        If index >= 0 Then
            lbl_Select.Text = "当前条: " & index

            lbl_Select.Text += (", 当前序号: " + Grid1.Cell(index, 7).Text)
        Else
            lbl_Select.Text = ""
        End If
    End Sub

    Private Sub bt_QueryQuick_Click(sender As Object, e As EventArgs) Handles bt_QueryQuick.Click
        Dim index As Integer
        index = 0
        ' Redraw is switched off while every row is recoloured, then switched back on after
        ' Refresh.
        Grid1.AutoRedraw = False

        m_QuickMode = True
        SetDataBinding()

        If GetTableInformation() Then
            ShowCurrSelectInformation(-1)
        End If

        ' Resets the red and green marks that Grid1_CellChange and btn_SaveChange_Click place on
        ' columns 0 and 1. Row 0 is skipped.
        For index = 1 To Grid1.Rows - 1
            Grid1.Cell(index, 0).ForeColor = System.Drawing.Color.Black
            Grid1.Cell(index, 1).ForeColor = System.Drawing.Color.Black
            Grid1.Cell(index, 1).FontBold = False
        Next
        Grid1.Refresh()
        Grid1.AutoRedraw = True
    End Sub

    Private Sub Grid1_CellChange(Sender As Object, e As FlexCell.Grid.CellChangeEventArgs) Handles Grid1.CellChange
        If m_Cell_Enable_Edit Then
            ' Column 1 of the row is also painted red. btn_SaveChange_Click uses that red mark to
            ' find the rows to save.
            Grid1.Cell(e.Row, e.Col).ForeColor = Color.Red
            Grid1.Cell(e.Row, 1).ForeColor = Color.Red
            Grid1.Cell(e.Row, 1).FontBold = True
        End If
    End Sub

    ''' <summary>
    ''' Double-clicking in column 0 copies the whole row as tab-separated text, with a trailing tab.
    ''' Double-clicking elsewhere copies the first selected cell, as long as its row and column are
    ''' at least 1. Any exception, including one from the clipboard, is discarded by the empty
    ''' Catch.
    ''' </summary>
    Private Sub Grid1_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles Grid1.MouseDoubleClick
        Dim flg_Row As Boolean
        Dim tmp_Row As Integer
        Dim strInfo As String = ""
        Try
            If e.Button = MouseButtons.Left Then
                flg_Row = False
                Dim sel_x As Integer = 0
                Dim sel_x2 As Integer = sel_x + Grid1.Column(0).Width
                If (e.X >= sel_x Or flg_Row = True) And e.X <= sel_x2 Then
                    If e.Y < Grid1.Height Then
                        ' The row comes from integer division of the click's Y position by the
                        ' height of row 0. For example, Y = 65 with a row height of 20 gives row
                        ' 3.
                        tmp_Row = e.Y \ Grid1.Row(0).Height
                        If tmp_Row >= Grid1.Rows Then
                            Exit Sub
                        ElseIf tmp_Row >= 0 Then
                            flg_Row = True
                        End If
                    End If
                End If
                If flg_Row Then
                    For i As Integer = 0 To Grid1.Cols - 1
                        strInfo = strInfo + Grid1.Cell(tmp_Row, i).Text + vbTab
                    Next
                    Clipboard.SetText(strInfo)
                Else
                    tmp_Row = Grid1.Selection.FirstRow
                    Dim tmp_col As Integer = Grid1.Selection.FirstCol
                    Grid1.Selection.ClearAll()

                    If tmp_Row >= 1 And tmp_col >= 1 Then
                        Clipboard.SetText(Grid1.Cell(tmp_Row, tmp_col).Text)
                    End If
                End If
            End If
        Catch ex As Exception
        End Try

    End Sub

    Private Sub Grid1_MouseClick(sender As Object, e As MouseEventArgs) Handles Grid1.MouseClick
        Dim flg_Row As Boolean
        Dim sel_Row As Integer
        Dim tmp_Col As Integer

        ' Reset first, so a click on column 0 or on the header leaves no current item and
        ' bt_Del_Click does nothing.
        m_CurSelItem_Col = -1
        m_CurSelItem_Row = -1

        If e.Button = MouseButtons.Left Then
            flg_Row = False
            Dim sel_x As Integer = 0
            Dim sel_x2 As Integer = sel_x + Grid1.Column(0).Width
            If (e.X >= sel_x Or flg_Row = True) And e.X <= sel_x2 Then
                If e.Y < Grid1.Height Then
                    sel_Row = e.Y \ Grid1.Row(0).Height
                    If sel_Row >= Grid1.Rows Then
                        Exit Sub
                    ElseIf sel_Row >= 0 Then
                        flg_Row = True
                    End If
                End If
            End If
            If flg_Row Then

            Else
                sel_Row = Grid1.Selection.FirstRow
                tmp_Col = Grid1.Selection.FirstCol
                Grid1.Selection.ClearAll()

                If sel_Row >= 1 And tmp_Col >= 1 Then
                    m_CurSelItem_Col = tmp_Col
                    m_CurSelItem_Row = sel_Row

                    ' With image display on, the picture is cleared and the "reading" label shown.
                    ' DoEvents lets the labels repaint before GetItemImage runs its query.
                    If chkShowImage.Checked Then
                        PictureBox1.BackgroundImage = Nothing
                        lbl_ImageReading.Visible = True
                        lbl_NoImage.Visible = False
                        Application.DoEvents()
                        ' Column 1 holds the value that GetItemImage and DeleteItem compare
                        ' against column 1 of the table. If the read succeeds but the stored
                        ' picture gives no image, the "no image" label is shown.
                        If GetItemImage(Grid1.Cell(sel_Row, 1).Text) = ERROR_CODE.SUCCESS Then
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
        ' Row 0 is the header, so only data rows update the labels.
        If e.FirstRow >= 1 Then
            ShowCurrSelectInformation(e.FirstRow)
        End If
    End Sub

    Private Sub Grid1_ColWidthChange(Sender As Object, e As FlexCell.Grid.ColWidthChangeEventArgs) Handles Grid1.ColWidthChange
        CGirdInfo.SaveGirdInfo("料号查询", Grid1)
    End Sub

    Private Sub form_QuerySim_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        If Not m_InitOver Then
            Exit Sub
        End If
        My.Settings.FORM_QUERYSIM_WIDHT = Me.Width
        My.Settings.FORM_QUERYSIM_HEIGHT = Me.Height
        My.Settings.FORM_QUERYSIM_WINSTATE = Me.WindowState
        My.Settings.Save()
    End Sub

    Private Sub form_QuerySim_LocationChanged(sender As Object, e As EventArgs) Handles Me.LocationChanged
        If Not m_InitOver Then
            Exit Sub
        End If
        My.Settings.FORM_QUERYSIM_X = Me.Left
        My.Settings.FORM_QUERYSIM_Y = Me.Top

        My.Settings.Save()
    End Sub

    ''' <summary>
    ''' Reads the 图片 column of the row whose column 1 equals strPN and shows it in PictureBox1. It
    ''' returns ACCESS when SQL_DataReader reports failure. It also clears tb_Name, the name filter
    ''' box used by QueryData_Quick.
    ''' </summary>
    Private Function GetItemImage(strPN As String) As ERROR_CODE
        Dim mbyteData() As Byte
        Dim strCmd As String
        Dim objRead() As Object
        tb_Name.Text = ""
        PictureBox1.BackgroundImage = Nothing

        strCmd = "SELECT 图片 FROM " + CPartNumber.cst_TABLE_NAME + " WHERE "
        strCmd += CPartNumber.m_COLS_NAME(1) + " = '" + EscapeSqlValue(strPN) + "'"

        ReDim mbyteData(0)
        ' objRead has one slot, matching the single selected column. Slot 0 is taken as the image
        ' bytes.
        ReDim objRead(0)

        If SQL_DataReader(RIGHTS.READ_WRITE, strCmd, objRead) Then
            mbyteData = objRead(0)
            PictureBox1.BackgroundImage = GetImageFromBytes(mbyteData)
            Return ERROR_CODE.SUCCESS
        Else
            Return ERROR_CODE.ACCESS
        End If
    End Function

    ''' <summary>
    ''' Deletes by an exact match on column 1. It clears tb_Name and the picture before running the
    ''' command. It returns ACCESS when SQL_ExeCommand reports failure.
    ''' </summary>
    Private Function DeleteItem(strPN As String) As ERROR_CODE
        Dim strCmd As String

        tb_Name.Text = ""
        PictureBox1.BackgroundImage = Nothing
        strCmd = "DELETE FROM " + CPartNumber.cst_TABLE_NAME + " WHERE "
        strCmd += CPartNumber.m_COLS_NAME(1) + " = '" + EscapeSqlValue(strPN) + "'"

        If SQL_ExeCommand(RIGHTS.READ_WRITE, strCmd) Then
            Return ERROR_CODE.SUCCESS
        Else
            Return ERROR_CODE.ACCESS
        End If
    End Function

    Private Sub chkShowImage_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowImage.CheckedChanged
        If chkShowImage.Checked = False Then
            PictureBox1.BackgroundImage = Nothing
        End If
    End Sub

    Private Sub bt_Del_Click(sender As Object, e As EventArgs) Handles bt_Del.Click
        Dim strPN As String
        If m_CurSelItem_Col < 1 Then
            Exit Sub
        End If
        If m_CurSelItem_Row < 1 Then
            Exit Sub
        End If

        strPN = Grid1.Cell(m_CurSelItem_Row, 1).Text
        ' The user must confirm first. The quick query is then rerun whatever the outcome, so the
        ' grid shows the table's current state.
        If MessageBox.Show("请确认删除料号: '" + strPN + "'", "料号删除", MessageBoxButtons.OKCancel) = DialogResult.OK Then
            If DeleteItem(strPN) = ERROR_CODE.SUCCESS Then
                MsgBox("删除料号: '" + strPN + "' 成功!")
            Else
                MsgBox("删除料号: '" + strPN + "' 失败!")
            End If
            bt_QueryQuick.PerformClick()
        End If
    End Sub

    Private Sub btn_Avtive_Click(sender As Object, e As EventArgs) Handles btn_Avtive.Click
        ' Toggles editing. When unlocking, columns 1 and 7 stay locked: column 1 holds the key
        ' used to save, delete and load images, and column 7 is the index shown in lbl_Select.
        If Grid1.Locked Then
            Grid1.Locked = False
            btn_Avtive.Text = "锁定编辑"
            btn_Avtive.BackColor = Color.Green
            m_Cell_Enable_Edit = True
            Grid1.Column(1).Locked = True
            Grid1.Column(7).Locked = True
        Else
            Grid1.Locked = True
            btn_Avtive.Text = "激活编辑"
            btn_Avtive.BackColor = Color.Red
            m_Cell_Enable_Edit = False
        End If

    End Sub

    Private Sub btn_SaveChange_Click(sender As Object, e As EventArgs) Handles btn_SaveChange.Click
        Dim nRow As Integer = 0
        Dim strPN As String = ""
        Dim strName As String = ""
        Dim strDesc As String = ""
        Dim strRevNo As String = ""
        Dim strWeight As String = ""
        Dim strValidFlg As String = ""
        Dim nCount As Integer = 0
        Dim nTotalCount As Integer = 0
        Dim errorcode As ERROR_CODE
        ' Saves every row whose column 1 is red, meaning it was edited through Grid1_CellChange.
        ' Cells 1 to 6 are passed to UpdateItem in order. CDbl throws on an empty or non-numeric
        ' weight, which ends the loop before the summary.
        For nRow = 0 To Grid1.Rows - 1
            If Grid1.Cell(nRow, 1).ForeColor = Color.Red Then
                nTotalCount += 1
                strPN = Grid1.Cell(nRow, 1).Text
                strName = Grid1.Cell(nRow, 2).Text
                strDesc = Grid1.Cell(nRow, 3).Text
                strRevNo = Grid1.Cell(nRow, 4).Text
                strWeight = Grid1.Cell(nRow, 5).Text
                strValidFlg = Grid1.Cell(nRow, 6).Text
                errorcode = m_PartNumber.UpdateItem(strPN, strName, strDesc, strRevNo, CDbl(strWeight), Nothing, strValidFlg)

                If errorcode = ERROR_CODE.SUCCESS Then
                    If chk_MsgForSaveItembyItem.Checked Then
                        MsgBox("第 " + CStr(nRow) + " 行保存成功！")
                    End If
                    ' Green removes the row from the next save pass. Rows that failed stay red, so
                    ' the next save tries them again.
                    Grid1.Cell(nRow, 1).ForeColor = Color.Green

                    nCount += 1
                ElseIf errorcode = ERROR_CODE.NORIGHT Then
                    MsgBox("保存失败： ""无访问权限!""")
                Else
                    MsgBox("保存失败: 请检查网络连接或联系管理员!")
                End If
            End If
        Next
        ' nTotalCount is the number of red rows found and nCount the number saved. The per-row
        ' messages use the grid row index.
        MsgBox("保存完成，共有 " + CStr(nTotalCount) + " 项修改！共有 " + CStr(nCount) + " 项保存成功！")
    End Sub
End Class
