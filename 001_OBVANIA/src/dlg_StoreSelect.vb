''' <summary>
''' Lets the user pick a store from a combo box that is filled from CStore.QueryAll when the form
''' loads, keeping columns 2 and 3 of each row in two lists at the combo's index. A selection shows
''' that row's address, and OK stores its 库位表 value in m_SelPosName before closing with
''' DialogResult.OK.
''' </summary>
Public Class dlg_StoreSelect
    Private rTable As New DataTable
    Private m_SQL As New CStore
    Private m_AddressList As New ArrayList
    Private 库位表 As New ArrayList
    Public m_SelPosName As String = ""
    ''' <summary>
    ''' Returns False when QueryAll does not report SUCCESS; the lists are cleared first so that
    ''' they stay index-aligned with the combo items.
    ''' </summary>
    Private Function GetStoreList() As Boolean

        Me.combo_Store.Items.Clear()
        Me.m_AddressList.Clear()
        库位表.Clear()

        If Me.m_SQL.QueryAll(rTable) = ERROR_CODE.SUCCESS Then
            For i As Integer = 0 To rTable.Rows.Count - 1
                Me.combo_Store.Items.Add(rTable.Rows(i).Item(1))
                Me.m_AddressList.Add(rTable.Rows(i).Item(2))
                库位表.Add(rTable.Rows(i).Item(3))
            Next
            Return True
        Else
            Return False
        End If
    End Function

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        If Me.combo_Store.Text.Length = 0 Then
            MsgBox("请选择仓库!")
            Return
        End If

        m_SelPosName = CStr(库位表.Item(Me.combo_Store.SelectedIndex))
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub dlg_StoreSelect_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.GetStoreList()
    End Sub

    Private Sub combo_Store_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles combo_Store.SelectedIndexChanged
        ' SelectedIndex is -1 when nothing is chosen, and that value cannot index m_AddressList.
        If Me.combo_Store.SelectedIndex >= 0 Then
            Me.lblAddress.Text = CStr(Me.m_AddressList.Item(Me.combo_Store.SelectedIndex))
        Else
            Me.lblAddress.Text = ""
        End If
    End Sub

End Class
