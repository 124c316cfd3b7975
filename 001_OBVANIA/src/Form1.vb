''' <summary>
''' Main MDI window that derives what the logged-in user may do from Current_Rights and opens the
''' business screens as child windows. On load it stamps the build version and user name into its
''' title, publishes itself through MainForm, and calls SetAccessState, which pushes rights into the
''' data classes and enables or disables menu items. Each menu handler opens a child form through
''' g_Form_Track, one slot per FORM_TYPE value, so a screen that is still open is reused and brought
''' forward rather than duplicated. Logout and exit both close the form and differ only in the
''' QuitReson value they leave behind.
''' </summary>
Public Class Form1
    Enum FORM_TYPE
        ''' <summary>
        ''' Values double as indices into g_Form_Track and as the number in child titles: none is 0,
        ''' 料号管理 is 1, up to 备份管理 at 16.
        ''' </summary>
        none
        料号管理
        料号查询
        物料入库
        物料出库
        物料查询
        物料入出库记录
        BOM管理
        供应商管理
        用户管理
        系统记录
        财务明细录入_开发
        财务明细查询_开发
        财务明细录入_销售
        财务明细查询_销售
        合并用料查询
        备份管理
        ''' <summary>
        ''' Sizing sentinel, 17 here; new screen types must go before it so the tracking array grows
        ''' with them.
        ''' </summary>
        max
    End Enum

    ''' <summary>
    ''' Public so the reason survives Close; only the logout and exit handlers change it.
    ''' </summary>
    Public QuitReson As QUIT_RESON = QUIT_RESON.close

    ''' <summary>
    ''' Upper bound max - 1 = 16 gives slots 0 to 16, exactly one per real FORM_TYPE value, with
    ''' slot 0 (none) never filled.
    ''' </summary>
    Private g_Form_Track(FORM_TYPE.max - 1) As Form

    Private m_AccountManage As New CAccountManage
    Private m_LastError As String = ""
    Private Function GetLastError() As String
        GetLastError = m_LastError
    End Function

    ''' <summary>
    ''' Derives access from the per-column rights bit masks: menu parents open on any nonzero bit,
    ''' while 录入 and 删除 items need WRITE and 查询 items need READ. The stock items also read the
    ''' part-number items' Enabled state, so the part-number lines must run first. For example, 料号管理
    ''' = READ and 原料库存管理 = READ Or WRITE enables stock 录入, 删除 and 查询 but leaves part 录入 disabled.
    ''' </summary>
    Private Sub SetAccessState()
        ' Or only adds the READ bit, so any WRITE already granted is kept and these two columns
        ' are always at least readable.
        Current_Rights(COL_RIGHTS.仓库管理) = Current_Rights(COL_RIGHTS.仓库管理) Or RIGHTS.READ
        Current_Rights(COL_RIGHTS.库位管理) = Current_Rights(COL_RIGHTS.库位管理) Or RIGHTS.READ

        ' Assigned through the class names, so each class holds one access value for every
        ' instance it creates.
        CAccountManage.AccessRight = Current_Rights(COL_RIGHTS.用户管理)
        CBOM.AccessRight = Current_Rights(COL_RIGHTS.BOM管理)
        CLogManage.AccessRight = Current_Rights(COL_RIGHTS.系统记录)
        CMaterialInOut.AccessRight = Current_Rights(COL_RIGHTS.原料库存管理)
        CPartNumber.AccessRight = Current_Rights(COL_RIGHTS.料号管理)
        CProductsManage.AccessRight = Current_Rights(COL_RIGHTS.成品库存管理)
        CStore.AccessRight = Current_Rights(COL_RIGHTS.仓库管理)
        CStoreLocation.AccessRight = Current_Rights(COL_RIGHTS.库位管理)
        CSupplier.AccessRight = Current_Rights(COL_RIGHTS.供应商管理)

        '料号管理
        料号管理ToolStripMenuItem.Enabled = (Current_Rights(COL_RIGHTS.料号管理) <> 0)
        查询ToolStripMenuItem3.Enabled = ((Current_Rights(COL_RIGHTS.料号管理) And RIGHTS.READ) <> 0)
        录入ToolStripMenuItem2.Enabled = ((Current_Rights(COL_RIGHTS.料号管理) And RIGHTS.WRITE) <> 0)
        '原料库存管理
        原料库存管理ToolStripMenuItem.Enabled = (Current_Rights(COL_RIGHTS.原料库存管理) <> 0 And 料号管理ToolStripMenuItem.Enabled = True)
        录入ToolStripMenuItem.Enabled = ((Current_Rights(COL_RIGHTS.原料库存管理) And RIGHTS.WRITE) <> 0) And 查询ToolStripMenuItem3.Enabled = True
        删除ToolStripMenuItem.Enabled = ((Current_Rights(COL_RIGHTS.原料库存管理) And RIGHTS.WRITE) <> 0) And 查询ToolStripMenuItem3.Enabled = True
        查询ToolStripMenuItem.Enabled = ((Current_Rights(COL_RIGHTS.原料库存管理) And RIGHTS.READ) <> 0) And 查询ToolStripMenuItem3.Enabled = True
        '供应商管理
        供应商管理ToolStripMenuItem.Enabled = ((Current_Rights(COL_RIGHTS.供应商管理) And RIGHTS.WRITE) <> 0)
        '账户管理
        用户管理ToolStripMenuItem.Enabled = ((Current_Rights(COL_RIGHTS.用户管理) And RIGHTS.WRITE) <> 0)
        '系统记录
        系统记录ToolStripMenuItem.Enabled = ((Current_Rights(COL_RIGHTS.系统记录) And RIGHTS.READ) <> 0)
        '财务管理
        财务管理ToolStripMenuItem.Enabled = (Current_Rights(COL_RIGHTS.财务管理) <> 0)
        录入ToolStripMenuItem3.Enabled = ((Current_Rights(COL_RIGHTS.财务管理) And RIGHTS.WRITE) <> 0)
        查询ToolStripMenuItem2.Enabled = ((Current_Rights(COL_RIGHTS.财务管理) And RIGHTS.READ) <> 0)
        ' The menu opens for READ alone, so 销售部 录入 needs WRITE as 开发部 录入 does.
        tsmi_录入_销售部.Enabled = ((Current_Rights(COL_RIGHTS.财务管理) And RIGHTS.WRITE) <> 0)
    End Sub

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Version.ToString yields the full four-part assembly version, appended along with the
        ' current user name.
        Me.Text = Me.Text & " (Build:" & My.Application.Info.Version.ToString & ") " & "用户:" & Current_UserName
        ' Published before SetAccessState so other code can reach this window once loading starts.
        MainForm = Me
        SetAccessState()
    End Sub

    Private Sub 关于ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 关于ToolStripMenuItem.Click
        Dim aboutBox As New AboutBox1()
        aboutBox.ShowDialog()
    End Sub

    Private Sub 用户管理ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 用户管理ToolStripMenuItem.Click
        ' A child closed by the user is disposed, so IsDisposed is checked as well as Nothing; a
        ' fresh form is built only then, otherwise the open one is reused. This screen has no
        ' rights check here and is gated only by its menu item, which needs WRITE on 用户管理.
        If g_Form_Track(FORM_TYPE.用户管理) Is Nothing OrElse g_Form_Track(FORM_TYPE.用户管理).IsDisposed Then
            g_Form_Track(FORM_TYPE.用户管理) = New form_UserManage
            ' The prefix is added only on creation, so reopening a live form does not repeat it;
            ' 用户管理 is 9, giving a title like "Form9-" followed by the designer title.
            g_Form_Track(FORM_TYPE.用户管理).Text = "Form" & FORM_TYPE.用户管理 & "-" & g_Form_Track(FORM_TYPE.用户管理).Text
        End If

        ' MdiParent is set on every open, then Show followed by BringToFront raises a form that
        ' was already showing behind others.
        g_Form_Track(FORM_TYPE.用户管理).MdiParent = Me
        g_Form_Track(FORM_TYPE.用户管理).Show()
        g_Form_Track(FORM_TYPE.用户管理).BringToFront()
    End Sub

    Private Sub 新建ToolStripMenuItem_Click(sender As Object, e As EventArgs)
    End Sub

    Private Sub 注销ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 注销ToolStripMenuItem.Click
        ' Recorded before Close so the value is already set when closing begins.
        QuitReson = QUIT_RESON.logout
        Me.Close()
    End Sub

    Private Sub 退出ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 退出ToolStripMenuItem.Click
        QuitReson = QUIT_RESON.close
        Me.Close()
    End Sub

    Private Sub 系统记录ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 系统记录ToolStripMenuItem.Click
        ' And yields a nonzero number that VB treats as True; the empty branch simply falls
        ' through to opening the form.
        If (Current_Rights(COL_RIGHTS.系统记录) And RIGHTS.READ) Then

        Else
            MsgBox("权限不足，请联系管理员!")
            Exit Sub
        End If
        '新建一个系统记录的窗体
        If g_Form_Track(FORM_TYPE.系统记录) Is Nothing OrElse g_Form_Track(FORM_TYPE.系统记录).IsDisposed Then
            g_Form_Track(FORM_TYPE.系统记录) = New Form_SysLog
            g_Form_Track(FORM_TYPE.系统记录).Text = "Form" & FORM_TYPE.系统记录 & "-" & g_Form_Track(FORM_TYPE.系统记录).Text
        End If

        g_Form_Track(FORM_TYPE.系统记录).MdiParent = Me
        g_Form_Track(FORM_TYPE.系统记录).Show()
        g_Form_Track(FORM_TYPE.系统记录).BringToFront()
        Exit Sub
    End Sub

    ''' <summary>
    ''' Returns True and fills both ByRef arguments only when the dialog ends with OK; on any other
    ''' result it returns False and leaves them as passed in.
    ''' </summary>
    Private Function StoreSelect(ByRef storeName As String, ByRef 库位表名 As String) As Boolean
        Dim StoreForm As New dlg_StoreSelect

        If dlg_StoreSelect.ShowDialog() = DialogResult.OK Then
            storeName = dlg_StoreSelect.combo_Store.Text
            库位表名 = dlg_StoreSelect.m_SelPosName
            StoreSelect = True
        Else
            Return False
        End If

    End Function

    Private Sub 录入ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 录入ToolStripMenuItem.Click
        ' Repeats the menu's WRITE check, so the screen stays closed even if the handler is
        ' reached another way.
        If (Current_Rights(COL_RIGHTS.原料库存管理) And RIGHTS.WRITE) Then

        Else
            MsgBox("权限不足，请联系管理员!")
            Exit Sub
        End If

        Dim StoreName As String = ""
        Dim 库位表名 As String = ""
        '新建一个物料入库的窗体
        If g_Form_Track(FORM_TYPE.物料入库) Is Nothing OrElse g_Form_Track(FORM_TYPE.物料入库).IsDisposed Then
            g_Form_Track(FORM_TYPE.物料入库) = New form_Material
        End If

        ' Stock-in and stock-out share form_Material but keep separate slots, so both can be open
        ' at once; OutStore is set on every open, False here.
        DirectCast(g_Form_Track(FORM_TYPE.物料入库), form_Material).OutStore = False
        ' The title is reset to its base before prefixing, so reopening gives "Form3-物料入库" again
        ' rather than stacking prefixes.
        g_Form_Track(FORM_TYPE.物料入库).Text = "物料入库"
        g_Form_Track(FORM_TYPE.物料入库).Text = "Form" & FORM_TYPE.物料入库 & "-" & g_Form_Track(FORM_TYPE.物料入库).Text

        g_Form_Track(FORM_TYPE.物料入库).MdiParent = Me
        g_Form_Track(FORM_TYPE.物料入库).Show()
        g_Form_Track(FORM_TYPE.物料入库).BringToFront()
    End Sub

    Private Sub 删除ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 删除ToolStripMenuItem.Click
        If (Current_Rights(COL_RIGHTS.原料库存管理) And RIGHTS.WRITE) Then

        Else
            MsgBox("权限不足，请联系管理员!")
            Exit Sub
        End If

        Dim StoreName As String = ""
        Dim 库位表名 As String = ""
        '新建一个物料出库的窗体
        If g_Form_Track(FORM_TYPE.物料出库) Is Nothing OrElse g_Form_Track(FORM_TYPE.物料出库).IsDisposed Then
            g_Form_Track(FORM_TYPE.物料出库) = New form_Material
        End If

        ' Same form class as stock-in, switched to outbound by OutStore = True.
        DirectCast(g_Form_Track(FORM_TYPE.物料出库), form_Material).OutStore = True
        g_Form_Track(FORM_TYPE.物料出库).Text = "物料出库"
        ' 物料出库 is 4, so the title becomes "Form4-物料出库" on every open.
        g_Form_Track(FORM_TYPE.物料出库).Text = "Form" & FORM_TYPE.物料出库 & "-" & g_Form_Track(FORM_TYPE.物料出库).Text

        g_Form_Track(FORM_TYPE.物料出库).MdiParent = Me
        g_Form_Track(FORM_TYPE.物料出库).Show()
        g_Form_Track(FORM_TYPE.物料出库).BringToFront()
    End Sub

    ''' <summary>
    ''' No rights check here; the menu item needs WRITE on 供应商管理.
    ''' </summary>
    Private Sub 供应商管理ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 供应商管理ToolStripMenuItem.Click
        '新建一个供应商管理的窗体
        If g_Form_Track(FORM_TYPE.供应商管理) Is Nothing OrElse g_Form_Track(FORM_TYPE.供应商管理).IsDisposed Then
            g_Form_Track(FORM_TYPE.供应商管理) = New form_SupplierManage
            g_Form_Track(FORM_TYPE.供应商管理).Text = "Form" & FORM_TYPE.供应商管理 & "-" & g_Form_Track(FORM_TYPE.供应商管理).Text
        End If

        g_Form_Track(FORM_TYPE.供应商管理).MdiParent = Me
        g_Form_Track(FORM_TYPE.供应商管理).Show()
        g_Form_Track(FORM_TYPE.供应商管理).BringToFront()
    End Sub

    ''' <summary>
    ''' Opening requires READ on 料号管理 through the menu item's Enabled state; the stock menus also
    ''' depend on this item.
    ''' </summary>
    Private Sub 查询ToolStripMenuItem3_Click(sender As Object, e As EventArgs) Handles 查询ToolStripMenuItem3.Click
        '新建一个料号查询的窗体
        If g_Form_Track(FORM_TYPE.料号查询) Is Nothing OrElse g_Form_Track(FORM_TYPE.料号查询).IsDisposed Then
            g_Form_Track(FORM_TYPE.料号查询) = New form_QuerySim
            g_Form_Track(FORM_TYPE.料号查询).Text = "Form" & FORM_TYPE.料号查询 & "-" & g_Form_Track(FORM_TYPE.料号查询).Text
        End If

        g_Form_Track(FORM_TYPE.料号查询).MdiParent = Me
        g_Form_Track(FORM_TYPE.料号查询).Show()
        g_Form_Track(FORM_TYPE.料号查询).BringToFront()
    End Sub

    ''' <summary>
    ''' Reached only with WRITE on 料号管理 through the menu.
    ''' </summary>
    Private Sub 录入ToolStripMenuItem2_Click(sender As Object, e As EventArgs) Handles 录入ToolStripMenuItem2.Click
        '新建一个料号管理的窗体
        If g_Form_Track(FORM_TYPE.料号管理) Is Nothing OrElse g_Form_Track(FORM_TYPE.料号管理).IsDisposed Then
            g_Form_Track(FORM_TYPE.料号管理) = New form_PartNumber
            g_Form_Track(FORM_TYPE.料号管理).Text = "Form" & FORM_TYPE.料号管理 & "-" & g_Form_Track(FORM_TYPE.料号管理).Text
        End If

        g_Form_Track(FORM_TYPE.料号管理).MdiParent = Me
        g_Form_Track(FORM_TYPE.料号管理).Show()
        g_Form_Track(FORM_TYPE.料号管理).BringToFront()
    End Sub

    ''' <summary>
    ''' Menu requires READ on 原料库存管理 plus part-number 查询 being enabled.
    ''' </summary>
    Private Sub 查询ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 查询ToolStripMenuItem.Click
        '新建一个物料查询的窗体
        If g_Form_Track(FORM_TYPE.物料查询) Is Nothing OrElse g_Form_Track(FORM_TYPE.物料查询).IsDisposed Then
            g_Form_Track(FORM_TYPE.物料查询) = New Form_QueryStorage
            g_Form_Track(FORM_TYPE.物料查询).Text = "Form" & FORM_TYPE.物料查询 & "-" & g_Form_Track(FORM_TYPE.物料查询).Text
        End If

        g_Form_Track(FORM_TYPE.物料查询).MdiParent = Me
        g_Form_Track(FORM_TYPE.物料查询).Show()
        g_Form_Track(FORM_TYPE.物料查询).BringToFront()
    End Sub

    Private Sub 出入库记录ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 出入库记录ToolStripMenuItem.Click
        '新建一个物料出入库记录查询
        If g_Form_Track(FORM_TYPE.物料入出库记录) Is Nothing OrElse g_Form_Track(FORM_TYPE.物料入出库记录).IsDisposed Then
            g_Form_Track(FORM_TYPE.物料入出库记录) = New Form_QueryStorageRecord
            g_Form_Track(FORM_TYPE.物料入出库记录).Text = "Form" & FORM_TYPE.物料入出库记录 & "-" & g_Form_Track(FORM_TYPE.物料入出库记录).Text
        End If

        g_Form_Track(FORM_TYPE.物料入出库记录).MdiParent = Me
        g_Form_Track(FORM_TYPE.物料入出库记录).Show()
        g_Form_Track(FORM_TYPE.物料入出库记录).BringToFront()
    End Sub

    Private Sub BOM管理ToolStripMenuItem_Click(sender As Object, e As EventArgs)
    End Sub

    ''' <summary>
    ''' Menu requires WRITE on 财务管理.
    ''' </summary>
    Private Sub 录入ToolStripMenuItem3_Click(sender As Object, e As EventArgs) Handles 录入ToolStripMenuItem3.Click
        '新建一个财务明细录入（开发部）界面
        If g_Form_Track(FORM_TYPE.财务明细录入_开发) Is Nothing OrElse g_Form_Track(FORM_TYPE.财务明细录入_开发).IsDisposed Then
            g_Form_Track(FORM_TYPE.财务明细录入_开发) = New Form_FinancialRecords_Development
            g_Form_Track(FORM_TYPE.财务明细录入_开发).Text = "Form" & FORM_TYPE.财务明细录入_开发 & "-" & g_Form_Track(FORM_TYPE.财务明细录入_开发).Text
        End If

        g_Form_Track(FORM_TYPE.财务明细录入_开发).MdiParent = Me
        g_Form_Track(FORM_TYPE.财务明细录入_开发).Show()
        g_Form_Track(FORM_TYPE.财务明细录入_开发).BringToFront()
    End Sub

    ''' <summary>
    ''' Menu requires READ on 财务管理.
    ''' </summary>
    Private Sub 查询ToolStripMenuItem2_Click(sender As Object, e As EventArgs) Handles 查询ToolStripMenuItem2.Click
        '新建一个财务明细查询（开发部）界面
        If g_Form_Track(FORM_TYPE.财务明细查询_开发) Is Nothing OrElse g_Form_Track(FORM_TYPE.财务明细查询_开发).IsDisposed Then
            g_Form_Track(FORM_TYPE.财务明细查询_开发) = New Form_FinancialQuery_Development
            g_Form_Track(FORM_TYPE.财务明细查询_开发).Text = "Form" & FORM_TYPE.财务明细查询_开发 & "-" & g_Form_Track(FORM_TYPE.财务明细查询_开发).Text
        End If

        g_Form_Track(FORM_TYPE.财务明细查询_开发).MdiParent = Me
        g_Form_Track(FORM_TYPE.财务明细查询_开发).Show()
        g_Form_Track(FORM_TYPE.财务明细查询_开发).BringToFront()
    End Sub

    ''' <summary>
    ''' Like the development-side entry screen, this uses its own slot, so development and sales
    ''' entry forms can be open together.
    ''' </summary>
    Private Sub tsmi_录入_销售部_Click(sender As Object, e As EventArgs) Handles tsmi_录入_销售部.Click
        '新建一个财务明细录入（销售部）界面
        If g_Form_Track(FORM_TYPE.财务明细录入_销售) Is Nothing OrElse g_Form_Track(FORM_TYPE.财务明细录入_销售).IsDisposed Then
            g_Form_Track(FORM_TYPE.财务明细录入_销售) = New Form_FinancialRecords_Sales
            g_Form_Track(FORM_TYPE.财务明细录入_销售).Text = "Form" & FORM_TYPE.财务明细录入_销售 & "-" & g_Form_Track(FORM_TYPE.财务明细录入_销售).Text
        End If

        g_Form_Track(FORM_TYPE.财务明细录入_销售).MdiParent = Me
        g_Form_Track(FORM_TYPE.财务明细录入_销售).Show()
        g_Form_Track(FORM_TYPE.财务明细录入_销售).BringToFront()
    End Sub

    ''' <summary>
    ''' SetAccessState gives this item no Enabled rule of its own, so it is reachable whenever the
    ''' 财务管理 parent is, meaning any nonzero bit.
    ''' </summary>
    Private Sub tsmi_查询_销售部_Click(sender As Object, e As EventArgs) Handles tsmi_查询_销售部.Click
        '新建一个财务明细查询（销售部）界面
        If g_Form_Track(FORM_TYPE.财务明细查询_销售) Is Nothing OrElse g_Form_Track(FORM_TYPE.财务明细查询_销售).IsDisposed Then
            g_Form_Track(FORM_TYPE.财务明细查询_销售) = New Form_FinancialQuery_Sales
            g_Form_Track(FORM_TYPE.财务明细查询_销售).Text = "Form" & FORM_TYPE.财务明细查询_销售 & "-" & g_Form_Track(FORM_TYPE.财务明细查询_销售).Text
        End If

        g_Form_Track(FORM_TYPE.财务明细查询_销售).MdiParent = Me
        g_Form_Track(FORM_TYPE.财务明细查询_销售).Show()
        g_Form_Track(FORM_TYPE.财务明细查询_销售).BringToFront()
    End Sub

    ''' <summary>
    ''' No rights check in the handler or in SetAccessState; BOM rights reach only CBOM.AccessRight.
    ''' </summary>
    Private Sub BOMToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles BOMToolStripMenuItem.Click
        If g_Form_Track(FORM_TYPE.BOM管理) Is Nothing OrElse g_Form_Track(FORM_TYPE.BOM管理).IsDisposed Then
            g_Form_Track(FORM_TYPE.BOM管理) = New form_BomManage
            g_Form_Track(FORM_TYPE.BOM管理).Text = "Form" & FORM_TYPE.BOM管理 & "-" & g_Form_Track(FORM_TYPE.BOM管理).Text
        End If

        g_Form_Track(FORM_TYPE.BOM管理).MdiParent = Me
        g_Form_Track(FORM_TYPE.BOM管理).Show()
        g_Form_Track(FORM_TYPE.BOM管理).BringToFront()
    End Sub

    ''' <summary>
    ''' The slot name says 用料 while the menu and form say 备料; FORM_TYPE.合并用料查询 is 15.
    ''' </summary>
    Private Sub 合并备料查询ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 合并备料查询ToolStripMenuItem.Click
        '新建一个合并备料查询界面
        If g_Form_Track(FORM_TYPE.合并用料查询) Is Nothing OrElse g_Form_Track(FORM_TYPE.合并用料查询).IsDisposed Then
            g_Form_Track(FORM_TYPE.合并用料查询) = New Form_合并备料查询
            g_Form_Track(FORM_TYPE.合并用料查询).Text = "Form" & FORM_TYPE.合并用料查询 & "-" & g_Form_Track(FORM_TYPE.合并用料查询).Text
        End If

        g_Form_Track(FORM_TYPE.合并用料查询).MdiParent = Me
        g_Form_Track(FORM_TYPE.合并用料查询).Show()
        g_Form_Track(FORM_TYPE.合并用料查询).BringToFront()
    End Sub

    ''' <summary>
    ''' 备份管理 is 16, the last slot the tracking array holds.
    ''' </summary>
    Private Sub 备份管理ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles 备份管理ToolStripMenuItem1.Click
        '新建一个备份管理界面
        If g_Form_Track(FORM_TYPE.备份管理) Is Nothing OrElse g_Form_Track(FORM_TYPE.备份管理).IsDisposed Then
            g_Form_Track(FORM_TYPE.备份管理) = New Form_备份管理
            g_Form_Track(FORM_TYPE.备份管理).Text = "Form" & FORM_TYPE.备份管理 & "-" & g_Form_Track(FORM_TYPE.备份管理).Text
        End If

        g_Form_Track(FORM_TYPE.备份管理).MdiParent = Me
        g_Form_Track(FORM_TYPE.备份管理).Show()
        g_Form_Track(FORM_TYPE.备份管理).BringToFront()
    End Sub
End Class
