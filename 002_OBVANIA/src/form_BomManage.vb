' Edits the bill of materials (BOM) for one part number in a FlexCell grid. Each BOM is stored as
' a MySQL table named "bom_" plus the part number, created with the layout of the "bom_模板"
' template table. Opening a BOM checks the part number through CPartNumber, confirms the table
' with CHECK TABLE, reads it into m_Table and copies the stored columns into grid rows from row 1.
' Saving colours each part number and quantity green or red, writes the green rows into a
' temporary table, then swaps that table in for the old one. Rows flagged in 父料号 can be opened as
' BOMs of their own, and m_BomPath keeps that trail so the user can go back.
Imports FlexCell


Public Class form_BomManage

    ''' <summary>
    ''' Grid column indexes. max is the column count (13) and is used as Grid1.Cols, so members must
    ''' stay in the same order as the rows of m_COLS_NAME.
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

    ''' <summary>
    ''' One row per COLS value: the header text, and "1" when the column is stored in the BOM table.
    ''' Flagged columns map in order onto table columns 1 onward (工艺流程=1, 料号PN=2, 用量=3, 使用位置=4,
    ''' 父料号=5, 备注=6, 单价=7, 单位总价=8), so changing a flag shifts every later mapping.
    ''' </summary>
    Public Shared m_COLS_NAME(,) As String = {{"序号", "0"}, _
                                              {"工艺流程", "1"}, _
                                              {"料号PN", "1"}, _
                                              {"物料名称", "0"}, _
                                              {"规格描述", "0"}, _
                                              {"单位", "0"}, _
                                              {"用量", "1"}, _
                                              {"使用位置", "1"}, _
                                              {"父料号", "1"}, _
                                              {"图片", "0"}, _
                                              {"备注", "1"}, _
                                              {"单价", "1"}, _
                                              {"单位总价", "1"}}
    ''' <summary>
    ''' Choices offered by the 工艺流程 combo box. AutoComplete is on and the box is unlocked.
    ''' </summary>
    Public Shared m_ProcessRoutingTable() As String = {"Bonding", "SMT", "DIP", "成品组装", "成品包装", "线外加工", "其它-1", "其它-2", "其它-3", "其它-4", "其它-5"}
    ''' <summary>
    ''' Shared result buffer: CheckBomExist and QueryBom both clear and refill it, so the existence
    ''' check must run before the query whose rows are used.
    ''' </summary>
    Private m_Table As New DataTable
    Private m_InitOver As Boolean = False
    Private m_PartNumber As New CPartNumber
    ''' <summary>
    ''' Table suffix of the template; CreateBom copies its structure and a new BOM opens against its
    ''' column layout.
    ''' </summary>
    Private m_BomTemplateName As String = "模板"
    ''' <summary>
    ''' Part number of the BOM being edited; an empty string means none, and save and delete refuse
    ''' to run.
    ''' </summary>
    Private m_CurrentBomPN As String = ""
    ''' <summary>
    ''' Stack of opened part numbers; the last entry is the BOM now shown.
    ''' </summary>
    Private m_BomPath As New ArrayList

    ''' <summary>
    ''' Resets the grid to an empty sheet with headers, column types and saved widths, then restores
    ''' the form size. It never reads m_Table, and 单价 and 单位总价 keep their default widths.
    ''' </summary>
    Private Sub FillGridHeaderByDataTable()

        ' NewFile discards all cells and images, so every caller fills data only after this call.
        Grid1.NewFile()

        Grid1.AllowUserSort = False
        Grid1.DisplayFocusRect = False
        Grid1.ExtendLastCol = True
        Grid1.DisplayRowArrow = True
        Grid1.BoldFixedCell = False
        Grid1.SortIndicatorStyle = SortIndicatorStyleEnum.CenterRightAlignment ' 设置列排序时指示箭头的位置在居中靠右
        Grid1.Cols = COLS.max
        For i As Integer = 0 To COLS.max - 1
            Grid1.Cell(0, i).Text = m_COLS_NAME(i, 0)
        Next
        ' A checked 父料号 cell marks a row whose part number can be opened as its own BOM; it is
        ' read back through BooleanValue.
        Grid1.Column(COLS.父料号).CellType = CellTypeEnum.CheckBox
        Grid1.Column(COLS.工艺流程).CellType = CellTypeEnum.ComboBox

        Dim comb As FlexCell.ComboBox = Grid1.ComboBox(COLS.工艺流程)
        comb.DataSource = m_ProcessRoutingTable
        comb.Locked = False
        comb.AutoComplete = True
        comb = Nothing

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

        ' Sorting stays off while headers are built and is only enabled here; 序号 is locked because
        ' CheckPNValid renumbers it.
        Grid1.AllowUserSort = True
        Grid1.Locked = False
        Grid1.Column(COLS.序号).Locked = True

        ' Starts with 500 blank rows for entry; FillGridByDataTable grows this when a table has
        ' more rows.
        Grid1.Rows = 500
        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Copies m_Table row ii into grid row ii+1, since row 0 holds the headers. Table column 0 is
    ''' skipped and only flagged grid columns are filled; the rest are left for GetPNItemInfo.
    ''' </summary>
    Private Sub FillGridByDataTable()

        ' Keeps at least 100 spare rows. A 600-row table on a 500-row grid makes it 700 rows; a
        ' 3-row table leaves it at 500.
        If Grid1.Rows <= m_Table.Rows.Count Then
            Grid1.Rows = m_Table.Rows.Count + 100
        End If
        Dim gridRow As Integer = 0

        If m_Table.Rows.Count > 0 Then
            For ii As Integer = 0 To m_Table.Rows.Count - 1
                gridRow = ii + 1
                Grid1.Cell(gridRow, COLS.序号).Text = gridRow
                Dim tableCol As Integer = 1
                For jj As Integer = 0 To COLS.max - 1
                    ' tableCol advances only on flagged columns, so grid column 料号PN (2) reads
                    ' table column 2 and 用量 (6) reads table column 3.
                    If m_COLS_NAME(jj, 1) = "1" Then ' 支持编辑的列
                        Try
                            Grid1.Cell(gridRow, jj).Text = m_Table.Rows(ii)(tableCol)
                        Catch ex As Exception
                            Grid1.Cell(gridRow, jj).Text = ""
                        End Try
                        tableCol = tableCol + 1
                    End If
                Next

            Next
        End If
    End Sub

    ''' <summary>
    ''' Loads the whole BOM table into dataTable. Rows and columns are cleared first so a schema
    ''' from an earlier query does not linger. Doubling backticks keeps the name inside the quoted
    ''' identifier.
    ''' </summary>
    Private Function QueryBom(ByVal BomName As String, ByRef dataTable As DataTable) As Boolean
        Dim sql As String = "SELECT * FROM `bom_" + Replace(BomName, "`", "``") + "`"
        Dim res As Boolean = False
        dataTable.Rows.Clear()
        dataTable.Columns.Clear()
        If SQL_Query(RIGHTS.PRODUCT_INSPECT, sql, dataTable) Then
            res = True
        End If
        Return res
    End Function

    ''' <summary>
    ''' Returns whether the CHECK TABLE query ran at all, and sets isExist separately. Only a first
    ''' result row whose fourth column (Msg_text) is "OK" counts as existing. A missing table yields
    ''' an error message there instead.
    ''' </summary>
    Private Function CheckBomExist(ByVal bomName As String, ByRef isExist As Boolean) As Boolean
        Dim sql As String = "CHECK TABLE `bom_" + Replace(bomName, "`", "``") + "`"
        Dim res As Boolean = False
        m_Table.Rows.Clear()
        m_Table.Columns.Clear()
        isExist = False

        If SQL_Query(RIGHTS.PRODUCT_INSPECT, sql, m_Table) Then
            If m_Table.Rows.Count > 0 Then
                If m_Table.Rows(0)(3) = "OK" Then
                    isExist = True
                End If
            End If
            res = True
        End If
        Return res
    End Function

    ''' <summary>
    ''' IF EXISTS lets this succeed when the table is absent, which SaveBom relies on for a first
    ''' save and a stale temp table.
    ''' </summary>
    Private Function DropBom(ByVal bomName As String) As Boolean
        Dim sql As String = "DROP TABLE IF EXISTS `bom_" + Replace(bomName, "`", "``") + "`"
        Dim res As Boolean = False

        If SQL_ExeCommand(RIGHTS.PRODUCT_INSPECT, sql) Then
            res = True
        End If
        Return res
    End Function

    ''' <summary>
    ''' LIKE copies the template's columns and indexes but not its rows, so the new table starts
    ''' empty.
    ''' </summary>
    Private Function CreateBom(ByVal bomName As String) As Boolean
        Dim sql As String
        sql = "CREATE TABLE IF NOT EXISTS `bom_" + Replace(bomName, "`", "``") + "` Like `bom_" + m_BomTemplateName + "`"
        Dim res As Boolean = False
        If SQL_ExeCommand(RIGHTS.PRODUCT_INSPECT, sql) Then
            res = True
        End If
        Return res
    End Function

    Private Function RenameBom(ByVal oldName As String, ByVal newName As String) As Boolean
        Dim sql As String
        sql = "ALTER TABLE `bom_" + Replace(oldName, "`", "``") + "` RENAME TO `bom_" + Replace(newName, "`", "``") + "`"
        Dim res As Boolean = False
        If SQL_ExeCommand(RIGHTS.PRODUCT_INSPECT, sql) Then
            res = True
        End If
        Return res
    End Function

    ''' <summary>
    ''' Starts a BOM for a new part number: the number must be in the part list and must not already
    ''' have a table, and the grid is then reset to empty headers.
    ''' </summary>
    Private Sub btNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim dlg As New dlg_Input
        dlg.Text = "请输入新建的料号"
        dlg.tb_Input.MaxLength = 32
        dlg.tb_Input.CharacterCasing = CharacterCasing.Upper
        If dlg.ShowDialog() <> Windows.Forms.DialogResult.OK Then
            Exit Sub
        End If
        ' Cleared before validation, so any failed check leaves no BOM selected and save is
        ' blocked.
        m_CurrentBomPN = ""
        If dlg.tb_Input.Text.Length = 0 Then
            MsgBox("输入料号不能为空")
            Exit Sub
        End If
        Dim pn As String = dlg.tb_Input.Text
        Dim isExist As Boolean
        isExist = False
        If m_PartNumber.CheckPartNumber(pn, isExist) = ERROR_CODE.SUCCESS Then
            If isExist = False Then
                MsgBox("输入料号不存在!")
                Exit Sub
            End If
        Else
            MsgBox("无法查询输入料号，请检查网络连接!")
            Exit Sub
        End If
        Dim exist As Boolean
        If CheckBomExist(pn, exist) = True Then
            If exist = True Then
                MsgBox("输入料号料表已经存在")
                Exit Sub
            End If
        Else
            MsgBox("无法查询输入料号对应的料表是否存在，请检查网络连接!")
            Exit Sub
        End If
        m_CurrentBomPN = pn
        lbl_CurrentPN.Text = "当前料表料号:" + m_CurrentBomPN
        If QueryBom(m_BomTemplateName, m_Table) = True Then
            FillGridHeaderByDataTable()
        End If

    End Sub

    ''' <summary>
    ''' Checks, in order, that a BOM is selected, that its part number still exists and that every
    ''' row is valid, and only then replaces the stored table.
    ''' </summary>
    Private Sub btSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btSave.Click
        If m_CurrentBomPN.Length = 0 Then
            MsgBox("未指定当前BOM料号!")
            Return
        End If
        Dim isExist As Boolean = False
        If m_PartNumber.CheckPartNumber(m_CurrentBomPN, isExist) = ERROR_CODE.SUCCESS Then
            If isExist = False Then
                MsgBox("输入料号不存在!")
                Exit Sub
            End If
        Else
            MsgBox("无法查询输入料号，请检查网络连接!")
            Exit Sub
        End If
        If CheckPNValid() = False Then
            MsgBox("输入信息存在错误，不能进行保存!")
            Exit Sub
        End If
        If SaveBom(m_CurrentBomPN) = False Then
            MsgBox("保存料表失败")
        Else
            MsgBox("保存料表:" + m_CurrentBomPN + "成功")
        End If

    End Sub

    ''' <summary>
    ''' First pass clears all colours and row numbers. Second pass checks each row with a part
    ''' number, colours 料号PN and 用量 green or red, and numbers those rows consecutively. For example,
    ''' filled rows 1 and 3 with blank row 2 get 序号 1 and 2. Returns False if any cell turned red.
    ''' </summary>
    Private Function CheckPNValid() As Boolean
        For ii As Integer = 1 To Me.Grid1.Rows - 1
            Grid1.Cell(ii, COLS.料号PN).BackColor = Color.White
            Grid1.Cell(ii, COLS.用量).BackColor = Color.White
            Grid1.Cell(ii, COLS.序号).Text = ""
        Next
        Dim exist As Boolean = False
        Dim res As Boolean = True
        Dim index As Integer = 1
        For ii As Integer = 1 To Grid1.Rows - 1
            Dim pn As String = Grid1.Cell(ii, COLS.料号PN).Text
            If pn.Length > 0 Then
                ' A failed lookup counts as invalid as well as an unknown number, so a lost
                ' connection blocks saving.
                If m_PartNumber.CheckPartNumber(pn, exist) = ERROR_CODE.SUCCESS Then
                    If exist = True Then
                        Grid1.Cell(ii, COLS.料号PN).BackColor = Color.Green
                    Else
                        res = False
                        Grid1.Cell(ii, COLS.料号PN).BackColor = Color.Red
                    End If
                Else
                    res = False
                    Grid1.Cell(ii, COLS.料号PN).BackColor = Color.Red
                End If
                Dim yongliang As Long
                Try
                    ' Quantity must convert with CLng: "" or "abc" fails, while "2.5" passes
                    ' because CLng rounds it to 2.
                    yongliang = CLng(Grid1.Cell(ii, COLS.用量).Text)
                    Grid1.Cell(ii, COLS.用量).BackColor = Color.Green
                Catch ex As Exception
                    Grid1.Cell(ii, COLS.用量).BackColor = Color.Red
                    res = False
                End Try

                Grid1.Cell(ii, COLS.序号).Text = index
                index = index + 1
            End If
        Next
        Return res
    End Function


    ''' <summary>
    ''' Writes one INSERT per grid row whose 料号PN is green, so it depends on CheckPNValid having
    ''' just coloured the grid. Only flagged columns up to 备注 are written, giving the list 工艺流程,
    ''' 料号PN, 用量, 使用位置, 父料号, 备注. The first failed insert stops the loop and returns False, and rows
    ''' already inserted remain.
    ''' </summary>
    Private Function SaveBomItems(ByVal bomName As String) As Boolean
        Dim res As Boolean = True
        Dim sql As String
        Dim sql1 As String
        sql1 = "INSERT INTO `bom_" + Replace(bomName, "`", "``") + "` "
        sql = ""
        For jj As Integer = 0 To COLS.备注
            If m_COLS_NAME(jj, 1) = "1" Then ' 支持编辑的列
                If sql.Length > 0 Then
                    sql = sql + ","
                End If
                sql = sql + "`" + m_COLS_NAME(jj, 0) + "`"
            End If
        Next

        For ii As Integer = 1 To Grid1.Rows - 1
            If Grid1.Cell(ii, COLS.料号PN).BackColor = Color.Green Then
                Dim sql2 As String = ""
                For jj As Integer = 0 To COLS.备注
                    If m_COLS_NAME(jj, 1) = "1" Then ' 支持编辑的列
                        If sql2.Length > 0 Then
                            sql2 = sql2 + ","
                        End If
                        ' For columns with this cell type, BooleanValue is stored as '1' or '0';
                        ' every other cell is stored as escaped text.
                        If Grid1.Column(jj).CellType = 2 Then
                            If Grid1.Cell(ii, jj).BooleanValue = True Then
                                sql2 = sql2 + "'1'"
                            Else
                                sql2 = sql2 + "'0'"
                            End If
                        Else
                            ' EscapeString escapes quotes and backslashes so the cell text stays
                            ' inside the quoted literal.
                            sql2 = sql2 + "'" + MySql.Data.MySqlClient.MySqlHelper.EscapeString(Grid1.Cell(ii, jj).Text) + "'"
                        End If
                    End If
                Next
                Dim sql3 As String
                sql3 = sql1 + "(" + sql + ") values(" + sql2 + ")"
                If SQL_ExeCommand(RIGHTS.PRODUCT_INSPECT, sql3) = False Then
                    res = False
                    Exit For
                End If
            End If
        Next
        Return res
    End Function

    ''' <summary>
    ''' Builds the new contents in bom_&lt;name&gt;_temp (for example bom_A1_temp for A1) and drops
    ''' the original only after every insert succeeded. A failure before that leaves the old table
    ''' intact; a failed rename after the drop leaves only the temp table.
    ''' </summary>
    Private Function SaveBom(ByVal bomName As String) As Boolean
        Dim tempBomName As String
        tempBomName = bomName + "_temp"
        If DropBom(tempBomName) = False Then
            Return False
        End If
        If CreateBom(tempBomName) = False Then
            Return False
        End If
        If SaveBomItems(tempBomName) = False Then
            Return False
        End If
        If DropBom(bomName) = False Then
            Return False
        End If
        If RenameBom(tempBomName, bomName) = False Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Appends m_CurrentBomPN, which OpenBom sets to the opened name just before calling.
    ''' </summary>
    Private Sub PushToBomPath(ByVal bomName As String)
        m_BomPath.Add(m_CurrentBomPN)
        RefreshBomPath()
    End Sub

    ''' <summary>
    ''' Removes the current entry and the one before it, and returns the latter; OpenBom pushes it
    ''' back. Example: [A,B,C] becomes [A] with B returned, and reopening B gives [A,B]. With fewer
    ''' than two entries it returns "" and leaves the stack alone.
    ''' </summary>
    Private Function PopFromBomPath() As String
        Dim ret As String = ""
        If m_BomPath.Count >= 2 Then
            m_BomPath.RemoveAt(m_BomPath.Count - 1)
            ret = m_BomPath.Item(m_BomPath.Count - 1)
            m_BomPath.RemoveAt(m_BomPath.Count - 1)
        End If
        RefreshBomPath()
        Return ret
    End Function

    ''' <summary>
    ''' Shows the stack joined with backslashes, e.g. "A\B". Back is enabled only when a previous
    ''' BOM exists. Next stays off until a grid click selects a parent row.
    ''' </summary>
    Private Sub RefreshBomPath()
        Dim path As String = ""
        For Each item As String In m_BomPath
            If path.Length > 0 Then
                path = path + "\"
            End If
            path = path + item
        Next
        lblBomPath.Text = path
        If m_BomPath.Count >= 2 Then
            btOpenBack.Enabled = True
        Else
            btOpenBack.Enabled = False
        End If
        btOpenNext.Enabled = False
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Validates the part number, then either loads its table into the grid or, after the user
    ''' agrees, starts an empty BOM under that number. Returns True only when the grid was rebuilt,
    ''' and only then is the number pushed onto m_BomPath.
    ''' </summary>
    Private Function OpenBom(ByVal bomName As String) As Boolean

        Dim ret As Boolean = False
        Dim exist As Boolean
        exist = False
        If m_PartNumber.CheckPartNumber(bomName, exist) = ERROR_CODE.SUCCESS Then
            If exist = False Then
                MsgBox("输入料号不存在!")
                Return False
            End If
        Else
            MsgBox("无法查询输入料号，请检查网络连接!")
            Return False
        End If

        If CheckBomExist(bomName, exist) = True Then
            If exist = True Then
                m_CurrentBomPN = bomName
                lbl_CurrentPN.Text = "当前料表料号:" + m_CurrentBomPN
                ' Runs after CheckBomExist because both reuse m_Table. The header rebuild must
                ' precede the fill, since NewFile wipes the grid.
                If QueryBom(m_CurrentBomPN, m_Table) = True Then
                    PushToBomPath(m_CurrentBomPN)
                    FillGridHeaderByDataTable()
                    FillGridByDataTable()
                    If chk_ShowPnInfo.Checked = True Then
                        GetAllPNItemInfo()
                    End If
                    ret = True
                End If
            Else
                ' Declining leaves the grid and m_CurrentBomPN as they were; the template query in
                ' the Yes branch only builds a blank grid.
                If MessageBox.Show("输入料号BOM不存在,是否新建BOM?" + vbCrLf + "选择""是""新建, 否则""取消""", "新建BOM?", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
                    m_CurrentBomPN = bomName
                    lbl_CurrentPN.Text = "当前料表料号:" + m_CurrentBomPN
                    If QueryBom(m_BomTemplateName, m_Table) = True Then
                        PushToBomPath(m_CurrentBomPN)
                        FillGridHeaderByDataTable()
                        ret = True
                    End If
                End If
            End If
        Else
            MsgBox("无法查询输入料号对应的BOM是否存在，请检查网络连接!")
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Clearing the path first makes a typed part number start a new trail instead of nesting under
    ''' the previous one.
    ''' </summary>
    Private Sub btQueryBom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btQueryBom.Click
        m_CurrentBomPN = ""
        m_BomPath.Clear()
        If tbBomPN.Text.Length = 0 Then
            MsgBox("输入料号不能为空")
            Exit Sub
        End If

        OpenBom(tbBomPN.Text)

    End Sub

    ''' <summary>
    ''' Clears the looked-up columns of one row, then fills name, spec, unit and price from the part
    ''' list, with the picture only when images are shown. 单位总价 is price times Val(用量): 0.5 with "4"
    ''' gives 2, and non-numeric text gives 0. Returns False when the lookup fails, leaving those
    ''' cells empty.
    ''' </summary>
    Private Function GetPNItemInfo(ByVal gridRowIndex As Integer) As Boolean
        Dim res As Boolean = False
        Dim pn As String = ""
        Dim typ As String = ""
        Dim unit As String = ""
        Dim busiPrice As Double = 0
        Dim bytes(0) As Byte
        Dim remark As String = ""
        Dim yongliang As String = "0"

        Grid1.Cell(gridRowIndex, COLS.物料名称).Text = ""
        Grid1.Cell(gridRowIndex, COLS.规格描述).Text = ""
        Grid1.Cell(gridRowIndex, COLS.单位).Text = ""
        Grid1.Cell(gridRowIndex, COLS.单价).Text = ""
        Grid1.Cell(gridRowIndex, COLS.单位总价).Text = ""
        Grid1.Cell(gridRowIndex, COLS.图片).Text = ""

        yongliang = Grid1.Cell(gridRowIndex, COLS.用量).Text
        res = False
        Dim partNumber As String
        partNumber = Grid1.Cell(gridRowIndex, COLS.料号PN).Text
        If chk_ShowPnImage.Checked = True Then
            If m_PartNumber.QueryItem(partNumber, pn, typ, unit, busiPrice, bytes, remark) = ERROR_CODE.SUCCESS Then
                Grid1.Cell(gridRowIndex, COLS.物料名称).Text = pn
                Grid1.Cell(gridRowIndex, COLS.规格描述).Text = typ
                Grid1.Cell(gridRowIndex, COLS.单位).Text = unit
                Grid1.Cell(gridRowIndex, COLS.单价).Text = busiPrice
                Grid1.Cell(gridRowIndex, COLS.单位总价).Text = busiPrice * Val(yongliang)
                Grid1.Cell(gridRowIndex, COLS.图片).Text = ""
                Dim pict As System.Drawing.Image = GetImageFromBytes(bytes)
                Try
                    ' Remove throws when no image has this key yet; that is ignored so the add
                    ' below always runs.
                    Grid1.Images.Remove(gridRowIndex.ToString)
                Catch ex As Exception
                End Try
                ' Images are keyed by the row number, so each row owns one picture, and the
                ' double-click handler finds it through the cell's ImageKey.
                Grid1.Images.Add(pict, gridRowIndex.ToString)
                Grid1.Cell(gridRowIndex, COLS.图片).SetImage(gridRowIndex.ToString)
                res = True
            End If
        Else
            If m_PartNumber.QueryItem(partNumber, pn, typ, unit, busiPrice, remark) = ERROR_CODE.SUCCESS Then
                Grid1.Cell(gridRowIndex, COLS.物料名称).Text = pn
                Grid1.Cell(gridRowIndex, COLS.规格描述).Text = typ
                Grid1.Cell(gridRowIndex, COLS.单位).Text = unit
                Grid1.Cell(gridRowIndex, COLS.单价).Text = busiPrice
                Grid1.Cell(gridRowIndex, COLS.单位总价).Text = busiPrice * Val(yongliang)
                Grid1.Cell(gridRowIndex, COLS.图片).Text = ""
                res = True
            End If
        End If

        Return res
    End Function
    ''' <summary>
    ''' Clears all looked-up cells and images, then fetches each row until the first failed lookup.
    ''' It then fetches again from row 1, summing 单位总价, and stops at the first failure. The total
    ''' goes into the row where that second pass stopped: if rows 1–3 succeed and row 4 fails, row 4
    ''' shows "Total : " and the sum of rows 1–3.
    ''' </summary>
    Private Function GetAllPNItemInfo() As Boolean
        Dim rowIdxTotal As Integer
        Dim totalPrice As Double = 0

        rowIdxTotal = 0
        For ii As Integer = 1 To Grid1.Rows - 1
            Grid1.Cell(ii, COLS.物料名称).Text = ""
            Grid1.Cell(ii, COLS.规格描述).Text = ""
            Grid1.Cell(ii, COLS.单位).Text = ""
            Grid1.Cell(ii, COLS.单价).Text = ""
            Grid1.Cell(ii, COLS.单位总价).Text = ""
            Grid1.Cell(ii, COLS.图片).Text = ""
        Next
        Grid1.Images.Clear()
        Dim ret As Boolean = True
        For ii As Integer = 1 To Grid1.Rows - 1
            If GetPNItemInfo(ii) = False Then
                ret = False
                GoTo end_point
            End If
        Next
end_point:
        For ii As Integer = 1 To Grid1.Rows - 1
            rowIdxTotal = rowIdxTotal + 1
            If GetPNItemInfo(ii) = False Then
                ret = False
                GoTo end_of_total
            End If
            totalPrice = totalPrice + Grid1.Cell(ii, COLS.单位总价).Text
        Next
end_of_total:
        Grid1.Cell(rowIdxTotal, COLS.单价).Text = "Total : "
        Grid1.Cell(rowIdxTotal, COLS.单位总价).Text = totalPrice
        Return ret
    End Function

    ''' <summary>
    ''' On leaving a 料号PN cell, uppercases the text, turns it red if the part list does not know it,
    ''' and fills its details when that option is on. Green is never set here; CheckPNValid
    ''' recolours at save time.
    ''' </summary>
    Private Sub Grid1_LeaveCell(ByVal Sender As Object, ByVal e As FlexCell.Grid.LeaveCellEventArgs) Handles Grid1.LeaveCell

        If e.Row >= 1 AndAlso e.Col = COLS.料号PN Then
            If Me.Grid1.Cell(e.Row, e.Col).Text.Length > 0 Then
                Dim newPN As String
                newPN = Me.Grid1.Cell(e.Row, e.Col).Text.ToUpper
                Me.Grid1.Cell(e.Row, e.Col).Text = newPN
                Dim exist As Boolean = False
                If m_PartNumber.CheckPartNumber(newPN, exist) = ERROR_CODE.SUCCESS Then
                    If exist = True Then
                        If chk_ShowPnInfo.Checked = True Then
                            GetPNItemInfo(e.Row)
                        End If
                    Else
                        Me.Grid1.Cell(e.Row, e.Col).BackColor = Color.Red
                    End If
                Else
                    MsgBox("无法查询输入料号，请检查网络连接!")
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Stores the same widths and form size that FillGridHeaderByDataTable reads, so the layout
    ''' survives restarts.
    ''' </summary>
    Private Sub form_BomManage_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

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

    ''' <summary>
    ''' Row insert and delete act on the current selection; CheckPNValid renumbers 序号 at the next
    ''' save.
    ''' </summary>
    Private Sub btInsertRow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btInsertRow.Click
        Grid1.Selection.InsertRows()
    End Sub

    Private Sub btDeleteRow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btDeleteRow.Click
        Grid1.Selection.DeleteByRow()
    End Sub

    ''' <summary>
    ''' Refreshes names, prices, pictures and the total for every row.
    ''' </summary>
    Private Sub btUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btUpdate.Click
        GetAllPNItemInfo()
    End Sub
    ''' <summary>
    ''' Opens the BOM of the selected row's part number when its 父料号 box is checked; OpenBom pushes
    ''' it onto the path so Back can return.
    ''' </summary>
    Private Sub btOpenFatherPN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btOpenNext.Click

        Dim row As Integer = Grid1.Selection.FirstRow
        If row < 1 Then
            Exit Sub
        End If

        If Grid1.Cell(row, COLS.父料号).BooleanValue = True Then
            tbBomPN.Text = Grid1.Cell(Grid1.Selection.FirstRow, COLS.料号PN).Text
            OpenBom(tbBomPN.Text)
        Else
            MsgBox("选择项不是父料号，无法打开")
        End If

    End Sub

    ''' <summary>
    ''' Reopens the previous BOM on the path; an empty result means there is nowhere to go back to.
    ''' </summary>
    Private Sub btOpenBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btOpenBack.Click

        tbBomPN.Text = PopFromBomPath()
        If tbBomPN.Text.Length > 0 Then
            OpenBom(tbBomPN.Text)
        End If

    End Sub

    ''' <summary>
    ''' Builds an empty grid and an empty path before any BOM is opened.
    ''' </summary>
    Private Sub form_BomManage_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        FillGridHeaderByDataTable()
        m_BomPath.Clear()
        RefreshBomPath()
        btOpenNext.Enabled = False
    End Sub

    ''' <summary>
    ''' Enables Next only for a selected row with 父料号 checked and a part number present.
    ''' </summary>
    Private Sub Grid1_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Grid1.MouseClick
        btOpenNext.Enabled = False
        If Grid1.Selection.FirstRow >= 1 Then
            If Grid1.Cell(Grid1.Selection.FirstRow, COLS.父料号).BooleanValue = True Then
                If Grid1.Cell(Grid1.Selection.FirstRow, COLS.料号PN).Text.Length > 0 Then
                    btOpenNext.Enabled = True
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Double-clicking a 图片 cell shows its image enlarged, titled with that row's part number.
    ''' </summary>
    Private Sub Grid1_MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Grid1.MouseDoubleClick
        Dim row As Integer = Grid1.Selection.FirstRow
        Dim col As Integer = Grid1.Selection.FirstCol
        If Grid1.Selection.FirstRow < 1 Then
            Exit Sub
        End If
        If Grid1.Selection.FirstCol = COLS.图片 Then
            Dim key As String = Grid1.Cell(row, col).ImageKey
            If Not (key Is Nothing) AndAlso key.Length > 0 Then
                Dim imgg As System.Drawing.Image = Grid1.Images.Item(key).Picture
                If Not (imgg Is Nothing) Then
                    Dim frm As New dlgImage
                    frm.Text = Grid1.Cell(row, COLS.料号PN).Text
                    frm.BackgroundImage = imgg
                    frm.ShowDialog()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Enter in the part-number box runs the same path as the query button.
    ''' </summary>
    Private Sub tbBomPN_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbBomPN.KeyDown
        If e.KeyCode = Keys.Enter Then
            btQueryBom.PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' Unchecking drops all loaded images; later lookups then skip image data.
    ''' </summary>
    Private Sub chk_ShowPnImage_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_ShowPnImage.CheckedChanged
        If chk_ShowPnImage.Checked = False Then
            Me.Grid1.Images.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Deletes the stored table for the current BOM after checking that the part number and its
    ''' table exist. The confirmation defaults to Cancel. The grid and m_CurrentBomPN stay as they
    ''' were, so saving again recreates the table.
    ''' </summary>
    Private Sub btDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btDelete.Click
        If m_CurrentBomPN.Length = 0 Then
            MsgBox("未指定当前BOM料号!")
            Return
        End If
        Dim isExist As Boolean = False
        If m_PartNumber.CheckPartNumber(m_CurrentBomPN, isExist) = ERROR_CODE.SUCCESS Then
            If isExist = False Then
                MsgBox("输入料号不存在!")
                Exit Sub
            End If
        Else
            MsgBox("无法查询输入料号，请检查网络连接!")
            Exit Sub
        End If
        Dim exist As Boolean
        exist = False
        If CheckBomExist(m_CurrentBomPN, exist) = False OrElse exist = False Then
            MsgBox("指定料号对应BOM不存在！")
            Exit Sub
        End If

        If MessageBox.Show("确认删除指定BOM:" + m_CurrentBomPN + "，删除后无法恢复！", "BOM:" + m_CurrentBomPN + "删除确认", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2) <> Windows.Forms.DialogResult.OK Then
            Exit Sub
        End If
        If DropBom(m_CurrentBomPN) = False Then
            MsgBox("删除料表失败")
        Else
            MsgBox("删除料表:" + m_CurrentBomPN + "成功")
        End If
    End Sub

    ''' <summary>
    ''' Exports the grid as shown, including looked-up columns and the total row, to an .xls file.
    ''' </summary>
    Private Sub bt_Export_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_Export.Click
        Dim dlg As New SaveFileDialog
        dlg.DefaultExt = "xls"
        dlg.Filter = "Excel File|*.xls"

        If dlg.ShowDialog <> Windows.Forms.DialogResult.OK Then
            Exit Sub
        End If

        If Grid1.ExportToExcel(dlg.FileName, True, True) = True Then
            MsgBox("保存为Excel成功：" + dlg.FileName)
        Else
            MsgBox("保存失败!")
        End If


    End Sub
End Class
