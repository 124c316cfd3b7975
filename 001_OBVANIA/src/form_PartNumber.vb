' Windows form for entering, looking up and saving part-number records with a name, description,
' unit, weight, optional picture and supplier, plus a batch import from a FlexCell grid. Saving
' runs through bt_Save_Click, which validates the inputs with CheckInputValid, checks whether the
' part exists, then adds or updates it through CPartNumber and reports the stored index in
' lbl_QueryInfo. The batch import fills the same input boxes row by row and presses the Save and
' New buttons in code, so it shares the form's fields with hand entry. The form state
' strSupplierID, AutoImport_CurrentRow and AutoImport_AutoOverWrite carries values between these
' handlers. Pictures come from a file, from a camera preview, or from the database on a query, and
' the recent-input lists and the window position are restored on load and kept on close or move.
Imports CamSnapShot

Public Class form_PartNumber
    Dim m_PartNumber As New CPartNumber                                 '物料对象
    Dim m_Supplier As New CSupplier                                     '供应商
    Dim m_InitOver As Boolean = False                                   '初始化结束
    ''' <summary>
    ''' Set only by CheckInputValid when the typed supplier exists, by the batch import, and cleared
    ''' by New and Query; it is what save sends as the supplier.
    ''' </summary>
    Dim strSupplierID As String = ""                                    '供应商ID

    '列表自动添加    
    Dim m_RecentList_PN As AutoCompleteStringCollection = New AutoCompleteStringCollection           '历史料号
    Dim m_RecentList_Name As AutoCompleteStringCollection = New AutoCompleteStringCollection        '历史品名
    Dim m_RecentList_Desc As AutoCompleteStringCollection = New AutoCompleteStringCollection            '历史规格描述

    '摄像头
    Dim cam As CamSnapShot.Capture = Nothing
    Const VIDEODEVICE As Integer = 0
    Const VIDEOWIDTH As Integer = 1920
    Const VIDEOHEIGHT As Integer = 1080
    Const VIDEOBITSPERPIXEL As Integer = 24


    ''' <summary>
    ''' Colours each checked control red or white and returns False if any check fails; every check
    ''' runs, so all bad fields are marked at once. The part number must be 1 to 32 characters, and
    ''' the name and description must not be empty.
    ''' </summary>
    Private Function CheckInputValid() As Boolean
        Dim IsValid As Boolean = True

        '料号填写不正确
        If tb_PartNumber.Text.Length <= 0 Then IsValid = False
        If tb_PartNumber.Text.Length > 32 Then IsValid = False        

        If IsValid Then
            tb_PartNumber.BackColor = Color.White
        Else
            tb_PartNumber.BackColor = Color.Red
        End If

        '品名填写不正确
        If tb_Name.Text.Length <= 0 Then
            tb_Name.BackColor = Color.Red
            IsValid = False
        Else
            tb_Name.BackColor = Color.White
        End If

        '供应商ID    供应商ID:名称
        Dim sContents() As String
        Dim strSID As String = ""
        Dim IsExist As Boolean = False
        ' The supplier is optional: the box holds "ID:Name", so "01:Acme" gives ID "01", and an
        ' empty box passes while leaving strSupplierID at whatever it held before.
        If combo_Supplier.Text.Length > 0 Then
            sContents = Split(combo_Supplier.Text, ":")
            If sContents.Length >= 1 Then
                strSID = sContents(0)
            End If
        End If

        If strSID.Length > 0 Then
            ' A failed lookup (not SUCCESS) counts as invalid input and is also reported, which is
            ' different from a lookup that succeeds but finds no such ID.
            If m_Supplier.CheckSupplierID(strSID, IsExist) = mdl_Defs.ERROR_CODE.SUCCESS Then
                If Not IsExist Then
                    combo_Supplier.BackColor = Color.Red
                    IsValid = False
                Else
                    strSupplierID = strSID
                    combo_Supplier.BackColor = Color.White
                End If
            Else
                combo_Supplier.BackColor = Color.Red
                IsValid = False
                MsgBox("查询""供应商ID""失败")
            End If
        Else
            combo_Supplier.BackColor = Color.White
        End If

        '规格描述
        If tb_Descr.Text.Length <= 0 Then
            tb_Descr.BackColor = Color.Red
            IsValid = False
        Else
            tb_Descr.BackColor = Color.White
        End If

        Return IsValid
    End Function

    '获取供应商信息
    Private Function GetSupplierList() As Boolean
        combo_Supplier.Items.Clear()
        Dim cSupplier As CSupplier = New CSupplier
        Dim SqlTable As DataTable = New DataTable
        Dim Info As String = ""
        If cSupplier.QueryAll_IDAndName(SqlTable) = ERROR_CODE.SUCCESS Then
            For i = 0 To SqlTable.Rows.Count - 1
                Info = SqlTable.Rows(i)(0) & ":" & SqlTable.Rows(i)(1)
                combo_Supplier.Items.Add(Info)
            Next

            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Writes the three recent-input lists back under the same keys that Load reads, then releases
    ''' any open camera.
    ''' </summary>
    Private Sub form_PartNumber_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        '保存列表
        CGirdInfo.SaveRecentList("Recent_PN_PN", m_RecentList_PN)
        CGirdInfo.SaveRecentList("Recent_PN_Name", m_RecentList_Name)
        CGirdInfo.SaveRecentList("Recent_PN_Desc", m_RecentList_Desc)

        '释放摄像头
        If cam IsNot Nothing Then cam.Dispose()
        cam = Nothing
    End Sub

    Private Sub form_PartNumber_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        '初始化自动填表列表

        CGirdInfo.LoadRecentList("Recent_PN_PN", m_RecentList_PN)
        CGirdInfo.LoadRecentList("Recent_PN_Name", m_RecentList_Name)
        CGirdInfo.LoadRecentList("Recent_PN_Desc", m_RecentList_Desc)

        '批量导入
        AddDataToSlqDic = New Dictionary(Of String, (String, Object()))
        tb_PartNumber.AutoCompleteCustomSource = m_RecentList_PN
        tb_Name.AutoCompleteCustomSource = m_RecentList_Name
        tb_Descr.AutoCompleteCustomSource = m_RecentList_Desc

        '设置权限
        If (Current_Rights(3) And RIGHTS.READ) = 0 Then bt_Query.Enabled = False
        If (Current_Rights(3) And RIGHTS.WRITE) = 0 Then bt_Save.Enabled = False

        ' 获取供应商列表
        GetSupplierList()

        Me.Left = My.Settings.FORM_PARTNUMBER_X
        Me.Top = My.Settings.FORM_PARTNUMBER_Y

        ' Set last, after Left and Top are restored, so the LocationChanged handler does not save
        ' the position while the form is still loading.
        m_InitOver = True
    End Sub

    '选择放置的文件
    Private Sub bt_Browse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_Browse.Click
        Dim Dlg As New OpenFileDialog
        If Dlg.ShowDialog() <> DialogResult.OK Then Return
        ' The file is copied into a bitmap, so it is not kept open while the image is in use.
        Dim OldImage As Image = PictureBox1.BackgroundImage
        Using Img As Image = Image.FromFile(Dlg.FileName)
            PictureBox1.BackgroundImage = New Bitmap(Img)
        End Using
        If OldImage IsNot Nothing Then OldImage.Dispose()
    End Sub

    ''' <summary>
    ''' 添加一行日志
    ''' </summary>
    ''' <param name="text"></param>
    Private Sub AddLog(ByVal text As String)
        Dim nIndex As Integer = lstb_Log.Items.Add(Now.ToString() & ":" & text)
        lstb_Log.SelectedIndex = nIndex
    End Sub

    '保存
    Private Sub bt_Save_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_Save.Click
        ' Entries are added before validation, so even rejected input becomes a suggestion; each
        ' list then drops its oldest entry once it holds more than 10.
        If tb_PartNumber.Text.Length > 0 Then
            m_RecentList_PN.Add(tb_PartNumber.Text)
        End If
        If tb_Name.Text.Length > 0 Then
            m_RecentList_Name.Add(tb_Name.Text)
        End If
        If tb_Descr.Text.Length > 0 Then
            m_RecentList_Desc.Add(tb_Descr.Text)
        End If

        If m_RecentList_PN.Count > 10 Then
            m_RecentList_PN.RemoveAt(0)
        End If

        If m_RecentList_Name.Count > 10 Then
            m_RecentList_Name.RemoveAt(0)
        End If

        If m_RecentList_Desc.Count > 10 Then
            m_RecentList_Desc.RemoveAt(0)
        End If

        ' Cleared first because the batch import treats a non-empty label after the click as a
        ' successful save.
        lbl_QueryInfo.Text = ""

        '料号输入不正确
        If Not CheckInputValid() Then
            MsgBox("输入属性存在错误！请见红色背景提示")
            Return
        End If

        '判断是否存在
        Dim bOverWrite As Boolean = False
        ' Starts True, but it is only read when CheckPartNumber succeeds.
        Dim IsExist As Boolean = True
        If m_PartNumber.CheckPartNumber(tb_PartNumber.Text, IsExist) = ERROR_CODE.SUCCESS Then
            If IsExist Then
                tb_PartNumber.BackColor = Color.Red
                ' During a batch import with auto-overwrite on, an existing part is updated
                ' without the prompt; otherwise Cancel, which is the default button, ends the
                ' save.
                If Not AutoImport_AutoOverWrite Then
                    If MsgBox("当前料号已经存在: " & tb_PartNumber.Text & vbCrLf & "是否继续覆盖原数据?", MsgBoxStyle.OkCancel Or MsgBoxStyle.DefaultButton2) <> MsgBoxResult.Ok Then Return
                End If
                bOverWrite = True
                tb_PartNumber.BackColor = Color.White
            End If
        Else
            MsgBox("访问数据库失败: 请检查网络连接或联系管理员!")
            Return
        End If

        '添加
        Dim Ret As ERROR_CODE
        If PictureBox1.BackgroundImage IsNot Nothing Then
            ' Buffer size from the box size at 3 bytes per pixel, e.g. a 200 x 150 box gives
            ' 90000, and Data(Len * 2) then holds 180001 bytes.
            Dim Len As Integer = PictureBox1.Width * PictureBox1.Height * Image.GetPixelFormatSize(Imaging.PixelFormat.Format24bppRgb) / 8
            Dim Data(Len * 2) As Byte
            Dim pt = PictureBox1.Location
            ' The stored image is the background scaled to the picture box bounds, not the file or
            ' camera frame at full size.
            Dim Img As Image = ZoomImage(PictureBox1.BackgroundImage, PictureBox1.Bounds)            

            If Not GetBytesFromImage(Img, Data) Then
                MsgBox("获取图像失败!")
                Return
            End If

            If bOverWrite Then
                Ret = m_PartNumber.UpdateItem(tb_PartNumber.Text, tb_Name.Text, tb_Descr.Text, combo_Unit.Text, num_Weight.Value, Data, strSupplierID)
            Else
                Ret = m_PartNumber.AddItem(tb_PartNumber.Text, tb_Name.Text, tb_Descr.Text, combo_Unit.Text, num_Weight.Value, Data, strSupplierID)
            End If
        Else
            If bOverWrite Then
                Ret = m_PartNumber.UpdateItem(tb_PartNumber.Text, tb_Name.Text, tb_Descr.Text, combo_Unit.Text, num_Weight.Value, Nothing, strSupplierID)
            Else
                ' With no picture, a new item uses the AddItem call without image data, while an
                ' update passes Nothing for the image.
                Ret = m_PartNumber.AddItem(tb_PartNumber.Text, tb_Name.Text, tb_Descr.Text, combo_Unit.Text, num_Weight.Value, strSupplierID)
            End If
        End If

        If Ret = ERROR_CODE.SUCCESS Then
            Dim index As Integer = 0
            Dim nMin As Integer = 0
            Dim nMax As Integer = 0
            Dim nTotalNum As Integer = 0
            ' After a successful write, the table totals and the saved part's index are read back;
            ' only when both succeed is the result line written, and that line is the success
            ' signal the batch import reads.
            Ret = m_PartNumber.QueryInformation(nTotalNum, nMin, nMax)
            If Ret = ERROR_CODE.SUCCESS Then
                Ret = m_PartNumber.QueryItemIndex(tb_PartNumber.Text, index)
                If Ret = ERROR_CODE.SUCCESS Then
                    lbl_QueryInfo.Text = "保存序号: " & index & ", 最小序号: " & nMin & ", 最大序号: " & nMax & ", 总条数: " & nTotalNum

                    AddLog("成功添加: " & index & "," & tb_PartNumber.Text & "," & tb_Name.Text & "," & tb_Descr.Text & "," & combo_Unit.Text & "," & num_Weight.Value & "," & strSupplierID)
                Else
                    MsgBox("保存失败： ""读取总条数失败!""")
                End If
            Else
                MsgBox("保存失败： ""读取保存信息失败!""")
            End If
        ElseIf Ret = ERROR_CODE.NORIGHT Then
            MsgBox("保存失败： ""无访问权限!""")
        Else
            MsgBox("保存失败: 请检查网络连接或联系管理员!")
        End If
    End Sub

    ''' <summary>
    ''' Clears every field first, so a part that is not found leaves the form empty except for the
    ''' typed part number.
    ''' </summary>
    Private Sub bt_Query_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_Query.Click
        tb_Name.Text = ""
        tb_Descr.Text = ""
        combo_Unit.Text = ""
        num_Weight.Value = 0.0
        ' The supplier box is a drop-down list: Text = "" leaves its selection, SelectedIndex clears it.
        combo_Supplier.SelectedIndex = -1
        strSupplierID = ""
        PictureBox1.BackgroundImage = Nothing

        Dim Name As String = ""
        Dim Descr As String = ""
        Dim Unit As String = ""
        Dim Weight As Double = 0.0
        Dim Pic() As Byte = {0}
        Dim SupplierID As String = ""
        If m_PartNumber.QueryItem(tb_PartNumber.Text, Name, Descr, Unit, Weight, Pic, SupplierID) = ERROR_CODE.SUCCESS Then
            tb_Name.Text = Name
            tb_Descr.Text = Descr
            combo_Unit.Text = Unit
            num_Weight.Value = Weight
            ' The list holds "ID:Name" entries, so the stored ID selects the entry that starts with it.
            combo_Supplier.SelectedIndex = combo_Supplier.FindString(SupplierID & ":")

            PictureBox1.BackgroundImage = GetImageFromBytes(Pic)
        End If
    End Sub

    ''' <summary>
    ''' Resets the form for a new entry; the batch import presses it before every row so that no
    ''' values carry over from the previous row.
    ''' </summary>
    Private Sub bt_New_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_New.Click
        tb_PartNumber.Text = ""
        tb_Name.Text = ""
        tb_Descr.Text = ""
        combo_Unit.Text = "pcs"
        num_Weight.Value = 0.0
        combo_Supplier.SelectedIndex = -1
        strSupplierID = ""
        PictureBox1.BackgroundImage = Nothing
    End Sub

    Private Sub form_PartNumber_LocationChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LocationChanged
        ' Skipped until Load finishes, because setting Left and Top in Load raises this event too.
        If m_InitOver Then
            My.Settings.FORM_PARTNUMBER_X = Me.Left
            My.Settings.FORM_PARTNUMBER_Y = Me.Top
            My.Settings.Save()
        End If
    End Sub

    Private Sub chk_EnableCam_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_EnableCam.CheckedChanged
        ' Ignored before Load finishes, so a checked state set while the form is created does not
        ' open the camera.
        If Not m_InitOver Then Return

        Try
            If chk_EnableCam.Checked Then
                Dim rect As Rectangle = picBox_Preview.ClientRectangle
                ' The capture size comes from the preview box's client area, and the frames are
                ' drawn into picBox_Preview.
                cam = New CamSnapShot.Capture(VIDEODEVICE, rect.Width, rect.Height, VIDEOBITSPERPIXEL, picBox_Preview)
            Else
                If cam IsNot Nothing Then
                    cam.Dispose()
                End If
                cam = Nothing
            End If
        Catch ex As Exception
            cam = Nothing
            MsgBox("摄像头操作失败: " & ex.Message)
            ' Unchecking raises this handler again; because cam is already Nothing, that second
            ' run only sets it to Nothing again.
            chk_EnableCam.Checked = False
        End Try
    End Sub

    Private Sub bt_CaptureImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_CaptureImage.Click
        Try
            ' Any error, including a click while no camera is open, is swallowed and the current
            ' picture stays.
            PictureBox1.BackgroundImage = cam.SnapShot()
        Catch ex As Exception
        End Try
    End Sub

    '#####################################################################################
    '#####################################################################################
    '#####################################################################################
    '批量导入

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        grid_ImportPartNoList.ExportToExcel("d:\import.xls", False, False)

    End Sub
    ''' <summary>
    ''' Grid row that GetItemFromGrid reads; callers must set it before they call it.
    ''' </summary>
    Dim AutoImport_CurrentRow As Integer = 0
    Dim AutoImport_AutoOverWrite As Boolean = False
    Private Sub grid_ImportPartNoList_Click(Sender As Object, e As EventArgs) Handles grid_ImportPartNoList.Click
        ' Row 0 is the header, and data rows start at 1.
        AutoImport_CurrentRow = grid_ImportPartNoList.MouseRow
        tb_SelectedRow.Text = AutoImport_CurrentRow
        GetItemFromGrid(AutoImport_CurrentRow)
    End Sub

    ''' <summary>
    ''' Copies grid columns 1, 2, 3 and 5 into the part number, name, description and weight boxes,
    ''' and sets the unit to "Pcs". The cells are read from AutoImport_CurrentRow.
    ''' </summary>
    Private Sub GetItemFromGrid(TargetRow As Integer)
        tb_PartNumber.Text = grid_ImportPartNoList.Cell(AutoImport_CurrentRow, 1).Text
        tb_Name.Text = grid_ImportPartNoList.Cell(AutoImport_CurrentRow, 2).Text
        tb_Descr.Text = grid_ImportPartNoList.Cell(AutoImport_CurrentRow, 3).Text
        combo_Unit.Text = "Pcs"
        num_Weight.Text = grid_ImportPartNoList.Cell(AutoImport_CurrentRow, 5).Text
    End Sub

    Private Sub grid_ImportPartNoList_Load(sender As Object, e As EventArgs) Handles grid_ImportPartNoList.Load

    End Sub

    Private Sub grid_ImportPartNoList_MouseMove(Sender As Object, e As MouseEventArgs) Handles grid_ImportPartNoList.MouseMove
        ' Shows the grid cell under the mouse as "row , col" to help when pasting data.
        tb_CurrentLocation.Text = grid_ImportPartNoList.MouseRow & " , " & grid_ImportPartNoList.MouseCol
    End Sub

    ''' <summary>
    ''' Imports each grid row with a mark in column 0 by filling the form and pressing Save, so
    ''' validation, the overwrite prompt and the message boxes apply to every row. The loop stops at
    ''' the first marked row whose part number is empty.
    ''' </summary>
    Private Sub btn_ImportAll_Click(sender As Object, e As EventArgs) Handles btn_ImportAll.Click
        Dim SUPPLIER_ID As String = ""
        Dim PART_NUMBER As String = ""
        Dim PART_NAME As String = ""
        Dim PART_DESC As String = ""
        Dim PART_UNIT As String = ""
        Dim PART_WEIGHT As Single = 0.0

        '开始导入

        If cb_AutoOverWrite.Checked Then
            AutoImport_AutoOverWrite = True
        Else
            AutoImport_AutoOverWrite = False
        End If

        For APPENDROW As Integer = 1 To grid_ImportPartNoList.Rows - 1
            If String.IsNullOrEmpty(grid_ImportPartNoList.Cell(APPENDROW, 0).Text) Then
                Continue For
            End If
            Me.bt_New.PerformClick()
            AutoImport_CurrentRow = APPENDROW
            PART_NUMBER = grid_ImportPartNoList.Cell(APPENDROW, 1).Text
            If PART_NUMBER <> "" Then
                grid_ImportPartNoList.Cell(APPENDROW, 1).SetFocus()
                GetItemFromGrid(APPENDROW)
                ' A missing or non-numeric weight gives Val 0 and is written back as "0.01", so
                ' every saved weight is at least 0.01.
                If Val(Me.grid_ImportPartNoList.Cell(APPENDROW, 5).Text) < 0.01 Then
                    Me.grid_ImportPartNoList.Cell(APPENDROW, 5).Text = "0.01"
                End If
                ' Value, not Text: under Mono a second Text assignment (the first is in GetItemFromGrid)
                ' does not reach Value, which the save reads.
                Me.num_Weight.Value = Val(Me.grid_ImportPartNoList.Cell(AutoImport_CurrentRow, 5).Text)
                ' "OK" is written only when the save shows its result line.
                grid_ImportPartNoList.Cell(APPENDROW, 7).Text = APPENDROW
                ' Every imported row is saved under supplier "01", which is set after bt_New
                ' cleared it and is used because the supplier box stays empty.
                strSupplierID = "01"
                lbl_QueryInfo.Text = ""
                Me.bt_Save.PerformClick()
                ' Column 7 holds the row number and column 8 gets "OK" only on success; a disabled
                ' Save button does not click, so rows are not marked.
                If lbl_QueryInfo.Text.Length > 0 Then grid_ImportPartNoList.Cell(APPENDROW, 8).Text = "OK"
            Else
                Exit For
            End If
        Next APPENDROW
        '完成导入
        ' The rows' supplier "01" is not kept for the next part saved by hand.
        strSupplierID = ""
    End Sub

    ''' <summary>
    ''' Keeps the flag in step with the box so it also applies to single saves made by hand.
    ''' </summary>
    Private Sub cb_AutoOverWrite_CheckedChanged(sender As Object, e As EventArgs) Handles cb_AutoOverWrite.CheckedChanged
        If cb_AutoOverWrite.Checked Then
            AutoImport_AutoOverWrite = True
        Else
            AutoImport_AutoOverWrite = False
        End If
    End Sub

    Private Sub btnTips_Click(sender As Object, e As EventArgs) Handles btnTips.Click
        Dim str As String = "提示：" + vbCrLf +
             vbCrLf +
              "（1），从ERP系统导出料号到Excel表格" + vbCrLf +
              "（2），表格顺序为：1-料号  2-品名 3-规格描述 4-单位 5-单价 " + vbCrLf +
              "（3），将Excel数据复制黏贴到表格中" + vbCrLf +
              "（4），点击 自动导入 按钮开始导入" + vbCrLf
        MsgBox(str, vbInformation, "料号导入操作提示")

    End Sub
    ''' <summary>
    ''' Any change in a row marks column 0 with its row number, and that mark is what the import
    ''' loops look for, so pasted rows are picked up.
    ''' </summary>
    Private Sub grid_ImportPartNoList_CellChange(ByVal Sender As Object, ByVal e As FlexCell.Grid.CellChangeEventArgs) Handles grid_ImportPartNoList.CellChange
        If e.Row = 0 AndAlso e.Col = 0 Then
            Return
        End If
        If String.IsNullOrEmpty(grid_ImportPartNoList.Cell(e.Row, 0).Text) Then
            Me.grid_ImportPartNoList.Cell(e.Row, 0).Text = e.Row.ToString()
        End If
    End Sub
    '从ERP中导出料号到Excel表格中，然后复制内容到料号导入表格中，点击按钮开始批量导入
    Public AddDataToSlqDic As Dictionary(Of String, (String, Object()))
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click

        ' Sets the supplier to "01" and clears the dictionary before it walks the marked rows.
        strSupplierID = "01"
        AddDataToSlqDic.Clear()

        For APPENDROW As Integer = 1 To grid_ImportPartNoList.Rows - 1
            If String.IsNullOrEmpty(grid_ImportPartNoList.Cell(APPENDROW, 0).Text) Then
                Continue For
            End If


        Next APPENDROW


        '完成导入
    End Sub

End Class
