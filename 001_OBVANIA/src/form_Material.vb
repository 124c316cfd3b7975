' Provides a stock in/out entry form: the user picks a part number, quantity, warehouse and
' location, and the form writes one movement record together with the resulting balance for that
' location. Choosing a warehouse maps the combo index to a location-table name and reloads the
' location list. The shared m_Table is cleared and refilled by each list query. Saving validates
' the inputs, checks that the part number exists, computes the new balance from the current stock
' sum and logs the result. Recent-entry autocomplete lists and the window position persist between
' sessions.
Imports FlexCell
Imports OBVANIA.mdl_Defs
Public Class form_Material

    ''' <summary>
    ''' Shared scratch table for both list queries, so after the location query it no longer holds
    ''' the warehouse rows.
    ''' </summary>
    Private m_Table As New DataTable
    Private m_Material As New CMaterialInOut
    Private m_PartNumber As New CPartNumber
    ''' <summary>
    ''' Parallel to combo_StoreName.Items: entry i holds column 3 of the same row whose column 1 is
    ''' shown as item i, so SelectedIndex can look it up.
    ''' </summary>
    Private 库位表列表 As New ArrayList
    Private 库位表名 As String = "" '当前选择的库位表名
    ''' <summary>
    ''' Stays False until Load has restored the saved position, so LocationChanged does not
    ''' overwrite the saved coordinates while the form is opening.
    ''' </summary>
    Private m_InitOver As Boolean = False

    Public Property OutStore As Boolean
        Get
            'True=出库  False=入库
            Return m_Material.OutStore
        End Get
        Set(value As Boolean)
            m_Material.OutStore = value
        End Set
    End Property

    Private Function GetStoreList() As Boolean
        Dim obj As New CStore
        Dim i As Integer
        Dim nRetCode As Integer
        combo_StoreName.Items.Clear()
        库位表列表.Clear()
        m_Table.Rows.Clear()
        m_Table.Columns.Clear()
        ' Columns are cleared first so the table takes whatever schema QueryAll returns rather
        ' than keeping the previous query's columns.
        nRetCode = obj.QueryAll(m_Table)
        If (nRetCode = ERROR_CODE.SUCCESS) Then
            For i = 0 To m_Table.Rows.Count - 1 Step 1
                combo_StoreName.Items.Add(m_Table.Rows(i).Item(1))
                库位表列表.Add(m_Table.Rows(i).Item(3))
            Next
            Return True
        End If
        Return False
    End Function

    Private Function GetStoreLocationList() As Boolean
        Dim obj As New CStoreLocation
        Dim i, nRetCode As Integer

        combo_StoreLoc.Items.Clear()

        obj.TABLE_NAME = 库位表名
        m_Table.Rows.Clear()
        m_Table.Columns.Clear()
        ' The blank entry goes in before the query, so it is present even if loading fails;
        ' CheckInputValid still rejects it because its text is empty.
        combo_StoreLoc.Items.Add("")
        nRetCode = obj.QueryAll(m_Table)
        If (nRetCode = ERROR_CODE.SUCCESS) Then
            For i = 0 To m_Table.Rows.Count - 1 Step 1
                combo_StoreLoc.Items.Add(m_Table.Rows(i).Item(1))
            Next
            Return True
        End If
        Return False
    End Function

    Private Function GetPartNumberInformation(strPartNumber As String) As Boolean
        Dim nRetCode As Integer
        Dim strFullName As String = ""
        Dim strUnit As String = ""
        Dim strDescription As String = ""
        Dim UnitWeigth As Double = 0
        Dim strVendorCode As String = ""
        Dim bytePic() As Byte = New Byte() {0}
        Dim strInfo As String = ""
        Dim strHint As String = ""
        tb_PartNumberInfo.Text = ""
        Dim bResult As Boolean = False

        ' The preview checkbox selects the QueryItem overload that also returns picture bytes;
        ' otherwise the picture box is cleared.
        If (chk_Preview.Checked = True) Then
            '查询完整信息: 包括物料名称,规格描述,单位,单重,供应商,图片
            nRetCode = m_PartNumber.QueryItem(
                    tb_PartNumber.Text,
                    strFullName,
                    strDescription,
                    strUnit,
                    UnitWeigth,
                    bytePic,
                    strVendorCode
                    )
            If (nRetCode = ERROR_CODE.SUCCESS) Then
                strHint = "物料名称: " & strFullName & vbCrLf
                strHint = strHint & "规格描述: " & strDescription & vbCrLf
                strHint = strHint & "单位: " & strUnit & vbCrLf
                strHint = strHint & "单重: " & UnitWeigth & vbCrLf
                strHint = strHint & "供应商ID: " & strVendorCode & vbCrLf
                PictureBox1.BackgroundImage = GetImageFromBytes(bytePic)
                tb_PartNumberInfo.Text = strHint
                bResult = True
            End If
        Else
            '仅查询基本信息: 包括物料名称,规格描述,单位,单重,供应商,
            '不包括图片
            nRetCode = m_PartNumber.QueryItem(
                    tb_PartNumber.Text,
                    strFullName,
                    strDescription,
                    strUnit,
                    UnitWeigth,
                    strVendorCode
                    )
            If (nRetCode = ERROR_CODE.SUCCESS) Then
                strHint = "物料名称: " & strFullName & vbCrLf
                strHint = strHint & "规格描述: " & strDescription & vbCrLf
                strHint = strHint & "单位: " & strUnit & vbCrLf
                strHint = strHint & "单重: " & UnitWeigth & vbCrLf
                strHint = strHint & "供应商ID: " & strVendorCode & vbCrLf
                PictureBox1.BackgroundImage = Nothing
                tb_PartNumberInfo.Text = strHint
                bResult = True
            End If
        End If

        ' The part-number box turns red whenever either query fails, including when the part is
        ' simply not found.
        If bResult = True Then
            tb_PartNumber.BackColor = Color.White
        Else
            tb_PartNumber.BackColor = Color.Red
        End If
        Return bResult
    End Function

    Private Sub AddLog(text As String)
        Dim nIndex As Integer
        nIndex = lstb_Log.Items.Add(Now.ToString & ":" & text)
        ' Selecting the newly added line scrolls the log so the latest entry stays visible.
        lstb_Log.SelectedIndex = nIndex
    End Sub

    Private Sub form_Material_FormClosed(
      sender As Object,
      e As FormClosedEventArgs
      ) Handles Me.FormClosed
        My.Settings.Save()

        CGirdInfo.SaveRecentList("Recent_PN", m_RecentList_PN)
        CGirdInfo.SaveRecentList("Recent_OL", m_RecentList_OrderList)
        CGirdInfo.SaveRecentList("Recent_UI", m_RecentList_UseInfo)
    End Sub

    Private m_RecentList_PN As New AutoCompleteStringCollection()
    Private m_RecentList_OrderList As New AutoCompleteStringCollection()
    Private m_RecentList_UseInfo As New AutoCompleteStringCollection()

    Private Sub form_Material_Load(
         sender As Object,
         e As EventArgs
         ) Handles MyBase.Load

        '载入常用提示列表
        CGirdInfo.LoadRecentList("Recent_PN", m_RecentList_PN)
        CGirdInfo.LoadRecentList("Recent_OL", m_RecentList_OrderList)
        CGirdInfo.LoadRecentList("Recent_UI", m_RecentList_UseInfo)

        tb_PartNumber.AutoCompleteCustomSource = m_RecentList_PN
        tb_OderNumber.AutoCompleteCustomSource = m_RecentList_OrderList
        tb_UseInfo.AutoCompleteCustomSource = m_RecentList_UseInfo


        '设置权限
        If ((Current_Rights(4) And RIGHTS.WRITE) = 0) Then
            bt_Save.Enabled = False
        End If
        If ((Current_Rights(4) And RIGHTS.READ) = 0) Then
            bt_Query.Enabled = False
        End If
        If ((Current_Rights(12) And RIGHTS.WRITE) = 0) Then
            bt_AddStoreLoc.Enabled = False
        End If

        ' Settings are reloaded before the saved X/Y are read, and m_InitOver is set only after
        ' Left/Top are assigned, because those assignments raise LocationChanged.
        My.Settings.Reload()
        GetStoreList()

        Me.Left = My.Settings.FORM_MATERIAL_X
        Me.Top = My.Settings.FORM_MATERIAL_Y

        m_InitOver = True

        '如果是出库,修改按钮颜色及标题
        If Microsoft.VisualBasic.Right(Me.Text, 4) = "物料出库" Then
            bt_Save.ForeColor = Color.Red
            bt_Save.Text = "出库"
        ElseIf Microsoft.VisualBasic.Right(Me.Text, 4) = "物料入库" Then
            bt_Save.ForeColor = Color.Blue
            bt_Save.Text = "入库"
        End If
    End Sub

    Private Sub StoreLocUpdated()
        If GetStoreLocationList() = False Then
            MsgBox("载入库位列表失败!")
        End If
    End Sub
    Private Sub bt_AddStoreLoc_Click(
      sender As Object,
      e As EventArgs
      ) Handles bt_AddStoreLoc.Click

        If 库位表名 Is Nothing OrElse 库位表名.Length = 0 Then
            MsgBox("未选择仓库")
            Exit Sub
        End If

        Dim frm As New form_StoreLocManage(库位表名)
        frm.MdiParent = MainForm
        ' The child form raises StoreLocUpdated after its edits, and this handler reloads the
        ' location combo for the current 库位表名.
        AddHandler frm.StoreLocUpdated, AddressOf StoreLocUpdated
        frm.Show()
    End Sub
    ''' <summary>
    ''' Every check runs even after one fails, so all bad fields turn red at once. Part number must
    ''' be 1 to 32 characters, and the count must be above zero.
    ''' </summary>
    Private Function CheckInputValid() As Boolean
        Dim bflag As Boolean = True
        If (tb_PartNumber.Text.Length <= 0) Then
            bflag = False
        End If
        If (tb_PartNumber.Text.Length > 32) Then
            bflag = False
        End If
        If bflag = True Then
            tb_PartNumber.BackColor = Color.White
        Else
            tb_PartNumber.BackColor = Color.Red
        End If

        If num_Count.Value > 0 Then
            num_Count.BackColor = Color.White
        Else
            num_Count.BackColor = Color.Red
            bflag = False
        End If

        If combo_StoreName.Text.Length > 0 Then
            combo_StoreName.BackColor = Color.White
        Else
            combo_StoreName.BackColor = Color.Red
            bflag = False
        End If
        If combo_StoreLoc.Text.Length > 0 Then
            combo_StoreLoc.BackColor = Color.White
        Else
            combo_StoreLoc.BackColor = Color.Red
            bflag = False
        End If

        Return bflag
    End Function

    Private Sub bt_Save_Click(
           sender As Object,
           e As EventArgs
           ) Handles bt_Save.Click

        '增加常用提示
        If (tb_PartNumber.Text.Length > 0) Then
            m_RecentList_PN.Add(tb_PartNumber.Text)
        End If

        If (tb_OderNumber.Text.Length > 0) Then
            m_RecentList_OrderList.Add(tb_OderNumber.Text)
        End If

        If (tb_UseInfo.Text.Length > 0) Then
            m_RecentList_UseInfo.Add(tb_UseInfo.Text)
        End If

        ' At most one item is added per click, so dropping index 0 once keeps each list at 10. For
        ' example, 10 items plus a new one gives 11, and removing the oldest brings it back to 10.
        If m_RecentList_PN.Count > 10 Then
            m_RecentList_PN.RemoveAt(0)
        End If

        If m_RecentList_OrderList.Count > 10 Then
            m_RecentList_OrderList.RemoveAt(0)
        End If

        If m_RecentList_UseInfo.Count > 10 Then
            m_RecentList_UseInfo.RemoveAt(0)
        End If

        '入库/出库
        lbl_QueryInfo.Text = ""
        If CheckInputValid() = False Then
            MsgBox("物料属性存在错误！请见红色背景提示")
            Exit Sub
        End If

        Dim nCount As Integer
        Dim Sum As Integer
        Dim nRetCode As Integer
        Dim dtNow As Date
        Dim nTotalCount, nMinID, nMaxID As Integer

        Dim bResult As Boolean = False
        '检查料号是否存在
        nRetCode = m_PartNumber.CheckPartNumber(tb_PartNumber.Text, bResult)
        If (nRetCode = ERROR_CODE.SUCCESS) Then
            If bResult = False Then
                tb_PartNumber.BackColor = Color.Red
                MsgBox("当前料号不存在: " & tb_PartNumber.Text)
                Exit Sub
            End If
        Else
            MsgBox("访问数据库失败: 请检查网络连接或联系管理员!")
            Exit Sub
        End If

        '查询当前物料库存量(注意: 仓库与库位要与入库时传入参数一致)
        nCount = num_Count.Value
        Sum = m_PartNumber.GetStockSum(combo_StoreName.Text, combo_StoreLoc.Text, bResult)
        ' Sum becomes the balance after this movement. Out: 5 in stock, 3 requested gives 2
        ' stored; 5 in stock, 8 requested gives -3, which is refused. In: 5 + 3 stores 8.
        If m_Material.OutStore Then
            If Sum - nCount < 0 Then
                MsgBox("当前库位库存量不足，出库失败！！")
                Exit Sub
            Else
                Sum = Sum - nCount
            End If
        Else
            Sum = Sum + nCount
        End If

        dtNow = Now
        ' Date and time are passed as short strings, so their format follows the current culture
        ' settings.
        nRetCode = m_Material.AddItem(
                    m_Material.OutStore,
                    tb_PartNumber.Text,
                    tb_OderNumber.Text,
                    dtNow.ToShortDateString,
                    dtNow.ToShortTimeString,
                    nCount,
                    Current_UserName,
                    combo_StoreName.Text,
                    combo_StoreLoc.Text,
                    tb_UseInfo.Text,
                    Sum
                    )
        If (nRetCode = ERROR_CODE.SUCCESS) Then
            ' The totals shown come from a query made after the insert; nMaxID is logged as the
            ' new record's number.
            nRetCode = m_Material.QueryInformation(
                nTotalCount,
                nMinID,
                nMaxID
                )
            If nRetCode = ERROR_CODE.SUCCESS Then
                lbl_QueryInfo.Text = "总条数: " & nTotalCount & ", 最小序号: " & nMinID & ", 最大序号: " & nMaxID
                AddLog("成功添加: " & nMaxID & "，" & IIf(m_Material.OutStore, "出库", "入库") & "," &
                       tb_PartNumber.Text & "," &
                       tb_OderNumber.Text & "," &
                       num_Count.Value & "," &
                       combo_StoreName.Text & "," &
                       combo_StoreLoc.Text & "," &
                       tb_UseInfo.Text
                   )
            Else
                MsgBox("保存完成,查询数据库信息失败!")
            End If
        ElseIf (nRetCode = ERROR_CODE.NORIGHT) Then
            MsgBox("保存失败： ""无访问权限!""")
        Else
            MsgBox("保存失败: 请检查网络连接或联系管理员!")
        End If
    End Sub

    Private Sub combo_StoreName_SelectedIndexChanged(
        sender As Object,
        e As EventArgs
        ) Handles combo_StoreName.SelectedIndexChanged

        '选择仓库后, 更新库位表
        If combo_StoreName.SelectedIndex >= 0 Then
            库位表名 = 库位表列表(combo_StoreName.SelectedIndex)
        Else
            库位表名 = ""
        End If
        StoreLocUpdated()
    End Sub

    Private Sub bt_Query_Click(
        sender As Object,
        e As EventArgs
        ) Handles bt_Query.Click
        If (tb_PartNumber.Text.Length <= 0) Then
            Exit Sub
        End If
        GetPartNumberInformation(tb_PartNumber.Text)
    End Sub

    Private Sub bt_Clear_Click(
        sender As Object,
        e As EventArgs
        ) Handles bt_Clear.Click

        ' The warehouse selection and the loaded location list are kept, so repeated entries for
        ' the same warehouse need only new details. Count resets to 0, which fails validation
        ' until it is changed.
        tb_PartNumber.Text = ""
        tb_OderNumber.Text = ""
        num_Count.Value = 0
        combo_Unit.Text = ""
        combo_StoreLoc.Text = ""
        tb_UseInfo.Text = ""

        tb_PartNumberInfo.Text = ""
        PictureBox1.BackgroundImage = Nothing
    End Sub

    Private Sub form_Material_LocationChanged(
       sender As Object,
       e As EventArgs
       ) Handles MyBase.LocationChanged

        ' Every move is written to settings immediately, not only on close.
        If m_InitOver = True Then
            My.Settings.FORM_MATERIAL_X = Me.Left
            My.Settings.FORM_MATERIAL_Y = Me.Top
            My.Settings.Save()
        End If
    End Sub

End Class
