' Records stock entries in or out of a store location: the OutStore flag on m_Product sets the
' direction, and Save passes it to AddItem. On load the store combo is filled. Choosing a store
' looks up that store's location table name in 库位表列表, and the location combo is then loaded from
' that table. Typing a part number queries its details into the info box, with an image if preview
' is checked. Save validates the fields, confirms the part number exists and then adds the record
' and logs it.
Imports FlexCell
Imports MySql.Data.MySqlClient


Public Class form_Product
    ''' <summary>
    ''' One table is shared by both list loaders. Each loader clears its rows and columns before
    ''' querying, so the previous query's schema and rows never mix into the next.
    ''' </summary>
    Dim m_Table As New DataTable
    Dim m_Product As New CProductsManage
    Dim m_PartNumber As New CPartNumber
    ''' <summary>
    ''' Runs parallel to combo_StoreName.Items: index i in the combo matches element i here. Both
    ''' are filled from the same row, and the selection handler depends on that alignment.
    ''' </summary>
    Dim 库位表列表 As New ArrayList()
    ''' <summary>
    ''' Stays empty until a store is selected. It is used as CStoreLocation.TABLE_NAME and is also
    ''' passed to the location management form.
    ''' </summary>
    Dim 库位表名 As String = ""

    Public Property OutStore() As Boolean
        Get
            Return m_Product.OutStore
        End Get
        Set(ByVal value As Boolean)
            m_Product.OutStore = value
        End Set
    End Property
    ''' <summary>
    ''' Column 1 of each row becomes the visible store name and column 3 goes into 库位表列表. If the
    ''' query does not return SUCCESS, both lists stay empty and False is returned.
    ''' </summary>
    Private Function GetStoreList() As Boolean
        Dim obj As New CStore
        Dim ret As ERROR_CODE

        ' Both lists are cleared together so their indexes stay aligned.
        combo_StoreName.Items.Clear()
        库位表列表.Clear()

        m_Table.Rows.Clear()
        m_Table.Columns.Clear()
        ret = obj.QueryAll(m_Table)

        If ret = ERROR_CODE.SUCCESS Then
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
    ''' Loads locations from the table named in 库位表名, so the store selection must set that name
    ''' first. Column 1 of each row is shown.
    ''' </summary>
    Private Function GetStoreLocationList() As Boolean
        Dim obj As New CStoreLocation
        Dim ret As ERROR_CODE

        combo_StoreLoc.Items.Clear()

        obj.TABLE_NAME = 库位表名

        m_Table.Rows.Clear()
        m_Table.Columns.Clear()
        ret = obj.QueryAll(m_Table)

        If ret = ERROR_CODE.SUCCESS Then
            For i As Integer = 0 To m_Table.Rows.Count - 1
                combo_StoreLoc.Items.Add(m_Table.Rows(i).Item(1))
            Next

            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Looks up the text currently in tb_PartNumber. With preview checked it uses the QueryItem
    ''' call that also returns image bytes; otherwise it uses the call without the image and clears
    ''' the picture.
    ''' </summary>
    Private Function GetPartNumberInformation(ByVal strPartNumber As String) As Boolean
        Dim PN As String = ""
        Dim PNDesc As String = ""
        Dim PNUnit As String = ""
        Dim PNWeight As Double = 0
        Dim PNImageData(0) As Byte
        Dim PNSupplyID As String = ""
        Dim info As String = ""

        ' The info box and picture are reset first, so a failed lookup leaves no stale details;
        ' only the red background remains.
        tb_PartNumberInfo.Text = ""
        PictureBox1.BackgroundImage = Nothing
        Dim ret As Boolean = False

        If chk_Preview.Checked Then
            If (m_PartNumber.QueryItem(tb_PartNumber.Text, PN, PNDesc, PNUnit, PNWeight, PNImageData, PNSupplyID) = ERROR_CODE.SUCCESS) Then
                info = "物料名称: " + PN + vbCrLf
                info = info + "规格描述: " + PNDesc + vbCrLf
                info = info + "单位: " + PNUnit + vbCrLf
                ' The & operator is used here because PNWeight is a Double and must be converted
                ' to text.
                info = info + "单重: " & PNWeight & vbCrLf
                info = info + "供应商ID: " + PNSupplyID + vbCrLf

                PictureBox1.BackgroundImage = GetImageFromBytes(PNImageData)
                tb_PartNumberInfo.Text = info
                ret = True
            End If
        Else
            If (m_PartNumber.QueryItem(tb_PartNumber.Text, PN, PNDesc, PNUnit, PNWeight, PNSupplyID) = ERROR_CODE.SUCCESS) Then
                info = "物料名称: " + PN + vbCrLf
                info = info + "规格描述: " + PNDesc + vbCrLf
                info = info + "单位: " + PNUnit + vbCrLf
                info = info + "单重: " & PNWeight & vbCrLf
                info = info + "供应商ID: " + PNSupplyID + vbCrLf

                PictureBox1.BackgroundImage = Nothing
                tb_PartNumberInfo.Text = info
                ret = True
            End If
        End If

        If ret Then
            tb_PartNumber.BackColor = Color.White
        Else
            tb_PartNumber.BackColor = Color.Red
        End If

        Return ret
    End Function

    Private Sub AddLog(ByVal text As String)
        Dim index As Integer

        ' Items.Add returns the new entry's index, and selecting that index keeps the latest entry
        ' in view.
        index = lstb_Log.Items.Add(Now.ToString + ":" + text)
        lstb_Log.SelectedIndex = index
    End Sub

    Private Sub form_Material_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        My.Settings.Save()
    End Sub

    Private Sub form_Material_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Reloads settings and fills only the store list. The location combo stays empty until a
        ' store is chosen.
        My.Settings.Reload()
        GetStoreList()
    End Sub

    ''' <summary>
    ''' Serves both the store selection and the StoreLocUpdated event raised by the management form.
    ''' </summary>
    Private Sub StoreLocUpdated()
        If GetStoreLocationList() = False Then
            MsgBox("载入库位列表失败!")
            Exit Sub
        End If
    End Sub

    Private Sub bt_AddStoreLoc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_AddStoreLoc.Click
        Dim form As form_StoreLocManage

        ' The form receives the current 库位表名, which is empty if no store is selected. Its
        ' StoreLocUpdated event reloads this form's location combo.
        form = New form_StoreLocManage(库位表名)
        form.MdiParent = MainForm
        AddHandler form.StoreLocUpdated, AddressOf StoreLocUpdated
        form.Show()
    End Sub

    Private Sub tb_PartNumber_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tb_PartNumber.TextChanged
        ' Skips the query while the text is short. For example, seven typed characters run no
        ' lookup, and the eighth runs one.
        If tb_PartNumber.Text.Length < 8 Then
            Exit Sub
        End If

        GetPartNumberInformation(tb_PartNumber.Text)
    End Sub

    Private Sub tb_PartNumber_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tb_PartNumber.Leave
        ' Leaving the box re-queries any text that is not empty, so short part numbers are still
        ' checked.
        If tb_PartNumber.Text.Length <= 0 Then
            Exit Sub
        End If

        GetPartNumberInformation(tb_PartNumber.Text)
    End Sub

    Private Sub chk_Preview_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_Preview.CheckedChanged
        If tb_PartNumber.Text.Length <= 0 Then
            Exit Sub
        End If

        ' Re-queries so the image appears or disappears to match the checkbox.
        GetPartNumberInformation(tb_PartNumber.Text)
    End Sub

    ''' <summary>
    ''' Every check runs and colours its own control, so all bad fields turn red at once. The part
    ''' number must be 1 to 32 characters; for example, 33 characters fails.
    ''' </summary>
    Private Function CheckInputValid() As Boolean
        Dim valid As Boolean = True

        If tb_PartNumber.Text.Length <= 0 Then
            valid = False
        End If
        If tb_PartNumber.Text.Length > 32 Then
            valid = False
        End If
        If valid Then
            tb_PartNumber.BackColor = Color.White
        Else
            tb_PartNumber.BackColor = Color.Red
        End If

        If num_Count.Value > 0 Then
            num_Count.BackColor = Color.White
        Else
            num_Count.BackColor = Color.Red
            valid = False
        End If

        If combo_StoreName.Text.Length > 0 Then
            combo_StoreName.BackColor = Color.White
        Else
            combo_StoreName.BackColor = Color.Red
            valid = False
        End If

        If combo_StoreLoc.Text.Length > 0 Then
            combo_StoreLoc.BackColor = Color.White
        Else
            combo_StoreLoc.BackColor = Color.Red
            valid = False
        End If

        Return valid
    End Function

    Private Sub bt_Save_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_Save.Click
        Dim preg As Boolean = False
        Dim now_ As Date
        Dim ret As ERROR_CODE

        If CheckInputValid() = False Then
            MsgBox("物料属性存在错误！请见红色背景提示")
            Exit Sub
        End If
        ' SUCCESS with preg False means the part number is unknown. Any other result means the
        ' database could not be reached.
        If (m_PartNumber.CheckPartNumber(tb_PartNumber.Text, preg) = ERROR_CODE.SUCCESS) Then
            If preg = False Then
                tb_PartNumber.BackColor = Color.Red
                MsgBox("当前料号不存在: " + tb_PartNumber.Text)
                Exit Sub
            End If
        Else
            MsgBox("访问数据库失败: 请检查网络连接或联系管理员!")
            Exit Sub
        End If

        ' The time is captured once so the date and time strings come from the same instant.
        now_ = Now

        ret = m_Product.AddItem(m_Product.OutStore, tb_PartNumber.Text, tb_OderNumber.Text, now_.ToShortDateString, now_.ToShortTimeString, CInt(num_Count.Value), Current_UserName, combo_StoreName.Text, combo_StoreLoc.Text, tb_UseInfo.Text)
        If ret = ERROR_CODE.SUCCESS Then
            AddLog("成功添加: " & IIf(m_Product.OutStore, "出库", "入库") & "," + tb_PartNumber.Text + "," + tb_OderNumber.Text + "," & num_Count.Value & "," & combo_StoreName.Text & "," & combo_StoreLoc.Text & "," & tb_UseInfo.Text)
        ElseIf ret = ERROR_CODE.NORIGHT Then
            MsgBox("保存失败： ""无访问权限!""")
        Else
            MsgBox("保存失败: 请检查网络连接或联系管理员!")
        End If

    End Sub

    Private Sub combo_StoreName_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles combo_StoreName.SelectedIndexChanged
        ' SelectedIndex is -1 when nothing is selected, which gives an empty table name. Otherwise
        ' the index picks the matching entry from 库位表列表 before the location list is reloaded.
        If combo_StoreName.SelectedIndex < 0 Then
            库位表名 = ""
        Else
            库位表名 = CStr(库位表列表(combo_StoreName.SelectedIndex))
        End If
        StoreLocUpdated()
    End Sub
End Class
