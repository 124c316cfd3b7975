' Main MDI window of the materials, BOM, finance and backup tool. On load it stamps the build and
' user into the title, registers itself in mdl_Common and turns the user's rights into two things:
' the shared AccessRight of each data class and the enabled state of each menu item. Each menu
' handler then opens one child window in a slot of g_Form_Track keyed by FORM_TYPE. It reuses that
' window while it is still alive, so each kind of child has at most one instance. Logout and exit
' both close the form and differ only in the QuitReson they leave behind.
Imports System.Data.SqlClient
Public Class Form1

    ''' <summary>
    ''' Each value is the index of a child window's slot in g_Form_Track, and CStr of it becomes the
    ''' "FormN-" title prefix. For example, 用户管理 = 9 gives "Form9-".
    ''' </summary>
    Enum FORM_TYPE
        none = 0
        料号管理 = 1
        料号查询 = 2
        物料入库 = 3
        物料出库 = 4
        物料查询 = 5
        物料入出库记录 = 6
        BOM管理 = 7
        供应商管理 = 8
        用户管理 = 9
        系统记录 = 10
        财务明细录入_开发 = 11
        财务明细查询_开发 = 12
        财务明细录入_销售 = 13
        财务明细查询_销售 = 14
        合并用料查询 = 15
        备份管理 = 16
        ''' <summary>
        ''' Sizes the tracking array rather than naming a window, so a new window type must take a
        ''' value below it and max must grow with it.
        ''' </summary>
        max = 17
    End Enum


    'FORM_TYPE用于标记所有子窗口类型

    Dim g_Form_Track(FORM_TYPE.max - 1) As Form
    ''' <summary>
    ''' Created with the form and not referenced again in this class.
    ''' </summary>
    Private m_AccountManage As New CAccountManage

    ''' <summary>
    ''' Starts empty, and nothing in this class assigns it, so GetLastError returns "" here.
    ''' </summary>
    Private m_LastError As String = ""

    Private Function GetLastError() As String
        Return m_LastError
    End Function

    ''' <summary>
    ''' Must run before any child window is opened, because the data classes read their rights from
    ''' the shared AccessRight fields set below. The menu Enabled states set here are the only gate
    ''' for several handlers.
    ''' </summary>
    Private Sub SetAccessState()
        ' Whatever the login granted, store and store-location rights always gain the READ bit.
        ' This must happen before they are copied into CStore and CStoreLocation, or those classes
        ' would miss it.
        Current_Rights(USER_RIGHTS_INDEX.STORE_ON) = Current_Rights(USER_RIGHTS_INDEX.STORE_ON) Or RIGHTS.READ
        Current_Rights(USER_RIGHTS_INDEX.STORE_LOCATION) = Current_Rights(USER_RIGHTS_INDEX.STORE_LOCATION) Or RIGHTS.READ

        ' Assigned through the type name, so each is a shared field. Every instance of these
        ' classes sees the same rights until this method runs again.
        CAccountManage.AccessRight = Current_Rights(USER_RIGHTS_INDEX.ACCOUNT)
        CBOM.AccessRight = Current_Rights(USER_RIGHTS_INDEX.BOM)
        CLogManage.AccessRight = Current_Rights(USER_RIGHTS_INDEX.LOG)
        CMaterialInOut.AccessRight = Current_Rights(USER_RIGHTS_INDEX.MaterialInOut)
        CPartNumber.AccessRight = Current_Rights(USER_RIGHTS_INDEX.PartNumber)
        CProductsManage.AccessRight = Current_Rights(USER_RIGHTS_INDEX.Products)
        CStore.AccessRight = Current_Rights(USER_RIGHTS_INDEX.STORE_ON)
        CStoreLocation.AccessRight = Current_Rights(USER_RIGHTS_INDEX.STORE_LOCATION)
        CSupplier.AccessRight = Current_Rights(USER_RIGHTS_INDEX.SUPPLIER)

        料号管理ToolStripMenuItem.Enabled = CBool(Current_Rights(USER_RIGHTS_INDEX.PartNumber))
        查询ToolStripMenuItem3.Enabled = CBool(Current_Rights(USER_RIGHTS_INDEX.PartNumber) And RIGHTS.READ)
        录入ToolStripMenuItem2.Enabled = CBool(Current_Rights(USER_RIGHTS_INDEX.PartNumber) And RIGHTS.WRITE)

        原料库存管理ToolStripMenuItem.Enabled = CBool(Current_Rights(USER_RIGHTS_INDEX.MaterialInOut)) And 料号管理ToolStripMenuItem.Enabled
        录入ToolStripMenuItem.Enabled = CBool(Current_Rights(USER_RIGHTS_INDEX.MaterialInOut) And RIGHTS.WRITE) And 查询ToolStripMenuItem3.Enabled
        删除ToolStripMenuItem.Enabled = CBool(Current_Rights(USER_RIGHTS_INDEX.MaterialInOut) And RIGHTS.WRITE) And 查询ToolStripMenuItem3.Enabled
        查询ToolStripMenuItem.Enabled = CBool(Current_Rights(USER_RIGHTS_INDEX.MaterialInOut) And RIGHTS.READ) And 查询ToolStripMenuItem3.Enabled

        供应商管理ToolStripMenuItem.Enabled = CBool(Current_Rights(USER_RIGHTS_INDEX.SUPPLIER) And RIGHTS.WRITE)

        用户管理ToolStripMenuItem.Enabled = CBool(Current_Rights(USER_RIGHTS_INDEX.ACCOUNT) And RIGHTS.WRITE)
        系统记录ToolStripMenuItem.Enabled = CBool(Current_Rights(USER_RIGHTS_INDEX.LOG) And RIGHTS.READ)


        'business finance
        财务管理ToolStripMenuItem.Enabled = CBool(Current_Rights(USER_RIGHTS_INDEX.FINANCIAL_开发))
        录入ToolStripMenuItem3.Enabled = CBool(Current_Rights(USER_RIGHTS_INDEX.FINANCIAL_开发) And RIGHTS.WRITE)
        查询ToolStripMenuItem2.Enabled = CBool(Current_Rights(USER_RIGHTS_INDEX.FINANCIAL_开发) And RIGHTS.READ)
        ' The sales entry item is gated on the same FINANCIAL_开发 right as the development entries
        ' above.
        tsmi_录入_销售部.Enabled = CBool(Current_Rights(USER_RIGHTS_INDEX.FINANCIAL_开发) And RIGHTS.WRITE)
    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The title becomes the designer text plus the build version and the user, as in "DALNOTIA
        ' Data Manage System (Build:x.x.x.x) 用户:name".
        Me.Text = Me.Text & " (Build:" & My.Application.Info.Version.ToString & ")" & " 用户:" & Current_UserName
        ' Published before SetAccessState so code elsewhere can reach this window through
        ' mdl_Common.
        mdl_Common.MainForm = Me
        SetAccessState()
    End Sub

    Private Sub 关于ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 关于ToolStripMenuItem.Click
        ' Modal, and a fresh box on every click, so nothing is kept between openings.
        Dim aboutBox As New AboutBox1
        aboutBox.ShowDialog()
    End Sub

    Private Sub 用户管理ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 用户管理ToolStripMenuItem.Click
        ' A child closed after a plain Show is disposed, not set to Nothing, so both checks are
        ' needed. A disposed form cannot be shown again and must be replaced.
        If ((g_Form_Track(FORM_TYPE.用户管理) Is Nothing) OrElse
            g_Form_Track(FORM_TYPE.用户管理).IsDisposed = True) Then
            g_Form_Track(FORM_TYPE.用户管理) = New form_UserManage
            ' The prefix is added only when the window is created, so reopening a live window does
            ' not stack "Form9-" twice.
            g_Form_Track(FORM_TYPE.用户管理).Text = "Form" & CStr(FORM_TYPE.用户管理) & "-" & g_Form_Track(FORM_TYPE.用户管理).Text
        End If

        ' Set on every open and not only on creation; the window then becomes an MDI child of this
        ' form.
        g_Form_Track(FORM_TYPE.用户管理).MdiParent = Me
        g_Form_Track(FORM_TYPE.用户管理).Show()
        ' Show alone on an already visible child may leave it behind the others, so it is raised
        ' explicitly.
        g_Form_Track(FORM_TYPE.用户管理).BringToFront()
    End Sub

    Private Sub 新建ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub


    ''' <summary>
    ''' Defaults to close, so closing the window any other way than the two menu items below also
    ''' reports close.
    ''' </summary>
    Public QuitReson As QUIT_RESON = QUIT_RESON.close

    Private Sub 注销ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 注销ToolStripMenuItem.Click
        ' Set before Close, so the value is already in place while the form closes.
        QuitReson = QUIT_RESON.logout
        Me.Close()
    End Sub

    Private Sub 退出ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 退出ToolStripMenuItem.Click
        QuitReson = QUIT_RESON.close
        Me.Close()
    End Sub

    Private Sub 系统记录ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 系统记录ToolStripMenuItem.Click
        ' The rights are checked again here, independently of the menu item's Enabled state.
        Dim res As Boolean = Not CBool(Current_Rights(USER_RIGHTS_INDEX.LOG) And RIGHTS.READ)
        If (res = True) Then
            MsgBox("权限不足，请联系管理员!")
            Return
        End If

        ' Same single-instance rule as the user window, in slot 10, titled "Form10-...".
        res = (g_Form_Track(FORM_TYPE.系统记录) Is Nothing) OrElse
            g_Form_Track(FORM_TYPE.系统记录).IsDisposed = True
        If (res = True) Then
            g_Form_Track(FORM_TYPE.系统记录) = New Form_SysLog()
            g_Form_Track(FORM_TYPE.系统记录).Text = "Form" & CStr(FORM_TYPE.系统记录) & "-" & g_Form_Track(FORM_TYPE.系统记录).Text
        End If

        g_Form_Track(FORM_TYPE.系统记录).MdiParent = Me
        g_Form_Track(FORM_TYPE.系统记录).Show()
        g_Form_Track(FORM_TYPE.系统记录).BringToFront()

    End Sub

    ''' <summary>
    ''' Returns False and leaves both ByRef arguments untouched when the dialog is not confirmed
    ''' with OK. On OK it fills the store name from the combo text and the position table name from
    ''' m_SelPosName.
    ''' </summary>
    Private Function StoreSelect(ByRef storeName As String, ByRef 库位表名 As String) As Boolean
        Dim storeDialog As New dlg_StoreSelect

        If (dlg_StoreSelect.ShowDialog() <> Windows.Forms.DialogResult.OK) Then
            Return False
        End If

        ' Read after ShowDialog has returned, from the dlg_StoreSelect instance that was shown.
        storeName = dlg_StoreSelect.combo_Store.Text
        库位表名 = dlg_StoreSelect.m_SelPosName

        Return True
    End Function

    Private Sub 录入ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 录入ToolStripMenuItem.Click
        Dim res As Boolean
        ' Both stock-in and stock-out need the WRITE bit of MaterialInOut, matching the menu
        ' gating in SetAccessState.
        res = Not CBool(Current_Rights(USER_RIGHTS_INDEX.MaterialInOut) And RIGHTS.WRITE)
        If (res = True) Then
            MsgBox("权限不足，请联系管理员!")
            Return
        End If

        Dim 库位 As String = ""
        Dim 库名 As String = ""

        ' Stock-in and stock-out use the same form class in different slots (3 and 4), so both can
        ' be open at once.
        res = (g_Form_Track(FORM_TYPE.物料入库) Is Nothing) OrElse
              g_Form_Track(FORM_TYPE.物料入库).IsDisposed = True
        If (res = True) Then
            g_Form_Track(FORM_TYPE.物料入库) = New form_Material
        End If

        ' Set on every open, not only on creation, so the reused window is always in inbound mode.
        CType(g_Form_Track(FORM_TYPE.物料入库), form_Material).OutStore = False

        ' The title is reset to plain text before the prefix is added, because this runs on every
        ' open. A second open gives "Form3-物料入库", not "Form3-Form3-物料入库".
        g_Form_Track(FORM_TYPE.物料入库).Text = "物料入库"
        g_Form_Track(FORM_TYPE.物料入库).Text = "Form" & CStr(FORM_TYPE.物料入库) & "-" & g_Form_Track(FORM_TYPE.物料入库).Text
        g_Form_Track(FORM_TYPE.物料入库).MdiParent = Me
        g_Form_Track(FORM_TYPE.物料入库).Show()
        g_Form_Track(FORM_TYPE.物料入库).BringToFront()

    End Sub

    Private Sub 删除ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 删除ToolStripMenuItem.Click
        Dim res As Boolean
        res = Not CBool(Current_Rights(USER_RIGHTS_INDEX.MaterialInOut) And RIGHTS.WRITE)
        If (res = True) Then
            MsgBox("权限不足，请联系管理员!")
            Return
        End If

        Dim 库位 As String = ""
        Dim 库名 As String = ""

        res = (g_Form_Track(FORM_TYPE.物料出库) Is Nothing) OrElse
            g_Form_Track(FORM_TYPE.物料出库).IsDisposed = True
        If (res = True) Then
            g_Form_Track(FORM_TYPE.物料出库) = New form_Material
        End If

        ' Same window class as stock-in, switched to outbound mode. It is again reset each time
        ' before showing.
        CType(g_Form_Track(FORM_TYPE.物料出库), form_Material).OutStore = True
        g_Form_Track(FORM_TYPE.物料出库).Text = "物料出库"
        ' Reset-then-prefix as for stock-in, giving "Form4-物料出库" however often it is opened.
        g_Form_Track(FORM_TYPE.物料出库).Text = "Form" & CStr(FORM_TYPE.物料出库) & "-" & g_Form_Track(FORM_TYPE.物料出库).Text
        g_Form_Track(FORM_TYPE.物料出库).MdiParent = Me
        g_Form_Track(FORM_TYPE.物料出库).Show()
        g_Form_Track(FORM_TYPE.物料出库).BringToFront()

    End Sub

    Private Sub 供应商管理ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 供应商管理ToolStripMenuItem.Click
        ' Slot 8, titled "Form8-..."; the handler itself does no rights check.
        If ((g_Form_Track(FORM_TYPE.供应商管理) Is Nothing) OrElse
           g_Form_Track(FORM_TYPE.供应商管理).IsDisposed = True) Then
            g_Form_Track(FORM_TYPE.供应商管理) = New form_SupplierManage
            g_Form_Track(FORM_TYPE.供应商管理).Text = "Form" & CStr(FORM_TYPE.供应商管理) & "-" & g_Form_Track(FORM_TYPE.供应商管理).Text
        End If

        g_Form_Track(FORM_TYPE.供应商管理).MdiParent = Me
        g_Form_Track(FORM_TYPE.供应商管理).Show()
        g_Form_Track(FORM_TYPE.供应商管理).BringToFront()
    End Sub
    Private Sub 查询ToolStripMenuItem3_Click(sender As Object, e As EventArgs) Handles 查询ToolStripMenuItem3.Click
        ' Part-number query in slot 2; the menu item is enabled by the PartNumber READ bit.
        If ((g_Form_Track(FORM_TYPE.料号查询) Is Nothing) OrElse
          g_Form_Track(FORM_TYPE.料号查询).IsDisposed = True) Then
            g_Form_Track(FORM_TYPE.料号查询) = New form_QuerySim
            g_Form_Track(FORM_TYPE.料号查询).Text = "Form" & CStr(FORM_TYPE.料号查询) & "-" & g_Form_Track(FORM_TYPE.料号查询).Text
        End If

        g_Form_Track(FORM_TYPE.料号查询).MdiParent = Me
        g_Form_Track(FORM_TYPE.料号查询).Show()
        g_Form_Track(FORM_TYPE.料号查询).BringToFront()
    End Sub
    Private Sub 录入ToolStripMenuItem2_Click(sender As Object, e As EventArgs) Handles 录入ToolStripMenuItem2.Click
        ' Part-number entry in slot 1; the menu item needs the PartNumber WRITE bit.
        If ((g_Form_Track(FORM_TYPE.料号管理) Is Nothing) OrElse
            g_Form_Track(FORM_TYPE.料号管理).IsDisposed = True) Then
            g_Form_Track(FORM_TYPE.料号管理) = New form_PartNumber
            g_Form_Track(FORM_TYPE.料号管理).Text = "Form" & CStr(FORM_TYPE.料号管理) & "-" & g_Form_Track(FORM_TYPE.料号管理).Text
        End If

        g_Form_Track(FORM_TYPE.料号管理).MdiParent = Me
        g_Form_Track(FORM_TYPE.料号管理).Show()
        g_Form_Track(FORM_TYPE.料号管理).BringToFront()
    End Sub

    Private Sub 查询ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 查询ToolStripMenuItem.Click
        ' Stock query in slot 5, titled "Form5-...".
        If ((g_Form_Track(FORM_TYPE.物料查询) Is Nothing) OrElse
         g_Form_Track(FORM_TYPE.物料查询).IsDisposed = True) Then
            g_Form_Track(FORM_TYPE.物料查询) = New Form_QueryStorage
            g_Form_Track(FORM_TYPE.物料查询).Text = "Form" & CStr(FORM_TYPE.物料查询) & "-" & g_Form_Track(FORM_TYPE.物料查询).Text
        End If

        g_Form_Track(FORM_TYPE.物料查询).MdiParent = Me
        g_Form_Track(FORM_TYPE.物料查询).Show()
        g_Form_Track(FORM_TYPE.物料查询).BringToFront()
    End Sub

    Private Sub 出入库记录ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 出入库记录ToolStripMenuItem.Click
        ' Stock in/out history in slot 6, titled "Form6-...".
        If ((g_Form_Track(FORM_TYPE.物料入出库记录) Is Nothing) OrElse
           g_Form_Track(FORM_TYPE.物料入出库记录).IsDisposed = True) Then
            g_Form_Track(FORM_TYPE.物料入出库记录) = New Form_QueryStorageRecord
            g_Form_Track(FORM_TYPE.物料入出库记录).Text = "Form" & CStr(FORM_TYPE.物料入出库记录) & "-" & g_Form_Track(FORM_TYPE.物料入出库记录).Text
        End If

        g_Form_Track(FORM_TYPE.物料入出库记录).MdiParent = Me
        g_Form_Track(FORM_TYPE.物料入出库记录).Show()
        g_Form_Track(FORM_TYPE.物料入出库记录).BringToFront()
    End Sub

    Private Sub BOM管理ToolStripMenuItem_Click(sender As Object, e As EventArgs)
    End Sub

    Private Sub 录入ToolStripMenuItem3_Click(sender As Object, e As EventArgs) Handles 录入ToolStripMenuItem3.Click
        ' Development finance entry in slot 11, titled "Form11-...".
        If ((g_Form_Track(FORM_TYPE.财务明细录入_开发) Is Nothing) OrElse
           g_Form_Track(FORM_TYPE.财务明细录入_开发).IsDisposed = True) Then
            g_Form_Track(FORM_TYPE.财务明细录入_开发) = New Form_FinancialRecords_Development
            g_Form_Track(FORM_TYPE.财务明细录入_开发).Text = "Form" & CStr(FORM_TYPE.财务明细录入_开发) & "-" & g_Form_Track(FORM_TYPE.财务明细录入_开发).Text
        End If

        g_Form_Track(FORM_TYPE.财务明细录入_开发).MdiParent = Me
        g_Form_Track(FORM_TYPE.财务明细录入_开发).Show()
        g_Form_Track(FORM_TYPE.财务明细录入_开发).BringToFront()
    End Sub

    Private Sub 查询ToolStripMenuItem2_Click(sender As Object, e As EventArgs) Handles 查询ToolStripMenuItem2.Click
        ' Development finance query in slot 12, titled "Form12-...".
        If ((g_Form_Track(FORM_TYPE.财务明细查询_开发) Is Nothing) OrElse
          g_Form_Track(FORM_TYPE.财务明细查询_开发).IsDisposed = True) Then
            g_Form_Track(FORM_TYPE.财务明细查询_开发) = New Form_FinancialQuery_Development
            g_Form_Track(FORM_TYPE.财务明细查询_开发).Text = "Form" & CStr(FORM_TYPE.财务明细查询_开发) & "-" & g_Form_Track(FORM_TYPE.财务明细查询_开发).Text
        End If

        g_Form_Track(FORM_TYPE.财务明细查询_开发).MdiParent = Me
        g_Form_Track(FORM_TYPE.财务明细查询_开发).Show()
        g_Form_Track(FORM_TYPE.财务明细查询_开发).BringToFront()
    End Sub

    Private Sub tsmi_录入_销售部_Click(sender As Object, e As EventArgs) Handles tsmi_录入_销售部.Click
        ' Sales finance entry in slot 13, titled "Form13-...".
        If ((g_Form_Track(FORM_TYPE.财务明细录入_销售) Is Nothing) OrElse
          g_Form_Track(FORM_TYPE.财务明细录入_销售).IsDisposed = True) Then
            g_Form_Track(FORM_TYPE.财务明细录入_销售) = New Form_FinancialRecords_Sales
            g_Form_Track(FORM_TYPE.财务明细录入_销售).Text = "Form" & CStr(FORM_TYPE.财务明细录入_销售) & "-" & g_Form_Track(FORM_TYPE.财务明细录入_销售).Text
        End If

        g_Form_Track(FORM_TYPE.财务明细录入_销售).MdiParent = Me
        g_Form_Track(FORM_TYPE.财务明细录入_销售).Show()
        g_Form_Track(FORM_TYPE.财务明细录入_销售).BringToFront()
    End Sub

    Private Sub tsmi_查询_销售部_Click(sender As Object, e As EventArgs) Handles tsmi_查询_销售部.Click
        ' Sales finance query in slot 14. Its menu item is not touched in SetAccessState, so it
        ' keeps its designer Enabled state.
        If ((g_Form_Track(FORM_TYPE.财务明细查询_销售) Is Nothing) OrElse
           g_Form_Track(FORM_TYPE.财务明细查询_销售).IsDisposed = True) Then
            g_Form_Track(FORM_TYPE.财务明细查询_销售) = New Form_FinancialQuery_Sales
            g_Form_Track(FORM_TYPE.财务明细查询_销售).Text = "Form" & CStr(FORM_TYPE.财务明细查询_销售) & "-" & g_Form_Track(FORM_TYPE.财务明细查询_销售).Text
        End If

        g_Form_Track(FORM_TYPE.财务明细查询_销售).MdiParent = Me
        g_Form_Track(FORM_TYPE.财务明细查询_销售).Show()
        g_Form_Track(FORM_TYPE.财务明细查询_销售).BringToFront()
    End Sub

    Private Sub BOMToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles BOMToolStripMenuItem.Click
        ' BOM management in slot 7, titled "Form7-...".
        If ((g_Form_Track(FORM_TYPE.BOM管理) Is Nothing) OrElse
           g_Form_Track(FORM_TYPE.BOM管理).IsDisposed = True) Then
            g_Form_Track(FORM_TYPE.BOM管理) = New form_BomManage
            g_Form_Track(FORM_TYPE.BOM管理).Text = "Form" & CStr(FORM_TYPE.BOM管理) & "-" & g_Form_Track(FORM_TYPE.BOM管理).Text
        End If

        g_Form_Track(FORM_TYPE.BOM管理).MdiParent = Me
        g_Form_Track(FORM_TYPE.BOM管理).Show()
        g_Form_Track(FORM_TYPE.BOM管理).BringToFront()
    End Sub

    Private Sub 合并备料查询ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 合并备料查询ToolStripMenuItem.Click
        ' The menu says 合并备料 but the slot is 合并用料查询 = 15, so the title prefix is "Form15-".
        If ((g_Form_Track(FORM_TYPE.合并用料查询) Is Nothing) OrElse
           g_Form_Track(FORM_TYPE.合并用料查询).IsDisposed = True) Then
            g_Form_Track(FORM_TYPE.合并用料查询) = New Form_合并备料查询
            g_Form_Track(FORM_TYPE.合并用料查询).Text = "Form" & CStr(FORM_TYPE.合并用料查询) & "-" & g_Form_Track(FORM_TYPE.合并用料查询).Text
        End If

        g_Form_Track(FORM_TYPE.合并用料查询).MdiParent = Me
        g_Form_Track(FORM_TYPE.合并用料查询).Show()
        g_Form_Track(FORM_TYPE.合并用料查询).BringToFront()
    End Sub

    Private Sub 备份管理ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles 备份管理ToolStripMenuItem1.Click
        ' Backup management takes slot 16, the last index the array holds (max - 1).
        If ((g_Form_Track(FORM_TYPE.备份管理) Is Nothing) OrElse
           g_Form_Track(FORM_TYPE.备份管理).IsDisposed = True) Then
            g_Form_Track(FORM_TYPE.备份管理) = New Form_备份管理
            g_Form_Track(FORM_TYPE.备份管理).Text = "Form" & CStr(FORM_TYPE.备份管理) & "-" & g_Form_Track(FORM_TYPE.备份管理).Text
        End If

        g_Form_Track(FORM_TYPE.备份管理).MdiParent = Me
        g_Form_Track(FORM_TYPE.备份管理).Show()
        g_Form_Track(FORM_TYPE.备份管理).BringToFront()
    End Sub
End Class
