''' <summary>
''' Lists suppliers from CSupplier's table in a locked grid. Users with write rights at index 7 can
''' add suppliers through dlg_AddSupplier or delete the selected one through CSupplier.DeleteItem.
''' Each action ends with SetDataBinding, which requeries and rebinds, so the grid shows the
''' database rather than local edits. Deleting rows in the grid itself is always cancelled, so the
''' bt_Del button is the only delete path.
''' </summary>
Public Class form_SupplierManage
    Private m_Table As New DataTable
    Private m_Supplier As New CSupplier
    Private Sub GetDataSet()
        If m_Table IsNot Nothing Then m_Table.Dispose()
        m_Table = New DataTable
        Call SQL_Query(7, "SELECT * FROM `" & CSupplier.cst_TABLE_NAME & "`", m_Table)
    End Sub
    Private Sub SetDataBinding()
        Call GetDataSet()
        Grid1.AllowUserSort = True
        Grid1.DisplayFocusRect = False
        Grid1.ExtendLastCol = True
        Grid1.DisplayRowArrow = True
        Grid1.BoldFixedCell = False
        Grid1.SortIndicatorStyle = CType(1, FlexCell.SortIndicatorStyleEnum)
        Grid1.SetDataBinding(m_Table, "", True, 1)
        Grid1.Locked = True
    End Sub
    ''' <summary>
    ''' Returns True only on ERROR_CODE.SUCCESS. Any other result shows a message that tells missing
    ''' rights apart from every other failure, and the grid is not reloaded here.
    ''' </summary>
    Private Function DeleteItem(ByVal strID As String) As Boolean
        Dim iRes As ERROR_CODE = m_Supplier.DeleteItem(strID)

        If iRes = ERROR_CODE.SUCCESS Then
            Call SetDataBinding()
            Return True
        Else
            If (iRes = ERROR_CODE.NORIGHT) Then
                MsgBox("删除失败： ""无访问权限!""")
            Else
                MsgBox("删除失败: 请检查网络连接或联系管理员!")
            End If
            Return False
        End If
    End Function

    Private Sub Grid1_BeforeUserDeleteRow(Sender As Object, e As FlexCell.Grid.BeforeUserDeleteRowEventArgs) Handles Grid1.BeforeUserDeleteRow
        ' Cancels every in-grid row deletion, so deletes must go through DeleteItem and its rights
        ' check.
        e.Cancel = True
    End Sub
    Private Sub form_SupplierManage_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Without the write bit, both add and delete are disabled, while refresh stays available.
        If (Current_Rights(7) And RIGHTS.WRITE) = 0 Then
            bt_Add.Enabled = False
            bt_Del.Enabled = False
        End If
        Call SetDataBinding()
    End Sub

    Private Sub bt_Refresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_Refresh.Click
        Call SetDataBinding()
    End Sub

    Private Sub bt_Add_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_Add.Click
        Dim dlg_Add As New dlg_AddSupplier
        ' ShowDialog blocks until the dialog closes, so the reload below sees any supplier it
        ' added; the reload also runs when nothing was added.
        dlg_Add.ShowDialog()
        Call SetDataBinding()
    End Sub

    Private Sub bt_Del_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_Del.Click
        ' Rows below 1 are not data rows, so nothing is deleted when the selection starts there.
        If Grid1.Selection.FirstRow < 1 Then Exit Sub


        ' The supplier ID is read from column 2 of the first selected row, so only one supplier is
        ' deleted even when several rows are selected.
        Dim strSupplierID As String = Grid1.Cell(Grid1.Selection.FirstRow, 2).Text


        Call DeleteItem(strSupplierID)
        Call SetDataBinding()
    End Sub
End Class
