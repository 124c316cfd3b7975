''' <summary>
''' Looks up part numbers typed or loaded into a grid and shows, for each part, the net quantity and
''' the stock locations in every store returned by CStore.QueryAll. On load the form restores its
''' window geometry, checks rights, builds the store list and then the grid headers, which have two
''' columns per store. Add fills the part-number column from a filtered query. Query walks the grid
''' rows and runs per-store SQL for counts and locations. All queries share the single m_Table, so
''' each lookup's rows must be read before the next query clears it; column widths and window
''' geometry are saved to settings as the user changes them.
''' </summary>
Public Class Form_QueryStorage
    Enum COLS
        序号 = 0
        料号 = 1
        物料名称 = 2
        规格描述 = 3
        总数量 = 4
        START
    End Enum
    ''' <summary>
    ''' Shared result table used by GetStoreList, QueryData_Quick and QueryStorageCount, and passed
    ''' into QueryStorageLocation; each one clears or replaces it, so its contents are valid only
    ''' until the next query.
    ''' </summary>
    Private m_Table As New DataTable
    ''' <summary>
    ''' Holds the second column of each CStore.QueryAll row; position j in this list is the store
    ''' index passed to the query functions and maps to grid columns START + 2j and START + 2j + 1.
    ''' </summary>
    Private 仓库列表 As New ArrayList
    Private m_PartNumber As New CPartNumber
    ''' <summary>
    ''' Becomes True only at the end of Load, so the Resize and LocationChanged handlers ignore the
    ''' geometry changes Load makes while restoring settings.
    ''' </summary>
    Dim m_InitOver As Boolean = False

    ''' <summary>
    ''' Doubles backslashes and single quotes so the value can sit inside a single-quoted MySQL
    ''' literal, e.g. O'Neil becomes O''Neil; concatenating with "" first turns any object into its
    ''' string form.
    ''' </summary>
    Private Function EscapeSql(ByVal value As Object) As String
        Return ("" & value).Replace("\", "\\").Replace("'", "''")
    End Function

    Private Function GetStoreList() As Boolean
        Dim mStore As New CStore

        '--------------GET  AVALIABLE STORE LIST--------------------
        仓库列表.Clear()
        ' Columns are cleared too so QueryAll can rebuild the schema; if it fails the list stays
        ' empty and the grid gets no store columns.
        m_Table.Rows.Clear()
        m_Table.Columns.Clear()
        If mStore.QueryAll(m_Table) = ERROR_CODE.SUCCESS Then
            Dim i As Integer
            For i = 0 To m_Table.Rows.Count - 1
                仓库列表.Add(m_Table.Rows(i).Item(1))
            Next
            Return True
        Else
            Return False
        End If


    End Function
    ''' <summary>
    ''' Builds row 0 with five fixed columns, then a pair of columns per store: one headed by the
    ''' store entry, one by the location header. With three stores Cols ends at 5 + 6 = 11, with
    ''' store 0 at columns 5 and 6 and store 2 at 9 and 10.
    ''' </summary>
    Private Sub Set_GridTitles()
        Dim i As Integer = COLS.START
        ' 500 rows, header included, leave empty rows for typing part numbers.
        Grid1.Rows = 500
        Grid1.Cols = COLS.START
        Grid1.Cell(0, COLS.序号).Text = "序号"
        Grid1.Cell(0, COLS.料号).Text = "料号"
        Grid1.Cell(0, COLS.物料名称).Text = "物料名称"
        Grid1.Cell(0, COLS.规格描述).Text = "规格描述"
        Grid1.Cell(0, COLS.总数量).Text = "总数量"

        For Each s As String In 仓库列表
            Grid1.Cols += 1
            Grid1.Cell(0, i).Text = s
            i += 1
            Grid1.Cols += 1
            Grid1.Cell(0, i).Text = "库位"
            i += 1
        Next
        ' Row 0 and the sequence column stay in place while scrolling.
        Grid1.FixedRows = 1
        Grid1.FixedCols = 1
    End Sub

    Private Sub Form_QueryStorage_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Width = My.Settings.FORM_QUERYSTORAGE_WIDTH
        Me.Height = My.Settings.FORM_QUERYSTORAGE_HEIGHT
        Me.Left = My.Settings.FORM_QUERYSTORAGE_X
        Me.Top = My.Settings.FORM_QUERYSTORAGE_Y
        Me.WindowState = My.Settings.FORM_QUERYSTORAGE_WINSTATE
        '--------------------check right--------------------
        If (Current_Rights(3) And RIGHTS.READ) AndAlso (Current_Rights(4) And RIGHTS.READ) Then
        Else
            ' Reached when READ is missing from either Current_Rights(3) or Current_Rights(4);
            ' both buttons need both rights.
            bt_Query.Enabled = False
            bt_Add.Enabled = False
        End If

        ' Headers are built even after a failure, leaving only the five fixed columns.
        If GetStoreList() = False Then
            MsgBox("无法获取仓库列表，请检查网络连接！")
        End If

        Set_GridTitles()

        '--------------LOAD GRID FOMATE--------------------
        CGirdInfo.LoadGridInfo("物料库存查询", Me.Grid1)
        m_InitOver = True
    End Sub

    Private Sub bt_Add_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_Add.Click
        '-----------WHEN ADD, CLEAR ALL, AND ADD FORMATE----------------
        Grid1.NewFile()
        Set_GridTitles()
        If m_Table IsNot Nothing Then
            m_Table.Dispose()
        End If
        m_Table = New DataTable
        QueryData_Quick()
        Grid1.AllowUserSort = False
        Grid1.DisplayFocusRect = False

        Grid1.ExtendLastCol = True
        Grid1.DisplayRowArrow = True
        Grid1.BoldFixedCell = False
        Grid1.SortIndicatorStyle = CType(1, FlexCell.SortIndicatorStyleEnum)

        ' Keeps at least 500 rows, header included; with 820 matching parts Rows becomes 821, so
        ' every part gets a row below the header.
        If m_Table.Rows.Count < 500 Then
            Grid1.Rows = 500
        Else
            Grid1.Rows = m_Table.Rows.Count + 1
        End If

        Dim i As Integer = 0
        For i = 0 To m_Table.Rows.Count - 1
            ' Result row i goes to grid row i + 1 because row 0 is the header.
            Grid1.Cell(i + 1, COLS.料号).Text = m_Table.Rows(i).Item(0)
        Next
        For i = 1 To Grid1.Rows - 1
            Grid1.Cell(i, COLS.序号).Text = i
        Next
        ' After adding, the column layout saved by ColWidthChange is applied again.
        CGirdInfo.LoadGridInfo("物料库存查询", Me.Grid1)
        ' Sorting was turned off above so rows keep their order while they are filled.
        Grid1.AllowUserSort = True
    End Sub

    Private Sub bt_Clear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_Clear.Click
        ' Leaves only the header row; a later Query then does nothing, since it needs Rows > 1.
        Grid1.Rows = 1
    End Sub

    Private Sub bt_Delete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_Delete.Click
        ' FirstRow below 1 means the header or nothing is selected; only the first selected row is
        ' removed.
        If Grid1.Selection.FirstRow < 1 Then
            Exit Sub
        End If

        Grid1.RemoveItem(Grid1.Selection.FirstRow)
        Grid1.Selection.ClearAll()
    End Sub
    'storeIndex start from 0 ....
    Private Function QueryStorageCount(ByVal storeIndex As Integer, ByVal PartNumber As String, ByRef rCount As Integer) As Boolean
        ' Sums column 6 of the in/out table for one part in one store. The base query runs twice,
        ' with column 1 = '0' for in and '1' for out, and the difference is returned; e.g. in 120
        ' and out 45 give rCount 75.
        Dim s_SQL As String = "SELECT SUM(`" & CMaterialInOut.m_COLS_NAME(6) & "`) FROM "
        s_SQL &= "`" & CMaterialInOut.cst_TABLE_NAME & "` "
        s_SQL &= " WHERE `" & CMaterialInOut.m_COLS_NAME(2) & "` COLLATE gbk_chinese_ci = '" & EscapeSql(PartNumber) & "' "
        s_SQL &= "AND `" & CMaterialInOut.m_COLS_NAME(8) & "` = '" & EscapeSql(仓库列表(storeIndex)) & "' "
        Dim bFlag As Boolean = False
        Dim inCount As Integer = 0
        Dim outCount As Integer = 0
        Dim s_SQL_TEMP As String = s_SQL
        Dim mRet As Boolean
        Dim mException As Exception

        '----------------GET IN_STORAGE COUNT-------------------
        s_SQL_TEMP &= "AND `" & CMaterialInOut.m_COLS_NAME(1) & "` = '0'"
        ' Clears the shared m_Table, discarding whatever the previous query left there.
        m_Table.Rows.Clear()
        m_Table.Columns.Clear()

        If SQL_Query(RIGHTS.MANAGE, s_SQL_TEMP, m_Table) Then
            Try
                ' When no row matches, SUM yields NULL; converting it throws, and the catch turns
                ' it into 0, so a part never moved in a store counts as 0 rather than as a
                ' failure.
                inCount = m_Table.Rows(0).Item(0)
            Catch ex As Exception
                mException = ex
                inCount = 0
            End Try
            bFlag = True
        End If

        '-------------GET OUT STORAGE COUNT------------------

        s_SQL_TEMP = s_SQL
        s_SQL_TEMP &= "AND `" & CMaterialInOut.m_COLS_NAME(1) & "` = '1'"
        ' The out query runs only after the in query succeeded, so bFlag ends True only when both
        ' succeed.
        If bFlag Then
            bFlag = False
            m_Table.Rows.Clear()
            m_Table.Columns.Clear()
            mRet = SQL_Query(RIGHTS.MANAGE, s_SQL_TEMP, m_Table)
            If mRet Then
                Try
                    outCount = m_Table.Rows(0).Item(0)
                Catch ex As Exception
                    mException = ex
                    outCount = 0
                End Try
                bFlag = True
            End If
        End If

        ' rCount is written even when False is returned.
        rCount = inCount - outCount
        Return bFlag
    End Function
    'storeIndex start from 0 ....
    Private Function QueryStorageLocation(ByVal storeIndex As Integer, ByVal PartNumber As String, ByRef dataTable As DataTable) As Boolean
        ' Returns the distinct values of column 9 for the part and store, limited to rows whose
        ' column 11 compares greater than the string '0'.
        Dim s_SQL As String = "SELECT DISTINCT `" & CMaterialInOut.m_COLS_NAME(9) & "` FROM "
        s_SQL &= "`" & CMaterialInOut.cst_TABLE_NAME & "` "
        s_SQL &= " WHERE `" & CMaterialInOut.m_COLS_NAME(2) & "` COLLATE gbk_chinese_ci = '" & EscapeSql(PartNumber) & "' "
        s_SQL &= "AND `" & CMaterialInOut.m_COLS_NAME(8) & "` = '" & EscapeSql(仓库列表(storeIndex)) & "' "
        Dim bFlag As Boolean = False
        Dim s_SQL_TEMP As String
        s_SQL_TEMP = s_SQL
        s_SQL_TEMP &= "AND `" & CMaterialInOut.m_COLS_NAME(11) & "` > '0'"
        ' The caller passes m_Table, so this replaces the rows QueryStorageCount just used.
        dataTable.Rows.Clear()
        dataTable.Columns.Clear()

        If SQL_Query(RIGHTS.MANAGE, s_SQL_TEMP, dataTable) Then
            bFlag = True
        End If

        Return bFlag
    End Function
    ''' <summary>
    ''' For each row after the header, checks the part number, fills name and description, then
    ''' writes each store's net count and comma-joined locations, and finally the total when every
    ''' store count succeeded.
    ''' </summary>
    Private Sub bt_Query_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_Query.Click
        '----------------------QUERY ITEM------------------
        Dim PartNumber As String
        Dim itemName As String = ""
        Dim itemDisp As String = ""
        Dim itemCate As String = ""
        Dim itemFactor As Double = 0
        Dim itemUnit As String = ""
        Dim success_count As Integer = 0
        Dim failed_count As Integer = 0
        Dim query_count As Integer
        Dim sum As Integer
        Dim bStockResult As Boolean
        Dim strStockLocation As String
        Dim bExist As Boolean

        lbl_Result.Text = ""
        ' Drawing stays off until Refresh at the end, so the grid is not repainted cell by cell.
        Grid1.AutoRedraw = False
        '----------------CLEAR OLD QUERY RESULT-------------------
        If Grid1.Rows > 1 Then
            Dim i As Integer = 1
            For i = 1 To Grid1.Rows - 1
                ' Resets part-cell backgrounds to the colour of the top-left header cell.
                Grid1.Cell(i, COLS.料号).BackColor = Grid1.Cell(0, 0).BackColor
            Next

            '-----------------CLEAR OLD QUERT RESULT------------------
            query_count = 0
            sum = 0
            success_count = 0
            failed_count = 0

            itemName = ""
            itemDisp = ""
            itemCate = ""
            itemFactor = 0
            itemUnit = ""

            For i = 1 To Grid1.Rows - 1
                Grid1.Cell(i, COLS.序号).Text = i
                bExist = False
                sum = 0
                ' k is the current store's count column: START for store 0, then 2 more for each
                ' store.
                Dim k As Integer = COLS.START
                '----------------QUERY STORAGE COUNT--------------------
                For j As Integer = 0 To 仓库列表.Count - 1
                    PartNumber = Grid1.Cell(i, COLS.料号).Text
                    If PartNumber.Length > 0 Then
                        Dim bValidPN As Boolean = True
                        ' Rows whose check fails or reports an invalid part count as failed and
                        ' get no store columns.
                        If m_PartNumber.CheckPartNumber(PartNumber, bValidPN) = ERROR_CODE.SUCCESS Then
                            If bValidPN = False Then
                                bExist = False
                            Else
                                itemName = ""
                                itemDisp = ""
                                itemCate = ""
                                itemFactor = 0
                                itemUnit = ""
                                ' The item lookup repeats for every store; if it fails, the name
                                ' and description cells keep their old text.
                                If m_PartNumber.QueryItem(PartNumber, itemName, itemDisp, itemCate, itemFactor, itemUnit) = ERROR_CODE.SUCCESS Then
                                    Grid1.Cell(i, COLS.物料名称).Text = itemName
                                    Grid1.Cell(i, COLS.规格描述).Text = itemDisp
                                End If
                                If QueryStorageCount(j, Grid1.Cell(i, COLS.料号).Text, query_count) Then
                                    Grid1.Cell(i, k).Text = query_count
                                    sum += query_count
                                    ' The part cell's colour ends up showing only the last store's
                                    ' result: green for success, red for failure.
                                    Grid1.Cell(i, COLS.料号).ForeColor = Color.Green
                                    ' At j = 0 the flag comes from this success alone; at later
                                    ' stores it survives only if it is still True, so an earlier
                                    ' failure sticks.
                                    bExist = (j = 0 OrElse bExist)
                                Else
                                    Grid1.Cell(i, COLS.料号).ForeColor = Color.Red
                                    bExist = False
                                End If
                                strStockLocation = ""
                                '----------------QUERY STORAGE LOCATION--------------------
                                If QueryStorageLocation(j, Grid1.Cell(i, COLS.料号).Text, m_Table) Then
                                    If m_Table.Rows.Count > 0 Then
                                        For iRowIndex As Integer = 0 To m_Table.Rows.Count - 1
                                            ' Locations whose GetStockSum for this store and
                                            ' location is 0 or less are skipped; the rest are
                                            ' joined with commas, e.g. A1,B3.
                                            If (m_PartNumber.GetStockSum(CStr(仓库列表(j)), CStr(m_Table.Rows(iRowIndex).Item(0)), bStockResult) <= 0) Then
                                                Continue For
                                            End If
                                            If strStockLocation.Length > 0 Then
                                                strStockLocation &= ","
                                            End If
                                            strStockLocation &= m_Table.Rows(iRowIndex).Item(0)

                                        Next
                                    End If
                                End If
                                Grid1.Cell(i, k + 1).Text = strStockLocation
                                ' The size of 11 set two lines below overrides the 8 given here.
                                Grid1.Cell(i, COLS.总数量).Font = New Font("Arial", 8.0)
                                Grid1.Cell(i, COLS.总数量).FontSize = 11.0
                                Grid1.Cell(i, COLS.总数量).Alignment = FlexCell.AlignmentEnum.CenterCenter
                                Grid1.Cell(i, COLS.总数量).FontBold = True
                                Grid1.Cell(i, COLS.总数量).ForeColor = Color.Blue
                                Grid1.Cell(i, k).Alignment = FlexCell.AlignmentEnum.CenterCenter
                                Grid1.Cell(i, k + 1).Alignment = FlexCell.AlignmentEnum.CenterCenter
                            End If
                        Else
                            bExist = False
                        End If
                    Else
                        bExist = False
                    End If
                    k += 2
                Next
                ' bExist stays True only when every warehouse's count query succeeded, so only
                ' then are the total and the success count written. Blank rows among the 500 count
                ' as failed.
                If bExist Then
                    Grid1.Cell(i, COLS.总数量).Text = CStr(sum)
                    success_count += 1
                Else
                    failed_count += 1
                End If
            Next
            ' The total equals Rows - 1, since every data row counts as either a success or a
            ' failure.
            lbl_Result.Text = "查询完成: 共" & failed_count + success_count & "条, 成功" & success_count & "条"
        End If

        Grid1.Refresh()
        Grid1.AutoRedraw = True
    End Sub

    Private Sub Grid1_ColWidthChange(ByVal Sender As Object, ByVal e As FlexCell.Grid.ColWidthChangeEventArgs) Handles Grid1.ColWidthChange
        ' Saved under the same key that Load and bt_Add read, so widths survive reopening the form
        ' and refilling the grid.
        CGirdInfo.SaveGirdInfo("物料库存查询", Me.Grid1)
    End Sub

    Private Sub Form_QueryStorage_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If m_InitOver = True Then
            ' Settings are written on every resize once loading is over, so the last size and
            ' state are restored next time.
            My.Settings.FORM_QUERYSTORAGE_WIDTH = Me.Width
            My.Settings.FORM_QUERYSTORAGE_HEIGHT = Me.Height
            My.Settings.FORM_QUERYSTORAGE_WINSTATE = Me.WindowState
            My.Settings.Save()
        End If
    End Sub

    Private Sub Form_QueryStorage_LocationChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LocationChanged
        If m_InitOver = True Then
            My.Settings.FORM_QUERYSTORAGE_X = Me.Left
            My.Settings.FORM_QUERYSTORAGE_Y = Me.Top
            My.Settings.Save()
        End If

    End Sub

    ''' <summary>
    ''' Fills m_Table with column 1 of the part-number table. Each comma-separated term in tb_PN
    ''' becomes a LIKE '%term%' condition joined with AND, so "AB,12" matches only parts containing
    ''' both; with no text there is no WHERE and all parts are returned.
    ''' </summary>
    Private Sub QueryData_Quick()

        '-------------------------------------SQL COMMAND STR-------------------------------
        Dim s_SQL As String = "" '语句
        '-------------------------------------QUERY PART--------------------------------
        s_SQL = "SELECT `" & CPartNumber.m_COLS_NAME(1) & "`"
        s_SQL &= " FROM `" & CPartNumber.cst_TABLE_NAME & "`"

        If tb_PN.Text.Length > 0 Then
            s_SQL &= " WHERE "

            Dim first As Boolean = True
            If tb_PN.Text.Length > 0 Then
                Dim strs() As String = Split(tb_PN.Text, ",")
                Dim i As Integer
                For i = 0 To strs.Length - 1
                    If first Then
                        first = False
                    Else
                        s_SQL &= "" & " AND "
                    End If
                    s_SQL &= "`" & CPartNumber.m_COLS_NAME(1) & "`"
                    s_SQL &= " COLLATE gbk_chinese_ci "
                    s_SQL &= " LIKE '%" & Form_QuerySim.GetLikeString(strs(i)) & "%'"
                    ' Declares slash as the escape character for the pattern produced by
                    ' GetLikeString.
                    s_SQL &= " escape '/'"
                Next
            End If


        End If

        ' Runs with READ_WRITE rights and fills m_Table in place for bt_Add to read.
        SQL_Query(RIGHTS.READ_WRITE, s_SQL, m_Table)

    End Sub

    Private Sub btn_SaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_SaveAs.Click
        Dim dlgSave As New SaveFileDialog
        dlgSave.DefaultExt = "xls"
        dlgSave.Filter = "Excel File|*.xls"
        ' Cancelling the dialog returns without exporting.
        If dlgSave.ShowDialog <> Windows.Forms.DialogResult.OK Then
            Exit Sub
        End If

        ' The message shown depends on whether ExportToExcel reports success.
        If Grid1.ExportToExcel(dlgSave.FileName, True, True) Then
            MsgBox("保存为Excel成功：" & dlgSave.FileName)
        Else
            MsgBox("保存失败!")
        End If
    End Sub

End Class
