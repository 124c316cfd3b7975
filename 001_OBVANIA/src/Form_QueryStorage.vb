' Shows, per part number, the stock held in each warehouse together with its bins and a total, in
' a FlexCell grid. On load the warehouse list is read once into 仓库列表, which fixes two grid columns
' per warehouse after the five fixed ones. The add button fills the part-number column from a
' filtered part query, and the query button walks every row and warehouse, asking for in-minus-out
' counts and stocked bins. m_Table is scratch space shared by the store, part, count and bin
' queries, so each clears or replaces it before use. Window geometry is written back to settings
' only after loading has finished.
Option Explicit On

Imports MySql.Data.MySqlClient
Public Class Form_QueryStorage
#Region "变量"
#Region "枚举"
    ''' <summary>
    ''' Grid column indexes: the unnamed members continue from 料号, so 物料名称=2, 规格描述=3, 总数量=4 and
    ''' START=5, the first of the per-warehouse column pairs.
    ''' </summary>
    Public Enum COLS
        序号 = 0
        料号 = 1
        物料名称
        规格描述
        总数量
        START
    End Enum
#End Region
    ''' <summary>
    ''' Scratch result table reused by GetStoreList, QueryStorageCount, QueryStorageLocation and
    ''' QueryData_Quick; its contents hold only until the next of those calls.
    ''' </summary>
    Private m_Table As New DataTable
    ''' <summary>
    ''' Warehouse names in query order; index j maps to grid columns START+2j (count) and START+2j+1
    ''' (bins) and is the storeIndex passed to the count and bin queries.
    ''' </summary>
    Private 仓库列表 As New ArrayList
    Private m_PartNumber As New CPartNumber
    ''' <summary>
    ''' Set at the end of Load so the Resize and LocationChanged handlers don't write settings while
    ''' the form is still applying them.
    ''' </summary>
    Private m_InitOver As Boolean = False
#End Region
#Region "函数"
    ''' <summary>
    ''' Reads every store into m_Table and keeps column 1 of each row as the warehouse name; returns
    ''' False if the store query fails, leaving the list empty.
    ''' </summary>
    Private Function GetStoreList() As Boolean
        Dim cStore As New CStore
        仓库列表.Clear()
        m_Table.Rows.Clear()
        m_Table.Columns.Clear()
        If cStore.QueryAll(m_Table) = ERROR_CODE.SUCCESS Then
            For i As Integer = 0 To m_Table.Rows.Count - 1
                仓库列表.Add(m_Table.Rows(i).Item(1))
            Next
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Resets the grid to 500 rows and the five fixed columns, then appends a name column and a bin
    ''' column per warehouse; with two warehouses the grid ends with 9 columns, 5 to 8 being the
    ''' pairs. Must run after GetStoreList, since the list drives the column count.
    ''' </summary>
    Private Sub Set_GridTitles()
        Grid1.Rows = 500
        Grid1.Cols = 5
        Grid1.Cell(0, COLS.序号).Text = "序号"
        Grid1.Cell(0, COLS.料号).Text = "料号"
        Grid1.Cell(0, COLS.料号 + 1).Text = "物料名称"
        Grid1.Cell(0, COLS.料号 + 2).Text = "规格描述"
        Grid1.Cell(0, COLS.料号 + 3).Text = "总数量"

        Dim j As Integer = COLS.START
        For Each sCol As String In 仓库列表
            Grid1.Cols += 1
            Grid1.Cell(0, j).Text = sCol
            j = j + 1
            Grid1.Cols += 1
            Grid1.Cell(0, j).Text = "库位"
            j = j + 1
        Next
        Grid1.FixedRows = 1
        Grid1.FixedCols = 1
    End Sub
#End Region
#Region "窗体事件"
    Private Sub Form_QueryStorage_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Width = My.Settings.FORM_QUERYSTORAGE_WIDTH
        Me.Height = My.Settings.FORM_QUERYSTORAGE_HEIGHT
        Me.Left = My.Settings.FORM_QUERYSTORAGE_X
        Me.Top = My.Settings.FORM_QUERYSTORAGE_Y

        Me.WindowState = My.Settings.FORM_QUERYSTORAGE_WINSTATE
        ' Query and add stay usable only when both rights entries 3 and 4 carry READ.
        If (Current_Rights(3) And RIGHTS.READ) = 0 _
            OrElse (Current_Rights(4) And RIGHTS.READ) = 0 Then
            bt_Query.Enabled = False
            bt_Add.Enabled = False
        End If
        ' Loading continues after a failure, giving a grid with only the fixed columns.
        If Not GetStoreList() Then
            MsgBox("无法获取仓库列表，请检查网络连接！")
        End If

        Set_GridTitles()
        LoadGridInfo("物料库存查询", Grid1)
        m_InitOver = True
    End Sub
    Private Sub bt_Add_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_Add.Click
        ' Rebuilds the grid from scratch: titles first, then a fresh m_Table that QueryData_Quick
        ' fills with the matching part numbers.
        Grid1.NewFile()
        Set_GridTitles()
        If Not m_Table Is Nothing Then
            m_Table.Dispose()
        End If
        m_Table = New DataTable
        QueryData_Quick()

        Grid1.AllowUserSort = False
        Grid1.DisplayFocusRect = False
        Grid1.ExtendLastCol = True
        Grid1.DisplayRowArrow = True
        Grid1.BoldFixedCell = False
        Grid1.SortIndicatorStyle = FlexCell.SortIndicatorStyleEnum.Picture
        ' Keeps at least 500 rows for manual entry; 620 matches give 621 rows, one per part plus
        ' the header.
        If m_Table.Rows.Count < 500 Then
            Grid1.Rows = 500
        Else
            Grid1.Rows = m_Table.Rows.Count + 1
        End If

        For i As Integer = 0 To m_Table.Rows.Count - 1
            Grid1.Cell(i + 1, COLS.料号).Text = m_Table.Rows(i).Item(0)
        Next
        ' Numbers every row, including the empty padding rows.
        For i As Integer = 1 To Grid1.Rows - 1
            Grid1.Cell(i, COLS.序号).Text = CStr(i)
        Next
        LoadGridInfo("物料库存查询", Grid1)
        Grid1.AllowUserSort = True
    End Sub
    Private Sub bt_Clear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_Clear.Click
        ' Keeps only the header row; the columns stay.
        Grid1.Rows = 1
    End Sub
    Private Sub bt_Delete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_Delete.Click
        ' Row 0 is the header and is never removed. Column 0 numbering isn't redone here; the next
        ' query rewrites it.
        If Grid1.Selection.FirstRow < 1 Then
            Exit Sub
        End If
        Grid1.RemoveItem(Grid1.Selection.FirstRow)
        Grid1.Selection.ClearAll()
    End Sub
    ''' <summary>
    ''' Stock of a part in warehouse storeIndex is the sum of column 6 over records with column 1
    ''' '0' minus the same sum with column 1 '1', e.g. 120 in and 45 out gives rCount 75. The second
    ''' query runs only if the first succeeded; the result is False if either fails, and rCount is
    ''' still assigned. Clears and reuses the shared m_Table.
    ''' </summary>
    Private Function QueryStorageCount(ByVal storeIndex As Integer, ByVal PartNumber As String, ByRef rCount As Integer) As Boolean
        Dim sSQL As String = "SELECT SUM(`" + CMaterialInOut.m_COLS_NAME(6) + "`) FROM "
        sSQL += "`" + CMaterialInOut.cst_TABLE_NAME + "` "
        sSQL += " WHERE `" + CMaterialInOut.m_COLS_NAME(2) + "` COLLATE gbk_chinese_ci = '" + MySqlHelper.EscapeString(PartNumber) + "' "
        sSQL &= "AND `" + CMaterialInOut.m_COLS_NAME(8) + "` = '" & 仓库列表(storeIndex) & "' "
        Dim bResult As Boolean = False
        Dim iIn As Integer = 0
        Dim sql As String = sSQL
        sql += "AND `" + CMaterialInOut.m_COLS_NAME(1) + "` = '0'"   '入库
        m_Table.Rows.Clear()
        m_Table.Columns.Clear()
        If SQL_Query(RIGHTS.MANAGE, sql, m_Table) Then

            Try
                ' A SUM over no matching records yields NULL, whose conversion to Integer throws;
                ' the catch turns that into 0.
                iIn = m_Table.Rows(0).Item(0)
            Catch ex As Exception
                iIn = 0
            End Try
            bResult = True
        End If
        Dim iOut As Integer = 0
        sql = sSQL
        sql += "AND `" + CMaterialInOut.m_COLS_NAME(1) + "` = '1'"   '出库
        If bResult Then
            bResult = False
            m_Table.Rows.Clear()
            m_Table.Columns.Clear()
            If SQL_Query(RIGHTS.MANAGE, sql, m_Table) Then
                Try
                    iOut = m_Table.Rows(0).Item(0)
                Catch ex As Exception
                    iOut = 0
                End Try
                bResult = True
            End If
        End If
        rCount = iIn - iOut
        Return bResult
    End Function
    ''' <summary>
    ''' Fills dataTable with the distinct column-9 values for the part and warehouse where column 11
    ''' is above '0'; returns whether the query ran.
    ''' </summary>
    Private Function QueryStorageLocation(ByVal storeIndex As Integer, ByVal PartNumber As String, ByRef dataTable As DataTable) As Boolean
        Dim sSQL As String = "SELECT DISTINCT `" + CMaterialInOut.m_COLS_NAME(9) + "` FROM "
        sSQL += "`" + CMaterialInOut.cst_TABLE_NAME + "` "
        sSQL += " WHERE `" + CMaterialInOut.m_COLS_NAME(2) + "` COLLATE gbk_chinese_ci = '" + MySqlHelper.EscapeString(PartNumber) + "' "
        sSQL &= "AND `" + CMaterialInOut.m_COLS_NAME(8) + "` = '" & 仓库列表(storeIndex) & "' "
        Dim bResult As Boolean = False
        Dim sql As String = sSQL
        sql += "AND `" + CMaterialInOut.m_COLS_NAME(11) + "` > '0'"

        dataTable.Rows.Clear()
        dataTable.Columns.Clear()
        If SQL_Query(RIGHTS.MANAGE, sql, dataTable) Then
            bResult = True
        End If

        Return bResult
    End Function
    ''' <summary>
    ''' For each grid row, fills name and description, each warehouse's count and bins, and the
    ''' total; the total and success tally only count rows where every warehouse's count succeeded.
    ''' Redraw is off during the loop and restored after Refresh.
    ''' </summary>
    Private Sub bt_Query_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_Query.Click
        '查询
        lbl_Result.Text = ""
        Grid1.AutoRedraw = False
        If Grid1.Rows > 1 Then
            For i As Integer = 1 To Grid1.Rows - 1
                ' Resets part-number cells to the header colour before new results are shown.
                Grid1.Cell(i, COLS.料号).BackColor = Grid1.Cell(0, 0).BackColor
            Next
            Dim count As Integer = 0
            Dim SuccCount As Integer = 0
            Dim FaildCount As Integer = 0
            Dim iCol As Integer = 0
            Dim sCount As String = ""
            Dim sName As String = ""
            Dim sDesp As String = ""
            Dim price As Double = 0
            Dim unit As String = ""
            For i As Integer = 1 To Grid1.Rows - 1
                Grid1.Cell(i, 0).Text = CStr(i)
                Dim bOK As Boolean = False
                Dim storeSum As Integer = 0
                iCol = COLS.START
                ' The part lookups sit inside the warehouse loop, so name and description are
                ' fetched and rewritten on each pass.
                For j As Integer = 0 To 仓库列表.Count - 1
                    Dim sPN As String = Grid1.Cell(i, COLS.料号).Text
                    If sPN.Length > 0 Then
                        Dim bExist As Boolean = True
                        If m_PartNumber.CheckPartNumber(sPN, bExist) = ERROR_CODE.SUCCESS Then
                            If bExist = False Then
                                bOK = False
                            Else
                                sName = ""
                                sDesp = ""
                                sCount = ""
                                price = 0
                                unit = ""
                                If m_PartNumber.QueryItem(sPN, sName, sDesp, sCount, price, unit) = ERROR_CODE.SUCCESS Then
                                    Grid1.Cell(i, COLS.料号 + 2 - 1).Text = sName
                                    Grid1.Cell(i, COLS.料号 + 3 - 1).Text = sDesp
                                End If
                                If QueryStorageCount(j, Grid1.Cell(i, COLS.料号).Text, count) Then
                                    Grid1.Cell(i, iCol).Text = CStr(count)
                                    storeSum += count
                                    ' The part-number colour reflects the last warehouse queried:
                                    ' a later failure turns it red even after earlier successes.
                                    Grid1.Cell(i, COLS.料号).ForeColor = Color.Green
                                    ' The first warehouse sets bOK; later ones can only keep it,
                                    ' so one failure anywhere leaves it False.
                                    bOK = (j = 0 OrElse bOK)
                                Else
                                    Grid1.Cell(i, COLS.料号).ForeColor = Color.Red
                                    bOK = False
                                End If
                                Dim sStr As String = ""
                                ' m_Table is reused for the bin list after the count has already
                                ' been read out of it.
                                If QueryStorageLocation(j, Grid1.Cell(i, COLS.料号).Text, m_Table) Then
                                    If m_Table.Rows.Count > 0 Then
                                        For kcnt As Integer = 0 To m_Table.Rows.Count - 1
                                            Dim o As Boolean
                                            ' Keeps only bins whose GetStockSum for this warehouse
                                            ' is above 0, joined with commas, e.g. A1,B2.
                                            If m_PartNumber.GetStockSum(仓库列表(j), m_Table.Rows(kcnt).Item(0), o) > 0 Then

                                                If sStr.Length > 0 Then
                                                    sStr += ","
                                                End If
                                                sStr &= m_Table.Rows(kcnt).Item(0)
                                            End If

                                        Next
                                    End If
                                End If
                                Grid1.Cell(i, iCol + 1).Text = sStr
                                Grid1.Cell(i, COLS.总数量).Font = New Font("Arial", 8)
                                Grid1.Cell(i, COLS.总数量).FontSize = 11
                                Grid1.Cell(i, COLS.总数量).Alignment = FlexCell.AlignmentEnum.CenterCenter
                                Grid1.Cell(i, COLS.总数量).FontBold = True

                                Grid1.Cell(i, COLS.总数量).ForeColor = Color.Blue


                                ' iCol and iCol + 1 are the count and bin cells of this
                                ' warehouse.
                                Grid1.Cell(i, iCol).Alignment = FlexCell.AlignmentEnum.CenterCenter
                                Grid1.Cell(i, iCol + 1).Alignment = FlexCell.AlignmentEnum.CenterCenter
                            End If
                        Else
                            bOK = False
                        End If
                    Else
                        bOK = False
                    End If
                    ' Advances to the next warehouse pair on every path, keeping columns aligned
                    ' even when the part is blank or unknown.
                    iCol += 2
                Next
                ' bOK stays True only when every warehouse's count query succeeded, so the total
                ' is written only then. With no warehouses bOK stays False and every
                ' row counts as failed.
                If bOK Then  '全部仓库都查询到了
                    Grid1.Cell(i, COLS.总数量).Text = CStr(storeSum)
                    SuccCount += 1
                Else
                    FaildCount += 1
                End If

            Next
            ' The total equals Grid1.Rows - 1, so blank padding rows count as failures.
            lbl_Result.Text = "查询完成: 共" + CStr(SuccCount + FaildCount) + "条, 成功" + CStr(SuccCount) + "条"
        End If

        Grid1.Refresh()
        Grid1.AutoRedraw = True

    End Sub
    Private Sub Grid1_ColWidthChange(ByVal Sender As Object, ByVal e As FlexCell.Grid.ColWidthChangeEventArgs) Handles Grid1.ColWidthChange
        ' Saved under the same key that Load and bt_Add read with LoadGridInfo.
        SaveGirdInfo("物料库存查询", Grid1)
    End Sub
    Private Sub Form_QueryStorage_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If Not m_InitOver Then
            Exit Sub
        End If
        ' Position is saved separately by the LocationChanged handler.
        My.Settings.FORM_QUERYSTORAGE_WIDTH = Me.Width
        My.Settings.FORM_QUERYSTORAGE_HEIGHT = Me.Height
        My.Settings.FORM_QUERYSTORAGE_WINSTATE = Me.WindowState
        My.Settings.Save()

    End Sub
    Private Sub Form_QueryStorage_LocationChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LocationChanged
        If Not m_InitOver Then
            Exit Sub
        End If
        My.Settings.FORM_QUERYSTORAGE_X = Me.Left
        My.Settings.FORM_QUERYSTORAGE_Y = Me.Top
        My.Settings.Save()
    End Sub
    ''' <summary>
    ''' Selects part numbers matching tb_PN: the text is split on commas and every piece must appear
    ''' somewhere in the part number (pieces joined with AND), compared under gbk_chinese_ci; "A1,B"
    ''' matches "A12-B". An empty box selects every part number.
    ''' </summary>
    Private Sub QueryData_Quick()
        Dim sql As String = "SELECT `" + CPartNumber.m_COLS_NAME(1) + "`"
        sql = sql + " FROM `" + CPartNumber.cst_TABLE_NAME + "`"
        If tb_PN.Text.Length > 0 Then
            sql += " WHERE "
            Dim parts As String()
            Dim bFirst As Boolean = True
            If tb_PN.Text.Length > 0 Then
                parts = Split(tb_PN.Text, ",")
                For cnt As Integer = 0 To parts.Length - 1
                    If bFirst Then
                        bFirst = False
                    Else
                        sql += " AND "
                    End If
                    sql = sql + "`" + CPartNumber.m_COLS_NAME(1) + "`"
                    sql += " COLLATE gbk_chinese_ci "
                    sql += " LIKE '%"
                    ' Each piece passes through form_QuerySim.GetLikeString before being wrapped
                    ' in % wildcards, and '/' is declared as the LIKE escape character.
                    sql = sql + form_QuerySim.GetLikeString(parts(cnt)) + "%'"
                    sql += " escape '/'"
                Next
            End If
        End If
        SQL_Query(RIGHTS.READ_WRITE, sql, m_Table)
    End Sub
#End Region
    ''' <summary>
    ''' Exports the grid as it stands to the chosen .xls file; cancelling the dialog does nothing.
    ''' </summary>
    Private Sub btn_SaveAs_Click(sender As Object, e As EventArgs) Handles btn_SaveAs.Click
        Dim fd As New SaveFileDialog
        fd.DefaultExt = "xls"
        fd.Filter = "Excel File|*.xls"
        If Not fd.ShowDialog = DialogResult.OK Then
            Return
        End If

        If Grid1.ExportToExcel(fd.FileName, True, True) Then
            MsgBox("保存为Excel成功：" + fd.FileName)
        Else
            MsgBox("保存失败!")
        End If
    End Sub
End Class
