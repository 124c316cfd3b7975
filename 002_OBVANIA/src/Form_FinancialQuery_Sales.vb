' Shows the sales income and expense table in a read-only FlexCell grid and can export it to an
' Excel file. The Query button runs RefreshList, which refills m_Table from the database, binds it
' to Grid1 and loads a stored layout. Width changes save that layout under a key of its own, so it
' stays separate from the development form's layout.
Imports FlexCell
Imports FlexCell.Grid

Public Class Form_FinancialQuery_Sales
    ''' <summary>
    ''' Shared, so every instance of the form reads this same table name.
    ''' </summary>
    Public Shared cst_TABLE_NAME As String = "收支明细表_销售"

    Dim m_Table As New DataTable
    Dim m_InitOver As Boolean = False

    Private Sub tsb_Query_Click(sender As System.Object, e As System.EventArgs) Handles tsb_Query.Click
        RefreshList()
    End Sub

    Private Function QueryAllFinancialItems() As Boolean
        Dim rc As Boolean = False
        ' The 序号 grouping leaves one row for each distinct 序号 value.
        Dim sqlstr As String = "SELECT * FROM `" & cst_TABLE_NAME & "` " & _
                               "GROUP BY `序号`"

        ' Emptying the columns too lets each query replace the schema, not just the data.
        m_Table.Rows.Clear()
        m_Table.Columns.Clear()

        If (SQL_Query(RIGHTS.RIGHT_FINANCIAL_QUERY, sqlstr, m_Table) = True) Then
            rc = True
        Else
            ' Leaving early returns the default False to signal the failed query.
            Exit Function
        End If

        Return rc
    End Function

    Private Function RefreshList() As Boolean
        ' The grid is bound afterwards whether or not the query succeeded.
        QueryAllFinancialItems()
        'Set Grid Style 
        Grid1.AllowUserSort = True
        Grid1.DisplayFocusRect = False
        Grid1.ExtendLastCol = True
        Grid1.DisplayRowArrow = True
        Grid1.BoldFixedCell = False
        Grid1.SortIndicatorStyle = SortIndicatorStyleEnum.SortDoubleArrow

        Grid1.SetDataBinding(m_Table, "", True, GridDataBindingEnum.gdBindColName)
        ' This key ends in _销售, so this form's column widths are stored apart from the development
        ' form's.
        LoadGridInfo("财务管理_查询_销售", Grid1)

        ' Locking follows binding, so the user can sort the rows but cannot edit them.
        Grid1.Locked = True
        Return True
    End Function

    Private Sub Grid1_ColWidthChange(ByVal Sender As Object, ByVal e As FlexCell.Grid.ColWidthChangeEventArgs) Handles Grid1.ColWidthChange
        SaveGirdInfo("财务管理_查询_销售", Grid1)
    End Sub

    Private Sub tsb_ExportToExcel_Click(sender As System.Object, e As System.EventArgs) Handles tsb_ExportToExcel.Click
        Dim rc As Boolean

        Dim dlg As SaveFileDialog = New SaveFileDialog()
        dlg.DefaultExt = "xls"
        dlg.Filter = "Excel File (*.xls)|*.xls"

        ' Any result other than OK ends the handler before any file is written.
        If (dlg.ShowDialog() <> Windows.Forms.DialogResult.OK) Then
            Exit Sub
        End If

        rc = Grid1.ExportToExcel(dlg.FileName, True, False)
        If (rc = True) Then
            MsgBox("导出为Excel OK！")
        Else
            MsgBox("导出为Excel Error！")
        End If
    End Sub
End Class
