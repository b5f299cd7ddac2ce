Partial Class UserManageForm
    Inherits UIUser

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    'Form 重写 Dispose，以清理组件列表。
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    Friend WithEvents trvUserGroup As System.Windows.Forms.TreeView
    Friend WithEvents LsvUser As System.Windows.Forms.ListView
    Friend WithEvents mnuAddingUser As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAddingUserGroup As System.Windows.Forms.MenuItem
    Friend WithEvents lchUserCode As System.Windows.Forms.ColumnHeader
    Friend WithEvents lchUserName As System.Windows.Forms.ColumnHeader
    Friend WithEvents lchUserGroup As System.Windows.Forms.ColumnHeader
    Friend WithEvents lchUserState As System.Windows.Forms.ColumnHeader
    Friend WithEvents tlbPower As System.Windows.Forms.ToolBar
    Friend WithEvents tbbPAdding As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbPDelete As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbPPower As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbPExit As System.Windows.Forms.ToolBarButton
    Friend WithEvents pnlUser As System.Windows.Forms.Panel
    Friend WithEvents splUser As System.Windows.Forms.Splitter
    Friend WithEvents cmuAdding As System.Windows.Forms.ContextMenu
    Friend WithEvents cmuDelete As System.Windows.Forms.ContextMenu
    Friend WithEvents cmuPower As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuDelUser As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDelUserGroup As System.Windows.Forms.MenuItem
    Friend WithEvents mnuUserPower As System.Windows.Forms.MenuItem
    Friend WithEvents mnuUserGroupPower As System.Windows.Forms.MenuItem
    Friend WithEvents tbbPHelp As System.Windows.Forms.ToolBarButton
    Friend WithEvents mnuPOSPower As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSortDisPower As System.Windows.Forms.MenuItem
    Friend WithEvents cmuTreeView As System.Windows.Forms.ContextMenu
    Friend WithEvents cmuTreeAddingUser As System.Windows.Forms.MenuItem
    Friend WithEvents cmuTreeAddingUserGroup As System.Windows.Forms.MenuItem
    Friend WithEvents cmuTreeDelUserGroup As System.Windows.Forms.MenuItem
    Friend WithEvents cmuTreeUserGroupPower As System.Windows.Forms.MenuItem
    Friend WithEvents cmuTreeUserPower As System.Windows.Forms.MenuItem
    Friend WithEvents cmuTreePOSPower As System.Windows.Forms.MenuItem
    Friend WithEvents cmuTreeSortDisPower As System.Windows.Forms.MenuItem
    Friend WithEvents cmuTreeDelUser As System.Windows.Forms.MenuItem
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UserManageForm))
        Me.LsvUser = New System.Windows.Forms.ListView
        Me.lchUserCode = New System.Windows.Forms.ColumnHeader
        Me.lchUserName = New System.Windows.Forms.ColumnHeader
        Me.lchUserGroup = New System.Windows.Forms.ColumnHeader
        Me.lchUserState = New System.Windows.Forms.ColumnHeader
        Me.cmuTreeView = New System.Windows.Forms.ContextMenu
        Me.cmuTreeAddingUser = New System.Windows.Forms.MenuItem
        Me.cmuTreeDelUser = New System.Windows.Forms.MenuItem
        Me.cmuTreeAddingUserGroup = New System.Windows.Forms.MenuItem
        Me.cmuTreeDelUserGroup = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.cmuTreeUserGroupPower = New System.Windows.Forms.MenuItem
        Me.cmuTreeBatchUserGroupPower = New System.Windows.Forms.MenuItem
        Me.cmuTreeUserPower = New System.Windows.Forms.MenuItem
        Me.cmuTreePOSPower = New System.Windows.Forms.MenuItem
        Me.cmuTreeBatchUserGroupPOSPower = New System.Windows.Forms.MenuItem
        Me.cmuTreeSortDisPower = New System.Windows.Forms.MenuItem
        Me.mnuUserSupClient = New System.Windows.Forms.MenuItem
        Me.mnuUserGoods = New System.Windows.Forms.MenuItem
        Me.cmuAdding = New System.Windows.Forms.ContextMenu
        Me.mnuAddingUser = New System.Windows.Forms.MenuItem
        Me.mnuAddingUserGroup = New System.Windows.Forms.MenuItem
        Me.trvUserGroup = New System.Windows.Forms.TreeView
        Me.tlbPower = New System.Windows.Forms.ToolBar
        Me.tbbPAdding = New System.Windows.Forms.ToolBarButton
        Me.tbbPDelete = New System.Windows.Forms.ToolBarButton
        Me.cmuDelete = New System.Windows.Forms.ContextMenu
        Me.mnuDelUser = New System.Windows.Forms.MenuItem
        Me.mnuDelUserGroup = New System.Windows.Forms.MenuItem
        Me.tbbPPower = New System.Windows.Forms.ToolBarButton
        Me.cmuPower = New System.Windows.Forms.ContextMenu
        Me.mnuUserPower = New System.Windows.Forms.MenuItem
        Me.mnuUserGroupPower = New System.Windows.Forms.MenuItem
        Me.mnuPOSPower = New System.Windows.Forms.MenuItem
        Me.mnuTreeBatchUserGroupPOSPower = New System.Windows.Forms.MenuItem
        Me.mnuBatchUserGroupPower = New System.Windows.Forms.MenuItem
        Me.mnuSortDisPower = New System.Windows.Forms.MenuItem
        Me.mnuOpQueryPopedom = New System.Windows.Forms.MenuItem
        Me.tbbPHelp = New System.Windows.Forms.ToolBarButton
        Me.tbbPExit = New System.Windows.Forms.ToolBarButton
        Me.pnlUser = New System.Windows.Forms.Panel
        Me.splUser = New System.Windows.Forms.Splitter
        Me.pnlUIUser.SuspendLayout()
        Me.pnlUser.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlUIUser
        '
        Me.pnlUIUser.Controls.Add(Me.pnlUser)
        Me.pnlUIUser.Controls.Add(Me.tlbPower)
        Me.pnlUIUser.Size = New System.Drawing.Size(723, 592)
        '
        'imgUIUser
        '
        Me.imgUIUser.ImageStream = CType(resources.GetObject("imgUIUser.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgUIUser.Images.SetKeyName(0, "")
        Me.imgUIUser.Images.SetKeyName(1, "")
        Me.imgUIUser.Images.SetKeyName(2, "")
        Me.imgUIUser.Images.SetKeyName(3, "")
        Me.imgUIUser.Images.SetKeyName(4, "")
        '
        'LsvUser
        '
        Me.LsvUser.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.lchUserCode, Me.lchUserName, Me.lchUserGroup, Me.lchUserState})
        Me.LsvUser.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LsvUser.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.LsvUser.FullRowSelect = True
        Me.LsvUser.GridLines = True
        Me.LsvUser.LabelWrap = False
        Me.LsvUser.Location = New System.Drawing.Point(163, 0)
        Me.LsvUser.MultiSelect = False
        Me.LsvUser.Name = "LsvUser"
        Me.LsvUser.Size = New System.Drawing.Size(560, 552)
        Me.LsvUser.TabIndex = 1
        Me.LsvUser.UseCompatibleStateImageBehavior = False
        Me.LsvUser.View = System.Windows.Forms.View.Details
        '
        'lchUserCode
        '
        Me.lchUserCode.Text = "编号"
        Me.lchUserCode.Width = 80
        '
        'lchUserName
        '
        Me.lchUserName.Text = "姓名"
        Me.lchUserName.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.lchUserName.Width = 130
        '
        'lchUserGroup
        '
        Me.lchUserGroup.Text = "所属组别"
        Me.lchUserGroup.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.lchUserGroup.Width = 100
        '
        'lchUserState
        '
        Me.lchUserState.Text = "状态"
        Me.lchUserState.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.lchUserState.Width = 80
        '
        'cmuTreeView
        '
        Me.cmuTreeView.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.cmuTreeAddingUser, Me.cmuTreeDelUser, Me.cmuTreeAddingUserGroup, Me.cmuTreeDelUserGroup, Me.MenuItem1, Me.cmuTreeUserGroupPower, Me.cmuTreeBatchUserGroupPower, Me.cmuTreeUserPower, Me.cmuTreePOSPower, Me.cmuTreeBatchUserGroupPOSPower, Me.cmuTreeSortDisPower, Me.mnuUserSupClient, Me.mnuUserGoods})
        '
        'cmuTreeAddingUser
        '
        Me.cmuTreeAddingUser.Index = 0
        Me.cmuTreeAddingUser.Text = "新增用户"
        '
        'cmuTreeDelUser
        '
        Me.cmuTreeDelUser.Index = 1
        Me.cmuTreeDelUser.Text = "删除用户"
        '
        'cmuTreeAddingUserGroup
        '
        Me.cmuTreeAddingUserGroup.Index = 2
        Me.cmuTreeAddingUserGroup.Text = "新增用户组"
        '
        'cmuTreeDelUserGroup
        '
        Me.cmuTreeDelUserGroup.Index = 3
        Me.cmuTreeDelUserGroup.Text = "删除用户组"
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 4
        Me.MenuItem1.Text = "-"
        '
        'cmuTreeUserGroupPower
        '
        Me.cmuTreeUserGroupPower.Index = 5
        Me.cmuTreeUserGroupPower.Text = "设置用户组权限"
        '
        'cmuTreeBatchUserGroupPower
        '
        Me.cmuTreeBatchUserGroupPower.Index = 6
        Me.cmuTreeBatchUserGroupPower.Text = "批量设置用户组权限"
        '
        'cmuTreeUserPower
        '
        Me.cmuTreeUserPower.Index = 7
        Me.cmuTreeUserPower.Text = "设置用户权限"
        '
        'cmuTreePOSPower
        '
        Me.cmuTreePOSPower.Index = 8
        Me.cmuTreePOSPower.Text = "设置POS权限"
        '
        'cmuTreeBatchUserGroupPOSPower
        '
        Me.cmuTreeBatchUserGroupPOSPower.Index = 9
        Me.cmuTreeBatchUserGroupPOSPower.Text = "批量设置组的POS权限"
        '
        'cmuTreeSortDisPower
        '
        Me.cmuTreeSortDisPower.Index = 10
        Me.cmuTreeSortDisPower.Text = "收款员货物分类折扣设置"
        '
        'mnuUserSupClient
        '
        Me.mnuUserSupClient.Index = 11
        Me.mnuUserSupClient.Text = "设置往来单位查询权限"
        '
        'mnuUserGoods
        '
        Me.mnuUserGoods.Index = 12
        Me.mnuUserGoods.Text = "设置货品查询权限"
        '
        'cmuAdding
        '
        Me.cmuAdding.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuAddingUser, Me.mnuAddingUserGroup})
        '
        'mnuAddingUser
        '
        Me.mnuAddingUser.Index = 0
        Me.mnuAddingUser.Text = "新增用户"
        '
        'mnuAddingUserGroup
        '
        Me.mnuAddingUserGroup.Index = 1
        Me.mnuAddingUserGroup.Text = "新增用户组"
        '
        'trvUserGroup
        '
        Me.trvUserGroup.Dock = System.Windows.Forms.DockStyle.Left
        Me.trvUserGroup.HideSelection = False
        Me.trvUserGroup.Location = New System.Drawing.Point(0, 0)
        Me.trvUserGroup.Name = "trvUserGroup"
        Me.trvUserGroup.Size = New System.Drawing.Size(160, 552)
        Me.trvUserGroup.TabIndex = 0
        '
        'tlbPower
        '
        Me.tlbPower.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tlbPower.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tlbPower.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tbbPAdding, Me.tbbPDelete, Me.tbbPPower, Me.tbbPHelp, Me.tbbPExit})
        Me.tlbPower.ButtonSize = New System.Drawing.Size(42, 43)
        Me.tlbPower.Divider = False
        Me.tlbPower.DropDownArrows = True
        Me.tlbPower.ImageList = Me.imgUIUser
        Me.tlbPower.Location = New System.Drawing.Point(0, 0)
        Me.tlbPower.Name = "tlbPower"
        Me.tlbPower.ShowToolTips = True
        Me.tlbPower.Size = New System.Drawing.Size(723, 40)
        Me.tlbPower.TabIndex = 4
        '
        'tbbPAdding
        '
        Me.tbbPAdding.DropDownMenu = Me.cmuAdding
        Me.tbbPAdding.ImageIndex = 0
        Me.tbbPAdding.Name = "tbbPAdding"
        Me.tbbPAdding.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        Me.tbbPAdding.Tag = "PAdding"
        Me.tbbPAdding.Text = "新增"
        Me.tbbPAdding.ToolTipText = "新增用户或用户组"
        '
        'tbbPDelete
        '
        Me.tbbPDelete.DropDownMenu = Me.cmuDelete
        Me.tbbPDelete.ImageIndex = 1
        Me.tbbPDelete.Name = "tbbPDelete"
        Me.tbbPDelete.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        Me.tbbPDelete.Tag = "PDelete"
        Me.tbbPDelete.Text = "删除"
        Me.tbbPDelete.ToolTipText = "删除用户或用户组"
        '
        'cmuDelete
        '
        Me.cmuDelete.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuDelUser, Me.mnuDelUserGroup})
        '
        'mnuDelUser
        '
        Me.mnuDelUser.Index = 0
        Me.mnuDelUser.Text = "删除用户"
        '
        'mnuDelUserGroup
        '
        Me.mnuDelUserGroup.Index = 1
        Me.mnuDelUserGroup.Text = "删除用户组"
        '
        'tbbPPower
        '
        Me.tbbPPower.DropDownMenu = Me.cmuPower
        Me.tbbPPower.ImageIndex = 2
        Me.tbbPPower.Name = "tbbPPower"
        Me.tbbPPower.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        Me.tbbPPower.Tag = "PPower"
        Me.tbbPPower.Text = "权限"
        Me.tbbPPower.ToolTipText = "设置用户或用户组权限"
        '
        'cmuPower
        '
        Me.cmuPower.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuUserPower, Me.mnuUserGroupPower, Me.mnuPOSPower, Me.mnuTreeBatchUserGroupPOSPower, Me.mnuBatchUserGroupPower, Me.mnuSortDisPower, Me.mnuOpQueryPopedom})
        '
        'mnuUserPower
        '
        Me.mnuUserPower.Index = 0
        Me.mnuUserPower.Text = "设置用户权限"
        '
        'mnuUserGroupPower
        '
        Me.mnuUserGroupPower.Index = 1
        Me.mnuUserGroupPower.Text = "设置用户组权限"
        '
        'mnuPOSPower
        '
        Me.mnuPOSPower.Index = 2
        Me.mnuPOSPower.Text = "设置POS权限"
        Me.mnuPOSPower.Visible = False
        '
        'mnuTreeBatchUserGroupPOSPower
        '
        Me.mnuTreeBatchUserGroupPOSPower.Index = 3
        Me.mnuTreeBatchUserGroupPOSPower.Text = "批量设置组的POS权限"
        '
        'mnuBatchUserGroupPower
        '
        Me.mnuBatchUserGroupPower.Index = 4
        Me.mnuBatchUserGroupPower.Text = "批量设置用户组权限"
        '
        'mnuSortDisPower
        '
        Me.mnuSortDisPower.Index = 5
        Me.mnuSortDisPower.Text = "收款员货品分类折扣设置"
        Me.mnuSortDisPower.Visible = False
        '
        'mnuOpQueryPopedom
        '
        Me.mnuOpQueryPopedom.Index = 6
        Me.mnuOpQueryPopedom.Text = "设置往来单位查询权限"
        '
        'tbbPHelp
        '
        Me.tbbPHelp.ImageIndex = 4
        Me.tbbPHelp.Name = "tbbPHelp"
        Me.tbbPHelp.Tag = "PHelp"
        Me.tbbPHelp.Text = "帮助"
        '
        'tbbPExit
        '
        Me.tbbPExit.ImageIndex = 3
        Me.tbbPExit.Name = "tbbPExit"
        Me.tbbPExit.Tag = "PExit"
        Me.tbbPExit.Text = "退出"
        Me.tbbPExit.ToolTipText = "退出"
        '
        'pnlUser
        '
        Me.pnlUser.Controls.Add(Me.LsvUser)
        Me.pnlUser.Controls.Add(Me.splUser)
        Me.pnlUser.Controls.Add(Me.trvUserGroup)
        Me.pnlUser.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlUser.Location = New System.Drawing.Point(0, 40)
        Me.pnlUser.Name = "pnlUser"
        Me.pnlUser.Size = New System.Drawing.Size(723, 552)
        Me.pnlUser.TabIndex = 5
        '
        'splUser
        '
        Me.splUser.Location = New System.Drawing.Point(160, 0)
        Me.splUser.MinExtra = 200
        Me.splUser.MinSize = 200
        Me.splUser.Name = "splUser"
        Me.splUser.Size = New System.Drawing.Size(3, 552)
        Me.splUser.TabIndex = 2
        Me.splUser.TabStop = False
        '
        'UserManageForm
        '
        Me.ClientSize = New System.Drawing.Size(723, 592)
        Me.Name = "UserManageForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "用户管理"
        Me.pnlUIUser.ResumeLayout(False)
        Me.pnlUIUser.PerformLayout()
        Me.pnlUser.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents mnuOpQueryPopedom As System.Windows.Forms.MenuItem
    Friend WithEvents mnuUserSupClient As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuBatchUserGroupPower As System.Windows.Forms.MenuItem
    Friend WithEvents cmuTreeBatchUserGroupPower As System.Windows.Forms.MenuItem
    Friend WithEvents cmuTreeBatchUserGroupPOSPower As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTreeBatchUserGroupPOSPower As System.Windows.Forms.MenuItem
    Friend WithEvents mnuUserGoods As System.Windows.Forms.MenuItem
End Class
