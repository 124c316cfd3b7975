''' <summary>
''' Shows the system log table in a read-only grid, grouped by the first column name from
''' CLogManage, and remembers the window's position, size and column widths. Both Load and the
''' refresh button go through RefreshList, which requeries through GetDataSet, rebinds Grid1 and
''' reapplies the layout saved under "系统记录". m_InitOver stays False until Load has restored the
''' geometry from My.Settings. Until then, the LocationChanged and Resize handlers skip saving, so
''' the form's startup geometry is not written back over the stored values.
''' </summary>
Public Class Form_SysLog

    Dim m_LogManage As New CLogManage
    Private m_Table As New DataTable
    Private m_InitOver As Boolean = False
    Private Sub GetDataSet()
        ' The old table is disposed and a new one is built on each call, so every refresh starts
        ' from an empty table.
        If m_Table IsNot Nothing Then m_Table.Dispose()
        m_Table = New DataTable
        ' The GROUP BY column comes from CLogManage.m_COLS_NAME(0), and the query asks only for
        ' read rights.
        Call SQL_Query(RIGHTS.READ, "SELECT * FROM `系统记录表` GROUP BY `" & CLogManage.m_COLS_NAME(0) & "`", m_Table)
    End Sub
    Private Sub btRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btRefresh.Click
        Call RefreshList()
    End Sub
    Private Function RefreshList() As Boolean
        Call GetDataSet()
        Grid1.AllowUserSort = True
        Grid1.DisplayFocusRect = False
        Grid1.ExtendLastCol = True
        Grid1.DisplayRowArrow = True
        Grid1.BoldFixedCell = False
        Grid1.SortIndicatorStyle = CType(1, FlexCell.SortIndicatorStyleEnum)
        ' Rebinding is needed after GetDataSet because m_Table now points to a new object, not the
        ' one the grid was bound to before.
        Grid1.SetDataBinding(m_Table, "", True, 1)
        Call CGirdInfo.LoadGridInfo("系统记录", Grid1)
        ' Locking the whole grid makes the log view-only.
        Grid1.Locked = True
        Return True
    End Function
    Private Sub Form_SysLog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call RefreshList()

        Call CGirdInfo.LoadGridInfo("系统记录", Grid1)

        Me.Left = My.Settings.FORM_SYSLOG_X
        Me.Top = My.Settings.FORM_SYSLOG_Y
        Me.Width = My.Settings.FORM_SYSLOG_WIDTH
        Me.Height = My.Settings.FORM_SYSLOG_HEIGHT

        ' This is set last, so the four geometry assignments above don't trigger saves.
        m_InitOver = True
    End Sub
    Private Sub Form_SysLog_LocationChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LocationChanged
        If m_InitOver Then
            My.Settings.FORM_SYSLOG_X = Me.Left
            My.Settings.FORM_SYSLOG_Y = Me.Top
            My.Settings.Save()
        End If
    End Sub
    Private Sub Form_SysLog_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If m_InitOver Then
            My.Settings.FORM_SYSLOG_HEIGHT = Me.Height
            My.Settings.FORM_SYSLOG_WIDTH = Me.Width
            My.Settings.Save()
        End If
    End Sub
    ''' <summary>
    ''' Each column-width change is saved at once under the same key that LoadGridInfo reads.
    ''' </summary>
    Private Sub Grid1_ColWidthChange(ByVal Sender As System.Object, ByVal e As FlexCell.Grid.ColWidthChangeEventArgs) Handles Grid1.ColWidthChange
        Call CGirdInfo.SaveGirdInfo("系统记录", Grid1)
    End Sub
End Class
