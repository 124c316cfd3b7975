''' <summary>
''' Lets the user enter several BOM part numbers, each with a number of sets, checks them, and shows
''' the merged material requirement against stock. bt_Go_Click drives the whole run: it validates
''' each input row through CPartNumber and CheckBomExist and records the valid entries in two
''' parallel lists. It then rebuilds the result grid with one extra column per BOM, loads each bom_
''' table with QueryBom and merges it with CompareAndFillToGridByDataTable. Afterwards it fills
''' name, spec and unit through GetPNItemInfo and stock through QueryStorageCount, giving remaining
''' = stock minus total. The form-level m_Table is reused by every query, so each result must be
''' read before the next query runs.
''' </summary>
Public Class Form_合并备料查询

    ''' <summary>
    ''' Each row pairs a header caption with a flag; InitGrid_Input copies only the first field of
    ''' rows 0 to COLS_INPUT.max - 1 into header row 0, so the row order must match COLS_INPUT.
    ''' </summary>
    Public Shared m_COLS_NAME_INPUT(,) As String = {{"序号", "0"}, {"料号PN", "1"}, {"数量", "1"}}

    ''' <summary>
    ''' Captions for the eight fixed result columns, in the same order as COLS_QUERYINFO; the
    ''' per-BOM columns are appended after these at run time.
    ''' </summary>
    Public Shared m_COLS_NAME_QUERYINFO(,) As String = {{"序号", "0"}, {"料号PN", "1"}, {"物料名称", "0"}, {"规格描述", "0"}, {"单位", "0"}, {"总数量", "0"}, {"库存数量", "0"}, {"剩余数量", "0"}}

    Enum COLS_INPUT
        序号
        料号PN
        数量
        ''' <summary>
        ''' max equals the member count (3) and serves both as the column count and as the loop
        ''' bound for the header captions.
        ''' </summary>
        max
    End Enum

    Enum COLS_QUERYINFO
        序号
        料号PN
        物料名称
        规格描述
        单位
        总数量
        库存数量
        剩余数量
        ''' <summary>
        ''' max is 8, so the first appended per-BOM column has index 8;
        ''' CompareAndFillToGridByDataTable relies on that offset as 8 + bomIndex.
        ''' </summary>
        max
    End Enum


    ''' <summary>
    ''' Only the input grid is built on load; the result grid is rebuilt on each query because its
    ''' column count depends on how many BOMs were entered.
    ''' </summary>
    Private Sub Form_合并备料查询_Load(sender As Object, e As EventArgs) Handles Me.Load
        Call InitGrid_Input()



    End Sub

    Private Sub InitGrid_Input()
        Dim index As Integer = 0

        Grid_Input.NewFile()

        Grid_Input.AllowUserSort = False '允许排序
        Grid_Input.DisplayFocusRect = False  '聚焦方框不显示
        Grid_Input.ExtendLastCol = True  '最后一列延伸了
        Grid_Input.DisplayRowArrow = True   '显示当前行箭头
        Grid_Input.BoldFixedCell = False  '固定单元不加粗
        Grid_Input.SortIndicatorStyle = FlexCell.SortIndicatorStyleEnum.Triangle
        Grid_Input.Cols = COLS_INPUT.max
        For index = 0 To COLS_INPUT.max - 1
            Grid_Input.Cell(0, index).Text = m_COLS_NAME_INPUT(index, 0)
        Next
        Grid_Input.Column(COLS_INPUT.序号).Width = 50
        Grid_Input.Column(COLS_INPUT.料号PN).Width = 100
        Grid_Input.Column(COLS_INPUT.数量).Width = 50
        Grid_Input.AllowUserSort = True
        Grid_Input.Locked = False
        Grid_Input.Column(COLS_INPUT.序号).Locked = True

        ' A fixed 500 rows, with row 0 as the header, gives 499 entry rows; bt_Go scans all of
        ' them and skips rows whose part number is empty.
        Grid_Input.Rows = 500


        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Rebuilds the result grid from scratch: eight fixed columns, then one column per valid BOM
    ''' whose header is that BOM's part number, taken in order from bomArray. Widths of the first
    ''' five columns and the form size come from application settings.
    ''' </summary>
    Private Sub InitGrid_QueryInfo(BomPnCount As Integer, ByRef bomArray As ArrayList)
        Dim index As Integer = 0

        Grid_QueryInfo.NewFile()

        Grid_QueryInfo.AllowUserSort = False '允许排序
        Grid_QueryInfo.DisplayFocusRect = False  '聚焦方框不显示
        Grid_QueryInfo.ExtendLastCol = True  '最后一列延伸了
        Grid_QueryInfo.DisplayRowArrow = True   '显示当前行箭头
        Grid_QueryInfo.BoldFixedCell = False  '固定单元不加粗
        Grid_QueryInfo.SortIndicatorStyle = FlexCell.SortIndicatorStyleEnum.Triangle
        Grid_QueryInfo.Cols = COLS_QUERYINFO.max
        For index = 0 To COLS_QUERYINFO.max - 1
            Grid_QueryInfo.Cell(0, index).Text = m_COLS_NAME_QUERYINFO(index, 0)
        Next
        If (BomPnCount > 0) Then

            For idx = 0 To BomPnCount - 1
                Grid_QueryInfo.Cols += 1
                Grid_QueryInfo.Cell(0, Grid_QueryInfo.Cols - 1).Text = bomArray(idx)
            Next

        End If
        Grid_QueryInfo.Column(COLS_QUERYINFO.序号).Width = My.Settings.FORM_合并用料查询_COL_WIDTH_序号
        Grid_QueryInfo.Column(COLS_QUERYINFO.料号PN).Width = My.Settings.FORM_合并用料查询_COL_WIDTH_料号PN
        Grid_QueryInfo.Column(COLS_QUERYINFO.物料名称).Width = My.Settings.FORM_合并用料查询_COL_WIDTH_物料名称
        Grid_QueryInfo.Column(COLS_QUERYINFO.规格描述).Width = My.Settings.FORM_合并用料查询_COL_WIDTH_规格描述
        Grid_QueryInfo.Column(COLS_QUERYINFO.单位).Width = My.Settings.FORM_合并用料查询_COL_WIDTH_单位

        Me.Height = My.Settings.FORM_合并用料查询_HEIGHT
        Me.Width = My.Settings.FORM_合并用料查询_WIDTH
        Grid_QueryInfo.AllowUserSort = True
        Grid_QueryInfo.Locked = True
        ' Only the header row remains, so CompareAndFillToGridByDataTable appends every part row.
        Grid_QueryInfo.Rows = 1


        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Shared scratch table: CheckBomExist, QueryBom (as called from bt_Go) and QueryStorageCount
    ''' all clear and refill it, and CompareAndFillToGridByDataTable reads it, so each BOM must be
    ''' merged right after its QueryBom call, before any other query runs.
    ''' </summary>
    Private m_Table As DataTable = New DataTable
    Private m_InitOver As Boolean = False

    ''' <summary>
    ''' Loads the whole table bom_&lt;name&gt; into dataTable after clearing its rows and columns;
    ''' backticks in the name are doubled inside the quoted identifier. Returns only whether
    ''' SQL_Query reported success.
    ''' </summary>
    Private Function QueryBom(ByVal BomName As String, ByRef dataTable As DataTable) As Boolean
        Dim return_val As Boolean = False
        Dim StrSqlCmd As String = ""

        StrSqlCmd = "SELECT * FROM `bom_" + Replace(BomName, "`", "``") + "`"
        Dim cmdtext As String = StrSqlCmd
        dataTable.Rows.Clear()
        dataTable.Columns.Clear()

        If (SQL_Query(COL_RIGHTS.料号管理, cmdtext, dataTable)) Then
            return_val = True
        End If

        Return return_val
    End Function

    ''' <summary>
    ''' Runs CHECK TABLE on bom_&lt;name&gt;. The return value says whether the query ran, while
    ''' isExist is set only when the first result row's fourth column (the message text in MySQL's
    ''' CHECK TABLE output) reads OK. A missing table therefore yields True with isExist False.
    ''' </summary>
    Private Function CheckBomExist(ByVal bomName As String, ByRef isExist As Boolean) As Boolean
        Dim return_val As Boolean = False
        Dim StrSqlCmd As String = ""

        StrSqlCmd = "CHECK TABLE `bom_" + Replace(bomName, "`", "``") + "`"
        Dim cmdtext As String = StrSqlCmd
        m_Table.Rows.Clear()
        m_Table.Columns.Clear()
        isExist = False

        If (SQL_Query(COL_RIGHTS.料号管理, cmdtext, m_Table)) Then
            If (m_Table.Rows.Count > 0) Then
                If (m_Table.Rows(0).Item(3) = "OK") Then
                    isExist = True

                End If

            End If

            return_val = True
        End If

        Return return_val

    End Function

#Region "显示合并后用料信息"
    Dim m_PartNumber As CPartNumber = New CPartNumber

    ''' <summary>
    ''' Part numbers and set counts of the rows that passed validation, kept in matching order; an
    ''' index into one list is an index into the other and picks the per-BOM result column.
    ''' </summary>
    Dim validBomPnList As ArrayList = New ArrayList
    Dim validBomBackupCountList As ArrayList = New ArrayList

    ''' <summary>
    ''' Runs the query in stages: validate the input rows, rebuild the result grid, merge every BOM,
    ''' fill item details, then fill stock and remaining quantity. Any failed lookup shows a message
    ''' and returns at once, leaving the grids as far as they got.
    ''' </summary>
    Private Sub bt_Go_Click(sender As Object, e As EventArgs) Handles bt_Go.Click
        Dim BOM_PN As String = ""
        Dim validBomCount As Integer = 0
        Dim tempBomPn As String = ""

        '  Stp1 获取列表，并验证。

        validBomPnList.Clear()
        validBomBackupCountList.Clear()

        Dim listCount As Integer = 0
        Dim isValid As Boolean = False

        ' Clears the previous numbering and colours so each run marks the rows afresh.
        For index = 1 To Grid_Input.Rows - 1
            Grid_Input.Cell(index, COLS_INPUT.序号).Text = ""
            Grid_Input.Cell(index, COLS_INPUT.料号PN).BackColor = Color.White
            Grid_Input.Cell(index, COLS_INPUT.数量).BackColor = Color.White
        Next


        For index = 1 To Grid_Input.Rows - 1
            BOM_PN = Grid_Input.Cell(index, COLS_INPUT.料号PN).Text

            If (BOM_PN.Length > 0) Then
                listCount += 1
                isValid = True


                Dim isExist As Boolean = False
                ' A row is valid only if it passes both checks, a known part number and an
                ' existing bom_ table. A query failure in either check aborts the whole run, while
                ' a negative answer only marks the row red.
                If (m_PartNumber.CheckPartNumber(BOM_PN, isExist) = ERROR_CODE.SUCCESS) Then
                    If (Not isExist) Then
                        Grid_Input.Cell(index, COLS_INPUT.料号PN).BackColor = Color.Red
                        isValid = False
                    End If

                Else
                    MsgBox("查询BOM料号错误!")
                    Return
                End If

                '检查表是否存在
                If (CheckBomExist(BOM_PN, isExist)) Then
                    If (Not isExist) Then
                        Grid_Input.Cell(index, COLS_INPUT.料号PN).BackColor = Color.Red
                        isValid = False
                    End If

                Else
                    MsgBox("无法查询输入料号对应的料表是否存在，请检查网络连接!")
                    Return
                End If


                If (isValid) Then
                    Grid_Input.Cell(index, COLS_INPUT.料号PN).BackColor = Color.Green
                    Dim backupCountString As String = Grid_Input.Cell(index, COLS_INPUT.数量).Text
                    Dim backupCount As Integer = 0
                    Try
                        ' CInt throws on empty or non-numeric text, so a valid part number with an
                        ' unusable quantity is marked red and not added, which later makes
                        ' validBomCount differ from listCount.
                        backupCount = CInt(backupCountString)
                        validBomCount += 1
                        validBomPnList.Add(BOM_PN)
                        validBomBackupCountList.Add(backupCount)
                        Grid_Input.Cell(index, COLS_INPUT.数量).BackColor = Color.Green
                    Catch ex As Exception
                        Grid_Input.Cell(index, COLS_INPUT.数量).BackColor = Color.Red
                    End Try


                Else
                    Grid_Input.Cell(index, COLS_INPUT.料号PN).BackColor = Color.Red
                End If

                ' Shows the running count of valid rows, so an invalid row repeats the number of
                ' the last valid one; for example, rows that are valid, invalid, valid show 1, 1,
                ' 2.
                Grid_Input.Cell(index, COLS_INPUT.序号).Text = validBomCount
            End If

        Next


        ' Any non-empty row that failed validation stops the query; nothing is merged unless every
        ' entered row is valid.
        If (listCount > 0) Then
            If (validBomCount <> listCount) Then
                MsgBox("输入BOM料号列表存在错误")
                Return
            End If
        Else
            MsgBox("输入不能为空")
            Return
        End If

        InitGrid_QueryInfo(validBomCount, validBomPnList)

        ' Each BOM is loaded into m_Table and merged at once, with index selecting both its set
        ' count and its result column.
        For index = 0 To validBomCount - 1
            tempBomPn = validBomPnList(index)
            If (QueryBom(tempBomPn, m_Table)) Then
                CompareAndFillToGridByDataTable(index)
            Else
                MsgBox("查询料表错误,料号:" + tempBomPn)
                Return
            End If

        Next

        '查询物料对应的信息
        For index = 1 To Grid_QueryInfo.Rows - 1
            If (Grid_QueryInfo.Cell(index, COLS_QUERYINFO.料号PN).Text.Length > 0) Then
                If (GetPNItemInfo(index)) Then
                Else
                    Return

                End If

            End If
        Next

        For index = 1 To Grid_QueryInfo.Rows - 1

            Dim PNString As String = Grid_QueryInfo.Cell(index, COLS_QUERYINFO.料号PN).Text
            If (PNString.Length > 0) Then
                Dim storageCount As Integer = 0

                ' 总数量 was written for every appended row during merging, so this text holds the
                ' merged total.
                Dim totalCount As Integer = CInt(Grid_QueryInfo.Cell(index, COLS_QUERYINFO.总数量).Text)
                If (QueryStorageCount(PNString, storageCount)) Then
                    Grid_QueryInfo.Cell(index, COLS_QUERYINFO.库存数量).Text = storageCount
                    ' Remaining = stock - total; for example, stock 4 and total 11 gives -7, a
                    ' shortfall.
                    Grid_QueryInfo.Cell(index, COLS_QUERYINFO.剩余数量).Text = storageCount - totalCount

                Else
                    Return
                End If
            End If


        Next

        MsgBox("查询完成.")

    End Sub

    ''' <summary>
    ''' Computes net stock for a part: the sum of column 6 of the in/out table over rows whose
    ''' column 1 is '0', minus the same sum over rows whose column 1 is '1'. For example, 120 and 30
    ''' give 90. The part number is compared under the case-insensitive gbk_chinese_ci collation,
    ''' after backslashes and single quotes in the literal are doubled.
    ''' </summary>
    Private Function QueryStorageCount(PartNumber As String, ByRef rCount As Integer) As Boolean

        Dim return_val As Boolean = False
        Dim StrSqlCmd As String = ""

        StrSqlCmd = "SELECT SUM(`" + CMaterialInOut.m_COLS_NAME(6) + "`) FROM "
        StrSqlCmd += "`" + CMaterialInOut.cst_TABLE_NAME + "` "
        StrSqlCmd += " WHERE `" + CMaterialInOut.m_COLS_NAME(2) + "` COLLATE gbk_chinese_ci = '" + Replace(Replace(PartNumber, "\", "\\"), "'", "''") + "' "

        Dim cmdtext As String = StrSqlCmd

        Dim amount As Integer = 0

        ' StrSqlCmd keeps the shared prefix so the second query can reuse it with the other filter
        ' value.
        cmdtext += "AND `" + CMaterialInOut.m_COLS_NAME(1) + "` = '" + "0" + "'"

        m_Table.Rows.Clear()
        m_Table.Columns.Clear()


        If (SQL_Query(RIGHTS.MANAGE, cmdtext, m_Table)) Then
            Try
                ' SUM over no matching rows yields NULL, and converting that to Integer throws, so
                ' a part with no records counts as 0.
                amount = m_Table.Rows(0).Item(0)
            Catch ex As Exception
                amount = 0
            End Try

            return_val = True
        End If

        Dim backupCount As Integer = 0
        cmdtext = StrSqlCmd
        cmdtext += "AND `" + CMaterialInOut.m_COLS_NAME(1) + "` = '" + "1" + "'"


        ' The second query runs only if the first succeeded; if either fails the function returns
        ' False, yet rCount is still written with whatever was summed.
        If (return_val) Then
            return_val = False
            m_Table.Rows.Clear()
            m_Table.Columns.Clear()
            If (SQL_Query(RIGHTS.MANAGE, cmdtext, m_Table)) Then
                Try
                    backupCount = m_Table.Rows(0).Item(0)
                Catch ex As Exception
                    backupCount = 0
                End Try

                return_val = True
            End If

        End If
        rCount = amount - backupCount
        Return return_val

    End Function
    ''' <summary>
    ''' Merges the BOM currently in m_Table into Grid_QueryInfo. Each BOM row's column 2 is taken as
    ''' the part number and column 3 as the per-set quantity, multiplied by this BOM's set count.
    ''' Example: part X with 2 per set in the first BOM (3 sets) and 1 per set in the second (5
    ''' sets) gives one row with total 11, 6 in column 8 and 5 in column 9.
    ''' </summary>
    Private Sub CompareAndFillToGridByDataTable(bomIndex As Integer)
        Dim newRowIndex As Integer = Grid_QueryInfo.Rows
        Dim findRowIndex As Integer = 0
        Dim PartNumber As String = ""
        Dim itemCount As Integer = 0
        Dim totalCount As Integer = 0


        Dim backupCount As Integer = validBomBackupCountList(bomIndex)
        Dim currentTotalCount As Integer = 0

        '主逻辑
        '遍历循环bomTable 与Grid_QueryInfo中的资料做比较，有则叠加数量，无则新增一行。


        If (m_Table.Rows.Count > 0) Then
            For index = 0 To m_Table.Rows.Count - 1

                PartNumber = m_Table.Rows(index).Item(2)
                itemCount = m_Table.Rows(index).Item(3)
                currentTotalCount = itemCount * backupCount

                findRowIndex = -1

                ' Linear search from row 1 (row 0 is the header), matching part numbers
                ' case-insensitively, so 'ab1' and 'AB1' share one row.
                For rowVal = 1 To Grid_QueryInfo.Rows - 1
                    If (Grid_QueryInfo.Cell(rowVal, COLS_QUERYINFO.料号PN).Text.ToUpper = PartNumber.ToUpper) Then
                        findRowIndex = rowVal
                        Exit For
                    End If
                Next

                ' findRowIndex stays -1 when nothing matched; 0 cannot occur because the search
                ' starts at row 1.
                If (findRowIndex > 0) Then
                    Try
                        totalCount = CInt(Grid_QueryInfo.Cell(findRowIndex, COLS_QUERYINFO.总数量).Text)
                    Catch ex As Exception
                        totalCount = 0
                    End Try
                    totalCount = totalCount + currentTotalCount

                    Grid_QueryInfo.Cell(findRowIndex, COLS_QUERYINFO.总数量).Text = totalCount

                Else
                    '新增一行
                    Grid_QueryInfo.Rows += 1
                    findRowIndex = Grid_QueryInfo.Rows - 1
                    Grid_QueryInfo.Cell(findRowIndex, COLS_QUERYINFO.料号PN).Text = PartNumber
                    Grid_QueryInfo.Cell(findRowIndex, COLS_QUERYINFO.总数量).Text = currentTotalCount
                End If
                ' The per-BOM cell is added to rather than overwritten, so a part listed twice in
                ' the same BOM sums both lines in that column as well as in the total.
                Dim bomCellText As String = Grid_QueryInfo.Cell(findRowIndex, 8 + bomIndex).Text
                If (bomCellText.Length > 0) Then currentTotalCount += CInt(bomCellText)
                Grid_QueryInfo.Cell(findRowIndex, 8 + bomIndex).Text = currentTotalCount

            Next

        End If


    End Sub
    '根据型号获取对应的规格，描述，单位信息
    Private Function GetPNItemInfo(gridRowIndex As Integer) As Boolean
        ' The name, spec and unit cells are cleared first so a failed lookup leaves them empty
        ' rather than stale; of QueryItem's outputs, only these three are written to the grid.
        Dim retVal As Boolean = False

        Dim itemName As String = ""
        Dim itemDescrip As String = ""
        Dim itemUnit As String = ""
        Dim itemIn As Double = 0
        Dim itemOut As Byte() = New Byte(0) {}
        Dim itemSafeCount As String = ""

        Grid_QueryInfo.Cell(gridRowIndex, COLS_QUERYINFO.物料名称).Text = ""
        Grid_QueryInfo.Cell(gridRowIndex, COLS_QUERYINFO.规格描述).Text = ""
        Grid_QueryInfo.Cell(gridRowIndex, COLS_QUERYINFO.单位).Text = ""

        Dim PartNumber As String = Grid_QueryInfo.Cell(gridRowIndex, COLS_QUERYINFO.料号PN).Text

        If (m_PartNumber.QueryItem(PartNumber, itemName, itemDescrip, itemUnit, itemIn, itemSafeCount) = ERROR_CODE.SUCCESS) Then
            Grid_QueryInfo.Cell(gridRowIndex, COLS_QUERYINFO.物料名称).Text = itemName
            Grid_QueryInfo.Cell(gridRowIndex, COLS_QUERYINFO.规格描述).Text = itemDescrip
            Grid_QueryInfo.Cell(gridRowIndex, COLS_QUERYINFO.单位).Text = itemUnit

            retVal = True
        Else
            MsgBox("查询物料信息错误,料号:" + PartNumber)
        End If

        Return retVal

    End Function

#End Region
    ''' <summary>
    ''' Writes the result grid, including the per-BOM columns, to the chosen .xls file; cancelling
    ''' the dialog does nothing.
    ''' </summary>
    Private Sub bt_ExportResult_Click(sender As Object, e As EventArgs) Handles bt_ExportResult.Click

        Dim file_Save As SaveFileDialog = New SaveFileDialog()
        file_Save.DefaultExt = "xls"
        file_Save.Filter = "Excel File|*.xls"

        If (file_Save.ShowDialog() <> DialogResult.OK) Then
            Exit Sub
        End If

        If (Grid_QueryInfo.ExportToExcel(file_Save.FileName, True, True)) Then

            MsgBox("保存为Excel成功：" + file_Save.FileName)
        Else
            MsgBox("保存失败!")


        End If

    End Sub

End Class
