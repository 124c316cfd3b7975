Imports FlexCell.Grid

Public Class Form_QueryStorageRecord
    ''' <summary>
    ''' Column indexes of the result grid; max equals the column count (11) and is used as the loop
    ''' bound, so it must stay last.
    ''' </summary>
    Public Enum COLS
        序号 = 0
        日期
        时间
        仓库
        库位
        入库
        出库
        库位库存
        总结余
        用途
        操作员ID
        max
    End Enum

    ''' <summary>
    ''' Header texts, indexed by COLS, so the order must match the enum.
    ''' </summary>
    Public Shared m_COLS_NAME() As String = New String() {"序号", "日期", "时间", "仓库", "库位", "入库", "出库", "库位库存", "总结余", "用途", "操作员ID"}

    ''' <summary>
    ''' Reused by both queries; each query overwrites its contents.
    ''' </summary>
    Private m_Table As New DataTable '()
    Private 仓库列表 As New ArrayList

    Private m_PartNumber As New CPartNumber()

    ''' <summary>
    ''' Rebuilds the grid with only the header row, dropping any earlier results; the hardcoded 11
    ''' columns equal COLS.max.
    ''' </summary>
    Private Sub Set_GridTitles()
        Grid1.NewFile()
        Grid1.Rows = 1
        Grid1.Cols = 11

        Dim Cnt As Integer
        For Cnt = 0 To COLS.max - 1
            Grid1.Cell(0, Cnt).Text = m_COLS_NAME(Cnt)
        Next

        Grid1.FixedRows = 1
        Grid1.FixedCols = 1
    End Sub

    ''' <summary>
    ''' Stays False until Load has finished applying the saved bounds, so the Resize and
    ''' LocationChanged events raised by that restoring do not write half-applied values back to
    ''' settings.
    ''' </summary>
    Private m_InitOver As Boolean = False
    Private Sub Form_QueryStorage_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Width = My.Settings.FORM_QUERYSTORAGE_WIDTH
        Me.Height = My.Settings.FORM_QUERYSTORAGE_HEIGHT
        Me.Left = My.Settings.FORM_QUERYSTORAGE_X
        Me.Top = My.Settings.FORM_QUERYSTORAGE_Y
        Me.WindowState = My.Settings.FORM_QUERYSTORAGE_WINSTATE

        ' Querying is allowed only when both right slots 3 and 4 include READ; lacking either
        ' disables the button.
        If (Current_Rights(3) And RIGHTS.READ) = 0 _
            OrElse (Current_Rights(4) And RIGHTS.READ) = 0 Then
            bt_Query.Enabled = False
        End If

        Set_GridTitles()
        m_InitOver = True
    End Sub

    Private Function QueryStorageInOutRecords(ByVal PartNumber As String, _
                                ByRef dataTable As DataTable) As Boolean

        ' Nine columns in a fixed order; the click handler reads them by position (0 date through
        ' 8 location stock), so reordering this list breaks the grid fill.
        Dim suffixString As String
        suffixString = "`日期`,`时间`,`仓库`,`库位`,`入库出库`,`数量`,`用途`,`操作员ID`,`库位库存`"

        ' A Nothing part number becomes empty. Backslashes are doubled first, then single quotes,
        ' so the value stays inside the quoted literal.
        Dim safePartNumber As String = If(PartNumber, "").Replace("\", "\\").Replace("'", "''")

        Dim sqlQuery As String
        sqlQuery = "SELECT " + suffixString
        sqlQuery = sqlQuery + " FROM `" + CMaterialInOut.cst_TABLE_NAME + "` "
        ' Filters on column 2 of the in/out table and orders by column 0, which sets the order the
        ' running total accumulates in.
        sqlQuery = sqlQuery + " WHERE `" + CMaterialInOut.m_COLS_NAME(2) + "`= '" + safePartNumber + "' "
        sqlQuery = sqlQuery + " ORDER BY `" + CMaterialInOut.m_COLS_NAME(0) + "`"

        Dim bSuccess As Boolean
        bSuccess = False

        Dim strSQL As String
        strSQL = sqlQuery

        ' Columns are cleared as well as rows so the query can fill in its own schema.
        dataTable.Rows.Clear()
        dataTable.Columns.Clear()
        If (SQL_Query(RIGHTS.MANAGE, strSQL, dataTable)) Then
            bSuccess = True
        End If
        ' True only when SQL_Query reports success; on failure the table is left empty.
        Return bSuccess
    End Function

    Private Sub bt_Query_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_Query.Click
        Dim RowCnt As Integer

        lbl_Result.Text = ""

        If (tb_PN.Text.Length = 0) Then
            MsgBox("请指定料号!")
        Else
            Dim Total As Long = 0
            Dim bRuKu As Boolean = False
            ' Clears previous results before querying, so a failed query leaves only headers.
            Set_GridTitles()

            If (QueryStorageInOutRecords(tb_PN.Text, m_Table)) Then

                If m_Table.Rows.Count > 0 Then
                    Grid1.Rows = m_Table.Rows.Count + 1
                    For RowCnt = 0 To m_Table.Rows.Count - 1
                        With Grid1
                            Dim GridRow As Integer = RowCnt + 1
                            .Cell(GridRow, 0).Text = RowCnt + 1
                            .Cell(GridRow, 1).Text = m_Table.Rows(RowCnt)(0).ToString()
                            .Cell(GridRow, 2).Text = m_Table.Rows(RowCnt)(1).ToString()
                            .Cell(GridRow, 3).Text = m_Table.Rows(RowCnt)(2).ToString()
                            .Cell(GridRow, 4).Text = m_Table.Rows(RowCnt)(3).ToString()

                            ' Column 4 is the in/out flag. When True the quantity goes to grid
                            ' column 6 and is subtracted from the running total; otherwise it goes
                            ' to column 5 and is added.
                            bRuKu = CBool(m_Table.Rows(RowCnt)(4))
                            If bRuKu Then
                                .Cell(GridRow, 5).Text = "0"
                                .Cell(GridRow, 6).Text = CStr(m_Table.Rows(RowCnt)(5))
                            Else
                                .Cell(GridRow, 5).Text = CStr(m_Table.Rows(RowCnt)(5))
                                .Cell(GridRow, 6).Text = "0"
                            End If

                            .Cell(GridRow, 7).Text = CStr(m_Table.Rows(RowCnt)(8))

                            ' 计算出总结余
                            Dim LocalStorage As Long = 0

                            ' Example: quantities 10 (flag False) then 3 (flag True) give totals
                            ' 10 then 7.
                            Try
                                LocalStorage = CLng(m_Table.Rows(RowCnt)(5))
                                If bRuKu Then
                                    Total = Total - LocalStorage
                                Else
                                    Total = Total + LocalStorage
                                End If
                            Catch ex As Exception
                                ' A quantity that cannot convert to Long stops the fill. Rows
                                ' already written stay, later rows stay blank, and the result
                                ' label remains empty.
                                MsgBox("库存信息错误!")
                                Exit Sub
                            End Try
                            .Cell(GridRow, 8).Text = CStr(Total)
                            .Cell(GridRow, 9).Text = CStr(m_Table.Rows(RowCnt)(6))
                            .Cell(GridRow, 10).Text = CStr(m_Table.Rows(RowCnt)(7))
                        End With
                    Next
                End If

                ' Shown whenever the query succeeded, including zero rows.
                lbl_Result.Text = "查询完成: 共" + CStr(m_Table.Rows.Count) + "条"
            End If
        End If

    End Sub

    Private Sub Grid1_ColWidthChange(ByVal Sender As Object, ByVal e As FlexCell.Grid.ColWidthChangeEventArgs) Handles Grid1.ColWidthChange
        ' Persists column widths under this key on every width change.
        CGirdInfo.SaveGirdInfo("物料库存查询", Grid1)
    End Sub

    Private Sub Form_QueryStorage_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        If m_InitOver Then
            My.Settings.FORM_QUERYSTORAGE_WIDTH = Me.Width
            My.Settings.FORM_QUERYSTORAGE_HEIGHT = Me.Height
            My.Settings.FORM_QUERYSTORAGE_WINSTATE = Me.WindowState
            My.Settings.Save()
        End If
    End Sub

    Private Sub Form_QueryStorage_LocationChanged(sender As Object, e As EventArgs) Handles MyBase.LocationChanged
        If m_InitOver Then
            My.Settings.FORM_QUERYSTORAGE_X = Me.Left
            My.Settings.FORM_QUERYSTORAGE_Y = Me.Top
            My.Settings.Save()
        End If
    End Sub

    ''' <summary>
    ''' Selects part numbers from the part number table into m_Table; the SQL_Query result is
    ''' ignored.
    ''' </summary>
    Private Sub QueryData_Quick()
        Dim sql As String
        sql = "SELECT `" + CPartNumber.m_COLS_NAME(1) + "`"
        sql = sql + " FROM `" + CPartNumber.cst_TABLE_NAME + "`"

        ' 料号
        If tb_PN.Text.Length > 0 Then
            sql = sql + " WHERE "

            Dim bFirstCondition As Boolean = True

            If tb_PN.Text.Length > 0 Then
                ' Comma-separated terms are joined with AND, so a part number must contain every
                ' term. For "AB,12", both must appear. An empty term, as in "a,,b", becomes '%%'
                ' and matches anything.
                Dim QueryPNList() As String = Split(tb_PN.Text, ",")

                Dim Cnt As Integer
                For Cnt = 0 To QueryPNList.Length - 1
                    If bFirstCondition Then
                        bFirstCondition = False
                    Else
                        sql = sql + " AND "
                    End If
                    sql = sql + "`" + CPartNumber.m_COLS_NAME(1) + "`"

                    ' Matching uses this collation instead of the column's default one.
                    sql = sql + " COLLATE gbk_chinese_ci "

                    sql = sql + " LIKE '%"
                    sql = sql + Form_QuerySim.GetLikeString(QueryPNList(Cnt)) + "%'"

                    ' Declares '/' as the LIKE escape character for the pattern text produced by
                    ' GetLikeString.
                    sql = sql + " escape '/'"
                Next
            End If
        End If

        SQL_Query(RIGHTS.READ_WRITE, sql, m_Table)
    End Sub

    Private Sub btn_SaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_SaveAs.Click
        Using theDia As New SaveFileDialog

            theDia.DefaultExt = "xls"
            theDia.Filter = "Excel File|*.xls"
            ' Cancelling the dialog exports nothing; Using disposes the dialog on either path.
            If theDia.ShowDialog <> DialogResult.OK Then
                Exit Sub
            End If

            If Grid1.ExportToExcel(theDia.FileName, True, True) = True Then
                MsgBox("保存为Excel成功：" + theDia.FileName)
            Else
                MsgBox("保存失败!")
            End If
        End Using
    End Sub
End Class
