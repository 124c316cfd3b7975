' Records one stock movement, either into or out of a store, for a part number at a chosen store
' and location. On load it restores recent input entries, disables buttons the current user's
' rights do not allow, and fills the store list. Picking a store looks up that store's location
' table in a list kept in step with the store combo, then reloads the locations. Saving validates
' the inputs, confirms the part number exists, and computes the new balance for that location. It
' then writes the movement through m_Material and reports the table's record summary. The
' direction comes from OutStore, which callers should set before saving.
Imports OBVANIA.mdl_SQLAccessManage
Imports OBVANIA.mdl_Common


Public Class form_Material
    ''' <summary>
    ''' Scratch table shared by GetStoreList and GetStoreLocationList; each clears its rows and
    ''' columns before querying, so its contents only last until the next load.
    ''' </summary>
    Private m_Table As New DataTable
    Private m_Material As New CMaterialInOut
    Private m_PartNumber As New CPartNumber

    ''' <summary>
    ''' Passes straight through to m_Material, so the save logic and the AddItem call read the same
    ''' direction flag.
    ''' </summary>
    Public Property OutStore() As Boolean
        Get
            Return m_Material.OutStore
        End Get
        Set(ByVal value As Boolean)
            m_Material.OutStore = value
        End Set
    End Property

    ''' <summary>
    ''' Fills the store combo from column 1 of each store row and 库位表列表 from column 3, in the same
    ''' order. Index i of the combo therefore matches index i of the list, which the store selection
    ''' handler relies on. Returns False without filling either if the query fails.
    ''' </summary>
    Private Function GetStoreList() As Boolean
        Dim store As New CStore

        combo_StoreName.Items.Clear()

        库位表列表.Clear()

        m_Table.Rows.Clear()
        m_Table.Columns.Clear()
        If store.QueryAll(m_Table) = ERROR_CODE.SUCCESS Then
            For i As Integer = 0 To m_Table.Rows.Count - 1
                combo_StoreName.Items.Add(m_Table.Rows(i).Item(1))
                库位表列表.Add(m_Table.Rows(i).Item(3))
            Next
            Return True
        Else
            Return False
        End If

    End Function

    Private 库位表列表 As New ArrayList
    Private 库位表名 As String = ""
    ''' <summary>
    ''' Loads the locations of the table named by 库位表名 into the location combo, taking column 1 of
    ''' each row. A blank item is added first, so a cleared location shows as empty text, which
    ''' CheckInputValid then rejects.
    ''' </summary>
    Private Function GetStoreLocationList() As Boolean
        Dim library As New CStoreLocation

        combo_StoreLoc.Items.Clear()
        library.TABLE_NAME = 库位表名
        m_Table.Rows.Clear()
        m_Table.Columns.Clear()

        combo_StoreLoc.Items.Add("")   '^_^ add 空项
        If library.QueryAll(m_Table) = ERROR_CODE.SUCCESS Then
            For i As Integer = 0 To m_Table.Rows.Count - 1
                combo_StoreLoc.Items.Add(m_Table.Rows(i).Item(1))
            Next
            Return True
        Else
            Return False
        End If

    End Function

    Private m_InitOver As Boolean = False
    ''' <summary>
    ''' Builds a text summary of the part's name, description, unit, unit weight and supplier. The
    ''' query reads tb_PartNumber.Text directly. With chk_Preview checked, the QueryItem overload
    ''' that also returns image bytes is used and the picture is shown; otherwise the picture is
    ''' cleared. The part number box turns red when the lookup does not succeed.
    ''' </summary>
    Private Function GetPartNumberInformation(ByVal strPartNumber As String) As Boolean
        Dim strName As String = ""
        Dim strDesc As String = ""
        Dim strUnit As String = ""
        Dim dUnitWeight As Double = 0.0
        Dim byteImage(0) As Byte
        Dim strSupplierID As String = ""
        Dim strText As String = ""

        tb_PartNumberInfo.Text = ""

        Dim bResult As Boolean = False

        If chk_Preview.Checked = True Then
            If m_PartNumber.QueryItem(tb_PartNumber.Text, strName, strDesc, strUnit, dUnitWeight, byteImage, strSupplierID) = ERROR_CODE.SUCCESS Then

                strText = "物料名称: " + strName + vbCrLf
                strText = strText + "规格描述: " + strDesc + vbCrLf
                strText = strText + "单位: " + strUnit + vbCrLf
                strText = strText + "单重: " + CStr(dUnitWeight) + vbCrLf
                strText = strText + "供应商ID: " + strSupplierID + vbCrLf
                PictureBox1.BackgroundImage = GetImageFromBytes(byteImage)

                tb_PartNumberInfo.Text = strText
                bResult = True
            End If

        Else
            If m_PartNumber.QueryItem(tb_PartNumber.Text, strName, strDesc, strUnit, dUnitWeight, strSupplierID) = ERROR_CODE.SUCCESS Then

                strText = "物料名称: " + strName + vbCrLf
                strText = strText + "规格描述: " + strDesc + vbCrLf
                strText = strText + "单位: " + strUnit + vbCrLf
                strText = strText + "单重: " + CStr(dUnitWeight) + vbCrLf
                strText = strText + "供应商ID: " + strSupplierID + vbCrLf
                PictureBox1.BackgroundImage = Nothing
                tb_PartNumberInfo.Text = strText
                bResult = True
            End If
        End If
        If bResult = True Then
            tb_PartNumber.BackColor = Color.White
        Else
            tb_PartNumber.BackColor = Color.Red
        End If

        Return bResult
    End Function

    ''' <summary>
    ''' Prefixes the entry with the current time and selects it, so the list shows the newest line.
    ''' </summary>
    Private Sub AddLog(ByVal text As String)
        Dim nIndex As Integer
        nIndex = lstb_Log.Items.Add(Now.ToString + ":" + text)
        lstb_Log.SelectedIndex = nIndex
    End Sub

    Private m_RecentList_PN As New AutoCompleteStringCollection
    Private m_RecentList_OrderList As New AutoCompleteStringCollection
    Private m_RecentList_UseInfo As New AutoCompleteStringCollection

    ''' <summary>
    ''' Keeps the last window position and the three recent-entry lists for the next time the form
    ''' opens.
    ''' </summary>
    Private Sub form_Material_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        My.Settings.Save()

        CGirdInfo.SaveRecentList("Recent_PN", m_RecentList_PN)
        CGirdInfo.SaveRecentList("Recent_OL", m_RecentList_OrderList)
        CGirdInfo.SaveRecentList("Recent_UI", m_RecentList_UseInfo)
    End Sub

    ''' <summary>
    ''' The recent lists are loaded before being attached as autocomplete sources, so suggestions
    ''' are there from the first keystroke.
    ''' </summary>
    Private Sub form_Material_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        CGirdInfo.LoadRecentList("Recent_PN", m_RecentList_PN)
        CGirdInfo.LoadRecentList("Recent_OL", m_RecentList_OrderList)
        CGirdInfo.LoadRecentList("Recent_UI", m_RecentList_UseInfo)

        tb_PartNumber.AutoCompleteCustomSource = m_RecentList_PN
        tb_OderNumber.AutoCompleteCustomSource = m_RecentList_OrderList
        tb_UseInfo.AutoCompleteCustomSource = m_RecentList_UseInfo


        ' Rights are bit flags; a zero result from the And means the flag is absent for this tab,
        ' so the matching button is disabled.
        If ((Current_Rights(RIGHTS_TYPE.TAB_MATERIAL) And RIGHTS.WRITE) = 0) Then
            bt_Save.Enabled = False
        End If
        If ((Current_Rights(RIGHTS_TYPE.TAB_MATERIAL) And RIGHTS.READ) = 0) Then
            bt_Query.Enabled = False
        End If
        If ((Current_Rights(RIGHTS_TYPE.TAB_STORELOC_MANAGE) And RIGHTS.WRITE) = 0) Then
            bt_AddStoreLoc.Enabled = False
        End If

        ' Reload pulls the saved values before the form is moved to the stored X and Y.
        My.Settings.Reload()
        GetStoreList()

        Me.Left = My.Settings.FORM_MATERIAL_X
        Me.Top = My.Settings.FORM_MATERIAL_Y
        ' Set only after both Left and Top are assigned. Otherwise the LocationChanged event
        ' raised by assigning Left would save the new X together with the old Y.
        m_InitOver = True

        ' The caption's last four characters pick the Save button's label and colour; any other
        ' caption leaves the button unchanged.
        If Microsoft.VisualBasic.Right(Me.Text, 4) = "物料出库" Then
            bt_Save.ForeColor = Color.Red
            bt_Save.Text = "出库"
        ElseIf Microsoft.VisualBasic.Right(Me.Text, 4) = "物料入库" Then
            bt_Save.ForeColor = Color.Blue
            bt_Save.Text = "入库"
        End If

    End Sub

    ''' <summary>
    ''' Also used as the callback from the location management form, so locations added there appear
    ''' here without reopening.
    ''' </summary>
    Private Sub StoreLocUpdated()

        If GetStoreLocationList() = False Then
            MsgBox("载入库位列表失败!")
        End If
    End Sub

    Private Sub bt_AddStoreLoc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_AddStoreLoc.Click
        If 库位表名 Is Nothing OrElse 库位表名.Length = 0 Then
            MsgBox("未选择仓库")
        Else
            Dim form As New form_StoreLocManage(库位表名)

            ' The management form is opened as an MDI child, and its StoreLocUpdated event is
            ' wired to reload this form's location combo.
            form.MdiParent = MainForm
            AddHandler form.StoreLocUpdated, AddressOf Me.StoreLocUpdated

            form.Show()
        End If
    End Sub

    ''' <summary>
    ''' Checks every field before returning, so all invalid fields are painted red at once. The part
    ''' number must be 1 to 32 characters, the count must be above zero, and both store and location
    ''' must be non-empty.
    ''' </summary>
    Private Function CheckInputValid() As Boolean
        Dim bResult As Boolean = True

        If (tb_PartNumber.Text.Length <= 0) Then
            bResult = False
        End If

        If (tb_PartNumber.Text.Length > 32) Then
            bResult = False
        End If

        If (bResult = True) Then
            tb_PartNumber.BackColor = Color.White
        Else
            tb_PartNumber.BackColor = Color.Red
        End If

        If num_Count.Value > 0 Then
            num_Count.BackColor = Color.White
        Else
            num_Count.BackColor = Color.Red
            bResult = False
        End If

        If combo_StoreName.Text.Length > 0 Then
            combo_StoreName.BackColor = Color.White
        Else
            combo_StoreName.BackColor = Color.Red
            bResult = False
        End If

        If combo_StoreLoc.Text.Length > 0 Then
            combo_StoreLoc.BackColor = Color.White
        Else
            combo_StoreLoc.BackColor = Color.Red
            bResult = False
        End If

        Return bResult
    End Function

    Private Sub bt_Save_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_Save.Click
        Dim dtCurrent As Date

        ' Inputs are added to the recent lists before validation, so they are kept even if the
        ' save is later rejected.
        If (tb_PartNumber.Text.Length > 0) Then
            m_RecentList_PN.Add(tb_PartNumber.Text)
        End If

        If (tb_OderNumber.Text.Length > 0) Then
            m_RecentList_OrderList.Add(tb_OderNumber.Text)
        End If

        If (tb_UseInfo.Text.Length > 0) Then
            m_RecentList_UseInfo.Add(tb_UseInfo.Text)
        End If

        ' Once a list passes ten entries, its earliest entry at index 0 is removed.
        If (m_RecentList_PN.Count > 10) Then
            m_RecentList_PN.RemoveAt(0)
        End If

        If (m_RecentList_OrderList.Count > 10) Then
            m_RecentList_OrderList.RemoveAt(0)
        End If

        If (m_RecentList_UseInfo.Count > 10) Then
            m_RecentList_UseInfo.RemoveAt(0)
        End If

        lbl_QueryInfo.Text = ""

        If CheckInputValid() = False Then
            MsgBox("物料属性存在错误！请见红色背景提示")
            Return
        End If

        Dim bOK As Boolean = False

        ' A failed lookup and a missing part are reported separately: the first as a database
        ' access problem, the second by turning the part number red.
        If m_PartNumber.CheckPartNumber(tb_PartNumber.Text, bOK) = mdl_Defs.ERROR_CODE.SUCCESS Then
            If bOK = False Then
                tb_PartNumber.BackColor = Color.Red
                MsgBox("当前料号不存在: " + tb_PartNumber.Text)
                Return
            End If
        Else
            MsgBox("访问数据库失败: 请检查网络连接或联系管理员!")
            Return
        End If


        Dim nCount As Integer = 0
        Dim nItemCount As Integer = Convert.ToInt32(num_Count.Value)

        ' The stored balance for this store and location is adjusted and passed to AddItem as the
        ' new balance. For example, with a stock of 12, taking out 5 writes 7 and taking out 15 is
        ' refused, while putting in 5 writes 17.
        nCount = m_PartNumber.GetStockSum(combo_StoreName.Text, combo_StoreLoc.Text, bOK)

        If (m_Material.OutStore = True) Then  ' 出库
            If (nCount - nItemCount) < 0 Then
                MsgBox("当前库位库存量不足，出库失败！！")
                Return
            Else
                nCount -= nItemCount
            End If
        Else
            nCount += nItemCount
        End If

        ' Date and time are taken from a single Now, so both parts of the record describe the same
        ' moment.
        dtCurrent = Now
        Dim mResult As ERROR_CODE
        Dim QueryTotalCount As Integer
        Dim QueryMaxNumber As Integer
        Dim QueryMinNumber As Integer

        mResult = m_Material.AddItem(m_Material.OutStore, _
                                       tb_PartNumber.Text, _
                                       tb_OderNumber.Text, _
                                       dtCurrent.ToShortDateString, _
                                       dtCurrent.ToShortTimeString, _
                                       nItemCount, _
                                       Current_UserName, _
                                       combo_StoreName.Text, _
                                       combo_StoreLoc.Text, _
                                       tb_UseInfo.Text, _
                                       nCount)
        If mResult = ERROR_CODE.SUCCESS Then

            ' After a successful write, the table's total, lowest and highest serial numbers are
            ' shown, and the highest is logged as the number of the added record.
            mResult = m_Material.QueryInformation(QueryTotalCount, QueryMinNumber, QueryMaxNumber)
            If mResult = ERROR_CODE.SUCCESS Then
                lbl_QueryInfo.Text = "总条数: " & QueryTotalCount & ", 最小序号: " & QueryMinNumber & ", 最大序号: " & QueryMaxNumber
                AddLog("成功添加: " & QueryMaxNumber & "，" & _
                       IIf(m_Material.OutStore = True, "出库", "入库") & _
                       "," & tb_PartNumber.Text & "," & _
                       tb_OderNumber.Text & "," & _
                       num_Count.Value & "," & _
                       combo_StoreName.Text & "," & _
                       combo_StoreLoc.Text & "," & _
                       tb_UseInfo.Text)
            Else
                MsgBox("保存完成,查询数据库信息失败!")
            End If
        ElseIf mResult = ERROR_CODE.NORIGHT Then
            MsgBox("保存失败： ""无访问权限!""")
        Else
            MsgBox("保存失败: 请检查网络连接或联系管理员!")
        End If
    End Sub

    Private Sub combo_StoreName_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles combo_StoreName.SelectedIndexChanged
        ' A SelectedIndex of -1 means nothing is selected; the table name is then cleared, and
        ' GetStoreLocationList runs with an empty name.
        If (combo_StoreName.SelectedIndex >= 0) Then
            库位表名 = 库位表列表(combo_StoreName.SelectedIndex)
        Else
            库位表名 = ""
        End If
        StoreLocUpdated()
    End Sub

    Private Sub bt_Query_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_Query.Click
        If (tb_PartNumber.Text.Length > 0) Then
            GetPartNumberInformation(tb_PartNumber.Text)
        End If
    End Sub

    ''' <summary>
    ''' The store combo is left as it is, so several entries can be made for the same store in a
    ''' row.
    ''' </summary>
    Private Sub bt_Clear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_Clear.Click

        tb_PartNumber.Text = ""
        tb_OderNumber.Text = ""
        num_Count.Value = 0
        combo_Unit.Text = ""
        combo_StoreLoc.Text = ""
        tb_UseInfo.Text = ""
        tb_PartNumberInfo.Text = ""
        PictureBox1.BackgroundImage = Nothing
    End Sub

    ''' <summary>
    ''' Each move is saved immediately, but only after loading has finished positioning the form.
    ''' </summary>
    Private Sub form_Material_LocationChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LocationChanged
        If (m_InitOver = True) Then
            My.Settings.FORM_MATERIAL_X = Me.Left
            My.Settings.FORM_MATERIAL_Y = Me.Top
            My.Settings.Save()
        End If
    End Sub
End Class
