''' <summary>
''' Records stock movements: a part number, order number, quantity, store and location are entered,
''' validated and written through m_Product.AddItem. The direction of the movement comes from the
''' OutStore property, which only forwards to m_Product. Loading the form fills combo_StoreName from
''' CStore and also fills a parallel list, 库位表列表, whose entry at the same index names that store's
''' location table. Choosing a store copies that entry into 库位表名 and reloads combo_StoreLoc from
''' CStoreLocation. Typing in or leaving the part number box queries m_PartNumber and shows the
''' part's details, and each successful save is appended to lstb_Log.
''' </summary>
Public Class form_Product
    ''' <summary>
    ''' Scratch table shared by both list loaders; each loader clears its rows and columns before
    ''' querying so the previous result's schema does not remain.
    ''' </summary>
    Private m_Table As New DataTable
    Private m_Product As New CProductsManage
    Private m_PartNumber As New CPartNumber
    ''' <summary>
    ''' Holds column 3 of each store row in the same order as combo_StoreName's items, so a combo
    ''' index selects the matching entry.
    ''' </summary>
    Private 库位表列表 As New ArrayList
    ''' <summary>
    ''' Empty until a store is selected; GetStoreLocationList and form_StoreLocManage use it as the
    ''' location table name.
    ''' </summary>
    Private 库位表名 As String = ""

    Public Property OutStore() As Boolean
        Get
            Return m_Product.OutStore
        End Get
        Set(ByVal value As Boolean)
            m_Product.OutStore = value
        End Set
    End Property

    ''' <summary>
    ''' Returns False and leaves both lists empty when the query fails.
    ''' </summary>
    Private Function GetStoreList() As Boolean
        Dim store As New CStore
        combo_StoreName.Items.Clear()
        库位表列表.Clear()
        m_Table.Rows.Clear()
        m_Table.Columns.Clear()
        ' Column 1 becomes the visible store name and column 3 the location table name; adding
        ' both in one loop keeps the two lists index-aligned.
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

    ''' <summary>
    ''' Reads locations from the table named in 库位表名, so a store must be selected first; column 1 of
    ''' each row becomes a combo item.
    ''' </summary>
    Private Function GetStoreLocationList() As Boolean
        Dim store As New CStoreLocation

        combo_StoreLoc.Items.Clear()
        store.TABLE_NAME = 库位表名
        m_Table.Rows.Clear()
        m_Table.Columns.Clear()
        If store.QueryAll(m_Table) = ERROR_CODE.SUCCESS Then
            For i As Integer = 0 To m_Table.Rows.Count - 1
                combo_StoreLoc.Items.Add(m_Table.Rows(i).Item(1))
            Next
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Looks up the part number currently in tb_PartNumber and fills tb_PartNumberInfo with name,
    ''' specification, unit, unit weight and supplier ID. With chk_Preview checked it uses the
    ''' QueryItem overload that also returns image bytes and shows them in PictureBox1; otherwise
    ''' the image is cleared. The box turns red when the lookup fails, and the return value reports
    ''' the same outcome.
    ''' </summary>
    Private Function GetPartNumberInformation(ByVal strPartNumber As String) As Boolean
        Dim PartNumberName As String = ""
        Dim PartNumberInfo As String = ""
        Dim Unit As String = ""
        Dim UnitWeight As Double = 0
        Dim PartNumberImage As Byte() = New Byte(0) {}
        Dim SupplierID As String = ""
        Dim strInformation As String = ""
        Dim Result As Boolean


        ' Clearing first means a failed lookup leaves no stale details from the previous part.
        tb_PartNumberInfo.Text = ""
        PictureBox1.BackgroundImage = Nothing
        Result = False

        If chk_Preview.Checked() Then
            If CType(m_PartNumber.QueryItem(tb_PartNumber.Text, PartNumberName, PartNumberInfo, Unit, UnitWeight, PartNumberImage, SupplierID), ERROR_CODE) _
                = ERROR_CODE.SUCCESS Then
                strInformation = "物料名称: " & PartNumberName & vbNewLine
                strInformation &= "规格描述: " & PartNumberInfo & vbNewLine
                strInformation &= "单位: " & Unit & vbNewLine
                strInformation &= "单重: " & UnitWeight & vbNewLine
                strInformation &= "供应商ID: " & SupplierID & vbNewLine
                PictureBox1.BackgroundImage = GetImageFromBytes(PartNumberImage)
                tb_PartNumberInfo.Text = strInformation
                Result = True
            End If
        Else
            If CType(m_PartNumber.QueryItem(tb_PartNumber.Text, PartNumberName, PartNumberInfo, Unit, UnitWeight, SupplierID), ERROR_CODE) _
                = ERROR_CODE.SUCCESS Then
                strInformation = "物料名称: " & PartNumberName & vbNewLine
                strInformation &= "规格描述: " & PartNumberInfo & vbNewLine
                strInformation &= "单位: " & Unit & vbNewLine
                strInformation &= "单重: " & UnitWeight & vbNewLine
                strInformation &= "供应商ID: " & SupplierID & vbNewLine
                PictureBox1.BackgroundImage = Nothing
                tb_PartNumberInfo.Text = strInformation
                Result = True
            End If
        End If

        If Result = True Then
            tb_PartNumber.BackColor = Color.White
        Else
            tb_PartNumber.BackColor = Color.Red
        End If

        Return Result
    End Function

    ''' <summary>
    ''' Prefixes the current time and selects the new entry so the list box scrolls to the latest
    ''' line.
    ''' </summary>
    Private Sub AddLog(ByVal text As String)
        Dim index As Integer

        index = lstb_Log.Items.Add(Now.ToString & ":" & text)
        lstb_Log.SelectedIndex = index
    End Sub

    Private Sub form_Material_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        My.Settings.Save()
    End Sub

    ''' <summary>
    ''' Reloads stored settings before filling the store list; the FormClosed handler saves them
    ''' back.
    ''' </summary>
    Private Sub form_Material_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        My.Settings.Reload()

        Call GetStoreList()
    End Sub

    ''' <summary>
    ''' Runs both as the handler for form_StoreLocManage's StoreLocUpdated event and directly after
    ''' a store is chosen.
    ''' </summary>
    Private Sub StoreLocUpdated()
        If GetStoreLocationList() = False Then
            MsgBox("载入库位列表失败!")
        End If
    End Sub

    Private Sub bt_AddStoreLoc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_AddStoreLoc.Click
        ' The manage form receives the current location table name, and the handler makes this
        ' form reload combo_StoreLoc when that form reports changes.
        Dim form As New form_StoreLocManage(库位表名)

        form.MdiParent = MainForm
        AddHandler form.StoreLocUpdated, AddressOf StoreLocUpdated
        form.Show()
    End Sub

    Private Sub tb_PartNumber_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tb_PartNumber.TextChanged
        ' A lookup starts only at 8 characters: typing "ABC1234" sends no query, the eighth
        ' keystroke sends the first one, and every later keystroke queries again.
        If tb_PartNumber.Text.Length >= 8 Then
            GetPartNumberInformation(tb_PartNumber.Text)
        End If
    End Sub

    Private Sub tb_PartNumber_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tb_PartNumber.Leave
        If tb_PartNumber.Text.Length > 0 Then
            GetPartNumberInformation(tb_PartNumber.Text)
        End If
    End Sub

    Private Sub chk_Preview_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_Preview.CheckedChanged
        If tb_PartNumber.Text.Length > 0 Then
            GetPartNumberInformation(tb_PartNumber.Text)
        End If
    End Sub

    ''' <summary>
    ''' Every check runs even after one fails, so each invalid control is marked red in a single
    ''' pass. The part number must have 1 to 32 characters, the count must be above zero, and both
    ''' combo texts must be non-empty.
    ''' </summary>
    Private Function CheckInputValid() As Boolean
        Dim Result As Boolean = True

        If tb_PartNumber.Text.Length <= 0 Then
            Result = False
        End If
        If tb_PartNumber.Text.Length > 32 Then
            Result = False
        End If

        If Result = True Then
            tb_PartNumber.BackColor = Color.White
        Else
            tb_PartNumber.BackColor = Color.Red
        End If


        If num_Count.Value > 0 Then
            num_Count.BackColor = Color.White
        Else
            num_Count.BackColor = Color.Red
            Result = False
        End If

        If combo_StoreName.Text.Length > 0 Then
            combo_StoreName.BackColor = Color.White
        Else
            combo_StoreName.BackColor = Color.Red
            Result = False
        End If

        If combo_StoreLoc.Text.Length > 0 Then
            combo_StoreLoc.BackColor = Color.White
        Else
            combo_StoreLoc.BackColor = Color.Red
            Result = False
        End If

        Return Result
    End Function

    Private Sub bt_Save_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_Save.Click
        Dim err As ERROR_CODE
        Dim Exist As Boolean
        Dim timestamp As Date

        If Not CheckInputValid() Then
            MsgBox("物料属性存在错误！请见红色背景提示")
            Exit Sub
        End If

        Exist = False
        ' Validation only checks the text, so this step confirms the part number exists before
        ' writing. A query error and a missing part are reported separately, and neither case
        ' writes anything.
        If m_PartNumber.CheckPartNumber(tb_PartNumber.Text, Exist) = ERROR_CODE.SUCCESS Then
            If Exist = False Then
                tb_PartNumber.BackColor = Color.Red
                MsgBox("当前料号不存在: " & tb_PartNumber.Text)
                Exit Sub
            End If
        Else
            MsgBox("访问数据库失败: 请检查网络连接或联系管理员!")
            Exit Sub
        End If

        ' One Now value supplies both the date and time strings, so the two always describe the
        ' same moment.
        timestamp = Now
        err = m_Product.AddItem(m_Product.OutStore, tb_PartNumber.Text, tb_OderNumber.Text, timestamp.ToShortDateString, timestamp.ToShortTimeString, CInt(num_Count.Value), Current_UserName, combo_StoreName.Text, combo_StoreLoc.Text, tb_UseInfo.Text)
        ' Only a successful write is logged; NORIGHT gets its own message, and every other code is
        ' reported as a connection problem.
        If err = ERROR_CODE.SUCCESS Then
            AddLog("成功添加: " & IIf(m_Product.OutStore, "出库", "入库") & "," & _
                   tb_PartNumber.Text & "," & _
                   tb_OderNumber.Text & "," & _
                   num_Count.Value & "," & _
                   combo_StoreName.Text & "," & _
                   combo_StoreLoc.Text & "," & _
                   tb_UseInfo.Text)
        ElseIf err = ERROR_CODE.NORIGHT Then
            MsgBox("保存失败： ""无访问权限!""")
        Else
            MsgBox("保存失败: 请检查网络连接或联系管理员!")
        End If

    End Sub

    Private Sub combo_StoreName_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles combo_StoreName.SelectedIndexChanged
        ' SelectedIndex is -1 when nothing is selected; 库位表名 is then emptied before the location
        ' list is reloaded.
        If combo_StoreName.SelectedIndex >= 0 Then
            库位表名 = 库位表列表.Item(combo_StoreName.SelectedIndex)
        Else
            库位表名 = ""
        End If
        StoreLocUpdated()
    End Sub

End Class
