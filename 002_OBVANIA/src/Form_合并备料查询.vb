''' <summary>
''' Merges the material needs of several BOMs and checks them against stock. The user enters BOM
''' part numbers and build quantities in Grid_Input. bt_Go_Click checks each row against the
''' part-number lookup and the existence of its bom_ table, then loads each BOM. For each component
''' it multiplies the per-unit count by the quantity and adds the result into one row of
''' Grid_QueryInfo, which has an extra column per BOM. Name, spec and unit are then filled in, and
''' stock is computed as inbound minus outbound, with stock minus total shown as the remainder. The
''' two valid-BOM lists and the scratch table m_Table carry state between these steps, so each BOM
''' has to be merged straight after it is loaded, before another query reuses m_Table.
''' </summary>
Public Class Form_合并备料查询
    ''' <summary>
    ''' Column indexes of Grid_Input; max equals the column count, 3.
    ''' </summary>
    Public Enum COLS_INPUT
        序号 = 0
        料号PN
        数量
        max
    End Enum
    ''' <summary>
    ''' Column indexes of Grid_QueryInfo; max equals the fixed column count, 8, which is also where
    ''' the per-BOM columns begin (the literal 8 in CompareAndFillToGridByDataTable).
    ''' </summary>
    Public Enum COLS_QUERYINFO
        序号 = 0
        料号PN
        物料名称
        规格描述
        单位
        总数量
        库存数量
        剩余数量
        max
    End Enum
    ''' <summary>
    ''' Only the first element of each pair is read in this file, as the header text.
    ''' </summary>
    Public Shared m_COLS_NAME_INPUT(,) As String = {{"序号", "0"}, {"料号PN", "1"}, {"数量", "1"}}
    Public Shared m_COLS_NAME_QUERYINFO(,) As String = {{"序号", "0"}, {"料号PN", "1"}, {"物料名称", "0"}, {"规格描述", "0"}, {"单位", "0"}, {"总数量", "0"}, {"库存数量", "0"}, {"剩余数量", "0"}}
    ''' <summary>
    ''' Scratch result table reused by CheckBomExist, QueryBom and QueryStorageCount; each call
    ''' clears rows and columns first, so its contents are valid only until the next query.
    ''' </summary>
    Private m_Table As New DataTable
    Private m_InitOver As Boolean = False
    Private m_PartNumber As New CPartNumber

    ''' <summary>
    ''' Filled by bt_Go_Click in the same order as validBomBackupCountList, so index i in both lists
    ''' is the same BOM, and its per-BOM column in Grid_QueryInfo is 8 + i.
    ''' </summary>
    Private validBomPnList As New ArrayList
    Private validBomBackupCountList As New ArrayList

    Private Sub Form_合并备料查询_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        InitGrid_Input()
    End Sub

    Private Sub InitGrid_Input()

        Grid_Input.NewFile()
        Grid_Input.AllowUserSort() = False
        Grid_Input.DisplayFocusRect() = False
        Grid_Input.ExtendLastCol() = True
        Grid_Input.DisplayRowArrow() = True
        Grid_Input.BoldFixedCell() = False
        Grid_Input.SortIndicatorStyle() = FlexCell.SortIndicatorStyleEnum.sisGrid

        ' The loop below must match this count, because it reads rows 0 to 2 of m_COLS_NAME_INPUT.
        Grid_Input.Cols = 3

        For i As Integer = 0 To 2
            Grid_Input.Cell(0, i).Text = m_COLS_NAME_INPUT(i, 0)
        Next
        Grid_Input.Column(0).Width = 50
        Grid_Input.Column(1).Width = 100
        Grid_Input.Column(2).Width = 50
        Grid_Input.AllowUserSort() = True

        Grid_Input.Locked = False
        ' The index column is rewritten by bt_Go_Click on every run, so it cannot be edited.
        Grid_Input.Column(0).Locked = True

        ' The input list has a fixed size; only non-empty part-number cells among rows 1 to 499
        ' are processed.
        Grid_Input.Rows = 500
        Application.DoEvents()
    End Sub

    'Grid_QueryInfo
    Private Sub InitGrid_QueryInfo(ByVal BomPnCount As Integer, ByRef bomArray As ArrayList)

        ' NewFile discards the rows and extra BOM columns of the previous run, so each query
        ' starts from the header only.
        Grid_QueryInfo.NewFile()
        Grid_QueryInfo.AllowUserSort() = False
        Grid_QueryInfo.DisplayFocusRect() = False
        Grid_QueryInfo.ExtendLastCol() = True
        Grid_QueryInfo.DisplayRowArrow() = True
        Grid_QueryInfo.BoldFixedCell() = False
        Grid_QueryInfo.SortIndicatorStyle() = FlexCell.SortIndicatorStyleEnum.sisGrid

        Grid_QueryInfo.Cols = 8

        For i As Integer = 0 To 7
            Grid_QueryInfo.Cell(0, i).Text = m_COLS_NAME_QUERYINFO(i, 0)
        Next

        ' Appends one column per valid BOM, headed with its part number, after the 8 fixed
        ' columns.
        If (BomPnCount > 0) Then
            For i As Integer = 0 To BomPnCount - 1
                Grid_QueryInfo.Cols += 1
                Grid_QueryInfo.Cell(0, Grid_QueryInfo.Cols - 1).Text = bomArray.Item(i)
            Next
        End If

        Grid_QueryInfo.Column(0).Width = My.Settings.FORM_合并用料查询_COL_WIDTH_序号
        Grid_QueryInfo.Column(1).Width = My.Settings.FORM_合并用料查询_COL_WIDTH_料号PN
        Grid_QueryInfo.Column(2).Width = My.Settings.FORM_合并用料查询_COL_WIDTH_物料名称
        Grid_QueryInfo.Column(3).Width = My.Settings.FORM_合并用料查询_COL_WIDTH_规格描述
        Grid_QueryInfo.Column(4).Width = My.Settings.FORM_合并用料查询_COL_WIDTH_单位
        Me.Height = My.Settings.FORM_合并用料查询_HEIGHT
        Me.Width = My.Settings.FORM_合并用料查询_WIDTH

        Grid_QueryInfo.AllowUserSort() = True

        Grid_QueryInfo.Locked = True
        ' Only the header row remains; CompareAndFillToGridByDataTable adds a row for each new
        ' component.
        Grid_QueryInfo.Rows = 1
        Application.DoEvents()
    End Sub

    Private Function QueryBom(ByVal BomName As String, ByRef dataTable As DataTable) As Boolean
        ' Doubling backticks keeps the BOM name inside the quoted identifier.
        Dim sql As String = "SELECT * FROM `bom_" & BomName.Replace("`", "``") & "`"
        QueryBom = False
        sql = sql & ""
        ' Clearing columns as well as rows lets the same DataTable take on the layout of whichever
        ' table is queried.
        dataTable.Rows.Clear()
        dataTable.Columns.Clear()
        If (SQL_Query(RIGHTS.SEARCH, sql, dataTable) = True) Then
            QueryBom = True
        End If
    End Function

    'SQL语句: CHECK TABLE `bom_料号`
    Private Function CheckBomExist(ByVal bomName As String, ByRef isExist As Boolean) As Boolean
        Dim sql As String = "CHECK TABLE `bom_" & bomName.Replace("`", "``") & "`"
        CheckBomExist = False
        m_Table.Rows.Clear()
        m_Table.Columns.Clear()
        isExist = False

        If (SQL_Query(RIGHTS.SEARCH, sql, m_Table) = True) Then
            If (m_Table.Rows.Count > 0) Then
                ' The fourth column of a CHECK TABLE result is the message text; any first-row
                ' message other than "OK" leaves isExist False while the call still reports
                ' success.
                If (m_Table.Rows(0).Item(3) = "OK") Then
                    isExist = True
                End If
            End If
            ' True here means only that the query ran, not that the table exists; the caller reads
            ' isExist for that.
            CheckBomExist = True
        End If
    End Function

    Private Sub bt_Go_Click(sender As System.Object, e As System.EventArgs) Handles bt_Go.Click
        Dim pnStr As String = ""

        Dim validBomPnCount As Integer = 0
        validBomPnList.Clear()
        validBomBackupCountList.Clear()

        Dim tmpValidPnCount As Integer = 0
        Dim tmpCheckFlag As Boolean = False
        'Check 
        For i As Integer = 1 To Grid_Input.Rows - 1
            Grid_Input.Cell(i, COLS_INPUT.序号).Text = ""
            Grid_Input.Cell(i, COLS_INPUT.料号PN).BackColor = System.Drawing.Color.White
            Grid_Input.Cell(i, COLS_INPUT.数量).BackColor = System.Drawing.Color.White
        Next

        For i As Integer = 1 To Grid_Input.Rows - 1
            pnStr = Grid_Input.Cell(i, COLS_INPUT.料号PN).Text
            If (pnStr.Length > 0) Then
                tmpValidPnCount = tmpValidPnCount + 1
                tmpCheckFlag = True
                Dim bIsValid As Boolean = False
                ' An error in the lookup itself, as opposed to an invalid part number, stops the
                ' whole run.
                If (m_PartNumber.CheckPartNumber(pnStr, bIsValid) = ERROR_CODE.SUCCESS) Then
                    If (bIsValid = False) Then
                        Grid_Input.Cell(i, COLS_INPUT.料号PN).BackColor = System.Drawing.Color.Red
                        tmpCheckFlag = False
                    End If
                Else
                    MsgBox("查询BOM料号错误!")
                    Return
                End If

                ' bIsValid is reused here to receive the existence result.
                If (CheckBomExist(pnStr, bIsValid)) Then
                    If (bIsValid = False) Then
                        Grid_Input.Cell(i, COLS_INPUT.料号PN).BackColor = System.Drawing.Color.Red
                        tmpCheckFlag = False
                    End If
                Else
                    MsgBox("无法查询输入料号对应的料表是否存在，请检查网络连接!")
                    Return
                End If

                If (tmpCheckFlag = True) Then
                    Grid_Input.Cell(i, COLS_INPUT.料号PN).BackColor = System.Drawing.Color.Green
                    Dim strBackupCnt As String = Grid_Input.Cell(i, COLS_INPUT.数量).Text
                    Dim BackupCount As Integer = 0
                    Try
                        ' Empty or non-numeric text throws, and the quantity cell turns red;
                        ' numeric text that is not an integer is rounded by CInt.
                        BackupCount = CInt(strBackupCnt)
                        validBomPnCount += 1
                        validBomPnList.Add(pnStr)
                        validBomBackupCountList.Add(BackupCount)
                        Grid_Input.Cell(i, COLS_INPUT.数量).BackColor = System.Drawing.Color.Green
                    Catch ex As Exception
                        Grid_Input.Cell(i, COLS_INPUT.数量).BackColor = System.Drawing.Color.Red
                    End Try
                Else
                    Grid_Input.Cell(i, COLS_INPUT.料号PN).BackColor = System.Drawing.Color.Red
                End If

                ' Shows the running count of valid BOMs, so the rows valid, invalid, valid are
                ' numbered 1, 1, 2.
                Grid_Input.Cell(i, COLS_INPUT.序号).Text = validBomPnCount
            End If
        Next

        If (tmpValidPnCount > 0) Then
            ' Every non-empty row must pass before any query runs; one red row blocks the whole
            ' merge.
            If (validBomPnCount = tmpValidPnCount) Then
                'OK
            Else
                MsgBox("输入BOM料号列表存在错误")
                Return
            End If
        Else
            MsgBox("输入不能为空")
            Return
        End If

        InitGrid_QueryInfo(validBomPnCount, validBomPnList)
        '查询每个BOM_PN并填入.
        For bomIndex As Integer = 0 To validBomPnCount - 1
            Dim bomName As String = validBomPnList.Item(bomIndex)
            ' A BOM that cannot be read stops the run with a message.
            If (QueryBom(bomName, m_Table)) Then
                CompareAndFillToGridByDataTable(bomIndex)
            Else
                MsgBox("查询BOM料表错误,料号:" & bomName)
                Return
            End If
        Next
        '查找Partnumber的Name及其它信息
        For i As Integer = 1 To Grid_QueryInfo.Rows - 1
            If (Grid_QueryInfo.Cell(i, COLS_QUERYINFO.料号PN).Text.Length > 0) Then
                If (GetPNItemInfo(i) = False) Then
                    Return
                End If
            End If
        Next

        For i As Integer = 1 To Grid_QueryInfo.Rows - 1
            Dim tmp_PN As String = Grid_QueryInfo.Cell(i, COLS_QUERYINFO.料号PN).Text
            If (tmp_PN.Length > 0) Then
                Dim tmp_StorageCount As Integer = 0
                ' Every row was created with a numeric total, so this conversion has data to
                ' parse.
                Dim tmp_TotalCount As Integer = CInt(Grid_QueryInfo.Cell(i, COLS_QUERYINFO.总数量).Text)
                If (QueryStorageCount(tmp_PN, tmp_StorageCount) = True) Then
                    Grid_QueryInfo.Cell(i, COLS_QUERYINFO.库存数量).Text = tmp_StorageCount
                    ' Example: 60 in stock and a total of 35 gives a remainder of 25; a negative
                    ' value means a shortage.
                    Grid_QueryInfo.Cell(i, COLS_QUERYINFO.剩余数量).Text = tmp_StorageCount - tmp_TotalCount
                Else

                    Return
                End If

            End If
        Next
        MsgBox("查询完成.")
    End Sub

    ''' <summary>
    ''' Runs the same SUM twice, for rows flagged '0' and '1', and returns the first minus the
    ''' second; the second query runs only if the first succeeded.
    ''' </summary>
    Private Function QueryStorageCount(ByVal PartNumber As String, ByRef rCount As Integer) As Boolean
        Dim sql As String = "SELECT SUM(`" & CMaterialInOut.m_COLS_NAME(6) & "`) FROM "
        sql = sql & "`" & CMaterialInOut.cst_TABLE_NAME & "` "
        ' The collation makes the part-number match case-insensitive, matching the
        ' case-insensitive merge of BOM rows; backslashes and quotes are escaped for the string
        ' literal.
        sql = sql & " WHERE `" & CMaterialInOut.m_COLS_NAME(2) & "` COLLATE gbk_chinese_ci = '" & PartNumber.Replace("\", "\\").Replace("'", "''") & "' "
        QueryStorageCount = False
        Dim tmp_Count As Integer = 0
        'Query IN - OUT
        Dim sql_tmp As String
        sql_tmp = sql
        sql_tmp = sql_tmp & "AND `" & CMaterialInOut.m_COLS_NAME(1) & "` = '0'"
        m_Table.Rows.Clear()
        m_Table.Columns.Clear()
        If (SQL_Query(RIGHTS.MANAGE, sql_tmp, m_Table) = True) Then
            Try
                ' If no rows match, SUM returns NULL and CInt throws, so the count falls back to
                ' 0.
                tmp_Count = CInt(m_Table.Rows(0).Item(0))
            Catch ex As Exception
                tmp_Count = 0
            End Try
            QueryStorageCount = True
        End If
        Dim tmp_Count_Out As Integer = 0

        sql_tmp = sql
        sql_tmp = sql_tmp & "AND `" & CMaterialInOut.m_COLS_NAME(1) & "` = '1'"
        If (QueryStorageCount = True) Then
            QueryStorageCount = False
            m_Table.Rows.Clear()
            m_Table.Columns.Clear()
            If (SQL_Query(RIGHTS.MANAGE, sql_tmp, m_Table) = True) Then
                Try
                    tmp_Count_Out = CInt(m_Table.Rows(0).Item(0))
                Catch ex As Exception
                    tmp_Count_Out = 0
                End Try
                QueryStorageCount = True
            End If
        End If

        ' Set even when a query fails, so a failed lookup gives rCount 0, or just the inbound sum
        ' if only the second query failed.
        rCount = tmp_Count - tmp_Count_Out
    End Function
    ''' <summary>
    ''' Adds the BOM currently in m_Table into Grid_QueryInfo, reading column 2 as the component
    ''' part number and column 3 as its count per unit.
    ''' </summary>
    Private Sub CompareAndFillToGridByDataTable(ByVal bomIndex As Integer)
        Dim tmp_Rows As Integer = Grid_QueryInfo.Rows

        Dim rIndex As Integer = 0
        Dim rGridRowCount As Integer
        Dim tmp_PN As String = ""
        Dim tmp_bomCount As Integer = 0
        Dim tmp_TotalCount As Integer = 0
        Dim tmp_BackupCnt As Integer = validBomBackupCountList.Item(bomIndex)
        rGridRowCount = 0
        If (m_Table.Rows.Count > 0) Then
            For i As Integer = 0 To m_Table.Rows.Count - 1
                tmp_PN = m_Table.Rows(i).Item(2)
                tmp_bomCount = CInt(m_Table.Rows(i).Item(3))
                ' Example: a count of 2 per unit in a BOM with quantity 10 adds 20; the same part
                ' at 3 per unit in a second BOM with quantity 5 adds 15, for a total of 35.
                rGridRowCount = tmp_bomCount * tmp_BackupCnt

                Dim tmp_gridRowIndex As Integer = -1
                For j As Integer = 1 To Grid_QueryInfo.Rows - 1
                    ' The search is case-insensitive, so part numbers differing only in case share
                    ' one row.
                    If (Grid_QueryInfo.Cell(j, COLS_QUERYINFO.料号PN).Text.ToUpper = tmp_PN.ToUpper) Then
                        tmp_gridRowIndex = j
                        Exit For
                    End If
                Next
                ' Row 0 is the header, so a match is always at index 1 or above.
                If (tmp_gridRowIndex > 0) Then
                    Try
                        tmp_TotalCount = CInt(Grid_QueryInfo.Cell(tmp_gridRowIndex, COLS_QUERYINFO.总数量).Text)
                    Catch ex As Exception
                        tmp_TotalCount = 0
                    End Try
                    tmp_TotalCount += rGridRowCount
                    Grid_QueryInfo.Cell(tmp_gridRowIndex, COLS_QUERYINFO.总数量).Text = tmp_TotalCount
                Else
                    Grid_QueryInfo.Rows += 1
                    tmp_gridRowIndex = Grid_QueryInfo.Rows - 1
                    Grid_QueryInfo.Cell(tmp_gridRowIndex, COLS_QUERYINFO.料号PN).Text = tmp_PN
                    Grid_QueryInfo.Cell(tmp_gridRowIndex, COLS_QUERYINFO.总数量).Text = rGridRowCount
                End If
                ' Val of an empty cell is 0, so the first addition starts from zero, and a part
                ' listed twice in one BOM adds up in that BOM's column.
                Grid_QueryInfo.Cell(tmp_gridRowIndex, 8 + bomIndex).Text = CInt(Val(Grid_QueryInfo.Cell(tmp_gridRowIndex, 8 + bomIndex).Text)) + rGridRowCount
            Next
        End If

    End Sub

    Private Function GetPNItemInfo(ByVal gridRowIndex As Integer) As Boolean

        Dim PN As String
        Dim PN_Name As String = ""
        Dim PN_Spec_Des As String = ""
        Dim PN_Unit As String = ""
        Dim PN_Safe As Double = 0
        Dim PN_Image_Name(0) As Byte
        Dim PN_XZB As String = ""
        ' Cleared first, so a failed lookup leaves these cells empty instead of holding old text.
        Grid_QueryInfo.Cell(gridRowIndex, COLS_QUERYINFO.物料名称).Text = ""
        Grid_QueryInfo.Cell(gridRowIndex, COLS_QUERYINFO.规格描述).Text = ""
        Grid_QueryInfo.Cell(gridRowIndex, COLS_QUERYINFO.单位).Text = ""

        GetPNItemInfo = False
        PN = Grid_QueryInfo.Cell(gridRowIndex, COLS_QUERYINFO.料号PN).Text

        If (m_PartNumber.QueryItem(PN, PN_Name, PN_Spec_Des, PN_Unit, PN_Safe, PN_XZB) = ERROR_CODE.SUCCESS) Then
            Grid_QueryInfo.Cell(gridRowIndex, COLS_QUERYINFO.物料名称).Text = PN_Name
            Grid_QueryInfo.Cell(gridRowIndex, COLS_QUERYINFO.规格描述).Text = PN_Spec_Des
            Grid_QueryInfo.Cell(gridRowIndex, COLS_QUERYINFO.单位).Text = PN_Unit
            GetPNItemInfo = True
            Exit Function
        Else
            MsgBox("查询物料信息错误,料号:" & PN)
        End If
    End Function

    Private Sub bt_ExportResult_Click(sender As System.Object, e As System.EventArgs) Handles bt_ExportResult.Click
        Dim sdlgSaveFile As New SaveFileDialog()
        sdlgSaveFile.DefaultExt = "xls"
        sdlgSaveFile.Filter = "Excel File|*.xls"
        If sdlgSaveFile.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then
            Exit Sub
        End If
        ' FlexCell writes the grid directly to the chosen file name.
        If (Grid_QueryInfo.ExportToExcel(sdlgSaveFile.FileName, True, True) = True) Then
            MsgBox("保存为Excel成功：" & sdlgSaveFile.FileName)
        Else
            MsgBox("保存失败!")
            Exit Sub
        End If
    End Sub
End Class
