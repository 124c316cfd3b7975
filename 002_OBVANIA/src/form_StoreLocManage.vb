' Lets the user view and edit the storage location table whose name is passed to the constructor.
' The whole table is read into m_Table and bound to the grid. Saving commits the pending edit,
' writes m_Table's changes back with SQL_Update, reloads from the database and raises
' StoreLocUpdated so listeners can refresh.
Imports FlexCell

Public Class form_StoreLocManage
    Event StoreLocUpdated()

    Private m_Table As New DataTable
    Private m_库位表名 As String = ""
    Public Sub New(ByVal 库位表名 As String)
        InitializeComponent()
        m_库位表名 = 库位表名
    End Sub

    Private Sub form_StoreLocManage_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        ' Without the WRITE bit for the location-table right, the grid can still be edited but the
        ' changes cannot be saved.
        If (CInt(Current_Rights(CInt(RIGHTS_LOC.LOC_STORELOCTABLE))) And RIGHTS.WRITE) = 0 Then
            btSave.Enabled = False
        End If

        SetDataBinding()
    End Sub

    Private Sub GetDataSet()
        If Not m_Table Is Nothing Then
            m_Table.Dispose()
        End If

        ' A new table is made on each load, so the rebinding after a save shows what the database
        ' now holds.
        m_Table = New DataTable

        SQL_Query(RIGHTS_LOC.LOC_STORELOCTABLE, "SELECT * FROM `" & m_库位表名 & "`", m_Table)
    End Sub

    Private Sub SetDataBinding()

        GetDataSet()

        Grid1.AllowUserSort = True
        Grid1.DisplayFocusRect = False
        Grid1.ExtendLastCol = True
        Grid1.DisplayRowArrow = True
        Grid1.BoldFixedCell = False
        Grid1.SortIndicatorStyle = FlexCell.SortIndicatorStyleEnum.Arrow

        Grid1.SetDataBinding(m_Table, "", True, 1)
        Grid1.Column(1).Locked = True
    End Sub

    Private Sub Grid1_BeforeUserDeleteRow(ByVal Sender As Object, ByVal e As FlexCell.Grid.BeforeUserDeleteRowEventArgs) Handles Grid1.BeforeUserDeleteRow
        If MsgBox("确定要删除该行数据？", MsgBoxStyle.OkCancel + MsgBoxStyle.DefaultButton2, "删除确认") <> MsgBoxResult.Ok Then
            e.Cancel = True
        End If
    End Sub

    Private Sub btSave_Click(sender As Object, e As System.EventArgs) Handles btSave.Click
        ' Commits any cell still being edited into m_Table so that SQL_Update includes it.
        Grid1.EndCurrentEdit()

        SQL_Update(RIGHTS_LOC.LOC_STORELOCTABLE, m_Table)

        SetDataBinding()

        RaiseEvent StoreLocUpdated()
    End Sub
End Class
