' Loads every row of the account table into a DataTable, binds it to a FlexCell grid for editing,
' and writes the changes back. On load, saving is disabled when the current rights entry 2 lacks
' the WRITE flag; then SetDataBinding runs. SetDataBinding refetches the data through GetDataSet
' and rebuilds the two-row header and the combo-box columns. Save commits the pending edit, passes
' m_Table to SQL_Update, then rebinds the grid.
Imports MySql.Data.MySqlClient
Imports FlexCell

Public Class form_UserManage
    ''' <summary>
    ''' Loading, binding and saving all use this table; GetDataSet replaces it, so the grid must be
    ''' rebound afterwards.
    ''' </summary>
    Dim m_Table As New DataTable

    Private Sub form_UserManage_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        If (Current_Rights(2) And RIGHTS.WRITE) = 0 Then
            btSave.Enabled = False
        End If
        SetDataBinding()
    End Sub

    Private Sub GetDataSet()
        ' The old table is disposed before it is replaced, so each refetch starts from an empty
        ' table.
        If Not m_Table Is Nothing Then m_Table.Dispose()
        m_Table = New DataTable
        SQL_Query(RIGHTS.WRITE, "SELECT * FROM `帐号表`", m_Table)
    End Sub

    Private Sub SetDataBinding()
        GetDataSet()

        Grid1.AllowUserSort = True
        Grid1.DisplayFocusRect = False
        Grid1.ExtendLastCol = True
        Grid1.DisplayRowArrow = True
        Grid1.BoldFixedCell = False
        Grid1.SortIndicatorStyle = FlexCell.SortIndicatorStyleEnum.Light
        Grid1.SetDataBinding(m_Table, "", True)

        Grid1.Cell(0, 0).Text = ""
        Grid1.Cell(1, 0).Text = ""
        Dim i As Integer = 0
        Dim j As Integer = 1
        For i = 0 To m_Table.Columns.Count - 1
            ' Data column i lands in grid column i+1, because grid column 0 is the row-header
            ' column.
            Grid1.Cell(1, j).Text = m_Table.Columns(i).ColumnName
            j += 1
        Next
        ' Columns 0 to 4 merge header rows 0 and 1 into one cell, while columns 5 to 17 share a
        ' single spanning header on row 0.
        Grid1.Range(0, 0, 1, 0).Merge()
        Grid1.Range(0, 1, 1, 1).Merge()
        Grid1.Range(0, 2, 1, 2).Merge()
        Grid1.Range(0, 3, 1, 3).Merge()
        Grid1.Range(0, 4, 1, 4).Merge()
        Grid1.Range(0, 5, 0, 17).Merge()
        Grid1.Cell(0, 5).Text = "权限"


        Dim sl() As String = New String() {"禁止", "开启"}
        j = 5
        Grid1.Column(j).CellType = CellTypeEnum.ComboBox
        Grid1.Column(j).Mask = MaskEnum.None
        ' Locked combo boxes accept only entries from their list.
        With Grid1.ComboBox(j)
            .DataSource = sl
            .Locked = True
            .AutoComplete = True
        End With
        sl = New String() {"禁止", "只读"}
        j = 6
        Grid1.Column(j).CellType = CellTypeEnum.ComboBox
        Grid1.Column(j).Mask = MaskEnum.None
        With Grid1.ComboBox(j)
            .DataSource = sl
            .Locked = True
            .AutoComplete = True
        End With

        sl = New String() {"禁止", "只读", "读写", "管理"}
        ' Every column from 7 to the last grid column gets the four-option list.
        For j = 7 To Grid1.Cols - 1
            Grid1.Column(j).CellType = CellTypeEnum.ComboBox
            Grid1.Column(j).Mask = MaskEnum.None
            With Grid1.ComboBox(j)
                .DataSource = sl
                .Locked = True
                .AutoComplete = True
            End With
        Next
    End Sub



    Private Sub Grid1_BeforeUserDeleteRow(ByVal Sender As Object, ByVal e As FlexCell.Grid.BeforeUserDeleteRowEventArgs) Handles Grid1.BeforeUserDeleteRow
        Dim tmp As MsgBoxResult
        ' DefaultButton2 makes Cancel the default, so pressing Enter keeps the row.
        tmp = MsgBox("确定要删除该行数据？", MsgBoxStyle.OkCancel Or MsgBoxStyle.DefaultButton2, "删除确认")
        If tmp <> MsgBoxResult.Ok Then
            e.Cancel = True
        End If
    End Sub

    Private Sub btSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btSave.Click
        ' Ending the edit first pushes a half-typed cell into m_Table before the update reads it.
        Grid1.EndCurrentEdit()
        SQL_Update(RIGHTS.WRITE, m_Table)
        SetDataBinding()
    End Sub
End Class
