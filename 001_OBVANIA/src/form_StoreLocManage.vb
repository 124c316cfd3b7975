''' <summary>
''' Edits a location table whose name is passed to the constructor. It loads all rows into Grid1 and
''' writes changes back through SQL_Update under right index 12. Save is disabled unless the user
''' has write rights at that index. After saving, the table is re-read and StoreLocUpdated is raised
''' so that listeners can reload.
''' </summary>
Public Class form_StoreLocManage
    Public Event StoreLocUpdated()
    Private m_Table As New DataTable
    Private m_库位表名 As String = ""
    Public Sub New(ByVal 库位表名 As String)
        InitializeComponent()
        m_库位表名 = 库位表名
    End Sub
    Private Sub form_StoreLocManage_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Current_Rights(12) And RIGHTS.WRITE Then Else btSave.Enabled = False
        Call SetDataBinding()
    End Sub
    Private Sub GetDataSet()
        If m_Table IsNot Nothing Then m_Table.Dispose()
        m_Table = New DataTable
        ' Backticks in the table name are doubled so the name stays inside the quoted identifier;
        ' for example, a`b becomes `a``b`.
        Call SQL_Query(12, "SELECT * FROM `" & m_库位表名.Replace("`", "``") & "`", m_Table)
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
        ' Column 1 is read-only while the other columns stay editable.
        Grid1.Column(1).Locked = True
    End Sub

    Private Sub Grid1_BeforeUserDeleteRow(Sender As Object, e As FlexCell.Grid.BeforeUserDeleteRowEventArgs) Handles Grid1.BeforeUserDeleteRow
        ' DefaultButton2 makes Cancel the default, so pressing Enter does not delete; choosing
        ' Cancel sets e.Cancel and keeps the row.
        If (MsgBox("确定要删除该行数据？", MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.OkCancel, "删除确认") = MsgBoxResult.Ok) Then

        Else
            e.Cancel = True
        End If
    End Sub

    Private Sub btSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btSave.Click
        ' This commits the cell being edited so its value is in m_Table before SQL_Update writes
        ' it.
        Call Grid1.EndCurrentEdit()
        Call SQL_Update(12, m_Table)
        Call SetDataBinding()
        ' The event is raised only after the grid has been rebound from the saved data.
        RaiseEvent StoreLocUpdated()
    End Sub

End Class
