' Queries the table named by cst_TABLE_NAME into m_Table, displays it in Grid1 and can export the
' grid to an Excel file. The query button calls RefreshList, which refills m_Table via
' QueryAllFinancialItems before binding it. Column widths persist under a key of their own,
' separate from the development form's.
Option Explicit On 
Option Strict On

Imports System.Data.SqlClient
Imports FlexCell
Imports OBVANIA.CGirdInfo
Public Class Form_FinancialQuery_Sales
    Public Shared cst_TABLE_NAME As String = "收支明细表_销售"
    Private m_Table As New DataTable()
    Private m_InitOver As Boolean = False

    Private Sub tsb_Query_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsb_Query.Click
        Call RefreshList()
    End Sub
    Private Function QueryAllFinancialItems() As Boolean
        QueryAllFinancialItems = False
        ' GROUP BY `序号` returns one row per value of that column.
        Dim strSql As String = "SELECT * FROM `" & cst_TABLE_NAME & "` GROUP BY `序号`"
        m_Table.Rows.Clear()
        ' Clearing columns as well as rows lets each result bring its own schema.
        m_Table.Columns.Clear()

        If SQL_Query(CType(COL_RIGHTS.财务管理, RIGHTS), strSql, m_Table) Then
            QueryAllFinancialItems = True
        End If
    End Function

    Private Function RefreshList() As Boolean
        ' A False result is not checked, so the grid is bound to the emptied table.
        Call QueryAllFinancialItems()

        Grid1.AllowUserSort = True
        Grid1.DisplayFocusRect = False
        Grid1.ExtendLastCol = True
        Grid1.DisplayRowArrow = True
        Grid1.BoldFixedCell = False
        Grid1.SortIndicatorStyle = SortIndicatorStyleEnum.sisLinedMarks
        Grid1.SetDataBinding(m_Table, "", True, 1)
        ' Must follow SetDataBinding so restored widths reach the new columns; the key must equal
        ' the one saved in Grid1_ColWidthChange.
        CGirdInfo.LoadGridInfo("财务管理_查询_销售", Grid1)
        Grid1.Locked = True
        Return True
    End Function

    Private Sub Grid1_ColWidthChange(ByVal Sender As Object, ByVal e As FlexCell.Grid.ColWidthChangeEventArgs) Handles Grid1.ColWidthChange
        CGirdInfo.SaveGirdInfo("财务管理_查询_销售", Grid1)
    End Sub

    Private Sub tsb_ExportToExcel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsb_ExportToExcel.Click
        Dim saveFileDialog1 As New SaveFileDialog()
        saveFileDialog1.DefaultExt = "xls"
        saveFileDialog1.Filter = "Excel File (*.xls)|*.xls"
        ' Returns early when the user cancels.
        If saveFileDialog1.ShowDialog() <> Windows.Forms.DialogResult.OK Then
            Return
        End If

        If Grid1.ExportToExcel(saveFileDialog1.FileName, True, False) Then
            MsgBox("导出为Excel OK！")
        Else
            MsgBox("导出为Excel Error！")
        End If
    End Sub


End Class
