<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class form_BomManage
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(form_BomManage))
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.bt_Export = New System.Windows.Forms.Button()
        Me.chk_ShowPnImage = New System.Windows.Forms.CheckBox()
        Me.chk_ShowPnInfo = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblBomPath = New System.Windows.Forms.Label()
        Me.btOpenBack = New System.Windows.Forms.Button()
        Me.btOpenNext = New System.Windows.Forms.Button()
        Me.btUpdate = New System.Windows.Forms.Button()
        Me.btDeleteRow = New System.Windows.Forms.Button()
        Me.btInsertRow = New System.Windows.Forms.Button()
        Me.Grid1 = New FlexCell.Grid()
        Me.btDelete = New System.Windows.Forms.Button()
        Me.btSave = New System.Windows.Forms.Button()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.tbBomPN = New System.Windows.Forms.TextBox()
        Me.btQueryBom = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lbl_CurrentPN = New System.Windows.Forms.Label()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(6, 30)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(991, 522)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.bt_Export)
        Me.TabPage1.Controls.Add(Me.chk_ShowPnImage)
        Me.TabPage1.Controls.Add(Me.chk_ShowPnInfo)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.lblBomPath)
        Me.TabPage1.Controls.Add(Me.btOpenBack)
        Me.TabPage1.Controls.Add(Me.btOpenNext)
        Me.TabPage1.Controls.Add(Me.btUpdate)
        Me.TabPage1.Controls.Add(Me.btDeleteRow)
        Me.TabPage1.Controls.Add(Me.btInsertRow)
        Me.TabPage1.Controls.Add(Me.Grid1)
        Me.TabPage1.Controls.Add(Me.btDelete)
        Me.TabPage1.Controls.Add(Me.btSave)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(983, 496)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "料表明细"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'bt_Export
        '
        Me.bt_Export.Location = New System.Drawing.Point(9, 448)
        Me.bt_Export.Name = "bt_Export"
        Me.bt_Export.Size = New System.Drawing.Size(90, 23)
        Me.bt_Export.TabIndex = 14
        Me.bt_Export.Text = "另存为Excel表格"
        Me.bt_Export.UseVisualStyleBackColor = True
        '
        'chk_ShowPnImage
        '
        Me.chk_ShowPnImage.AutoSize = True
        Me.chk_ShowPnImage.Checked = My.MySettings.Default.CHK_SHOWPNIMAGE
        Me.chk_ShowPnImage.DataBindings.Add(New System.Windows.Forms.Binding("Checked", My.MySettings.Default, "CHK_SHOWPNIMAGE", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.chk_ShowPnImage.Location = New System.Drawing.Point(9, 266)
        Me.chk_ShowPnImage.Name = "chk_ShowPnImage"
        Me.chk_ShowPnImage.Size = New System.Drawing.Size(96, 16)
        Me.chk_ShowPnImage.TabIndex = 13
        Me.chk_ShowPnImage.Text = "显示图片信息"
        Me.chk_ShowPnImage.UseVisualStyleBackColor = True
        '
        'chk_ShowPnInfo
        '
        Me.chk_ShowPnInfo.AutoSize = True
        Me.chk_ShowPnInfo.Checked = My.MySettings.Default.CHK_SHOWPNINFO
        Me.chk_ShowPnInfo.DataBindings.Add(New System.Windows.Forms.Binding("Checked", My.MySettings.Default, "CHK_SHOWPNINFO", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.chk_ShowPnInfo.Location = New System.Drawing.Point(9, 244)
        Me.chk_ShowPnInfo.Name = "chk_ShowPnInfo"
        Me.chk_ShowPnInfo.Size = New System.Drawing.Size(96, 16)
        Me.chk_ShowPnInfo.TabIndex = 13
        Me.chk_ShowPnInfo.Text = "显示料号信息"
        Me.chk_ShowPnInfo.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("宋体", 12.0!)
        Me.Label2.ForeColor = System.Drawing.Color.DarkCyan
        Me.Label2.Location = New System.Drawing.Point(6, 12)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(112, 16)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = "料表层级路径:"
        '
        'lblBomPath
        '
        Me.lblBomPath.AutoSize = True
        Me.lblBomPath.Font = New System.Drawing.Font("宋体", 12.0!)
        Me.lblBomPath.ForeColor = System.Drawing.Color.DarkCyan
        Me.lblBomPath.Location = New System.Drawing.Point(115, 12)
        Me.lblBomPath.Name = "lblBomPath"
        Me.lblBomPath.Size = New System.Drawing.Size(96, 16)
        Me.lblBomPath.TabIndex = 11
        Me.lblBomPath.Text = "B-002\B-001"
        '
        'btOpenBack
        '
        Me.btOpenBack.Location = New System.Drawing.Point(9, 167)
        Me.btOpenBack.Name = "btOpenBack"
        Me.btOpenBack.Size = New System.Drawing.Size(91, 23)
        Me.btOpenBack.TabIndex = 10
        Me.btOpenBack.Text = "返回上一级"
        Me.btOpenBack.UseVisualStyleBackColor = True
        '
        'btOpenNext
        '
        Me.btOpenNext.Location = New System.Drawing.Point(9, 196)
        Me.btOpenNext.Name = "btOpenNext"
        Me.btOpenNext.Size = New System.Drawing.Size(91, 23)
        Me.btOpenNext.TabIndex = 9
        Me.btOpenNext.Text = "进入下一级"
        Me.btOpenNext.UseVisualStyleBackColor = True
        '
        'btUpdate
        '
        Me.btUpdate.Location = New System.Drawing.Point(8, 114)
        Me.btUpdate.Name = "btUpdate"
        Me.btUpdate.Size = New System.Drawing.Size(91, 23)
        Me.btUpdate.TabIndex = 8
        Me.btUpdate.Text = "更新信息"
        Me.btUpdate.UseVisualStyleBackColor = True
        '
        'btDeleteRow
        '
        Me.btDeleteRow.Location = New System.Drawing.Point(8, 69)
        Me.btDeleteRow.Name = "btDeleteRow"
        Me.btDeleteRow.Size = New System.Drawing.Size(92, 23)
        Me.btDeleteRow.TabIndex = 7
        Me.btDeleteRow.Text = "删除行"
        Me.btDeleteRow.UseVisualStyleBackColor = True
        '
        'btInsertRow
        '
        Me.btInsertRow.Location = New System.Drawing.Point(8, 40)
        Me.btInsertRow.Name = "btInsertRow"
        Me.btInsertRow.Size = New System.Drawing.Size(92, 23)
        Me.btInsertRow.TabIndex = 7
        Me.btInsertRow.Text = "插入行"
        Me.btInsertRow.UseVisualStyleBackColor = True
        '
        'Grid1
        '
        Me.Grid1.AllowUserSort = True
        Me.Grid1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Grid1.CheckedImage = CType(resources.GetObject("Grid1.CheckedImage"), System.Drawing.Bitmap)
        Me.Grid1.Cols = 7
        Me.Grid1.DefaultFont = New System.Drawing.Font("宋体", 9.0!)
        Me.Grid1.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Grid1.GridColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Grid1.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.Grid1.Location = New System.Drawing.Point(105, 40)
        Me.Grid1.Name = "Grid1"
        Me.Grid1.Rows = 500
        Me.Grid1.Size = New System.Drawing.Size(872, 450)
        Me.Grid1.TabIndex = 6
        Me.Grid1.UncheckedImage = CType(resources.GetObject("Grid1.UncheckedImage"), System.Drawing.Bitmap)
        '
        'btDelete
        '
        Me.btDelete.Location = New System.Drawing.Point(7, 385)
        Me.btDelete.Name = "btDelete"
        Me.btDelete.Size = New System.Drawing.Size(93, 23)
        Me.btDelete.TabIndex = 3
        Me.btDelete.Text = "删除"
        Me.btDelete.UseVisualStyleBackColor = True
        '
        'btSave
        '
        Me.btSave.Location = New System.Drawing.Point(7, 340)
        Me.btSave.Name = "btSave"
        Me.btSave.Size = New System.Drawing.Size(93, 23)
        Me.btSave.TabIndex = 3
        Me.btSave.Text = "保存"
        Me.btSave.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(875, 494)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "料表平铺"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'tbBomPN
        '
        Me.tbBomPN.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.tbBomPN.Location = New System.Drawing.Point(50, 14)
        Me.tbBomPN.Name = "tbBomPN"
        Me.tbBomPN.Size = New System.Drawing.Size(246, 21)
        Me.tbBomPN.TabIndex = 1
        '
        'btQueryBom
        '
        Me.btQueryBom.Location = New System.Drawing.Point(302, 12)
        Me.btQueryBom.Name = "btQueryBom"
        Me.btQueryBom.Size = New System.Drawing.Size(75, 23)
        Me.btQueryBom.TabIndex = 2
        Me.btQueryBom.Text = "查询"
        Me.btQueryBom.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(15, 17)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(35, 12)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "料号:"
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.lbl_CurrentPN)
        Me.GroupBox1.Controls.Add(Me.TabControl1)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 41)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GroupBox1.Size = New System.Drawing.Size(1003, 573)
        Me.GroupBox1.TabIndex = 5
        Me.GroupBox1.TabStop = False
        '
        'lbl_CurrentPN
        '
        Me.lbl_CurrentPN.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_CurrentPN.BackColor = System.Drawing.Color.LightBlue
        Me.lbl_CurrentPN.Location = New System.Drawing.Point(5, 13)
        Me.lbl_CurrentPN.Name = "lbl_CurrentPN"
        Me.lbl_CurrentPN.Size = New System.Drawing.Size(992, 14)
        Me.lbl_CurrentPN.TabIndex = 1
        Me.lbl_CurrentPN.Text = "当前料号: "
        Me.lbl_CurrentPN.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'form_BomManage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1028, 617)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btQueryBom)
        Me.Controls.Add(Me.tbBomPN)
        Me.KeyPreview = True
        Me.Name = "form_BomManage"
        Me.Text = "BOM管理"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents tbBomPN As System.Windows.Forms.TextBox
    Friend WithEvents btQueryBom As System.Windows.Forms.Button
    Friend WithEvents btSave As System.Windows.Forms.Button
    Friend WithEvents btDelete As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Grid1 As FlexCell.Grid
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lbl_CurrentPN As System.Windows.Forms.Label
    Friend WithEvents btDeleteRow As System.Windows.Forms.Button
    Friend WithEvents btInsertRow As System.Windows.Forms.Button
    Friend WithEvents btUpdate As System.Windows.Forms.Button
    Friend WithEvents btOpenNext As System.Windows.Forms.Button
    Friend WithEvents btOpenBack As System.Windows.Forms.Button
    Friend WithEvents lblBomPath As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents chk_ShowPnImage As System.Windows.Forms.CheckBox
    Friend WithEvents chk_ShowPnInfo As System.Windows.Forms.CheckBox
    Friend WithEvents bt_Export As System.Windows.Forms.Button
End Class
