' Shows the account table in an editable grid and writes edits back. Loading fills a fresh
' DataTable through SQL_Query and binds it to Grid1 under a two-row header. The rights columns are
' set up as locked drop-down lists. Saving commits the open edit, passes the same table to
' SQL_Update, then reloads it all.
Imports FlexCell

Public Class form_UserManage
    Dim m_Table As New DataTable

    Private Sub form_UserManage_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' Without the WRITE bit in Current_Rights(2), the grid can still be edited but never
        ' saved.
        If ((Current_Rights(2) And RIGHTS.WRITE) = 0) Then
            btSave.Enabled = False
        End If

        SetDataBinding()
    End Sub

    Private Sub GetDataSet()
        If m_Table IsNot Nothing Then
            m_Table.Dispose()
        End If
        m_Table = New DataTable

        SQL_Query(RIGHTS.WRITE, "SELECT * FROM `帐号表`", m_Table)

    End Sub

    Private Sub SetDataBinding()
        Dim ls() As String
        Dim i, j As Integer

        GetDataSet() '载入数据

        '设置标题
        Grid1.AllowUserSort = True
        Grid1.DisplayFocusRect = False
        Grid1.ExtendLastCol = True
        Grid1.DisplayRowArrow = True
        Grid1.BoldFixedCell = False
        Grid1.SortIndicatorStyle = SortIndicatorStyleEnum.UpTriangle

        Grid1.SetDataBinding(m_Table, "", True, 2)
        Grid1.Cell(0, 0).Text = ""
        Grid1.Cell(1, 0).Text = ""

        i = 0
        ' Grid column 0 is the row-header column, so table column i is shown in grid column i + 1;
        ' for example, table column 0 lands in grid column 1.
        j = 1
        For i = 0 To m_Table.Columns.Count - 1
            Grid1.Cell(1, j).Text = m_Table.Columns(i).ColumnName
            j = j + 1
        Next

        '自行合并固定列标题
        Grid1.Range(0, 0, 1, 0).Merge()
        Grid1.Range(0, 1, 1, 1).Merge()
        Grid1.Range(0, 2, 1, 2).Merge()
        Grid1.Range(0, 3, 1, 3).Merge()
        Grid1.Range(0, 4, 1, 4).Merge()


        '权限设置
        Grid1.Range(0, 5, 0, 18).Merge()
        Grid1.Cell(0, 5).Text = "权限"

        ls = New String() {"禁止", "开启"}
        j = 5
        Grid1.Column(j).CellType = CellTypeEnum.ComboBox
        Grid1.Column(j).Mask = MaskEnum.None
        With Grid1.ComboBox(j)
            .DataSource = ls
            .Locked = True
            .AutoComplete = True
        End With

        ls = New String() {"禁止", "只读"}
        j = 6
        Grid1.Column(j).CellType = CellTypeEnum.ComboBox
        Grid1.Column(j).Mask = MaskEnum.None
        With Grid1.ComboBox(j)
            .DataSource = ls
            .Locked = True
            .AutoComplete = True
        End With

        ls = New String() {"禁止", "只读", "读写", "管理"}
        For j = 7 To Grid1.Cols - 1
            Grid1.Column(j).CellType = CellTypeEnum.ComboBox
            Grid1.Column(j).Mask = MaskEnum.None
            With Grid1.ComboBox(j)
                .DataSource = ls
                .Locked = True
                .AutoComplete = True
            End With
        Next
    End Sub

    Private Sub Grid1_BeforeUserDeleteRow(ByVal Sender As Object, ByVal e As Grid.BeforeUserDeleteRowEventArgs) Handles Grid1.BeforeUserDeleteRow
        ' DefaultButton2 makes Cancel the default, so pressing Enter keeps the row.
        If MsgBox("确定要删除该行数据？", MsgBoxStyle.OkCancel + MsgBoxStyle.DefaultButton2, "删除确认") <> MsgBoxResult.Ok Then
            e.Cancel = True
        End If
    End Sub

    Private Sub btSave_Click(sender As System.Object, e As System.EventArgs) Handles btSave.Click

        ' Moves the cell still being edited into m_Table; without it, SQL_Update would miss the
        ' last change.
        Grid1.EndCurrentEdit()
        SQL_Update(RIGHTS.WRITE, m_Table)

        SetDataBinding()

    End Sub
End Class
