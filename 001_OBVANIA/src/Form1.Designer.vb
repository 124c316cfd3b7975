<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.系统ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.注销ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.退出ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.料号管理ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.录入ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.查询ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.原料库存管理ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.录入ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.删除ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.查询ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.出入库记录ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.成品库存管理ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.录入ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.删除ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.查询ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.BOM管理ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BOMToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.合并备料查询ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.供应商管理ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.财务管理ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.录入ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.查询ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsmi_录入_销售部 = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmi_查询_销售部 = New System.Windows.Forms.ToolStripMenuItem()
        Me.用户管理ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.系统记录ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.关于ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.备份管理ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        'MenuStrip1
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.系统ToolStripMenuItem, Me.料号管理ToolStripMenuItem, Me.原料库存管理ToolStripMenuItem, Me.成品库存管理ToolStripMenuItem, Me.BOM管理ToolStripMenuItem, Me.供应商管理ToolStripMenuItem, Me.财务管理ToolStripMenuItem, Me.用户管理ToolStripMenuItem, Me.备份管理ToolStripMenuItem1, Me.系统记录ToolStripMenuItem, Me.关于ToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(956, 25)
        Me.MenuStrip1.TabIndex = 1
        Me.MenuStrip1.Text = "MenuStrip1"
        '系统ToolStripMenuItem
        Me.系统ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.注销ToolStripMenuItem, Me.退出ToolStripMenuItem})
        Me.系统ToolStripMenuItem.Name = "系统ToolStripMenuItem"
        Me.系统ToolStripMenuItem.Size = New System.Drawing.Size(59, 21)
        Me.系统ToolStripMenuItem.Text = "系统(&S)"
        '注销ToolStripMenuItem
        Me.注销ToolStripMenuItem.Name = "注销ToolStripMenuItem"
        Me.注销ToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.注销ToolStripMenuItem.Text = "注销(&L)"
        '退出ToolStripMenuItem
        Me.退出ToolStripMenuItem.Name = "退出ToolStripMenuItem"
        Me.退出ToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.退出ToolStripMenuItem.Text = "退出(&X)"
        '料号管理ToolStripMenuItem
        Me.料号管理ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.录入ToolStripMenuItem2, Me.查询ToolStripMenuItem3})
        Me.料号管理ToolStripMenuItem.Name = "料号管理ToolStripMenuItem"
        Me.料号管理ToolStripMenuItem.Size = New System.Drawing.Size(86, 21)
        Me.料号管理ToolStripMenuItem.Text = "料号管理(&N)"
        '录入ToolStripMenuItem2
        Me.录入ToolStripMenuItem2.Name = "录入ToolStripMenuItem2"
        Me.录入ToolStripMenuItem2.Size = New System.Drawing.Size(152, 22)
        Me.录入ToolStripMenuItem2.Text = "录入"
        '查询ToolStripMenuItem3
        Me.查询ToolStripMenuItem3.Name = "查询ToolStripMenuItem3"
        Me.查询ToolStripMenuItem3.Size = New System.Drawing.Size(152, 22)
        Me.查询ToolStripMenuItem3.Text = "查询"
        '原料库存管理ToolStripMenuItem
        Me.原料库存管理ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.录入ToolStripMenuItem, Me.删除ToolStripMenuItem, Me.查询ToolStripMenuItem, Me.出入库记录ToolStripMenuItem})
        Me.原料库存管理ToolStripMenuItem.Name = "原料库存管理ToolStripMenuItem"
        Me.原料库存管理ToolStripMenuItem.Size = New System.Drawing.Size(112, 21)
        Me.原料库存管理ToolStripMenuItem.Text = "原料库存管理(&M)"
        '录入ToolStripMenuItem
        Me.录入ToolStripMenuItem.Name = "录入ToolStripMenuItem"
        Me.录入ToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.录入ToolStripMenuItem.Text = "入库"
        '删除ToolStripMenuItem
        Me.删除ToolStripMenuItem.Name = "删除ToolStripMenuItem"
        Me.删除ToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.删除ToolStripMenuItem.Text = "出库"
        '查询ToolStripMenuItem
        Me.查询ToolStripMenuItem.Name = "查询ToolStripMenuItem"
        Me.查询ToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.查询ToolStripMenuItem.Text = "查询"
        '出入库记录ToolStripMenuItem
        Me.出入库记录ToolStripMenuItem.Name = "出入库记录ToolStripMenuItem"
        Me.出入库记录ToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.出入库记录ToolStripMenuItem.Text = "出/入库记录"
        '成品库存管理ToolStripMenuItem
        Me.成品库存管理ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.录入ToolStripMenuItem1, Me.删除ToolStripMenuItem1, Me.查询ToolStripMenuItem1})
        Me.成品库存管理ToolStripMenuItem.Enabled = False
        Me.成品库存管理ToolStripMenuItem.Name = "成品库存管理ToolStripMenuItem"
        Me.成品库存管理ToolStripMenuItem.Size = New System.Drawing.Size(107, 21)
        Me.成品库存管理ToolStripMenuItem.Text = "成品库存管理(&P)"
        '录入ToolStripMenuItem1
        Me.录入ToolStripMenuItem1.Name = "录入ToolStripMenuItem1"
        Me.录入ToolStripMenuItem1.Size = New System.Drawing.Size(152, 22)
        Me.录入ToolStripMenuItem1.Text = "入库"
        '删除ToolStripMenuItem1
        Me.删除ToolStripMenuItem1.Name = "删除ToolStripMenuItem1"
        Me.删除ToolStripMenuItem1.Size = New System.Drawing.Size(152, 22)
        Me.删除ToolStripMenuItem1.Text = "出库"
        '查询ToolStripMenuItem1
        Me.查询ToolStripMenuItem1.Name = "查询ToolStripMenuItem1"
        Me.查询ToolStripMenuItem1.Size = New System.Drawing.Size(152, 22)
        Me.查询ToolStripMenuItem1.Text = "查询"
        'BOM管理ToolStripMenuItem
        Me.BOM管理ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BOMToolStripMenuItem, Me.合并备料查询ToolStripMenuItem})
        Me.BOM管理ToolStripMenuItem.Name = "BOM管理ToolStripMenuItem"
        Me.BOM管理ToolStripMenuItem.Size = New System.Drawing.Size(90, 21)
        Me.BOM管理ToolStripMenuItem.Text = "BOM管理(&B)"
        'BOMToolStripMenuItem
        Me.BOMToolStripMenuItem.Name = "BOMToolStripMenuItem"
        Me.BOMToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.BOMToolStripMenuItem.Text = "BOM管理"
        '合并备料查询ToolStripMenuItem
        Me.合并备料查询ToolStripMenuItem.Name = "合并备料查询ToolStripMenuItem"
        Me.合并备料查询ToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.合并备料查询ToolStripMenuItem.Text = "合并备料查询"
        '供应商管理ToolStripMenuItem
        Me.供应商管理ToolStripMenuItem.Name = "供应商管理ToolStripMenuItem"
        Me.供应商管理ToolStripMenuItem.Size = New System.Drawing.Size(97, 21)
        Me.供应商管理ToolStripMenuItem.Text = "供应商管理(&G)"
        '财务管理ToolStripMenuItem
        Me.财务管理ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.录入ToolStripMenuItem3, Me.查询ToolStripMenuItem2, Me.ToolStripSeparator1, Me.tsmi_录入_销售部, Me.tsmi_查询_销售部})
        Me.财务管理ToolStripMenuItem.Name = "财务管理ToolStripMenuItem"
        Me.财务管理ToolStripMenuItem.Size = New System.Drawing.Size(82, 21)
        Me.财务管理ToolStripMenuItem.Text = "财务管理(&F)"
        '录入ToolStripMenuItem3
        Me.录入ToolStripMenuItem3.Name = "录入ToolStripMenuItem3"
        Me.录入ToolStripMenuItem3.Size = New System.Drawing.Size(160, 22)
        Me.录入ToolStripMenuItem3.Text = "录入（开发部）"
        '查询ToolStripMenuItem2
        Me.查询ToolStripMenuItem2.Name = "查询ToolStripMenuItem2"
        Me.查询ToolStripMenuItem2.Size = New System.Drawing.Size(160, 22)
        Me.查询ToolStripMenuItem2.Text = "查询（开发部）"
        'ToolStripSeparator1
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(157, 6)
        'tsmi_录入_销售部
        Me.tsmi_录入_销售部.Name = "tsmi_录入_销售部"
        Me.tsmi_录入_销售部.Size = New System.Drawing.Size(160, 22)
        Me.tsmi_录入_销售部.Text = "录入（销售部）"
        'tsmi_查询_销售部
        Me.tsmi_查询_销售部.Name = "tsmi_查询_销售部"
        Me.tsmi_查询_销售部.Size = New System.Drawing.Size(160, 22)
        Me.tsmi_查询_销售部.Text = "查询（销售部）"
        '用户管理ToolStripMenuItem
        Me.用户管理ToolStripMenuItem.Name = "用户管理ToolStripMenuItem"
        Me.用户管理ToolStripMenuItem.Size = New System.Drawing.Size(85, 21)
        Me.用户管理ToolStripMenuItem.Text = "用户管理(&U)"
        '系统记录ToolStripMenuItem
        Me.系统记录ToolStripMenuItem.Name = "系统记录ToolStripMenuItem"
        Me.系统记录ToolStripMenuItem.Size = New System.Drawing.Size(82, 21)
        Me.系统记录ToolStripMenuItem.Text = "系统记录(&L)"
        '关于ToolStripMenuItem
        Me.关于ToolStripMenuItem.Name = "关于ToolStripMenuItem"
        Me.关于ToolStripMenuItem.Size = New System.Drawing.Size(61, 21)
        Me.关于ToolStripMenuItem.Text = "关于(&H)"
        'StatusStrip1
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 493)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(956, 22)
        Me.StatusStrip1.TabIndex = 2
        Me.StatusStrip1.Text = "StatusStrip1"
        'ToolStrip1
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 25)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(956, 25)
        Me.ToolStrip1.TabIndex = 3
        Me.ToolStrip1.Text = "ToolStrip1"
        '备份管理ToolStripMenuItem1
        Me.备份管理ToolStripMenuItem1.Name = "备份管理ToolStripMenuItem1"
        Me.备份管理ToolStripMenuItem1.Size = New System.Drawing.Size(68, 21)
        Me.备份管理ToolStripMenuItem1.Text = "备份管理"
        'Form1
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(956, 515)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.IsMdiContainer = True
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "Form1"
        Me.Text = "Q&R Data Manage System"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents MenuStrip1 As MenuStrip
    Friend WithEvents StatusStrip1 As StatusStrip
    Friend WithEvents 系统ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 注销ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 退出ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 料号管理ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 原料库存管理ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 成品库存管理ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents BOM管理ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 供应商管理ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 用户管理ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 系统记录ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStrip1 As ToolStrip
    Friend WithEvents 关于ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 录入ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 删除ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 查询ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 录入ToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents 删除ToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents 查询ToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents 录入ToolStripMenuItem2 As ToolStripMenuItem
    Friend WithEvents 查询ToolStripMenuItem3 As ToolStripMenuItem
    Friend WithEvents 出入库记录ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 财务管理ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 录入ToolStripMenuItem3 As ToolStripMenuItem
    Friend WithEvents 查询ToolStripMenuItem2 As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents tsmi_录入_销售部 As ToolStripMenuItem
    Friend WithEvents tsmi_查询_销售部 As ToolStripMenuItem
    Friend WithEvents BOMToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 合并备料查询ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 备份管理ToolStripMenuItem1 As ToolStripMenuItem
End Class
