' Shows the stock-in and stock-out history of one part number in a FlexCell grid, with a running
' total balance. Clicking the query button resets the grid headers and loads the part's movement
' rows from the material in/out table into m_Table, ordered by sequence number. It then copies
' them row by row into the grid while building up the balance. The form's size, position and
' window state are restored from My.Settings on load and saved back on every resize or move once
' loading has finished. The grid can also be exported to an Excel file.
Imports MySql.Data.MySqlClient

Public Class Form_QueryStorageRecord
    ''' <summary>
    ''' Grid column indices; max equals the column count (11) and must stay last, and m_COLS_NAME
    ''' must list the titles in the same order.
    ''' </summary>
    Public Enum COLS As Integer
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
    Public Shared m_COLS_NAME() As String = {"序号", "日期", "时间", "仓库", "库位", "入库", "出库", _
                                                "库位库存", "总结余", "用途", "操作员ID"}

    Dim m_Table As New DataTable
    Dim 仓库列表 As New ArrayList

    Dim m_PartNumber As New CPartNumber

    Dim m_InitOver As Boolean = False

    ''' <summary>
    ''' Resets the grid to just the header row and writes the titles; the loop bound of 10 relies on
    ''' m_COLS_NAME and COLS.max both having 11 entries.
    ''' </summary>
    Private Sub Set_GridTitles()
        Grid1.NewFile()
        Grid1.Rows = 1
        Grid1.Cols = CInt(Form_QueryStorageRecord.COLS.max)

        For i As Integer = 0 To 10
            Grid1.Cell(0, i).Text = m_COLS_NAME(i)
        Next

        Grid1.FixedRows = 1
        Grid1.FixedCols = 1
    End Sub

    Private Sub Form_QueryStorage_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Width = My.Settings.FORM_QUERYSTORAGE_WIDTH
        Height = My.Settings.FORM_QUERYSTORAGE_HEIGHT
        Left = My.Settings.FORM_QUERYSTORAGE_X
        Top = My.Settings.FORM_QUERYSTORAGE_Y
        WindowState = My.Settings.FORM_QUERYSTORAGE_WINSTATE

        ' Querying is allowed only when rights entries 3 and 4 both carry the READ bit; otherwise
        ' the query button is disabled.
        If (CInt(Current_Rights(3)) And RIGHTS.READ) <> 0 AndAlso (CInt(Current_Rights(4)) And RIGHTS.READ) <> 0 Then
        Else
            bt_Query.Enabled = False
        End If

        Set_GridTitles()

        ' Set last, so the Resize and LocationChanged events raised by the size and position
        ' restores above do not write settings back halfway through the restore.
        m_InitOver = True

    End Sub

    Private Function QueryStorageInOutRecords(ByVal PartNumber As String, ByRef dataTable As DataTable) As Boolean
        ' The order of these columns fixes the positional indices read in bt_Query_Click: 4 is the
        ' in/out flag, 5 the quantity, 6 the purpose, 7 the operator and 8 the location stock.
        Dim cols As String = "`日期`,`时间`,`仓库`,`库位`,`入库出库`,`数量`,`用途`,`操作员ID`,`库位库存`"

        Dim sql_cmd As String = "SELECT " & cols
        sql_cmd &= " FROM `" & CMaterialInOut.cst_TABLE_NAME & "` "
        sql_cmd &= " WHERE `" & CMaterialInOut.m_COLS_NAME(CMaterialInOut.COLS.料号) & "`" & "= '" & MySqlHelper.EscapeString(PartNumber) & "' "
        sql_cmd &= " ORDER BY `" & CMaterialInOut.m_COLS_NAME(CMaterialInOut.COLS.序号) & "`"

        QueryStorageInOutRecords = False
        Dim cmd As String = sql_cmd

        ' Columns are cleared too, so the table takes its schema from this SELECT rather than from
        ' an earlier query into the same m_Table.
        dataTable.Rows.Clear()
        dataTable.Columns.Clear()

        If SQL_Query(RIGHTS.MANAGE, cmd, dataTable) Then
            QueryStorageInOutRecords = True
        End If
    End Function

    Private Sub bt_Query_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_Query.Click
        lbl_Result.Text = ""

        If tb_PN.Text.Length = 0 Then
            MsgBox("请指定料号!")
            Exit Sub
        End If

        ' Running balance over the rows in sequence order, starting from zero on each click.
        Dim 总结余 As Long = 0

        Dim isInput As Boolean = False

        Set_GridTitles()

        If QueryStorageInOutRecords(tb_PN.Text, m_Table) Then
            If m_Table.Rows.Count > 0 Then
                Grid1.Rows = m_Table.Rows.Count + 1
                For i As Integer = 0 To m_Table.Rows.Count - 1

                    Dim row As Integer = i + 1

                    Grid1.Cell(row, CInt(COLS.序号)).Text = i + 1
                    Grid1.Cell(row, CInt(COLS.日期)).Text = m_Table.Rows(i)(0).ToString
                    Grid1.Cell(row, CInt(COLS.时间)).Text = m_Table.Rows(i)(1).ToString
                    Grid1.Cell(row, CInt(COLS.仓库)).Text = m_Table.Rows(i)(2).ToString
                    Grid1.Cell(row, CInt(COLS.库位)).Text = m_Table.Rows(i)(3).ToString

                    ' When the flag is true, the quantity is shown under 出库 and subtracted from
                    ' the balance; when false, it goes under 入库 and is added. For example, a false
                    ' row of 10 followed by a true row of 3 shows balances of 10 and 7.
                    isInput = CBool(m_Table.Rows(i)(4))
                    If isInput Then
                        '入库
                        Grid1.Cell(row, CInt(COLS.入库)).Text = "0"
                        Grid1.Cell(row, CInt(COLS.出库)).Text = m_Table.Rows(i)(5)
                    Else
                        '出库
                        Grid1.Cell(row, CInt(COLS.入库)).Text = m_Table.Rows(i)(5)
                        Grid1.Cell(row, CInt(COLS.出库)).Text = "0"
                    End If

                    Grid1.Cell(row, CInt(COLS.库位库存)).Text = m_Table.Rows(i)(8)

                    Dim 入库 As Long = 0

                    Try
                        入库 = CLng(m_Table.Rows(i)(5))
                        If isInput Then
                            总结余 -= 入库
                        Else
                            总结余 += 入库
                        End If
                    Catch ex As Exception
                        ' A non-numeric quantity stops the fill; rows already written stay in the
                        ' grid and the result label stays empty.
                        MsgBox("库存信息错误!")
                        Exit Sub
                    End Try

                    Grid1.Cell(row, CInt(COLS.总结余)).Text = 总结余

                    Grid1.Cell(row, CInt(COLS.用途)).Text = m_Table.Rows(i)(6)

                    Grid1.Cell(row, CInt(COLS.操作员ID)).Text = m_Table.Rows(i)(7)

                Next
            End If
            ' Shown even when no rows match, giving a count of 0; it is skipped only when the
            ' query itself fails.
            lbl_Result.Text = "查询完成: 共" & CStr(m_Table.Rows.Count) & "条"
        End If
    End Sub

    Private Sub Grid1_ColWidthChange(ByVal Sender As Object, ByVal e As FlexCell.Grid.ColWidthChangeEventArgs) Handles Grid1.ColWidthChange
        ' Column widths are stored under the key 物料库存查询.
        CGirdInfo.SaveGirdInfo("物料库存查询", Grid1)
    End Sub

    Private Sub Form_QueryStorage_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        If Not m_InitOver Then
            Exit Sub
        End If
        My.Settings.FORM_QUERYSTORAGE_WIDTH = Width
        My.Settings.FORM_QUERYSTORAGE_HEIGHT = Height
        My.Settings.FORM_QUERYSTORAGE_WINSTATE = WindowState
        My.Settings.Save()
    End Sub

    Private Sub Form_QueryStorage_LocationChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LocationChanged
        If Not m_InitOver Then
            Exit Sub
        End If
        My.Settings.FORM_QUERYSTORAGE_X = Left
        My.Settings.FORM_QUERYSTORAGE_Y = Top
        My.Settings.Save()
    End Sub

    Private Sub QueryData_Quick()
        ' Builds a part-number search. The text is split on commas, and each piece becomes a LIKE
        ' '%piece%' condition under gbk_chinese_ci collation with '/' as the escape character. The
        ' conditions are joined with AND, so every piece must appear in the part number.
        Dim quickQuery As String = "SELECT `" & CPartNumber.m_COLS_NAME(CPartNumber.COLS.料号) & "`"

        quickQuery &= " FROM `" & CPartNumber.cst_TABLE_NAME & "`"

        If tb_PN.Text.Length > 0 Then
            quickQuery &= " WHERE "
            Dim isFirst As Boolean = True
            If tb_PN.Text.Length > 0 Then
                Dim subStr() As String = Split(tb_PN.Text, ",")

                For nn As Integer = 0 To subStr.Length - 1
                    If isFirst Then
                        isFirst = False
                    Else
                        quickQuery &= " AND "
                    End If
                    quickQuery &= "`" & CPartNumber.m_COLS_NAME(CPartNumber.COLS.料号) & "`"
                    quickQuery &= " COLLATE gbk_chinese_ci "
                    quickQuery &= " LIKE " & "'%"
                    quickQuery &= form_QuerySim.GetLikeString(subStr(nn)) & "%'"
                    quickQuery &= " escape '/'"
                Next
            End If
        End If

        ' The results go into m_Table, the same table the record query fills.
        SQL_Query(RIGHTS.READ_WRITE, quickQuery, m_Table)
    End Sub

    Private Sub btn_SaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_SaveAs.Click
        Using myDialog As New SaveFileDialog
            myDialog.DefaultExt = "xls"
            myDialog.Filter = "Excel File|*.xls"

            If myDialog.ShowDialog() <> Windows.Forms.DialogResult.OK Then
                Exit Sub
            End If

            ' Exports whatever the grid currently shows, so a query should be run first.
            If Grid1.ExportToExcel(myDialog.FileName, True, True) Then
                MsgBox("保存为Excel成功：" & myDialog.FileName)
            Else
                MsgBox("保存失败!")
            End If
        End Using
    End Sub
End Class
