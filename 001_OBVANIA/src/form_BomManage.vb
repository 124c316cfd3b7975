' Manages bills of materials (BOMs) stored as MySQL tables named bom_<PN>, using two FlexCell
' grids on separate tabs. Grid1 edits a finished BOM: OpenBom checks the part number, loads the
' table into m_Table and fills the grid. A "父料号" row can be opened as a child BOM, and m_BomPath
' records the chain so the back button can return. GrdSourceBom is an import worksheet: each row's
' 注释 and 型号 text drives a LIKE search of the part table, the results appear in GrdQueueResult, and
' a double-click copies the chosen part into the row. The worksheet is saved to bom_<PN>_context,
' or to bom_<PN> itself. Every save writes a _temp table first, then drops the live table and
' renames the temp table, so a failed insert leaves the old table in place.
Imports FlexCell
Imports MySql.Data.MySqlClient
Public Class form_BomManage

    ''' <summary>
    ''' Shared by more than one feature: OpenBom loads BOM rows here, CheckBomExist overwrites it
    ''' with CHECK TABLE output, and the quick-search handlers replace it with a new table that
    ''' GrdQueueResult binds to. Whatever ran last owns its contents.
    ''' </summary>
    Private m_Table As New DataTable       '用于存储查询BOM结果  
    Private m_InitOver As Boolean = False
    ''' <summary>
    ''' Used for every part-number existence check (CheckPartNumber) and every item lookup
    ''' (QueryItem) in this form; each call returns ERROR_CODE.SUCCESS only when the query itself
    ''' ran.
    ''' </summary>
    Private m_PartNumber As New CPartNumber
    ''' <summary>
    ''' Base for the table names `bom_模板` and `bom_模板_context`. Their structure is copied for every
    ''' new or temporary BOM table, and their rows are read when a BOM that does not exist yet is
    ''' opened.
    ''' </summary>
    Private m_BomTemplateName As String = "模板" '模板料表名称
    ''' <summary>
    ''' An empty string means no BOM is open; save and delete refuse to run in that state. It is
    ''' only set after the part number and the BOM-existence checks have passed.
    ''' </summary>
    Private m_CurrentBomPN As String = ""
    ''' <summary>
    ''' Stack of part numbers from the first opened BOM down to the current one; the last entry is
    ''' always the BOM on screen.
    ''' </summary>
    Private m_BomPath As New ArrayList
    ''' <summary>
    ''' The member order must match the rows of m_COLS_NAME, because both are indexed by the same
    ''' column number. max (13) is used as the column count of Grid1.
    ''' </summary>
    Public Enum COLS
        序号 = 0
        工艺流程
        料号PN
        物料名称
        规格描述
        单位
        用量
        使用位置
        父料号
        图片
        备注
        单价
        单位总价
        max
    End Enum
    '目标BOM字段
    Public Enum DestBomGridCols
        序号
        工艺流程
        料号PN
        物料名称
        规格描述
        单位
        用量
        使用位置
        单价
        单位总价
        ''' <summary>
        ''' MAX is 10, one past 单位总价. The export grid has MAX + 1 columns because data is written
        ''' one column to the right, so column MAX holds the 单位总价 values that the total rows add up.
        ''' </summary>
        MAX
    End Enum
    '待筛选料号的字段
    Public Enum QueueGridCols
        ''' <summary>
        ''' Sn is column 0; members 1 to 7 follow the SELECT column order in QueryData_Quick, so the
        ''' bound result grid lines up with these indexes.
        ''' </summary>
        Sn
        料号PN
        物料名称
        规格描述
        单位
        单重
        供应商ID
        序号
    End Enum
    '源BOM表格展示的字段
    Public Enum SourceGridCols
        ''' <summary>
        ''' Member names are used as header text by InitSourceGrid and as database column names by
        ''' the save and load code, so renaming a member changes the SQL.
        ''' </summary>
        Sn
        注释
        使用位置
        型号
        用量
        校验
        工艺流程
        料号PN
        物料名称
        规格描述
        单位
        单价
        ''' <summary>
        ''' Max (12) is the member count and is used as GrdSourceBom's column count.
        ''' </summary>
        Max
    End Enum
    ''' <summary>
    ''' Receives one part's item fields from GetPnInfoByName for the worksheet update menus.
    ''' </summary>
    Class PnInfo
        Public PN As String = ""
        Public 物料名称 As String = ""
        Public 规格描述 As String = ""
        Public 单位 As String = ""
        Public 单重 As Double = 0.0
        ''' <summary>
        ''' Starts as a one-element array rather than Nothing.
        ''' </summary>
        Public 图片() As Byte = New Byte(0) {}
        Public 供应商ID As String = ""
    End Class
    ''' <summary>
    ''' One row per COLS member: the header text, then a flag. "1" means the column is stored in the
    ''' BOM table, so FillGridByDataTable reads a field for it and SaveBomItems writes it; "0"
    ''' columns are filled only from item lookups.
    ''' </summary>
    Public Shared m_COLS_NAME(,) As String = {{"序号", "0"}, {"工艺流程", "1"}, {"料号PN", "1"}, {"物料名称", "0"}, {"规格描述", "0"}, {"单位", "0"}, {"用量", "1"}, {"使用位置", "1"}, {"父料号", "1"}, {"图片", "0"}, {"备注", "1"}, {"单价", "1"}, {"单位总价", "1"}}
    ''' <summary>
    ''' Choices for the 工艺流程 combo box in both Grid1 and GrdSourceBom.
    ''' </summary>
    Public Shared m_ProcessRoutingTable() As String = New String() {"Bonding", "SMT", "DIP", "成品组装", "成品包装", "线外加工", "其它-1", "其它-2", "其它-3", "其它-4", "其它-5"}

    ''' <summary>
    ''' Resets Grid1 to an empty 500-row grid with headers, cell types and the saved column widths;
    ''' it does not read m_Table. NewFile drops all existing cells, so it must run before
    ''' FillGridByDataTable, never after.
    ''' </summary>
    Private Sub FillGridHeaderByDataTable()

        Grid1.NewFile()
        Grid1.AllowUserSort = False
        Grid1.DisplayFocusRect = False
        Grid1.ExtendLastCol = True
        Grid1.DisplayRowArrow = True
        Grid1.BoldFixedCell = False
        Grid1.SortIndicatorStyle = SortIndicatorStyleEnum.SortIndicatorStyleHeader
        ' COLS.max is 13, so grid columns 0 to 12 follow COLS exactly.
        Grid1.Cols = COLS.max
        Dim i As Integer
        For i = 0 To COLS.max - 1
            Grid1.Cell(0, i).Text = m_COLS_NAME(i, 0)
        Next
        '使用位置 父料号
        Grid1.Column(COLS.父料号).CellType = CellTypeEnum.Checkbox
        '工艺流程 下拉选项
        Grid1.Column(COLS.工艺流程).CellType = CellTypeEnum.Combobox
        With Grid1.ComboBox(COLS.工艺流程)
            .DataSource = m_ProcessRoutingTable
            .Locked = False
            .AutoComplete = True
        End With

        ' Widths are restored from My.Settings, and form_BomManage_FormClosed writes the same keys
        ' back. The 单价 and 单位总价 columns are left at the default width.
        Grid1.Column(COLS.序号).Width = My.Settings.FORM_BOM_COL_WIDTH_序号
        Grid1.Column(COLS.工艺流程).Width = My.Settings.FORM_BOM_COL_WIDTH_工艺流程
        Grid1.Column(COLS.料号PN).Width = My.Settings.FORM_BOM_COL_WIDTH_料号PN
        Grid1.Column(COLS.物料名称).Width = My.Settings.FORM_BOM_COL_WIDTH_物料名称
        Grid1.Column(COLS.规格描述).Width = My.Settings.FORM_BOM_COL_WIDTH_规格描述
        Grid1.Column(COLS.单位).Width = My.Settings.FORM_BOM_COL_WIDTH_单位
        Grid1.Column(COLS.用量).Width = My.Settings.FORM_BOM_COL_WIDTH_用量
        Grid1.Column(COLS.使用位置).Width = My.Settings.FORM_BOM_COL_WIDTH_使用位置
        Grid1.Column(COLS.父料号).Width = My.Settings.FORM_BOM_COL_WIDTH_父料号
        Grid1.Column(COLS.图片).Width = My.Settings.FORM_BOM_COL_WIDTH_图片
        Grid1.Column(COLS.备注).Width = My.Settings.FORM_BOM_COL_WIDTH_备注
        Me.Height = My.Settings.FORM_BOM_HEIGHT
        Me.Width = My.Settings.FORM_BOM_WIDTH
        Grid1.AllowUserSort = True
        Grid1.Locked = False
        Grid1.Column(COLS.序号).Locked = True
        ' Every Grid1 loop scans all rows up to Rows - 1, so this number sets how many rows the
        ' checks, saves and lookups visit.
        Grid1.Rows = 500     '设置为500行
        Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Copies m_Table into Grid1 starting at row 1, with record n going to grid row n + 1. Only the
    ''' columns flagged "1" in m_COLS_NAME get data; the others stay blank until an item lookup
    ''' fills them.
    ''' </summary>
    Private Sub FillGridByDataTable()
        Dim SQLi As Integer
        Dim GridRow As Integer
        Dim GridCols As Integer
        ' A table with as many records as grid rows or more (row 0 is the header) grows the grid
        ' to the record count plus 100 spare rows.
        If Grid1.Rows <= m_Table.Rows.Count Then Grid1.Rows = m_Table.Rows.Count + 100
        GridRow = 0
        If m_Table.Rows.Count > 0 Then

            For SQLi = 0 To m_Table.Rows.Count - 1
                GridRow = SQLi + 1
                ' Column 0 shows the 1-based row number rather than the table's own 序号 value.
                Grid1.Cell(GridRow, 0).Text = GridRow
                Dim SQLj As Integer = 1
                For GridCols = 0 To COLS.max - 1
                    ' Only stored columns take a DataTable field, so SQLj advances separately from
                    ' the grid column; field 0 is the table's 序号 key. Example: grid column 2
                    ' (料号PN) reads field 2, and grid column 6 (用量) reads field 3.
                    If m_COLS_NAME(GridCols, 1) = "1" Then  '查询表格中数据
                        Try

                            ' A NULL field, or a field index beyond the table's columns, throws on
                            ' this assignment and leaves the cell empty instead.
                            Grid1.Cell(GridRow, GridCols).Text = m_Table.Rows(SQLi)(SQLj)
                        Catch ex As Exception
                            Grid1.Cell(GridRow, GridCols).Text = ""
                        End Try
                        SQLj = SQLj + 1
                    End If
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Builds a quoted table name by doubling any backtick in the part number and wrapping it in
    ''' backticks with a bom_ prefix. Example: A`B becomes `bom_A``B`.
    ''' </summary>
    Private Shared Function BomTableIdentifier(ByVal bomName As String) As String
        Return "`bom_" & bomName.Replace("`", "``") & "`"
    End Function

    ''' <summary>
    ''' Clears both rows and columns first, so that the columns come from the table just queried
    ''' rather than from whatever m_Table held before.
    ''' </summary>
    Private Function QueryBom(ByVal BomName As String, ByRef dataTable As DataTable) As Boolean
        Dim SqlCmd As String
        Dim bSuccess As Boolean = False
        SqlCmd = "SELECT * FROM " & BomTableIdentifier(BomName)
        dataTable.Rows.Clear()
        dataTable.Columns.Clear()
        If SQL_Query(RIGHTS.READ_WRITE, SqlCmd, dataTable) Then bSuccess = True
        Return bSuccess
    End Function

    Private Function CheckBomExist(ByVal bomName As String, ByRef isExist As Boolean) As Boolean
        '检查料表是否存在
        Dim SqlCmd As String
        Dim bSuccess As Boolean = False
        ' MySQL CHECK TABLE returns result rows instead of failing when the table is absent, so
        ' the query succeeds either way and the text of the row tells the two cases apart.
        SqlCmd = "CHECK TABLE " & BomTableIdentifier(bomName)
        m_Table.Rows.Clear()
        m_Table.Columns.Clear()
        isExist = False
        If SQL_Query(RIGHTS.READ_WRITE, SqlCmd, m_Table) Then
            ' Index 3 is the Msg_text column of the CHECK TABLE result, which reads OK for a
            ' usable table; any other text leaves isExist False.
            If m_Table.Rows.Count > 0 Then
                '存在记录
                If m_Table.Rows(0).Item(3) = "OK" Then
                    '料表存在
                    isExist = True
                End If
            End If
            ' The return value means the check ran; whether the table exists is reported
            ' separately through isExist.
            bSuccess = True
        End If
        Return bSuccess
    End Function

    Private Function DropBom(ByVal bomName As String) As Boolean
        Dim SqlCmd As String
        Dim bSuccess As Boolean = False
        ' IF EXISTS makes dropping a missing table count as success, which the save routines rely
        ' on when clearing an old _temp table.
        SqlCmd = "DROP TABLE IF EXISTS " & BomTableIdentifier(bomName)
        If SQL_ExeCommand(RIGHTS.READ_WRITE, SqlCmd) Then bSuccess = True
        Return bSuccess
    End Function

    Private Function CreateBom(ByVal bomName As String) As Boolean
        '建立为模板表
        Dim SqlCmd As String
        Dim bSuccess As Boolean = False
        ' CREATE TABLE ... LIKE copies only the template's structure, not its rows. IF NOT EXISTS
        ' means an existing table is kept as it is, which is why the save routines drop the temp
        ' name before creating it.
        SqlCmd = "CREATE TABLE IF NOT EXISTS " & BomTableIdentifier(bomName) & " Like " & BomTableIdentifier(m_BomTemplateName)
        If SQL_ExeCommand(RIGHTS.READ_WRITE, SqlCmd) Then bSuccess = True
        Return bSuccess
    End Function

    Private Function CreateContextBom(ByVal bomName As String) As Boolean
        ' 建立为原始导入文本模板表
        Dim SqlCmd As String
        Dim bSuccess As Boolean = False
        ' Same as CreateBom, but the structure comes from the `bom_模板_context` worksheet template.
        SqlCmd = "CREATE TABLE IF NOT EXISTS " & BomTableIdentifier(bomName) & " Like " & BomTableIdentifier(m_BomTemplateName & "_context")
        If SQL_ExeCommand(RIGHTS.READ_WRITE, SqlCmd) Then bSuccess = True
        Return bSuccess
    End Function

    Private Function RenameBom(ByVal oldName As String, ByVal newName As String) As Boolean
        Dim SqlCmd As String
        Dim bSuccess As Boolean = False
        ' Used as the final step of each save, after the live table has been dropped, so the new
        ' name is free.
        SqlCmd = "ALTER TABLE " & BomTableIdentifier(oldName) & " RENAME TO " & BomTableIdentifier(newName)
        If SQL_ExeCommand(RIGHTS.READ_WRITE, SqlCmd) Then bSuccess = True
        Return bSuccess
    End Function

    ''' <summary>
    ''' Starts a new BOM: the part number must exist and must not have a BOM yet. Only the header is
    ''' set up; the table is created on the first save.
    ''' </summary>
    Private Sub btNew_Click(sender As Object, e As EventArgs)
        Dim InputDlg = New dlg_Input
        Dim InputPn As String
        InputDlg.Text = "请输入新建的料号"
        ' Input is limited to 32 characters and forced to upper case, so part numbers are compared
        ' in one casing.
        InputDlg.tb_Input.MaxLength = 32
        InputDlg.tb_Input.CharacterCasing = CharacterCasing.Upper
        If InputDlg.ShowDialog() = DialogResult.OK Then
            '输入查询图号
            m_CurrentBomPN = ""
            If InputDlg.tb_Input.Text.Length = 0 Then
                MsgBox("输入料号不能为空")
            Else
                InputPn = InputDlg.tb_Input.Text

                '查询输入料号是否存在
                Dim bRet As Boolean = False

                '查询该料号是否存在
                If m_PartNumber.CheckPartNumber(InputPn, bRet) = ERROR_CODE.SUCCESS Then
                    If bRet = False Then
                        MsgBox("输入料号不存在!")
                        Exit Sub
                    End If
                Else
                    MsgBox("无法查询输入料号，请检查网络连接!")
                    Exit Sub
                End If

                '检查料表是否存在
                If CheckBomExist(InputPn, bRet) Then
                    '料表存在
                    If bRet Then
                        MsgBox("输入料号料表已经存在")
                        Exit Sub
                    End If
                Else
                    MsgBox("无法查询输入料号对应的料表是否存在，请检查网络连接!")
                    Exit Sub
                End If

                ' Set only after both checks pass, so a rejected number leaves no BOM selected.
                m_CurrentBomPN = InputPn
                lbl_CurrentPN.Text = "当前料表料号:" & m_CurrentBomPN

                ' Loads the template into m_Table only to confirm it can be read. The grid is
                ' reset to empty rows, and m_BomPath is not changed.
                If QueryBom(m_BomTemplateName, Me.m_Table) Then
                    FillGridHeaderByDataTable()
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' The save first re-checks that the part number exists, then validates every row, then
    ''' replaces the table.
    ''' </summary>
    Private Sub btSave_Click(sender As Object, e As EventArgs) Handles btSave.Click
        If m_CurrentBomPN.Length = 0 Then

            MsgBox("未指定当前BOM料号!")
            Exit Sub
        End If

        '查询该料号是否存在
        Dim bRet As Boolean = False
        If m_PartNumber.CheckPartNumber(m_CurrentBomPN, bRet) = ERROR_CODE.SUCCESS Then
            If bRet = False Then
                MsgBox("输入料号不存在!")
                Exit Sub
            End If
        Else
            MsgBox("无法查询输入料号，请检查网络连接!")
            Exit Sub
        End If

        '检查当前保存是否正确
        If Not CheckPNValid() Then
            MsgBox("输入信息存在错误，不能进行保存!")
            Exit Sub
        End If

        ' CheckPNValid must run directly before saving: SaveBomItems picks rows by the green
        ' colour it sets, so rows edited after an older check would otherwise be judged by stale
        ' colours.
        If Not SaveBom(m_CurrentBomPN) Then
            MsgBox("保存料表失败")
        Else
            MsgBox("保存料表:" & m_CurrentBomPN & "成功")
        End If
    End Sub

    ''' <summary>
    ''' Validates Grid1 for saving. For each row with a PN it paints 料号PN green or red and 用量 green
    ''' or red, and it renumbers column 0. It returns False if any row fails; empty rows are left
    ''' blank and not numbered.
    ''' </summary>
    Private Function CheckPNValid() As Boolean
        '检查所有列的数据是否有效
        Dim i As Integer

        Dim PN As String

        Dim bFind, bCheckRet As Boolean
        Dim validUsedPNNum As Integer
        Dim PNTotalUsedNum As Long
        '清除所有标记
        For i = 1 To Grid1.Rows - 1
            ' Columns 2 and 6 are COLS.料号PN and COLS.用量. Resetting them to white first keeps an
            ' earlier green from surviving into SaveBomItems.
            Grid1.Cell(i, 2).BackColor = Color.White
            Grid1.Cell(i, 6).BackColor = Color.White
            Grid1.Cell(i, 0).Text = ""
        Next
        bFind = False
        bCheckRet = True
        ' Only rows with a PN get a number. Example: with PNs in rows 1, 2 and 5, those rows get
        ' 1, 2 and 3, and rows 3 and 4 stay blank.
        validUsedPNNum = 1
        '检查料表料号
        For i = 1 To Grid1.Rows - 1
            PN = Grid1.Cell(i, 2).Text
            If PN.Length > 0 Then
                If m_PartNumber.CheckPartNumber(PN, bFind) = ERROR_CODE.SUCCESS Then
                    If bFind = True Then
                        Grid1.Cell(i, 2).BackColor = Color.Green
                    Else
                        bCheckRet = False
                        Grid1.Cell(i, 2).BackColor = Color.Red
                    End If
                Else
                    bCheckRet = False
                    Grid1.Cell(i, 2).BackColor = Color.Red
                End If

                '检查用量
                Try
                    ' Implicit conversion to Long throws on empty or non-numeric text, such as
                    ' "abc", and the Catch marks the cell red; fractional text is rounded rather
                    ' than rejected.
                    PNTotalUsedNum = Grid1.Cell(i, 6).Text
                    Grid1.Cell(i, 6).BackColor = Color.Green
                Catch ex As Exception
                    Grid1.Cell(i, 6).BackColor = Color.Red
                    bCheckRet = False
                End Try

                Grid1.Cell(i, 0).Text = validUsedPNNum
                validUsedPNNum = validUsedPNNum + 1
            End If
        Next i
        Return bCheckRet
    End Function

    ''' <summary>
    ''' CheckPNValid for the wizard grid that the context menus save: a row with a PN needs a known
    ''' PN and a numeric 用量. Rows with only 注释 pass. Bad cells turn red.
    ''' </summary>
    Private Function CheckSourcePNValid() As Boolean
        Dim bFind As Boolean
        Dim bCheckRet As Boolean = True
        Dim PNTotalUsedNum As Long
        ' Cells are first reset to the row's normal colour, so a fixed error stops showing red on
        ' the next check.
        For i = 1 To GrdSourceBom.Rows - 1
            ' A checked row is light green, as GrdSourceBom_CellChange colours it.
            Dim rowColor As Color = If(GrdSourceBom.Cell(i, SourceGridCols.校验).BooleanValue, Color.LightGreen, GrdSourceBom.BackColor1)
            GrdSourceBom.Cell(i, SourceGridCols.料号PN).BackColor = rowColor
            GrdSourceBom.Cell(i, SourceGridCols.用量).BackColor = rowColor
            Dim PN As String = GrdSourceBom.Cell(i, SourceGridCols.料号PN).Text
            If PN.Length > 0 Then
                ' OrElse skips the bFind test when the lookup itself failed; both cases mark the
                ' PN red.
                If m_PartNumber.CheckPartNumber(PN, bFind) <> ERROR_CODE.SUCCESS OrElse Not bFind Then
                    GrdSourceBom.Cell(i, SourceGridCols.料号PN).BackColor = Color.Red
                    bCheckRet = False
                End If
                Try
                    PNTotalUsedNum = GrdSourceBom.Cell(i, SourceGridCols.用量).Text
                Catch ex As Exception
                    GrdSourceBom.Cell(i, SourceGridCols.用量).BackColor = Color.Red
                    bCheckRet = False
                End Try
            End If
        Next i
        Return bCheckRet
    End Function
    ''' <summary>
    ''' Inserts every green row of Grid1 into the given table, one INSERT per row, and stops at the
    ''' first failure.
    ''' </summary>
    Private Function SaveBomItems(ByVal bomName As String) As Boolean
        Dim bResult As Boolean = True
        Dim rowIndex, colIndex As Integer
        Dim SqlCmd1 As String = "INSERT INTO " & BomTableIdentifier(bomName) & " "
        Dim colNames As String = ""
        ' The loop ends at COLS.备注, so 单价 and 单位总价 are never saved even though they are flagged
        ' "1". The stored columns are 工艺流程, 料号PN, 用量, 使用位置, 父料号 and 备注.
        For colIndex = 0 To COLS.备注
            '数据库中存在该列
            If m_COLS_NAME(colIndex, 1) = "1" Then
                If colNames.Length > 0 Then colNames = colNames & ","
                colNames = colNames & "`" & m_COLS_NAME(colIndex, 0) & "`"
            End If
        Next
        For rowIndex = 1 To Grid1.Rows - 1
            '只保存已检查的行
            If Grid1.Cell(rowIndex, 2).BackColor = Color.Green Then
                Dim values = ""
                For colIndex = 0 To COLS.备注
                    '数据库中存在该列
                    If m_COLS_NAME(colIndex, 1) = "1" Then
                        If values.Length > 0 Then values = values & ","
                        ' Only 父料号 is a checkbox column; its state is stored as the text '1' or
                        ' '0'.
                        If Grid1.Column(colIndex).CellType = CellTypeEnum.Checkbox Then
                            '父料号 BOOl格式，存在数据库中需要 转中 1表示TRUE 0表示 FALSE
                            If Grid1.Cell(rowIndex, colIndex).BooleanValue = True Then
                                values = values & "'1'"
                            Else
                                values = values & "'0'"
                            End If
                        Else
                            ' Every value is inserted as an escaped, quoted string literal; MySQL
                            ' converts it to the column's type.
                            values = values & "'" & MySqlHelper.EscapeString(Grid1.Cell(rowIndex, colIndex).Text) & "'"
                        End If
                    End If
                Next
                ' The column list is built once before the row loop, and each row's values follow
                ' the same column order.
                Dim SqlCmd = SqlCmd1 & "(" & colNames & ")" & " values(" & values & ")"
                If Not SQL_ExeCommand(RIGHTS.READ_WRITE, SqlCmd) Then
                    bResult = False
                    Exit For
                End If
            End If
        Next

        Return bResult
    End Function

    ''' <summary>
    ''' Writes to bom_&lt;PN&gt;_temp first, then drops bom_&lt;PN&gt; and renames the temp table. A
    ''' failed insert therefore leaves the live BOM untouched; a failure after the drop leaves the
    ''' rows only in the _temp table.
    ''' </summary>
    Private Function SaveBom(ByVal bomName As String) As Boolean
        Dim BomTempName As String = bomName & "_temp"
        If Not DropBom(BomTempName) OrElse Not CreateBom(BomTempName) Then
            Return False
        ElseIf Not SaveBomItems(BomTempName) Then
            Return False
        ElseIf Not DropBom(bomName) Then
            Return False
        ElseIf Not RenameBom(BomTempName, bomName) Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Saves the worksheet grid into a BOM-format table, copying only 使用位置, 用量, 工艺流程 and 料号PN for
    ''' each row.
    ''' </summary>
    Private Function SaveBomItems2(ByVal tempBom) As Boolean
        Dim bResult As Boolean = True
        Dim rowIndex As Integer


        Dim SqlCmd As New Text.StringBuilder
        Dim SqlCmdHeader As New Text.StringBuilder
        SqlCmdHeader.Append(String.Format("INSERT INTO {0} ", BomTableIdentifier(CStr(tempBom))))
        SqlCmdHeader.Append("(")
        ' The enum member names double as column names, so these must match the column names in
        ' `bom_模板`.
        SqlCmdHeader.Append(String.Format("`{0}`,", SourceGridCols.使用位置.ToString))
        SqlCmdHeader.Append(String.Format("`{0}`,", SourceGridCols.用量.ToString))
        SqlCmdHeader.Append(String.Format("`{0}`,", SourceGridCols.工艺流程.ToString))
        SqlCmdHeader.Append(String.Format("`{0}`", SourceGridCols.料号PN.ToString))
        SqlCmdHeader.Append(")")
        SqlCmdHeader.Append(" values")

        ' A row is skipped only when both 注释 and 料号PN are empty; a row with only 注释 is saved with
        ' an empty PN.
        For rowIndex = 1 To GrdSourceBom.Rows - 1
            '只保存已检查的行
            If String.IsNullOrEmpty(GrdSourceBom.Cell(rowIndex, SourceGridCols.注释).Text) Then
                If String.IsNullOrEmpty(GrdSourceBom.Cell(rowIndex, SourceGridCols.料号PN).Text) Then
                    Continue For
                End If
            End If

            SqlCmd.Clear()

            SqlCmd.Append(SqlCmdHeader.ToString)
            SqlCmd.Append("(")
            SqlCmd.Append(String.Format("'{0}',", MySqlHelper.EscapeString(GrdSourceBom.Cell(rowIndex, SourceGridCols.使用位置).Text)))
            SqlCmd.Append(String.Format("'{0}',", MySqlHelper.EscapeString(GrdSourceBom.Cell(rowIndex, SourceGridCols.用量).Text)))
            SqlCmd.Append(String.Format("'{0}',", MySqlHelper.EscapeString(GrdSourceBom.Cell(rowIndex, SourceGridCols.工艺流程).Text)))
            SqlCmd.Append(String.Format("'{0}'", MySqlHelper.EscapeString(GrdSourceBom.Cell(rowIndex, SourceGridCols.料号PN).Text)))
            SqlCmd.Append(")")
            If Not SQL_ExeCommand(RIGHTS.READ_WRITE, SqlCmd.ToString) Then
                bResult = False
                Exit For
            End If
        Next

        Return bResult
    End Function

    ''' <summary>
    ''' Same replace-by-rename sequence as SaveBom, but the rows come from GrdSourceBom through
    ''' SaveBomItems2. The result lands in the same bom_&lt;PN&gt; table that OpenBom reads.
    ''' </summary>
    Private Function SaveBom2(ByVal bomName As String) As Boolean
        Dim BomTempName As String = bomName & "_temp"
        If Not DropBom(BomTempName) OrElse Not CreateBom(BomTempName) Then
            Return False
        ElseIf Not SaveBomItems2(BomTempName) Then
            Return False
        ElseIf Not DropBom(bomName) Then
            Return False
        ElseIf Not RenameBom(BomTempName, bomName) Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Saves the worksheet's own columns, including the 校验 state and the import text, so
    ''' OpenBomContext can restore the grid later; the looked-up item fields are not stored.
    ''' </summary>
    Private Function SaveBomContextItems(ByVal tempBom) As Boolean
        Dim bResult As Boolean = True
        Dim rowIndex As Integer


        Dim SqlCmd As New Text.StringBuilder
        Dim SqlCmdHeader As New Text.StringBuilder

        SqlCmdHeader.Append(String.Format("INSERT INTO {0} ", BomTableIdentifier(CStr(tempBom))))
        SqlCmdHeader.Append("(")
        SqlCmdHeader.Append(String.Format("`{0}`,", SourceGridCols.注释.ToString))
        SqlCmdHeader.Append(String.Format("`{0}`,", SourceGridCols.使用位置.ToString))
        SqlCmdHeader.Append(String.Format("`{0}`,", SourceGridCols.型号.ToString))
        SqlCmdHeader.Append(String.Format("`{0}`,", SourceGridCols.用量.ToString))
        SqlCmdHeader.Append(String.Format("`{0}`,", SourceGridCols.校验.ToString))
        SqlCmdHeader.Append(String.Format("`{0}`,", SourceGridCols.工艺流程.ToString))
        SqlCmdHeader.Append(String.Format("`{0}`", SourceGridCols.料号PN.ToString))
        SqlCmdHeader.Append(")")
        SqlCmdHeader.Append(" values")

        For rowIndex = 1 To GrdSourceBom.Rows - 1
            '只保存已检查的行
            If String.IsNullOrEmpty(GrdSourceBom.Cell(rowIndex, SourceGridCols.注释).Text) Then
                If String.IsNullOrEmpty(GrdSourceBom.Cell(rowIndex, SourceGridCols.料号PN).Text) Then
                    Continue For
                End If
            End If
            SqlCmd.Clear()

            SqlCmd.Append(SqlCmdHeader.ToString)
            SqlCmd.Append("(")
            SqlCmd.Append(String.Format("'{0}',", MySqlHelper.EscapeString(GrdSourceBom.Cell(rowIndex, SourceGridCols.注释).Text)))
            SqlCmd.Append(String.Format("'{0}',", MySqlHelper.EscapeString(GrdSourceBom.Cell(rowIndex, SourceGridCols.使用位置).Text)))
            SqlCmd.Append(String.Format("'{0}',", MySqlHelper.EscapeString(GrdSourceBom.Cell(rowIndex, SourceGridCols.型号).Text)))
            SqlCmd.Append(String.Format("'{0}',", MySqlHelper.EscapeString(GrdSourceBom.Cell(rowIndex, SourceGridCols.用量).Text)))
            ' The checkbox cell's text is stored as it is; OpenBomContext writes it back into the
            ' same cell when loading.
            SqlCmd.Append(String.Format("'{0}',", MySqlHelper.EscapeString(GrdSourceBom.Cell(rowIndex, SourceGridCols.校验).Text)))
            SqlCmd.Append(String.Format("'{0}',", MySqlHelper.EscapeString(GrdSourceBom.Cell(rowIndex, SourceGridCols.工艺流程).Text)))
            SqlCmd.Append(String.Format("'{0}'", MySqlHelper.EscapeString(GrdSourceBom.Cell(rowIndex, SourceGridCols.料号PN).Text)))
            SqlCmd.Append(")")
            If Not SQL_ExeCommand(RIGHTS.READ_WRITE, SqlCmd.ToString) Then
                bResult = False
                Exit For
            End If
        Next

        Return bResult
    End Function

    ''' <summary>
    ''' The temp table is bom_&lt;PN&gt;_context_temp and the live table is bom_&lt;PN&gt;_context.
    ''' It uses the same drop-then-rename order as SaveBom.
    ''' </summary>
    Private Function SaveBomContext(ByVal bomName As String) As Boolean
        Dim BomTempName As String = bomName & "_context_temp"
        Dim factBeseName As String = bomName & "_context"
        If Not DropBom(BomTempName) OrElse Not CreateContextBom(BomTempName) Then
            Return False
        ElseIf Not SaveBomContextItems(BomTempName) Then
            Return False
        ElseIf Not DropBom(factBeseName) Then
            Return False
        ElseIf Not RenameBom(BomTempName, factBeseName) Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Appends m_CurrentBomPN, which OpenBom sets just before calling this, and then redraws the
    ''' path label and buttons.
    ''' </summary>
    Private Sub PushToBomPath(ByVal bomName As String)
        m_BomPath.Add(m_CurrentBomPN)
        RefreshBomPath()
    End Sub

    ''' <summary>
    ''' Removes the current BOM and also takes the one before it off the stack, because OpenBom
    ''' pushes it again. Example: [A, B, C] returns B and leaves [A]; OpenBom(B) then makes it [A,
    ''' B]. With fewer than two entries it returns "", and the caller does nothing.
    ''' </summary>
    Private Function PopFromBomPath() As String
        Dim bomName As String = ""
        If m_BomPath.Count >= 2 Then
            '最后一个元素为上一个料号，需要弹出两个
            '先弹出上一个料号
            m_BomPath.RemoveAt(m_BomPath.Count - 1)
            bomName = m_BomPath(m_BomPath.Count - 1)
            m_BomPath.RemoveAt(m_BomPath.Count - 1)
        End If
        RefreshBomPath()
        Return bomName
    End Function

    ''' <summary>
    ''' Shows the stack joined with backslashes, for example A\B\C. Back is enabled only when there
    ''' is a BOM below the current one.
    ''' </summary>
    Private Sub RefreshBomPath()
        Dim path = ""
        For Each PN As String In m_BomPath
            If path.Length > 0 Then path = path & "\"
            path = path & PN
        Next
        lblBomPath.Text = path
        '按钮状态
        If m_BomPath.Count >= 2 Then
            btOpenBack.Enabled = True
        Else
            btOpenBack.Enabled = False
        End If
        ' Next stays disabled until Grid1_MouseClick finds a selected parent row.
        btOpenNext.Enabled = False
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Opens a BOM in Grid1 after checking that the part number exists. For an existing table it
    ''' loads the rows; otherwise it offers to start an empty one. Returns True only when a table
    ''' was loaded and the path pushed.
    ''' </summary>
    Private Function OpenBom(ByVal bomName As String) As Boolean
        Dim bRet As Boolean = False

        '查询该料号是否存在
        Dim bExist As Boolean = False
        If m_PartNumber.CheckPartNumber(bomName, bExist) = ERROR_CODE.SUCCESS Then
            If bExist = False Then
                MsgBox("输入料号不存在!")
                Return False
            End If
        Else
            MsgBox("无法查询输入料号，请检查网络连接!")
            Return False
        End If

        '检查料表是否存在
        If CheckBomExist(bomName, bExist) Then
            '料表存在
            If bExist Then
                m_CurrentBomPN = bomName
                lbl_CurrentPN.Text = "当前料表料号:" & m_CurrentBomPN
                ' The path is pushed only after the query succeeds, so a failed load leaves
                ' m_BomPath as it was, while m_CurrentBomPN and the label already show the new
                ' number.
                If QueryBom(m_CurrentBomPN, Me.m_Table) Then
                    '入料表栈
                    PushToBomPath(m_CurrentBomPN)
                    FillGridHeaderByDataTable()
                    FillGridByDataTable()
                    ' Item details are looked up for every row only when the option is ticked,
                    ' since each row needs its own query.
                    If chk_ShowPnInfo.Checked Then
                        GetAllPNItemInfo()
                    End If
                    bRet = True
                End If
            Else
                If MessageBox.Show("输入料号BOM不存在,是否新建BOM?" & vbCrLf & "选择""是""新建, 否则""取消""", "新建BOM?", MessageBoxButtons.YesNo) = DialogResult.Yes Then
                    m_CurrentBomPN = bomName
                    lbl_CurrentPN.Text = "当前料表料号:" & m_CurrentBomPN
                    ' For a new BOM only the template is read and the grid is reset to empty rows;
                    ' nothing is written until the user saves.
                    If QueryBom(m_BomTemplateName, Me.m_Table) Then
                        '入料表栈
                        PushToBomPath(m_CurrentBomPN)
                        FillGridHeaderByDataTable()
                        bRet = True
                    End If
                End If
            End If
        Else
            MsgBox("无法查询输入料号对应的BOM是否存在，请检查网络连接!")
        End If
        Return bRet
    End Function


    ''' <summary>
    ''' Sets the label and m_CurrentBomPN (the context save menus check that part number) but not
    ''' the BOM path. The context save menus take the table name from tbBomPN.Text.
    ''' </summary>
    Private Function OpenBomContext(ByVal bomName As String) As Boolean
        '查询该料号是否存在
        Dim bExist As Boolean = False
        ' The part number must exist in the part table before its worksheet is looked up.
        If m_PartNumber.CheckPartNumber(bomName, bExist) = ERROR_CODE.SUCCESS Then
            If bExist = False Then
                MsgBox("输入料号不存在!")
                Return False
            End If
        Else
            MsgBox("无法查询输入料号，请检查网络连接!")
            Return False
        End If

        '检查BOM是否存在: the bom_<PN>_context table that is read below
        If Not CheckBomExist(bomName & "_context", bExist) Then
            MsgBox("无法查询输入料号对应的BOM是否存在，请检查网络连接!")
            Return False
        End If

        ' Holds the quoted name of the table the rows are read from: the template for a new
        ' worksheet, or the part's own table.
        Dim bTable As String

        '指定料表不存在
        If bExist = False Then
            '提示新建
            Dim hr = MessageBox.Show(String.Format("输入料号BOM不存在,是否新建BOM?{0}选择""是""新建, 否则""取消""", vbCrLf), "新建BOM?", MessageBoxButtons.YesNo)

            '选择否 不新建
            If hr <> DialogResult.Yes Then
                ' Answering No leaves m_CurrentBomPN and the grid unchanged.
                Return False
            End If
            'New template
            bTable = "`bom_模板_context`"
        Else
            '存在读取已有的文件
            bTable = BomTableIdentifier(bomName & "_context")
        End If

        '设置当前料号
        m_CurrentBomPN = bomName
        lbl_CurrentPN.Text = "当前料表料号:" & bomName

        ' Ordering by ID restores the rows in the order they were inserted when saved.
        Dim SqlCmd As String = String.Format("Select * From {0} order by `ID` asc", bTable)
        Dim dt As New DataTable
        If Not SQL_Query(RIGHTS.READ_WRITE, SqlCmd, dt) Then
            Return False
        End If

        '源Grid初始化

        InitSourceGrid()
        ' Redraw is off while every cell is written, then turned back on and refreshed once at the
        ' end.
        GrdSourceBom.AutoRedraw = False
        For h As Integer = 0 To dt.Rows.Count - 1
            '注释
            GrdSourceBom.Cell(h + 1, SourceGridCols.注释).Text = dt.Rows(h)(String.Format("{0}", SourceGridCols.注释.ToString)).ToString
            '使用位置
            GrdSourceBom.Cell(h + 1, SourceGridCols.使用位置).Text = dt.Rows(h)(String.Format("{0}", SourceGridCols.使用位置.ToString)).ToString
            '型号
            GrdSourceBom.Cell(h + 1, SourceGridCols.型号).Text = dt.Rows(h)(String.Format("{0}", SourceGridCols.型号.ToString)).ToString
            '用量
            GrdSourceBom.Cell(h + 1, SourceGridCols.用量).Text = dt.Rows(h)(String.Format("{0}", SourceGridCols.用量.ToString)).ToString
            '校验
            GrdSourceBom.Cell(h + 1, SourceGridCols.校验).Text = dt.Rows(h)(String.Format("{0}", SourceGridCols.校验.ToString)).ToString
            '工艺流程
            GrdSourceBom.Cell(h + 1, SourceGridCols.工艺流程).Text = dt.Rows(h)(String.Format("{0}", SourceGridCols.工艺流程.ToString)).ToString
            '料号PN
            GrdSourceBom.Cell(h + 1, SourceGridCols.料号PN).Text = dt.Rows(h)(String.Format("{0}", SourceGridCols.料号PN.ToString)).ToString
        Next
        GrdSourceBom.AutoRedraw = True
        GrdSourceBom.Refresh()
        ' Fills the item columns, which are not stored in the context table, from a fresh lookup.
        If chk_ShowPnInfo.Checked Then
            GetAllPnInfo()
        End If
        Return True
    End Function

    ''' <summary>
    ''' The selected tab decides which grid is loaded: tab 0 opens the BOM in Grid1 and tab 2 opens
    ''' the worksheet; any other tab only clears the path and m_CurrentBomPN.
    ''' </summary>
    Private Sub btQueryBom_Click(sender As Object, e As EventArgs) Handles btQueryBom.Click
        '初始化BOM路径
        m_CurrentBomPN = ""
        m_BomPath.Clear()
        If tbBomPN.Text.Length = 0 Then
            MsgBox("输入料号不能为空")
        Else
            If TabControl1.SelectedIndex = 0 Then
                OpenBom(tbBomPN.Text)
            ElseIf TabControl1.SelectedIndex = 2 Then
                OpenBomContext(tbBomPN.Text)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Looks up the item for the PN in one Grid1 row and writes its name, description, unit and
    ''' values into that row. Images are also loaded when the image option is ticked. Returns False
    ''' when the lookup fails; the fields are still written, with their empty defaults.
    ''' </summary>
    Private Function GetPNItemInfo(ByVal gridRowIndex As Integer) As Boolean
        '查询指定料号的物料信息，并填充表格指定的行
        Dim PNItemName As String = ""
        Dim PNDesc As String = ""
        Dim PNUnit As String = ""
        Dim PNMass As Double = 0.0
        Dim PNPic(0) As Byte
        Dim PNProductorID As String = ""

        ' Holds the IntegerValue of 用量 as a string; the multiplication below converts it back to a
        ' number.
        Dim PNAmount As String = Grid1.Cell(gridRowIndex, COLS.用量).IntegerValue
        Dim bRet As Boolean = False
        Dim PN As String = Grid1.Cell(gridRowIndex, COLS.料号PN).Text
        If chk_ShowPnImage.Checked Then
            '显示图片信息
            If m_PartNumber.QueryItem(PN, PNItemName, PNDesc, PNUnit, PNMass, PNPic, PNProductorID) = ERROR_CODE.SUCCESS Then
                Dim img As Image = GetImageFromBytes(PNPic)
                '已存在该图片数据
                Try
                    ' Images are keyed by row number, for example "5" for row 5; any old image
                    ' under that key is removed first, and a missing key is ignored.
                    Grid1.Images.Remove(gridRowIndex.ToString)
                Catch ex As Exception
                End Try
                Grid1.Images.Add(img, gridRowIndex.ToString)
                Grid1.Cell(gridRowIndex, COLS.图片).SetImage(gridRowIndex.ToString)
                bRet = True
            End If
        Else
            If m_PartNumber.QueryItem(PN, PNItemName, PNDesc, PNUnit, PNMass, PNProductorID) = ERROR_CODE.SUCCESS Then
                bRet = True
            End If
        End If
        Grid1.Cell(gridRowIndex, COLS.物料名称).Text = PNItemName
        Grid1.Cell(gridRowIndex, COLS.规格描述).Text = PNDesc
        Grid1.Cell(gridRowIndex, COLS.单位).Text = PNUnit
        ' The 单价 column receives the queried 单重 value; 单位总价 is that value times 用量. Example: 0.25
        ' with 用量 4 gives 1.
        Grid1.Cell(gridRowIndex, COLS.单价).Text = PNMass
        Grid1.Cell(gridRowIndex, COLS.单位总价).Text = PNMass * PNAmount
        '清空图片列的文字
        Grid1.Cell(gridRowIndex, COLS.图片).Text = ""

        Return bRet
    End Function

    ''' <summary>
    ''' Clears the looked-up columns and images, refreshes every row through GetPNItemInfo, and sums
    ''' 单位总价 into a total. It stops at the first row whose lookup fails.
    ''' </summary>
    Private Function GetAllPNItemInfo() As Boolean
        '查询指定料号的物料信息，并填充表格指定的行
        Dim totalAmount As Double = 0.0
        Dim gridRowIndex As Integer = 0
        '清理数据
        For i As Integer = 1 To Grid1.Rows - 1
            '物料名称 规格说明 单位 单重 单总重 图片 都清空
            Grid1.Cell(i, COLS.物料名称).Text = ""
            Grid1.Cell(i, COLS.规格描述).Text = ""
            Grid1.Cell(i, COLS.单位).Text = ""
            Grid1.Cell(i, COLS.单价).Text = ""
            Grid1.Cell(i, COLS.单位总价).Text = ""
            Grid1.Cell(i, COLS.图片).Text = ""
        Next
        Grid1.Images.Clear()
        '显示图片信息
        Dim bRet As Boolean = True
        For i As Integer = 1 To Grid1.Rows - 1
            ' gridRowIndex ends at the row where the loop stopped. Example: if row 4 fails, rows 1
            ' to 3 are summed and "Total : " plus the sum are written into row 4; if no row fails,
            ' they go into the last grid row.
            gridRowIndex += 1
            If Not GetPNItemInfo(i) Then
                bRet = False
                Exit For
            End If
            ' CDbl reads back the number GetPNItemInfo wrote, so the sum depends on that cell
            ' holding numeric text.
            totalAmount = totalAmount + CDbl(Grid1.Cell(i, COLS.单位总价).Text)
        Next
        Grid1.Cell(gridRowIndex, COLS.单价).Text = "Total : "
        Grid1.Cell(gridRowIndex, COLS.单位总价).Text = totalAmount

        Return bRet
    End Function

    ''' <summary>
    ''' On leaving a 料号PN cell, the text is upper-cased, checked and then either looked up or
    ''' painted red. A valid PN does not clear an earlier red colour; CheckPNValid resets colours at
    ''' save time.
    ''' </summary>
    Private Sub Grid1_LeaveCell(Sender As Object, e As Grid.LeaveCellEventArgs) Handles Grid1.LeaveCell

        If (e.Row >= 1) AndAlso (e.Col = COLS.料号PN) Then
            If Grid1.Cell(e.Row, e.Col).Text.Length > 0 Then
                Dim bRet As Boolean = False

                Dim PN As String = Grid1.Cell(e.Row, e.Col).Text
                PN = PN.ToUpper
                Grid1.Cell(e.Row, e.Col).Text = PN
                '检查到料号的有效性
                If m_PartNumber.CheckPartNumber(PN, bRet) = ERROR_CODE.SUCCESS Then
                    If bRet Then
                        'PN存在 查询料号是否在料号管理中存在
                        If chk_ShowPnInfo.Checked Then
                            '显示料号信息
                            GetPNItemInfo(e.Row)
                        End If
                    Else
                        '料号不存在
                        Grid1.Cell(e.Row, e.Col).BackColor = Color.Red
                    End If
                Else
                    MsgBox("无法查询输入料号，请检查网络连接!")
                End If
            Else

            End If
        Else

        End If
    End Sub

    ''' <summary>
    ''' Writes back the same window and column-width settings that FillGridHeaderByDataTable reads.
    ''' </summary>
    Private Sub form_BomManage_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        '保存用户偏好
        My.Settings.FORM_BOM_COL_WIDTH_序号 = Grid1.Column(COLS.序号).Width
        My.Settings.FORM_BOM_COL_WIDTH_工艺流程 = Grid1.Column(COLS.工艺流程).Width
        My.Settings.FORM_BOM_COL_WIDTH_料号PN = Grid1.Column(COLS.料号PN).Width
        My.Settings.FORM_BOM_COL_WIDTH_物料名称 = Grid1.Column(COLS.物料名称).Width
        My.Settings.FORM_BOM_COL_WIDTH_规格描述 = Grid1.Column(COLS.规格描述).Width
        My.Settings.FORM_BOM_COL_WIDTH_单位 = Grid1.Column(COLS.单位).Width
        My.Settings.FORM_BOM_COL_WIDTH_用量 = Grid1.Column(COLS.用量).Width
        My.Settings.FORM_BOM_COL_WIDTH_使用位置 = Grid1.Column(COLS.使用位置).Width
        My.Settings.FORM_BOM_COL_WIDTH_父料号 = Grid1.Column(COLS.父料号).Width
        My.Settings.FORM_BOM_COL_WIDTH_图片 = Grid1.Column(COLS.图片).Width
        My.Settings.FORM_BOM_COL_WIDTH_备注 = Grid1.Column(COLS.备注).Width
        My.Settings.FORM_BOM_HEIGHT = Me.Height
        My.Settings.FORM_BOM_WIDTH = Me.Width
        My.Settings.Save()
    End Sub

    Private Sub btInsertRow_Click(sender As Object, e As EventArgs) Handles btInsertRow.Click
        Grid1.Selection.InsertRows()
    End Sub

    Private Sub btDeleteRow_Click(sender As Object, e As EventArgs) Handles btDeleteRow.Click
        Grid1.Selection.DeleteByRow()
    End Sub

    Private Sub btUpdate_Click(sender As Object, e As EventArgs) Handles btUpdate.Click
        GetAllPNItemInfo()
    End Sub

    ''' <summary>
    ''' Opens the child BOM of the selected row. OpenBom pushes it onto m_BomPath, so the back
    ''' button can return to the current BOM.
    ''' </summary>
    Private Sub btOpenFatherPN_Click(sender As Object, e As EventArgs) Handles btOpenNext.Click
        Dim curRow As Integer = Grid1.Selection.FirstRow
        If curRow >= 1 Then
            If Grid1.Cell(curRow, COLS.父料号).BooleanValue Then
                tbBomPN.Text = Grid1.Cell(Grid1.Selection.FirstRow, COLS.料号PN).Text
                Call OpenBom(tbBomPN.Text)
            Else
                MsgBox("选择项不是父料号，无法打开")
            End If
        End If
    End Sub

    ''' <summary>
    ''' PopFromBomPath returns "" when there is no earlier BOM, and then nothing is opened.
    ''' </summary>
    Private Sub btOpenBack_Click(sender As Object, e As EventArgs) Handles btOpenBack.Click
        '打开上一个BOM
        tbBomPN.Text = PopFromBomPath()
        If tbBomPN.Text.Length > 0 Then
            Call OpenBom(tbBomPN.Text)
        End If
    End Sub

    ''' <summary>
    ''' Both grids get their empty layout at load time, and the path starts empty with both
    ''' navigation buttons off.
    ''' </summary>
    Private Sub form_BomManage_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        FillGridHeaderByDataTable()
        m_BomPath.Clear()
        RefreshBomPath()
        btOpenNext.Enabled = False
        InitSourceGrid()
    End Sub

    ''' <summary>
    ''' Next is enabled only for a row with 父料号 ticked and a non-empty PN, matching what
    ''' btOpenFatherPN_Click needs.
    ''' </summary>
    Private Sub Grid1_MouseClick(sender As Object, e As MouseEventArgs) Handles Grid1.MouseClick
        btOpenNext.Enabled = False
        If Grid1.Selection.FirstRow >= 1 Then
            If Grid1.Cell(Grid1.Selection.FirstRow, COLS.父料号).BooleanValue Then
                If Grid1.Cell(Grid1.Selection.FirstRow, COLS.料号PN).Text.Length > 0 Then
                    btOpenNext.Enabled = True
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Double-clicking a 图片 cell shows the image stored under that cell's key, captioned with the
    ''' row's PN.
    ''' </summary>
    Private Sub Grid1_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles Grid1.MouseDoubleClick
        Dim curRow As Integer = Grid1.Selection.FirstRow
        Dim curCol As Integer = Grid1.Selection.FirstCol
        If Grid1.Selection.FirstRow >= 1 Then
            If Grid1.Selection.FirstCol = COLS.图片 Then
                '显示图片信息
                Dim key = Grid1.Cell(curRow, curCol).ImageKey
                If key IsNot Nothing AndAlso key.Length > 0 Then
                    Dim pic = Grid1.Images.Item(key).Picture
                    If pic IsNot Nothing Then
                        Dim dlg = New dlgImage
                        dlg.Text = Grid1.Cell(curRow, COLS.料号PN).Text
                        dlg.BackgroundImage = pic
                        dlg.ShowDialog()
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Enter in the PN box runs the same query as the button.
    ''' </summary>
    Private Sub tbBomPN_KeyDown(sender As Object, e As KeyEventArgs) Handles tbBomPN.KeyDown
        If e.KeyCode = Keys.Enter Then
            btQueryBom.PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' Unticking drops all loaded images; they come back only through a later lookup with the
    ''' option ticked.
    ''' </summary>
    Private Sub chk_ShowPnImage_CheckedChanged(sender As Object, e As EventArgs) Handles chk_ShowPnImage.CheckedChanged
        If Not chk_ShowPnImage.Checked Then
            Grid1.Images.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Deletes the open BOM's table after confirming that the part number exists and the table
    ''' exists. The grid keeps showing the rows that were deleted.
    ''' </summary>
    Private Sub btDelete_Click(sender As Object, e As EventArgs) Handles btDelete.Click
        If m_CurrentBomPN.Length = 0 Then

            MsgBox("未指定当前BOM料号!")
            Exit Sub
        End If

        '查询该料号是否存在
        Dim bRet As Boolean = False
        If m_PartNumber.CheckPartNumber(m_CurrentBomPN, bRet) = ERROR_CODE.SUCCESS Then
            If bRet = False Then
                MsgBox("输入料号不存在!")
                Exit Sub
            End If
        Else
            MsgBox("无法查询输入料号，请检查网络连接!")
            Exit Sub
        End If

        bRet = False

        '检查BOM是否存在
        If Not CheckBomExist(m_CurrentBomPN, bRet) OrElse Not bRet Then
            MsgBox("指定料号对应BOM不存在！")
            Exit Sub
        End If

        ' Button2 (Cancel) is the default, so pressing Enter does not delete.
        If MessageBox.Show("确认删除指定BOM:" & m_CurrentBomPN & "，删除后无法恢复！", "BOM:" & m_CurrentBomPN & "删除确认", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2) <> DialogResult.OK Then
            Exit Sub
        End If

        If Not DropBom(m_CurrentBomPN) Then
            MsgBox("删除料表失败")
        Else
            MsgBox("删除料表:" & m_CurrentBomPN & "成功")
        End If
    End Sub

    ''' <summary>
    ''' Exports Grid1 exactly as shown, including looked-up columns and any total row.
    ''' </summary>
    Private Sub bt_Export_Click(sender As Object, e As EventArgs) Handles bt_Export.Click
        Dim dlg = New SaveFileDialog
        dlg.DefaultExt = "xls"
        dlg.Filter = "Excel File|*.xls"
        If dlg.ShowDialog = DialogResult.OK Then
            If Grid1.ExportToExcel(dlg.FileName, True, True) Then
                MsgBox("保存为Excel成功：" & dlg.FileName)
            Else
                MsgBox("保存失败!")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Puts a / before each %, _ and / so that the text matches literally in a LIKE with escape
    ''' '/'. Example: 10%_a becomes 10/%/_a.
    ''' </summary>
    Function GetLikeString(ByVal likestr As String) As String
        Dim result As String = ""
        Dim c As Char

        For i As Integer = 1 To likestr.Length
            c = GetChar(likestr, i)
            If c = "%" OrElse c = "_" OrElse c = "/" Then
                result = result & "/"
            End If
            result = result & c
        Next
        Return result
    End Function

    ''' <summary>
    ''' Builds one SELECT on the part table and runs it into m_Table. Each comma-separated term
    ''' becomes a LIKE '%term%' condition, and all conditions are joined with AND, so a row must
    ''' contain every term. The two flags add a condition on 供应商ID.
    ''' </summary>
    Private Sub QueryData_Quick(ByVal partNumber As String, ByVal partName As String, ByVal partDesc As String, ByVal hasRalnovex As Boolean, ByVal hasBelnerio As Boolean)
        Dim SqlCmd As String

        ' The column order here must match QueueGridCols 1 to 7, because GrdQueueResult is read
        ' with those indexes.
        SqlCmd = "SELECT `" & CPartNumber.m_COLS_NAME(CPartNumber.COLS.料号PN) & "`" & "," & "`" & CPartNumber.m_COLS_NAME(CPartNumber.COLS.物料名称) & "`" & "," & "`" & CPartNumber.m_COLS_NAME(CPartNumber.COLS.规格描述) & "`" & "," & "`" & CPartNumber.m_COLS_NAME(CPartNumber.COLS.单位) & "`," & "`" & CPartNumber.m_COLS_NAME(CPartNumber.COLS.单重) & "`," & "`" & CPartNumber.m_COLS_NAME(CPartNumber.COLS.供应商ID) & "`" &
                    ", `" & CPartNumber.m_COLS_NAME(CPartNumber.COLS.序号) & "`"
        SqlCmd = SqlCmd & " FROM " & "`" & CPartNumber.cst_TABLE_NAME & "`"

        ' With no filters and both flags off, no WHERE clause is added and every part is returned.
        If partNumber.Length > 0 OrElse partName.Length > 0 OrElse partDesc.Length > 0 OrElse hasRalnovex OrElse hasBelnerio Then
            SqlCmd = SqlCmd & " WHERE "
            Dim bFirst = True

            If partNumber.Length > 0 Then
                ' Terms are not trimmed, so "A, B" searches for " B" with its leading space.
                Dim pns() As String = Split(partNumber, ",")
                For i As Integer = 0 To pns.Length - 1
                    If bFirst Then
                        bFirst = False
                    Else
                        SqlCmd = SqlCmd & " AND "
                    End If
                    SqlCmd = SqlCmd & "`" & CPartNumber.m_COLS_NAME(CPartNumber.COLS.料号PN) & "`"
                    ' gbk_chinese_ci makes the match case-insensitive for both Latin and Chinese
                    ' text.
                    SqlCmd = SqlCmd & " COLLATE gbk_chinese_ci "
                    SqlCmd = SqlCmd & " LIKE '%"
                    SqlCmd = SqlCmd & MySqlHelper.EscapeString(GetLikeString(pns(i))) & "%'"
                    SqlCmd = SqlCmd & " escape '/'"
                Next
            End If

            If partName.Length > 0 Then
                Dim pns() As String = Split(partName, ",")
                For i As Integer = 0 To pns.Length - 1
                    If bFirst Then
                        bFirst = False
                    Else
                        SqlCmd = SqlCmd & " AND "
                    End If
                    SqlCmd = SqlCmd & "`" & CPartNumber.m_COLS_NAME(CPartNumber.COLS.物料名称) & "`"
                    SqlCmd = SqlCmd & " COLLATE gbk_chinese_ci "
                    SqlCmd = SqlCmd & " LIKE '%"
                    SqlCmd = SqlCmd & MySqlHelper.EscapeString(GetLikeString(pns(i))) & "%'"
                    SqlCmd = SqlCmd & " escape '/'"
                Next
            End If
            If partDesc.Length > 0 Then
                Dim descs() As String = Split(partDesc, ",")
                For i As Integer = 0 To descs.Length - 1
                    Dim likePd As String = GetLikeString(descs(i))
                    ' In 规格描述 only, empty terms, such as the part after a trailing comma, are
                    ' skipped rather than matching everything.
                    If String.IsNullOrEmpty(likePd) Then
                        Continue For
                    End If
                    ' A term ending in R or Ω also matches the other symbol. Example: 10R becomes
                    ' (规格描述 LIKE '%10R%' OR 规格描述 LIKE '%10Ω%').
                    Select Case likePd(likePd.Length - 1)
                        Case "R"c
                            If bFirst Then
                                bFirst = False
                            Else
                                SqlCmd = SqlCmd & " AND "
                            End If
                            SqlCmd += "("
                            SqlCmd = SqlCmd & "`" & CPartNumber.m_COLS_NAME(CPartNumber.COLS.规格描述) & "`"
                            SqlCmd = SqlCmd & " COLLATE gbk_chinese_ci "
                            SqlCmd = SqlCmd & " LIKE '%"
                            SqlCmd = SqlCmd & MySqlHelper.EscapeString(likePd) & "%'"
                            SqlCmd = SqlCmd & " escape '/'"
                            SqlCmd = SqlCmd & " or "
                            SqlCmd = SqlCmd & "`" & CPartNumber.m_COLS_NAME(CPartNumber.COLS.规格描述) & "`"
                            SqlCmd = SqlCmd & " COLLATE gbk_chinese_ci "
                            SqlCmd = SqlCmd & " LIKE '%"
                            SqlCmd = SqlCmd & MySqlHelper.EscapeString(likePd.Replace("R"c, "Ω"c)) & "%'"
                            SqlCmd = SqlCmd & " escape '/'"
                            SqlCmd += ")"
                        Case "Ω"c
                            If bFirst Then
                                bFirst = False
                            Else
                                SqlCmd = SqlCmd & " AND "
                            End If
                            SqlCmd += "("
                            SqlCmd = SqlCmd & "`" & CPartNumber.m_COLS_NAME(CPartNumber.COLS.规格描述) & "`"
                            SqlCmd = SqlCmd & " COLLATE gbk_chinese_ci "
                            SqlCmd = SqlCmd & " LIKE '%"
                            SqlCmd = SqlCmd & MySqlHelper.EscapeString(likePd) & "%'"
                            SqlCmd = SqlCmd & " escape '/'"
                            SqlCmd = SqlCmd & " or "
                            SqlCmd = SqlCmd & "`" & CPartNumber.m_COLS_NAME(CPartNumber.COLS.规格描述) & "`"
                            SqlCmd = SqlCmd & " COLLATE gbk_chinese_ci "
                            SqlCmd = SqlCmd & " LIKE '%"
                            SqlCmd = SqlCmd & MySqlHelper.EscapeString(likePd.Replace("Ω"c, "R"c)) & "%'"
                            SqlCmd = SqlCmd & " escape '/'"
                            SqlCmd += ")"
                        Case Else
                            If bFirst Then
                                bFirst = False
                            Else
                                SqlCmd = SqlCmd & " AND "
                            End If
                            SqlCmd = SqlCmd & "`" & CPartNumber.m_COLS_NAME(CPartNumber.COLS.规格描述) & "`"
                            SqlCmd = SqlCmd & " COLLATE gbk_chinese_ci "
                            SqlCmd = SqlCmd & " LIKE '%"
                            SqlCmd = SqlCmd & MySqlHelper.EscapeString(GetLikeString(descs(i))) & "%'"
                            SqlCmd = SqlCmd & " escape '/'"
                    End Select

                Next
            End If

            ' With both flags set the condition is (供应商ID = '02' OR 供应商ID = '01'); with one flag
            ' only that single comparison is added.
            Dim flagStr As String = ""
            If hasRalnovex Then
                flagStr = flagStr + "`" & CPartNumber.m_COLS_NAME(CPartNumber.COLS.供应商ID) & "` = '02'"
            End If
            If hasBelnerio Then
                If Not String.IsNullOrEmpty(flagStr) Then
                    flagStr += " OR "
                    flagStr = flagStr + "`" & CPartNumber.m_COLS_NAME(CPartNumber.COLS.供应商ID) & "` ='01'"
                    flagStr = String.Format("({0})", flagStr)
                Else
                    flagStr = flagStr + "`" & CPartNumber.m_COLS_NAME(CPartNumber.COLS.供应商ID) & "` ='01'"
                End If

            End If

            If flagStr.Length > 0 Then
                If bFirst Then
                    bFirst = False
                Else
                    SqlCmd = SqlCmd & " AND "
                End If
                SqlCmd = SqlCmd & flagStr
            End If

        End If


        ' The result flag is not checked. On failure m_Table holds no new rows, and QueuePart
        ' binds it as it is.
        Call SQL_Query(RIGHTS.READ_WRITE, SqlCmd, m_Table)

    End Sub

    ''' <summary>
    ''' Resets GrdSourceBom to 500 empty rows with headers taken from the SourceGridCols names, so
    ''' row 0 text equals the database column names.
    ''' </summary>
    Private Sub InitSourceGrid()
        GrdSourceBom.NewFile()
        GrdSourceBom.Cols = SourceGridCols.Max
        GrdSourceBom.Rows = 500
        GrdSourceBom.AutoRedraw = False
        GrdSourceBom.DisplayRowNumber = True
        GrdSourceBom.ExtendLastCol = True
        For i As Integer = 0 To GrdSourceBom.Cols - 1
            GrdSourceBom.Cell(0, i).Text = [Enum].GetName(GetType(SourceGridCols), i)
        Next
        GrdSourceBom.Column(SourceGridCols.规格描述).Width = 200
        '校验 复选框
        GrdSourceBom.Column(SourceGridCols.校验).CellType = CellTypeEnum.Checkbox
        '工艺流程 下拉选项
        GrdSourceBom.Column(SourceGridCols.工艺流程).CellType = CellTypeEnum.Combobox
        With GrdSourceBom.ComboBox(SourceGridCols.工艺流程)
            .DataSource = m_ProcessRoutingTable
            .Locked = False
            .AutoComplete = True
        End With
        ' The light blue marks the 校验 column; GrdSourceBom_CellChange restores this colour when a
        ' row is unchecked.
        GrdSourceBom.Range(0, SourceGridCols.校验, GrdSourceBom.Rows - 1, SourceGridCols.校验).BackColor = Color.LightBlue
        GrdSourceBom.AutoRedraw = True
        GrdSourceBom.Refresh()
    End Sub

    ''' <summary>
    ''' Writes two files. It first exports the worksheet as it is, then builds a second grid in the
    ''' BOM layout, with a total row at each empty-PN row, and exports that to the same file name.
    ''' </summary>
    Private Sub 导出ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 导出ToolStripMenuItem.Click
        '导出文件
        Using saveDlg As New SaveFileDialog
            saveDlg.Filter = "Excel文档(*.xls)|*.xls"
            saveDlg.AddExtension = True
            If String.IsNullOrEmpty(tbBomPN.Text) Then
                saveDlg.FileName = tbBomPN.Text
            Else
                saveDlg.FileName = tbBomPN.Text & "-BOM"
            End If
            '保存本来格式的Excel
            If saveDlg.ShowDialog = DialogResult.OK Then
                GrdSourceBom.ExportToExcel(saveDlg.FileName, True, True)
                '创建Grid控件
                Dim GrdDes As New Grid
                GrdDes.DisplayRowNumber = True
                ' MAX + 1 columns, because every data column is written one place to the right of
                ' its DestBomGridCols index.
                GrdDes.Cols = DestBomGridCols.MAX + 1
                GrdDes.Rows = GrdSourceBom.Rows
                GrdDes.BackColorFixed = GrdDes.BackColor1
                GrdDes.Cell(0, 0).Text = "序号"
                GrdDes.Cell(0, 1).Text = "工艺流程"
                GrdDes.Cell(0, 2).Text = "料号PN"
                GrdDes.Cell(0, 3).Text = "物料名称"
                GrdDes.Cell(0, 4).Text = "规格描述"
                GrdDes.Cell(0, 5).Text = "单位"
                GrdDes.Cell(0, 6).Text = "用量"
                GrdDes.Cell(0, 7).Text = "使用位置"
                GrdDes.Cell(0, 8).Text = "单价"
                GrdDes.Cell(0, 9).Text = "单位总价"

                ' Row 1 repeats the headers shifted one column right, to line up with the shifted
                ' data columns below.
                GrdDes.Cell(1, 1).Text = "序号"
                GrdDes.Cell(1, 2).Text = "工艺流程"
                GrdDes.Cell(1, 3).Text = "料号PN"
                GrdDes.Cell(1, 4).Text = "物料名称"
                GrdDes.Cell(1, 5).Text = "规格描述"
                GrdDes.Cell(1, 6).Text = "单位"
                GrdDes.Cell(1, 7).Text = "用量"
                GrdDes.Cell(1, 8).Text = "使用位置"
                GrdDes.Cell(1, 9).Text = "单价"
                GrdDes.Cell(1, 10).Text = "单位总价"
                '添加内容
                For i As Integer = 2 To GrdDes.Rows - 1
                    ' An empty source PN turns the row into a total row, which sums column MAX of
                    ' all earlier data rows. Example: source rows 1 to 3 have PNs and row 4 does
                    ' not, so destination row 5 holds the sum of rows 2 to 4.
                    If String.IsNullOrEmpty(GrdSourceBom.Cell(i - 1, SourceGridCols.料号PN).Text) Then
                        'Total 
                        GrdDes.Cell(i, DestBomGridCols.单位总价).Text = "Totel:"
                        Dim Totel As Double = 0
                        For j = 2 To i - 1
                            Totel += GrdDes.Cell(j, DestBomGridCols.MAX).DoubleValue
                        Next
                        GrdDes.Cell(i, DestBomGridCols.MAX).Text = Totel
                    Else
                        GrdDes.Cell(i, DestBomGridCols.序号 + 1).Text = i - 1
                        GrdDes.Cell(i, DestBomGridCols.工艺流程 + 1).Text = GrdSourceBom.Cell(i - 1, SourceGridCols.工艺流程).Text
                        GrdDes.Cell(i, DestBomGridCols.料号PN + 1).Text = GrdSourceBom.Cell(i - 1, SourceGridCols.料号PN).Text
                        GrdDes.Cell(i, DestBomGridCols.物料名称 + 1).Text = GrdSourceBom.Cell(i - 1, SourceGridCols.物料名称).Text
                        GrdDes.Cell(i, DestBomGridCols.规格描述 + 1).Text = GrdSourceBom.Cell(i - 1, SourceGridCols.规格描述).Text
                        GrdDes.Cell(i, DestBomGridCols.单位 + 1).Text = GrdSourceBom.Cell(i - 1, SourceGridCols.单位).Text
                        GrdDes.Cell(i, DestBomGridCols.用量 + 1).Text = GrdSourceBom.Cell(i - 1, SourceGridCols.用量).Text
                        GrdDes.Cell(i, DestBomGridCols.使用位置 + 1).Text = GrdSourceBom.Cell(i - 1, SourceGridCols.使用位置).Text
                        GrdDes.Cell(i, DestBomGridCols.单价 + 1).Text = GrdSourceBom.Cell(i - 1, SourceGridCols.单价).Text
                        ' Example: 用量 3 and 单价 0.5 give 1.5; 用量 is read as an integer, so a
                        ' fractional quantity is truncated.
                        GrdDes.Cell(i, DestBomGridCols.单位总价 + 1).Text = GrdSourceBom.Cell(i - 1, SourceGridCols.用量).IntegerValue * GrdSourceBom.Cell(i - 1, SourceGridCols.单价).DoubleValue
                    End If
                Next
                Try
                    GrdDes.ExportToExcel(saveDlg.FileName, False, False)
                    MsgBox(String.Format("导出BOM至{0}完成！", saveDlg.FileName))
                Catch ex As Exception
                    MsgBox(String.Format("导出BOM至{0}失败,{1}", saveDlg.FileName, ex.Message))
                End Try
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Scans from the end and keeps the last run of digits, with at most one period. Examples:
    ''' 0805-10.5K gives 10.5, R0603 gives 0603, and 1.2.3 gives 2.3. Text with no digit is returned
    ''' unchanged.
    ''' </summary>
    Private Function GetPartFootPrintNum(ByVal footPrint As String) As String
        '取尾数 保留数字和小数点  去除第一个字母开始的所有内容
        Dim num As New Text.StringBuilder
        Dim hasPerid As Boolean = False
        Dim hasDigit As Boolean = False
        If footPrint.Length = 0 Then
            Return footPrint
        End If
        For i = footPrint.Length - 1 To 0 Step -1
            Select Case footPrint(i)
                Case "0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c
                    If Not hasDigit Then
                        hasDigit = True
                    End If
                    num.Insert(0, footPrint(i))
                Case "."c
                    If Not hasDigit Then
                        Continue For
                    End If
                    If hasPerid Then
                        Exit For
                    Else
                        If Not hasPerid Then
                            hasPerid = True
                        End If
                        num.Insert(0, footPrint(i))
                    End If
                Case Else
                    If Not hasDigit Then
                        Continue For
                    End If
                    Exit For
            End Select
        Next
        If Not hasDigit Then
            Return footPrint
        End If
        '字符串中存在满足条件的数字
        If num(0) = "."c Then
            num.Remove(0, 1)
        End If
        Return num.ToString
    End Function

    ''' <summary>
    ''' Appends the R/Ω counterpart after a comma. Example: 10R becomes 10R,10Ω; anything else is
    ''' returned as it is.
    ''' </summary>
    Private Function GetPartFootComment(ByVal footPrint As String) As String
        '添加R 或Ω表示
        If footPrint.Length = 0 Then
            Return footPrint
        End If
        Select Case footPrint(footPrint.Length - 1)
            Case "R"c
                footPrint += String.Format(",{0}", footPrint.Replace("R"c, "Ω"c))
            Case "Ω"c
                footPrint += String.Format(",{0}", footPrint.Replace("Ω"c, "R"c))
        End Select
        Return footPrint
    End Function

    ''' <summary>
    ''' Runs the quick search with the PN and name boxes plus the given description terms, then
    ''' binds the result to GrdQueueResult. The caller must have given m_Table a fresh DataTable
    ''' first.
    ''' </summary>
    Private Sub QueuePart(ByVal partDesc As String)
        '查询等待料号
        If partDesc.EndsWith(",") Then
            partDesc = partDesc.Remove(partDesc.Length - 1)
        End If
        QueryData_Quick(tb_PartNumber.Text, tb_Name.Text, partDesc, ckb_Pn_Ralnovex.Checked, ckb_PnBelnerio.Checked)

        GrdQueueResult.DisplayRowNumber = True
        GrdQueueResult.AllowUserSort = True
        GrdQueueResult.DisplayFocusRect = False
        GrdQueueResult.ExtendLastCol = True
        GrdQueueResult.DisplayRowArrow = True
        GrdQueueResult.BoldFixedCell = False
        GrdQueueResult.SortIndicatorStyle = SortIndicatorStyleEnum.SortIndicatorStyleHeader
        ' Binding replaces the grid's contents with m_Table's rows; column 3 is 规格描述 per
        ' QueueGridCols.
        GrdQueueResult.SetDataBinding(m_Table, "", True, 1)
        GrdQueueResult.Column(3).Width = 360
    End Sub

    ''' <summary>
    ''' Searches for the active worksheet row using its 注释 text and, when ChkHasPartType is ticked,
    ''' the number taken from 型号. All terms go to the 规格描述 filter, and the combined string is also
    ''' shown in tb_Desc so it can be edited and searched again.
    ''' </summary>
    Private Sub 查询ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 查询ToolStripMenuItem.Click
        If GrdSourceBom.ActiveCell Is Nothing Then
            Exit Sub
        End If
        Dim row As Integer = GrdSourceBom.ActiveCell.Row
        If m_Table IsNot Nothing Then
            ' The old table, which may hold BOM rows or CHECK TABLE output, is disposed before the
            ' search gets its own table.
            m_Table.Dispose()
        End If
        '生成快速搜索结果表
        m_Table = New DataTable
        '查询Name
        Dim queuePartNumber As String = String.Format("{0}", GrdSourceBom.Cell(row, SourceGridCols.注释).Text.Trim)
        '查询Desc
        Dim partDesc As String = String.Format("{0}", GrdSourceBom.Cell(row, SourceGridCols.型号).Text)
        partDesc = GetPartFootPrintNum(partDesc)
        'Grid能查询的依然是型号
        Dim queuePartDesc As String = queuePartNumber
        ' Example: 注释 "CAP" and 型号 "C0603" give "CAP,0603", which must both appear in 规格描述.
        If ChkHasPartType.Checked Then
            If queuePartDesc.Length = 0 Then
                queuePartDesc = partDesc
            Else
                '存在型号
                If partDesc.Length > 0 Then
                    queuePartDesc = String.Format("{0},{1}", queuePartDesc, partDesc)
                End If
            End If
        End If

        tb_Desc.Text = queuePartDesc
        QueuePart(queuePartDesc)
    End Sub

    Private Sub GrdSourceBom_DoubleClick(Sender As Object, e As EventArgs) Handles GrdSourceBom.DoubleClick
        If GrdSourceBom.ActiveCell Is Nothing Then
            Exit Sub
        End If
        Dim row As Integer = GrdSourceBom.ActiveCell.Row
        ' Unlike the menu handler, the 注释 text below has spaces, \ and / turned into commas, so
        ' each word becomes its own AND term. Example: "10K 1%/0603" gives 10K,1%,0603.
        If m_Table IsNot Nothing Then
            m_Table.Dispose()
        End If
        '生成快速搜索结果表
        m_Table = New DataTable
        '查询Name
        Dim queuePartNumber As String = String.Format("{0}", GrdSourceBom.Cell(row, SourceGridCols.注释).Text.Trim.Replace(" "c, ","c).Replace("\", ",").Replace("/", ","))
        '查询Desc
        Dim partDesc As String = String.Format("{0}", GrdSourceBom.Cell(row, SourceGridCols.型号).Text)
        partDesc = GetPartFootPrintNum(partDesc)
        'Grid能查询的依然是型号
        Dim queuePartDesc As String = queuePartNumber
        If ChkHasPartType.Checked Then
            If queuePartDesc.Length = 0 Then
                queuePartDesc = partDesc
            Else
                '存在型号
                If partDesc.Length > 0 Then
                    queuePartDesc = String.Format("{0},{1}", queuePartDesc, partDesc)
                End If
            End If
        End If

        tb_Desc.Text = queuePartDesc
        QueuePart(queuePartDesc)
    End Sub

    ''' <summary>
    ''' Repeats the last search with the text in tb_Desc as the user edited it.
    ''' </summary>
    Private Sub bt_QueryQuick_Click(sender As Object, e As EventArgs) Handles bt_QueryQuick.Click
        ' As in 查询ToolStripMenuItem_Click: m_Table may still hold the last BOM load or CHECK TABLE.
        If m_Table IsNot Nothing Then
            m_Table.Dispose()
        End If
        m_Table = New DataTable
        QueuePart(tb_Desc.Text)
    End Sub

    ''' <summary>
    ''' Copies the selected search result into the active worksheet row.
    ''' </summary>
    Private Sub GrdQueueResult_DoubleClick(Sender As Object, e As EventArgs) Handles GrdQueueResult.DoubleClick
        If GrdSourceBom.ActiveCell Is Nothing Then
            Exit Sub
        End If
        ' Checked rows are locked and must not be overwritten; unchecking them first allows a
        ' replacement.
        If GrdSourceBom.Cell(GrdSourceBom.ActiveCell.Row, SourceGridCols.校验).BooleanValue Then
            '被校验
            Exit Sub
        End If
        GrdSourceBom.Cell(GrdSourceBom.ActiveCell.Row, SourceGridCols.校验).Text = ""
        GrdSourceBom.Cell(GrdSourceBom.ActiveCell.Row, SourceGridCols.工艺流程).Text = ""
        GrdSourceBom.Cell(GrdSourceBom.ActiveCell.Row, SourceGridCols.料号PN).Text = GrdQueueResult.Cell(GrdQueueResult.ActiveCell.Row, QueueGridCols.料号PN).Text
        GrdSourceBom.Cell(GrdSourceBom.ActiveCell.Row, SourceGridCols.物料名称).Text = GrdQueueResult.Cell(GrdQueueResult.ActiveCell.Row, QueueGridCols.物料名称).Text
        GrdSourceBom.Cell(GrdSourceBom.ActiveCell.Row, SourceGridCols.规格描述).Text = GrdQueueResult.Cell(GrdQueueResult.ActiveCell.Row, QueueGridCols.规格描述).Text
        GrdSourceBom.Cell(GrdSourceBom.ActiveCell.Row, SourceGridCols.单位).Text = GrdQueueResult.Cell(GrdQueueResult.ActiveCell.Row, QueueGridCols.单位).Text
        ' The part's 单重 goes into the worksheet's 单价 column, and 校验 and 工艺流程 are cleared for the
        ' user to set again.
        GrdSourceBom.Cell(GrdSourceBom.ActiveCell.Row, SourceGridCols.单价).Text = GrdQueueResult.Cell(GrdQueueResult.ActiveCell.Row, QueueGridCols.单重).Text

    End Sub

    ''' <summary>
    ''' Ticking 校验 paints the row light green and locks it. Columns 0 and 5 stay editable, and
    ''' column 5 is 校验 itself, so the row can be unticked again.
    ''' </summary>
    Private Sub GrdSourceBom_CellChange(Sender As Object, e As Grid.CellChangeEventArgs) Handles GrdSourceBom.CellChange
        If e.Col = SourceGridCols.校验 Then
            If GrdSourceBom.Cell(e.Row, e.Col).BooleanValue Then
                '被校验
                GrdSourceBom.Range(e.Row, 1, e.Row, GrdSourceBom.Cols - 1).BackColor = Color.LightGreen
                GrdSourceBom.Range(e.Row, 1, e.Row, 4).Locked = True
                GrdSourceBom.Range(e.Row, 6, e.Row, GrdSourceBom.Cols - 1).Locked = True
            Else
                '未被校验
                GrdSourceBom.Range(e.Row, 1, e.Row, GrdSourceBom.Cols - 1).BackColor = GrdSourceBom.BackColor1
                GrdSourceBom.Cell(e.Row, e.Col).BackColor = Color.LightBlue
                GrdSourceBom.Range(e.Row, 1, e.Row, 4).Locked = False
                GrdSourceBom.Range(e.Row, 6, e.Row, GrdSourceBom.Cols - 1).Locked = False

            End If
        End If
    End Sub

    ''' <summary>
    ''' Saves the worksheet into bom_&lt;PN&gt;_context after validating every row, then writes an
    ''' XML copy of the grid.
    ''' </summary>
    Private Sub 保存至数据库ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 保存至数据库ToolStripMenuItem.Click
        If tbBomPN.Text.Length = 0 Then
            MsgBox("未指定当前BOM料号!")
            Exit Sub
        End If

        '查询该料号是否存在
        Dim bRet As Boolean = False
        If m_PartNumber.CheckPartNumber(m_CurrentBomPN, bRet) = ERROR_CODE.SUCCESS Then
            If bRet = False Then
                MsgBox("输入料号不存在!")
                Exit Sub
            End If
        Else
            MsgBox("无法查询输入料号，请检查网络连接!")
            Exit Sub
        End If

        '检查当前保存是否正确
        If Not CheckSourcePNValid() Then
            MsgBox("输入信息存在错误，不能进行保存!")
            Exit Sub
        End If
        If Not SaveBomContext(tbBomPN.Text) Then
            MsgBox("保存料表失败")
        Else
            '保存XML文件到本地
            Try
                ' Each save writes a new file under the application's Context folder, named
                ' <PN>_context_ plus the time as yyyyMMdd_HHmmss. Errors while writing it are
                ' ignored, so the database save still reports success.
                Dim dir As String = Application.StartupPath & "\Context"
                IO.Directory.CreateDirectory(dir)
                GrdSourceBom.ExportToXML(String.Format("{0}\{1}_context_{2:yyyyMMdd_HHmmss}.xml", dir, m_CurrentBomPN, Now()))
            Catch ex As Exception

            End Try

            MsgBox("保存料表:" & tbBomPN.Text & "成功")
        End If
    End Sub

    ''' <summary>
    ''' Saves the worksheet rows directly as the BOM table bom_&lt;PN&gt;, replacing the existing
    ''' table, after the same checks as the context save.
    ''' </summary>
    Private Sub 保存至数据库BOM表ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 保存至数据库BOM表ToolStripMenuItem.Click
        If tbBomPN.Text.Length = 0 Then
            MsgBox("未指定当前BOM料号!")
            Exit Sub
        End If

        '查询该料号是否存在
        Dim bRet As Boolean = False
        If m_PartNumber.CheckPartNumber(m_CurrentBomPN, bRet) = ERROR_CODE.SUCCESS Then
            If bRet = False Then
                MsgBox("输入料号不存在!")
                Exit Sub
            End If
        Else
            MsgBox("无法查询输入料号，请检查网络连接!")
            Exit Sub
        End If

        '检查当前保存是否正确
        If Not CheckSourcePNValid() Then
            MsgBox("输入信息存在错误，不能进行保存!")
            Exit Sub
        End If

        If Not SaveBom2(tbBomPN.Text) Then
            MsgBox("保存料表失败")
        Else
            MsgBox("保存料表:" & tbBomPN.Text & "成功")
        End If
    End Sub

    ''' <summary>
    ''' Refreshes the item fields of the active worksheet row. The fields are cleared first, so a
    ''' failed or empty lookup leaves them blank.
    ''' </summary>
    Private Sub 更新当前物料ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 更新当前物料ToolStripMenuItem.Click
        If GrdSourceBom.ActiveCell Is Nothing Then
            Exit Sub
        End If
        Dim row = GrdSourceBom.ActiveCell.Row
        ' Row 0 is the header row.
        If row = 0 Then
            Exit Sub
        End If
        '清空原数据
        GrdSourceBom.Cell(row, SourceGridCols.物料名称).Text = ""
        GrdSourceBom.Cell(row, SourceGridCols.规格描述).Text = ""
        GrdSourceBom.Cell(row, SourceGridCols.单位).Text = ""
        GrdSourceBom.Cell(row, SourceGridCols.单价).Text = ""
        '查询料号
        Dim pn As String = GrdSourceBom.Cell(row, SourceGridCols.料号PN).Text
        '空行不处理
        If String.IsNullOrEmpty(pn) Then
            Exit Sub
        End If
        Dim pnInfo As New PnInfo With {.PN = pn}
        If GetPnInfoByName(pn, pnInfo) Then
            GrdSourceBom.Cell(row, SourceGridCols.物料名称).Text = pnInfo.物料名称
            GrdSourceBom.Cell(row, SourceGridCols.规格描述).Text = pnInfo.规格描述
            GrdSourceBom.Cell(row, SourceGridCols.单位).Text = pnInfo.单位
            GrdSourceBom.Cell(row, SourceGridCols.单价).Text = pnInfo.单重
        End If
    End Sub

    Private Sub 更新物料信息ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 更新物料信息ToolStripMenuItem.Click
        Call GetAllPnInfo()

    End Sub

    ''' <summary>
    ''' Refreshes item fields for every row that has 注释 or a PN. Rows with only 注释 are cleared and
    ''' then skipped.
    ''' </summary>
    Private Sub GetAllPnInfo()
        Dim row As Integer
        For i = 1 To GrdSourceBom.Rows - 1
            If String.IsNullOrEmpty(GrdSourceBom.Cell(i, SourceGridCols.注释).Text) Then
                If String.IsNullOrEmpty(GrdSourceBom.Cell(i, SourceGridCols.料号PN).Text) Then
                    Continue For
                End If
            End If

            row = i
            '清空原数据
            GrdSourceBom.Cell(row, SourceGridCols.物料名称).Text = ""
            GrdSourceBom.Cell(row, SourceGridCols.规格描述).Text = ""
            GrdSourceBom.Cell(row, SourceGridCols.单位).Text = ""
            GrdSourceBom.Cell(row, SourceGridCols.单价).Text = ""
            '查询料号
            Dim pn As String = GrdSourceBom.Cell(row, SourceGridCols.料号PN).Text
            '空行不处理
            If String.IsNullOrEmpty(pn) Then
                Continue For
            End If
            Dim pnInfo As New PnInfo With {.PN = pn}
            If GetPnInfoByName(pn, pnInfo) Then
                GrdSourceBom.Cell(row, SourceGridCols.物料名称).Text = pnInfo.物料名称
                GrdSourceBom.Cell(row, SourceGridCols.规格描述).Text = pnInfo.规格描述
                GrdSourceBom.Cell(row, SourceGridCols.单位).Text = pnInfo.单位
                GrdSourceBom.Cell(row, SourceGridCols.单价).Text = pnInfo.单重
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns only whether QueryItem succeeded; the caller then reads the item fields from pnInfo.
    ''' </summary>
    Private Function GetPnInfoByName(ByVal pn As String, ByRef pnInfo As PnInfo) As Boolean

        Return m_PartNumber.QueryItem(pn, pnInfo.物料名称, pnInfo.规格描述, pnInfo.单位, pnInfo.单重, pnInfo.供应商ID) = ERROR_CODE.SUCCESS

    End Function

    ''' <summary>
    ''' Inserts one row above the first selected row, or adds a row at the end when nothing is
    ''' selected.
    ''' </summary>
    Private Sub 插入行ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 插入行ToolStripMenuItem.Click
        '插入行
        If GrdSourceBom.Selection Is Nothing Then
            GrdSourceBom.AddItem("", True)
        Else
            GrdSourceBom.InsertRow(GrdSourceBom.Selection.FirstRow, 1)
        End If
    End Sub

    Private Sub 删除行ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 删除行ToolStripMenuItem.Click
        '删除行
        If MsgBox("是否删除选中行?", MsgBoxStyle.OkCancel) = vbOK Then
            If GrdSourceBom.Selection IsNot Nothing Then
                GrdSourceBom.Selection.DeleteByRow()
            End If
        End If


    End Sub

    ''' <summary>
    ''' Clearing rebuilds the grid, which also drops all check states and locks.
    ''' </summary>
    Private Sub 清空表格ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 清空表格ToolStripMenuItem.Click
        '清空表格
        If MsgBox("是否清空表格?", MsgBoxStyle.OkCancel) = vbOK Then
            InitSourceGrid()
        End If
    End Sub

    ''' <summary>
    ''' Merges rows that share a PN into the first row with that PN: later rows add their 用量, as
    ''' integers, and their 注释 is appended after a comma. The later rows are then deleted. PNs are
    ''' compared exactly, so different casing counts as different.
    ''' </summary>
    Private Sub 合并相同料号ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 合并相同料号ToolStripMenuItem.Click
        '合并相同料号
        Dim pnDict As New Dictionary(Of String, Integer)
        Dim deleteRowIndexList As New List(Of Integer)
        Dim pn As String
        For i = 1 To GrdSourceBom.Rows - 1
            pn = GrdSourceBom.Cell(i, SourceGridCols.料号PN).Text
            If String.IsNullOrEmpty(pn) Then
                Continue For
            End If
            ' Example: PN X in rows 2 (用量 3) and 7 (用量 2) leaves row 2 with 用量 5, and row 7 is
            ' queued for deletion.
            If pnDict.ContainsKey(pn) Then
                '存在PN 合并 删除当前行
                deleteRowIndexList.Add(i)
                '合并数量
                GrdSourceBom.Cell(pnDict(pn), SourceGridCols.用量).Text = GrdSourceBom.Cell(pnDict(pn), SourceGridCols.用量).IntegerValue + GrdSourceBom.Cell(i, SourceGridCols.用量).IntegerValue
                '合并标记
                GrdSourceBom.Cell(pnDict(pn), SourceGridCols.注释).Text = GrdSourceBom.Cell(pnDict(pn), SourceGridCols.注释).Text & "," & GrdSourceBom.Cell(i, SourceGridCols.注释).Text
            Else
                pnDict.Add(pn, i)
            End If
        Next
        For i = 0 To deleteRowIndexList.Count - 1 '每删除一个 下标前移一个
            ' Row numbers were recorded in ascending order before any deletion. Example: rows 5
            ' and 9 are deleted as 5, then 9 - 1 = 8.
            GrdSourceBom.Row(deleteRowIndexList(i) - i).Delete()
        Next
    End Sub
End Class
