''' <summary>
''' Lets the user pick a warehouse from the rows that CStore returns. On load, GetStoreList puts
''' column 1 of each row in the combo box and keeps columns 2 and 3 in two lists at the same
''' indices. Choosing an entry shows its address, and OK copies that row's location into
''' m_SelPosName for the caller.
''' </summary>
Public Class dlg_StoreSelect
    Dim rTable As New DataTable
    Dim m_SQL As New CStore
    Dim m_AddressList As New ArrayList '仓库地点
    Dim 库位表 As New ArrayList '库位
    Public m_SelPosName As String = ""
    ''' <summary>
    ''' Returns False and leaves the combo and both lists empty when the query fails. All three are
    ''' cleared together so their indices stay aligned.
    ''' </summary>
    Private Function GetStoreList() As Boolean
        combo_Store.Items.Clear()
        m_AddressList.Clear()
        库位表.Clear()
        If m_SQL.QueryAll(rTable) = ERROR_CODE.SUCCESS Then

            Dim rowCount As Integer = rTable.Rows.Count
            For i As Integer = 0 To rowCount - 1
                combo_Store.Items.Add(rTable.Rows(i)(1))
                m_AddressList.Add(rTable.Rows(i)(2))
                库位表.Add(rTable.Rows(i)(3))
            Next
            Return True
        End If
        Return False
    End Function

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        If combo_Store.Text.Length = 0 Then
            MsgBox("请选择仓库!")
            Exit Sub
        End If
        ' SelectedIndex is valid for 库位表 because the combo and the list were filled row by row in
        ' the same loop.
        m_SelPosName = CStr(库位表(combo_Store.SelectedIndex))
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub dlg_StoreSelect_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        GetStoreList()
    End Sub

    Private Sub combo_Store_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles combo_Store.SelectedIndexChanged
        ' An index of -1 means nothing is selected, so the label is cleared instead of indexing
        ' the list.
        If combo_Store.SelectedIndex >= 0 Then
            lblAddress.Text = CStr(m_AddressList(combo_Store.SelectedIndex))
        Else
            lblAddress.Text = ""
        End If
    End Sub
End Class
