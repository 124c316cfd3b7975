' Maintains part-number records (part number, name, description, unit, weight, image and supplier)
' through a CPartNumber object, with suppliers loaded from CSupplier into a combo box as "ID:Name"
' entries. Load restores the recent-entry autocomplete lists and the window position, and
' FormClosed writes the lists back under the same keys and releases the camera. Save validates the
' fields, asks before overwriting an existing part number, and reports the stored index in
' lbl_QueryInfo. The grid batch import fills the edit controls row by row and triggers bt_New and
' bt_Save through PerformClick. It treats a non-empty lbl_QueryInfo as the sign that a row was
' saved.
Imports CamSnapShot

Public Class form_PartNumber

    ''' <summary>
    ''' Shared by the save and query handlers; every database read or write of part records goes
    ''' through this one instance.
    ''' </summary>
    Dim m_PartNumber As New CPartNumber                                           '物料操作对象
    Dim m_Supplier As New CSupplier                                               '供应商操作对象
    ''' <summary>
    ''' Set True only at the end of Load; LocationChanged and the camera checkbox ignore events
    ''' until then, so restoring the position in Load does not write settings back.
    ''' </summary>
    Dim m_InitOver As Boolean = False
    ''' <summary>
    ''' Passed to AddItem/UpdateItem; set by CheckInputValid when the supplier exists, by the batch
    ''' import, and cleared by query, new and the end of the import.
    ''' </summary>
    Dim strSupplierID As String = ""                                              '供应商ID
    '记录最近10条操作
    Dim m_RecentList_PN As New Windows.Forms.AutoCompleteStringCollection          'PartNumber Recent List
    Dim m_RecentList_Name As New Windows.Forms.AutoCompleteStringCollection        'Name
    Dim m_RecentList_Desc As New Windows.Forms.AutoCompleteStringCollection        'Spec
    '摄像头操作类
    Private cam As Capture = Nothing
    Private Const VIDEODEVICE As Integer = 0
    Private Const VIDEOWIDTH As Integer = 1920
    Private Const VIDEOHEIGHT As Integer = 1080
    Private Const VIDEOBITSPERPIXEL As Integer = 24
    ''' <summary>
    ''' Grid row that GetItemFromGrid reads; the grid click and the batch import set it before
    ''' calling.
    ''' </summary>
    Dim AutoImport_CurrentRow As Integer = 0

    '检查编辑框是否为空
    '检查可能的错误：
    '编辑框为空
    '输入的供应商ID不存在
    '返回检查结果状态，True正确，False有错误（需要提示）
    Private Function CheckInputValid() As Boolean
        ' Starts True and each failing field sets it False; every field is still checked so all
        ' bad fields get a red background at once.
        Dim check_result As Boolean = True
        Dim state As Boolean
        Dim strID As String

        '料号
        If tb_PartNumber.Text.Length <= 0 Then
            check_result = False
        End If
        ' Part numbers longer than 32 characters are rejected the same way as empty ones.
        If tb_PartNumber.Text.Length > 32 Then
            check_result = False
        End If

        If check_result = True Then
            tb_PartNumber.BackColor = Color.White
        Else
            tb_PartNumber.BackColor = Color.Red
        End If

        '物料名称
        If tb_Name.Text.Length <= 0 Then
            tb_Name.BackColor = Color.Red
            check_result = False
        Else
            tb_Name.BackColor = Color.White
        End If

        '供应商
        '将供应商ID（名称）分离成ID
        strID = ""
        ' Takes the text before the first colon as the ID: "01:Acme" gives "01", and text without
        ' a colon is used whole.
        If combo_Supplier.Text.Length > 0 Then
            Dim sp() As String
            sp = Split(combo_Supplier.Text, ":")
            If sp.Length >= 1 Then strID = sp(0)

        End If

        '检查供应商ID是否有效
        state = False
        ' An empty supplier is accepted and leaves strSupplierID as it was.
        If strID.Length > 0 Then
            ' The return code tells whether the lookup ran; state tells whether the ID exists, and
            ' each outcome fails the check differently.
            If m_Supplier.CheckSupplierID(strID, state) = ERROR_CODE.SUCCESS Then
                If state = False Then
                    combo_Supplier.BackColor = Color.Red
                    check_result = False
                Else
                    strSupplierID = strID
                    combo_Supplier.BackColor = Color.White
                End If
            Else
                combo_Supplier.BackColor = Color.Red
                check_result = False
                MsgBox("查询""供应商ID""失败")
            End If
        Else
            combo_Supplier.BackColor = Color.White
        End If

        '物料描述
        If tb_Descr.Text.Length <= 0 Then
            tb_Descr.BackColor = Color.Red
            check_result = False
        Else
            tb_Descr.BackColor = Color.White
        End If

        Return check_result

    End Function

    '从数据库读取供应商ID和供应商名称
    'True：成功
    'False：失败
    Private Function GetSupplierList() As Boolean
        '移除所有数据
        combo_Supplier.Items.Clear()

        Dim ret As ERROR_CODE
        ' Local instance that hides the field of the same name; only this method uses it.
        Dim m_Supplier As New CSupplier
        Dim tb As New DataTable
        Dim strSupplier As String = ""

        ret = m_Supplier.QueryAll_IDAndName(tb)

        If ret = ERROR_CODE.SUCCESS Then
            For i = 0 To tb.Rows.Count - 1
                ' Column 0 is the ID and column 1 the name, joined with the colon that
                ' CheckInputValid splits on.
                strSupplier = tb.Rows(i).Item(0) & ":" & tb.Rows(i).Item(1)         '用冒号分割ID和Name
                combo_Supplier.Items.Add(strSupplier)
            Next
            Return True
        Else
            Return False
        End If

    End Function

    '退出时，保存最近输入记录
    Private Sub form_PartNumber_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Keys must match those used in Load or the lists will not come back next time.
        CGirdInfo.SaveRecentList("Recent_PN_PN", m_RecentList_PN)
        CGirdInfo.SaveRecentList("Recent_PN_Name", m_RecentList_Name)
        CGirdInfo.SaveRecentList("Recent_PN_Desc", m_RecentList_Desc)

        If Not cam Is Nothing Then
            cam.Dispose()
        End If
        cam = Nothing
    End Sub

    '加载窗口时，加载最近的输入记录
    Private Sub form_PartNumber_Load(sender As Object, e As EventArgs) Handles Me.Load
        '加载最近使用列表
        CGirdInfo.LoadRecentList("Recent_PN_PN", m_RecentList_PN)
        CGirdInfo.LoadRecentList("Recent_PN_Name", m_RecentList_Name)
        CGirdInfo.LoadRecentList("Recent_PN_Desc", m_RecentList_Desc)

        ' Binds the same collection objects that Save appends to, so new entries show up in
        ' autocomplete without reloading.
        tb_PartNumber.AutoCompleteCustomSource = m_RecentList_PN
        tb_Name.AutoCompleteCustomSource = m_RecentList_Name
        tb_Descr.AutoCompleteCustomSource = m_RecentList_Desc


        '按权限设置访问控件权限
        If (Current_Rights(3) And RIGHTS.READ) = 0 Then
            bt_Query.Enabled = False
        End If
        If (Current_Rights(3) And RIGHTS.WRITE) = 0 Then
            bt_Save.Enabled = False
        End If

        '从数据库加载供应商ID列表
        GetSupplierList()

        '恢复窗口位置
        Me.Left = My.Settings.FORM_PARTNUMBER_X
        Me.Top = My.Settings.FORM_PARTNUMBER_Y

        m_InitOver = True

    End Sub

    '选择物料图片
    Private Sub bt_Browse_Click(sender As System.Object, e As System.EventArgs) Handles bt_Browse.Click
        Dim fd As New OpenFileDialog

        ' Cancelling the dialog leaves the current image untouched.
        If fd.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub

        ' The file is copied into a bitmap, so it is not kept locked while the image is in use.
        Dim oldImage As Image = PictureBox1.BackgroundImage
        Using img As Image = System.Drawing.Image.FromFile(fd.FileName)
            PictureBox1.BackgroundImage = New Bitmap(img)
        End Using
        ' The old image is disposed only after the box holds the new one, so the box never
        ' displays a disposed image.
        If Not oldImage Is Nothing Then oldImage.Dispose()

    End Sub

    Private Sub AddLog(text As String)
        Dim idx As Integer
        ' Add returns the new item's index; selecting it scrolls the log to the newest line.
        idx = lstb_Log.Items.Add(Now.ToString & ":" & text)
        lstb_Log.SelectedIndex = idx
    End Sub


    '保存物料信息
    Private Sub bt_Save_Click(sender As System.Object, e As System.EventArgs) Handles bt_Save.Click
        Dim ret As ERROR_CODE
        Dim bArray() As Byte
        Dim len As Integer
        Dim pt As Point
        Dim MaxItemIndex As Integer
        Dim MinItemIndex As Integer
        Dim TotalItem As Integer
        Dim ItemIndex As Integer

        '添加"最近输入记录"
        If tb_PartNumber.Text.Length > 0 Then m_RecentList_PN.Add(tb_PartNumber.Text)
        If tb_Name.Text.Length > 0 Then m_RecentList_Name.Add(tb_Name.Text)
        If tb_Descr.Text.Length > 0 Then m_RecentList_Desc.Add(tb_Descr.Text)
        If m_RecentList_PN.Count > 10 Then m_RecentList_PN.RemoveAt(0)
        If m_RecentList_Name.Count > 10 Then m_RecentList_Name.RemoveAt(0)
        If m_RecentList_Desc.Count > 10 Then m_RecentList_Desc.RemoveAt(0)

        ' Cleared first and filled only on full success; btn_ImportAll reads it afterwards to mark
        ' the row.
        lbl_QueryInfo.Text = ""
        '检查输入框是否有效（不为空）
        If CheckInputValid() = False Then

            MsgBox("输入属性存在错误！请见红色背景提示")

        Else
            '料号是否已经存在
            Dim bUpdate As Boolean = False
            Dim checked As Boolean = True

            ' If the part number exists, the user is asked to overwrite; DefaultButton2 makes
            ' Cancel the default, and cancelling ends the save.
            If m_PartNumber.CheckPartNumber(tb_PartNumber.Text, checked) = ERROR_CODE.SUCCESS Then
                If checked = True Then
                    tb_PartNumber.BackColor = Color.Red
                    If MsgBox("当前料号已经存在: " & tb_PartNumber.Text & vbCrLf & "是否继续覆盖原数据?", MsgBoxStyle.OkCancel + MsgBoxStyle.DefaultButton2) = MsgBoxResult.Ok Then
                        bUpdate = True                  '覆盖当前数据更新
                        tb_PartNumber.BackColor = Color.White
                    Else
                        Exit Sub
                    End If
                End If
            Else
                MsgBox("访问数据库失败: 请检查网络连接或联系管理员!")
                Exit Sub
            End If

            If (Not PictureBox1.BackgroundImage Is Nothing) Then
                '有物料图片，记录了新图片，可能需要更新物料图片
                '将图片转换处理
                len = (PictureBox1.Width * PictureBox1.Height * Image.GetPixelFormatSize(Imaging.PixelFormat.Format24bppRgb)) / 8
                ReDim bArray(len * 2)
                pt = PictureBox1.Location
                '缩小图片
                Dim bt As Image = ZoomImage(PictureBox1.BackgroundImage, PictureBox1.Bounds)
                If GetBytesFromImage(bt, bArray) = False Then
                    MsgBox("获取图像失败!")
                    Exit Sub
                End If

                If bUpdate = True Then
                    ret = m_PartNumber.UpdateItem(tb_PartNumber.Text, tb_Name.Text, tb_Descr.Text, combo_Unit.Text, num_Weight.Value, bArray, strSupplierID)
                Else
                    ret = m_PartNumber.AddItem(tb_PartNumber.Text, tb_Name.Text, tb_Descr.Text, combo_Unit.Text, num_Weight.Value, bArray, strSupplierID)
                End If

            Else
                '没有有物料图片
                If bUpdate = True Then
                    ' An update without an image passes Nothing for the picture, while an add uses
                    ' the AddItem overload that takes no image argument.
                    ret = m_PartNumber.UpdateItem(tb_PartNumber.Text, tb_Name.Text, tb_Descr.Text, combo_Unit.Text, num_Weight.Value, Nothing, strSupplierID)
                Else
                    ret = m_PartNumber.AddItem(tb_PartNumber.Text, tb_Name.Text, tb_Descr.Text, combo_Unit.Text, num_Weight.Value, strSupplierID)
                End If
            End If

            If ret = ERROR_CODE.SUCCESS Then
                ItemIndex = 0
                MinItemIndex = 0
                MaxItemIndex = 0
                TotalItem = 0
                ' After a successful write, the table totals and the saved row's index are read;
                ' both reads must succeed before lbl_QueryInfo is filled and the log line is
                ' added.
                ret = m_PartNumber.QueryInformation(TotalItem, MinItemIndex, MaxItemIndex)
                If ret = ERROR_CODE.SUCCESS Then
                    '查询保存的序号
                    ret = m_PartNumber.QueryItemIndex(tb_PartNumber.Text, ItemIndex)
                    If ret = ERROR_CODE.SUCCESS Then
                        lbl_QueryInfo.Text = "保存序号: " & ItemIndex & ", 最小序号: " & MinItemIndex & ", 最大序号: " & MaxItemIndex & ", 总条数: " & TotalItem
                        AddLog("成功添加: " & ItemIndex & "," & tb_PartNumber.Text & "," & tb_Name.Text & "," & tb_Descr.Text & "," & combo_Unit.Text & "," & num_Weight.Value & "," & strSupplierID)
                    Else
                        MsgBox("保存失败： ""读取总条数失败!""")
                    End If

                Else
                    MsgBox("保存失败： ""读取保存信息失败!""")
                End If

            Else
                ' A missing-rights result gets its own message; every other failure is reported as
                ' a connection problem.
                If ret = ERROR_CODE.NORIGHT Then
                    MsgBox("保存失败： ""无访问权限!""")
                Else
                    MsgBox("保存失败: 请检查网络连接或联系管理员!")
                End If

            End If

        End If

    End Sub

    Private Sub bt_Query_Click(sender As System.Object, e As System.EventArgs) Handles bt_Query.Click
        '查询条件
        Dim PartNo As String
        Dim Name As String
        Dim Desc As String
        Dim UnitName As String
        Dim Weight As Double
        Dim img() As Byte
        Dim SpplierID As String

        '清空
        tb_Name.Text = ""
        tb_Descr.Text = ""
        combo_Unit.Text = ""
        num_Weight.Value = 0
        combo_Supplier.Text = ""
        strSupplierID = ""
        PictureBox1.BackgroundImage = Nothing

        Name = ""
        Desc = ""
        UnitName = ""
        Weight = 0
        ' A one-element buffer is passed in for QueryItem to fill.
        ReDim img(0)
        SpplierID = ""

        If m_PartNumber.QueryItem(tb_PartNumber.Text, Name, Desc, UnitName, Weight, img, SpplierID) = ERROR_CODE.SUCCESS Then
            tb_Name.Text = Name
            tb_Descr.Text = Desc
            combo_Unit.Text = UnitName
            num_Weight.Value = Weight
            ' The combo receives the bare supplier ID, which CheckInputValid still splits to the
            ' same ID because it has no colon.
            combo_Supplier.Text = SpplierID
            PictureBox1.BackgroundImage = GetImageFromBytes(img)
        End If
    End Sub

    Private Sub bt_New_Click(sender As System.Object, e As System.EventArgs) Handles bt_New.Click
        tb_PartNumber.Text = ""
        tb_Name.Text = ""
        tb_Descr.Text = ""
        ' New records default to the unit "pcs".
        combo_Unit.Text = "pcs"
        num_Weight.Value = 0
        combo_Supplier.Text = ""
        strSupplierID = ""

        PictureBox1.BackgroundImage = Nothing
    End Sub

    Private Sub form_PartNumber_LocationChanged(sender As Object, e As EventArgs) Handles Me.LocationChanged
        If m_InitOver = False Then Exit Sub     '窗口没有初始化完成，不保存

        ' Every move after initialisation is saved straight to the settings.
        My.Settings.FORM_PARTNUMBER_X = Me.Left
        My.Settings.FORM_PARTNUMBER_Y = Me.Top
        My.Settings.Save()

    End Sub

    Private Sub chk_EnableCam_CheckedChanged(sender As Object, e As EventArgs) Handles chk_EnableCam.CheckedChanged
        If m_InitOver = False Then Exit Sub     '窗口没有初始化完成，不处理

        Try
            If chk_EnableCam.Checked = True Then
                Dim rect As Rectangle

                rect = picBox_Preview.ClientRectangle
                ' The capture is sized to the preview box's client area. Any exception clears cam
                ' and unchecks the box, which re-enters this handler on the Else path with cam
                ' already Nothing.
                cam = New Capture(VIDEODEVICE, rect.Width, rect.Height, VIDEOBITSPERPIXEL, picBox_Preview)

            Else
                If Not cam Is Nothing Then
                    cam.Dispose()
                End If
                cam = Nothing

            End If

        Catch ex As Exception
            cam = Nothing
            MsgBox("摄像头操作失败: " & ex.Message)
            chk_EnableCam.Checked = False
        End Try

    End Sub

    Private Sub bt_CaptureImage_Click(sender As Object, e As EventArgs) Handles bt_CaptureImage.Click

        Try
            ' With the camera off, cam is Nothing; the exception is caught and ignored and the
            ' current image stays.
            PictureBox1.BackgroundImage = cam.SnapShot()       '截图显示

        Catch ex As Exception

        End Try


    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Writes the import grid to a fixed file path.
        grid_ImportPartNoList.ExportToExcel("d:\import.xls", False, False)
    End Sub

    Private Sub grid_ImportPartNoList_Click(ByVal Sender As Object, ByVal e As System.EventArgs) Handles grid_ImportPartNoList.Click
        ' MouseRow is the grid row under the pointer at the moment of the click.
        AutoImport_CurrentRow = grid_ImportPartNoList.MouseRow
        tb_SelectedRow.Text = AutoImport_CurrentRow
        GetItemFromGrid(AutoImport_CurrentRow)

    End Sub

    ''' <summary>
    ''' Reads AutoImport_CurrentRow rather than TargetRow, so callers set that field first; columns
    ''' 1, 2, 3 and 5 give part number, name, description and weight, and the unit is always "Pcs".
    ''' </summary>
    Private Sub GetItemFromGrid(ByVal TargetRow As Integer)
        'getting current row into edit control

        tb_PartNumber.Text = grid_ImportPartNoList.Cell(AutoImport_CurrentRow, 1).Text
        tb_Name.Text = grid_ImportPartNoList.Cell(AutoImport_CurrentRow, 2).Text
        tb_Descr.Text = grid_ImportPartNoList.Cell(AutoImport_CurrentRow, 3).Text
        combo_Unit.Text = "Pcs"
        num_Weight.Text = grid_ImportPartNoList.Cell(AutoImport_CurrentRow, 5).Text

    End Sub
    Private Sub grid_ImportPartNoList_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles grid_ImportPartNoList.Load


    End Sub

    Private Sub grid_ImportPartNoList_MouseMove(ByVal Sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles grid_ImportPartNoList.MouseMove

        ' Shows the grid row and column under the pointer as "row , col".
        tb_CurrentLocation.Text = grid_ImportPartNoList.MouseRow & " , " & grid_ImportPartNoList.MouseCol

    End Sub

    Private Sub btn_ImportAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ImportAll.Click
        Dim strImportPN As String = ""
        ' Rows are read from 1 upward until column 1 is empty or row 9999 has been passed.
        Dim iRow As Integer = 1

        While (True)
            'clear all
            bt_New.PerformClick()

            AutoImport_CurrentRow = iRow

            strImportPN = grid_ImportPartNoList.Cell(iRow, 1).Text

            If strImportPN <> "" Then

                grid_ImportPartNoList.Cell(iRow, 1).SetFocus()
                GetItemFromGrid(iRow)
                '保证range不为零
                Dim dRange As Double = Val(grid_ImportPartNoList.Cell(iRow, 5).Text)
                If dRange < 0.01 Then
                    grid_ImportPartNoList.Cell(iRow, 5).Text = "0.01"
                End If
                num_Weight.Text = grid_ImportPartNoList.Cell(AutoImport_CurrentRow, 5).Text
                'submit data
                grid_ImportPartNoList.Cell(iRow, 7).Text = iRow

                ' bt_New emptied the supplier combo, so CheckInputValid leaves this value in place
                ' and every imported row is saved with supplier "01".
                strSupplierID = "01"

                lbl_QueryInfo.Text = ""
                ' PerformClick runs the whole save synchronously, including any message boxes; a
                ' non-empty lbl_QueryInfo means it succeeded, and column 8 is then marked "OK".
                bt_Save.PerformClick()
                If lbl_QueryInfo.Text.Length > 0 Then grid_ImportPartNoList.Cell(iRow, 8).Text = "OK"

            Else

                Exit While

            End If
            iRow = iRow + 1

            If iRow > 9999 Then Exit While
        End While
        ' Cleared so the import's fixed supplier does not carry over into later manual saves.
        strSupplierID = ""


    End Sub

End Class
