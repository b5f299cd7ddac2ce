<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UserGroupFunctionForm
    Inherits UserManage.UIUser

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents lblUser As System.Windows.Forms.Label
    Friend WithEvents pnlUser As System.Windows.Forms.Panel
    Friend WithEvents btnSure As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblUseText As System.Windows.Forms.Label
    Friend WithEvents pnlPower As System.Windows.Forms.Panel
    Friend WithEvents pnlDeptList As System.Windows.Forms.Panel
    Friend WithEvents btnSeleAll As System.Windows.Forms.Button
    Friend WithEvents btnCancelAll As System.Windows.Forms.Button
    Friend WithEvents flgDept As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents lblSplitter As System.Windows.Forms.Label
    Friend WithEvents lblManageDept As System.Windows.Forms.Label
    Friend WithEvents chlDept As System.Windows.Forms.CheckedListBox
    Friend WithEvents splControl As System.Windows.Forms.Splitter
    Friend WithEvents chlJOperationID As System.Windows.Forms.CheckedListBox
    Friend WithEvents lblExplain2 As System.Windows.Forms.Label
    Friend WithEvents trvItems As System.Windows.Forms.TreeView

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。    
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UserGroupFunctionForm))
        Me.btnSure = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.lblUser = New System.Windows.Forms.Label
        Me.pnlUser = New System.Windows.Forms.Panel
        Me.lblUseText = New System.Windows.Forms.Label
        Me.pnlPower = New System.Windows.Forms.Panel
        Me.pnlDeptList = New System.Windows.Forms.Panel
        Me.lblExplain = New System.Windows.Forms.Label
        Me.btnSeleAll = New System.Windows.Forms.Button
        Me.btnCancelAll = New System.Windows.Forms.Button
        Me.flgDept = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.lblSplitter = New System.Windows.Forms.Label
        Me.lblManageDept = New System.Windows.Forms.Label
        Me.chlDept = New System.Windows.Forms.CheckedListBox
        Me.splControl = New System.Windows.Forms.Splitter
        Me.chlJOperationID = New System.Windows.Forms.CheckedListBox
        Me.trvItems = New System.Windows.Forms.TreeView
        Me.lblExplain2 = New System.Windows.Forms.Label
        Me.pnlUIUser.SuspendLayout()
        Me.pnlUser.SuspendLayout()
        Me.pnlPower.SuspendLayout()
        Me.pnlDeptList.SuspendLayout()
        CType(Me.flgDept, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlUIUser
        '
        Me.pnlUIUser.Controls.Add(Me.pnlUser)
        Me.pnlUIUser.Controls.Add(Me.btnSure)
        Me.pnlUIUser.Controls.Add(Me.btnCancel)
        Me.pnlUIUser.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlUIUser.Size = New System.Drawing.Size(827, 56)
        '
        'imgUIUser
        '
        Me.imgUIUser.ImageStream = CType(resources.GetObject("imgUIUser.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgUIUser.Images.SetKeyName(0, "")
        Me.imgUIUser.Images.SetKeyName(1, "")
        Me.imgUIUser.Images.SetKeyName(2, "")
        Me.imgUIUser.Images.SetKeyName(3, "")
        '
        'btnSure
        '
        Me.btnSure.BackColor = System.Drawing.SystemColors.Control
        Me.btnSure.Location = New System.Drawing.Point(392, 16)
        Me.btnSure.Name = "btnSure"
        Me.btnSure.Size = New System.Drawing.Size(80, 23)
        Me.btnSure.TabIndex = 2
        Me.btnSure.Tag = "70403"
        Me.btnSure.Text = "确定"
        Me.btnSure.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btnCancel.Location = New System.Drawing.Point(504, 16)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 23)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Tag = "70404"
        Me.btnCancel.Text = "取消"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'lblUser
        '
        Me.lblUser.AutoSize = True
        Me.lblUser.Location = New System.Drawing.Point(8, 8)
        Me.lblUser.Name = "lblUser"
        Me.lblUser.Size = New System.Drawing.Size(41, 12)
        Me.lblUser.TabIndex = 6
        Me.lblUser.Tag = "70402"
        Me.lblUser.Text = "用户："
        '
        'pnlUser
        '
        Me.pnlUser.Controls.Add(Me.lblUseText)
        Me.pnlUser.Controls.Add(Me.lblUser)
        Me.pnlUser.Location = New System.Drawing.Point(8, 13)
        Me.pnlUser.Name = "pnlUser"
        Me.pnlUser.Size = New System.Drawing.Size(208, 32)
        Me.pnlUser.TabIndex = 12
        '
        'lblUseText
        '
        Me.lblUseText.AutoSize = True
        Me.lblUseText.Location = New System.Drawing.Point(64, 8)
        Me.lblUseText.Name = "lblUseText"
        Me.lblUseText.Size = New System.Drawing.Size(0, 12)
        Me.lblUseText.TabIndex = 7
        '
        'pnlPower
        '
        Me.pnlPower.BackColor = System.Drawing.Color.Transparent
        Me.pnlPower.Controls.Add(Me.pnlDeptList)
        Me.pnlPower.Controls.Add(Me.splControl)
        Me.pnlPower.Controls.Add(Me.chlJOperationID)
        Me.pnlPower.Controls.Add(Me.trvItems)
        Me.pnlPower.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlPower.Location = New System.Drawing.Point(0, 56)
        Me.pnlPower.Name = "pnlPower"
        Me.pnlPower.Size = New System.Drawing.Size(827, 507)
        Me.pnlPower.TabIndex = 17
        '
        'pnlDeptList
        '
        Me.pnlDeptList.BackColor = System.Drawing.Color.Transparent
        Me.pnlDeptList.Controls.Add(Me.lblExplain2)
        Me.pnlDeptList.Controls.Add(Me.lblExplain)
        Me.pnlDeptList.Controls.Add(Me.btnSeleAll)
        Me.pnlDeptList.Controls.Add(Me.btnCancelAll)
        Me.pnlDeptList.Controls.Add(Me.flgDept)
        Me.pnlDeptList.Controls.Add(Me.lblSplitter)
        Me.pnlDeptList.Controls.Add(Me.lblManageDept)
        Me.pnlDeptList.Controls.Add(Me.chlDept)
        Me.pnlDeptList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlDeptList.Location = New System.Drawing.Point(243, 148)
        Me.pnlDeptList.Name = "pnlDeptList"
        Me.pnlDeptList.Size = New System.Drawing.Size(584, 359)
        Me.pnlDeptList.TabIndex = 3
        '
        'lblExplain
        '
        Me.lblExplain.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblExplain.Location = New System.Drawing.Point(6, 276)
        Me.lblExplain.Name = "lblExplain"
        Me.lblExplain.Size = New System.Drawing.Size(514, 43)
        Me.lblExplain.TabIndex = 7
        Me.lblExplain.Text = "说明：" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "单据操作：设置该操作员登录软件和编辑单据时使用到的机构。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "报表查询：设置该操作员对所有报表的可查询机构。"
        '
        'btnSeleAll
        '
        Me.btnSeleAll.BackColor = System.Drawing.SystemColors.Control
        Me.btnSeleAll.Location = New System.Drawing.Point(272, 24)
        Me.btnSeleAll.Name = "btnSeleAll"
        Me.btnSeleAll.Size = New System.Drawing.Size(48, 23)
        Me.btnSeleAll.TabIndex = 5
        Me.btnSeleAll.Tag = "70409"
        Me.btnSeleAll.Text = "全选"
        Me.btnSeleAll.UseVisualStyleBackColor = True
        '
        'btnCancelAll
        '
        Me.btnCancelAll.BackColor = System.Drawing.SystemColors.Control
        Me.btnCancelAll.Location = New System.Drawing.Point(344, 24)
        Me.btnCancelAll.Name = "btnCancelAll"
        Me.btnCancelAll.Size = New System.Drawing.Size(48, 23)
        Me.btnCancelAll.TabIndex = 6
        Me.btnCancelAll.Tag = "70410"
        Me.btnCancelAll.Text = "全消"
        Me.btnCancelAll.UseVisualStyleBackColor = True
        '
        'flgDept
        '
        Me.flgDept.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.flgDept.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flgDept.BackColor = System.Drawing.SystemColors.Window
        Me.flgDept.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
        Me.flgDept.ColumnInfo = resources.GetString("flgDept.ColumnInfo")
        Me.flgDept.ForeColor = System.Drawing.SystemColors.WindowText
        Me.flgDept.Location = New System.Drawing.Point(8, 55)
        Me.flgDept.Name = "flgDept"
        Me.flgDept.Size = New System.Drawing.Size(571, 209)
        Me.flgDept.Styles = New C1.Win.C1FlexGrid.CellStyleCollection(resources.GetString("flgDept.Styles"))
        Me.flgDept.TabIndex = 4
        Me.flgDept.Tag = "70411"
        '
        'lblSplitter
        '
        Me.lblSplitter.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSplitter.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSplitter.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSplitter.Location = New System.Drawing.Point(0, 16)
        Me.lblSplitter.Name = "lblSplitter"
        Me.lblSplitter.Size = New System.Drawing.Size(579, 1)
        Me.lblSplitter.TabIndex = 2
        '
        'lblManageDept
        '
        Me.lblManageDept.AutoSize = True
        Me.lblManageDept.Location = New System.Drawing.Point(0, 32)
        Me.lblManageDept.Name = "lblManageDept"
        Me.lblManageDept.Size = New System.Drawing.Size(245, 12)
        Me.lblManageDept.TabIndex = 0
        Me.lblManageDept.Tag = "70408"
        Me.lblManageDept.Text = "请设置该操作员单据操作和报表查询的机构："
        '
        'chlDept
        '
        Me.chlDept.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chlDept.CheckOnClick = True
        Me.chlDept.ColumnWidth = 150
        Me.chlDept.Location = New System.Drawing.Point(16, 8)
        Me.chlDept.MultiColumn = True
        Me.chlDept.Name = "chlDept"
        Me.chlDept.Size = New System.Drawing.Size(287, 164)
        Me.chlDept.TabIndex = 3
        Me.chlDept.Tag = "70407"
        Me.chlDept.Visible = False
        '
        'splControl
        '
        Me.splControl.BackColor = System.Drawing.SystemColors.Control
        Me.splControl.Location = New System.Drawing.Point(240, 148)
        Me.splControl.MinExtra = 200
        Me.splControl.MinSize = 200
        Me.splControl.Name = "splControl"
        Me.splControl.Size = New System.Drawing.Size(3, 359)
        Me.splControl.TabIndex = 1
        Me.splControl.TabStop = False
        '
        'chlJOperationID
        '
        Me.chlJOperationID.CheckOnClick = True
        Me.chlJOperationID.ColumnWidth = 200
        Me.chlJOperationID.Dock = System.Windows.Forms.DockStyle.Top
        Me.chlJOperationID.Location = New System.Drawing.Point(240, 0)
        Me.chlJOperationID.Name = "chlJOperationID"
        Me.chlJOperationID.Size = New System.Drawing.Size(587, 148)
        Me.chlJOperationID.TabIndex = 2
        Me.chlJOperationID.Tag = "70406"
        '
        'trvItems
        '
        Me.trvItems.CheckBoxes = True
        Me.trvItems.Dock = System.Windows.Forms.DockStyle.Left
        Me.trvItems.FullRowSelect = True
        Me.trvItems.Location = New System.Drawing.Point(0, 0)
        Me.trvItems.Name = "trvItems"
        Me.trvItems.Size = New System.Drawing.Size(240, 507)
        Me.trvItems.TabIndex = 0
        Me.trvItems.Tag = "70405"
        '
        'lblExplain2
        '
        Me.lblExplain2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblExplain2.Location = New System.Drawing.Point(3, 316)
        Me.lblExplain2.Name = "lblExplain2"
        Me.lblExplain2.Size = New System.Drawing.Size(514, 26)
        Me.lblExplain2.TabIndex = 8
        Me.lblExplain2.Text = "其他机构库存查询：设置可查询其他机构的库存量，限于库存分布表、分级库存分布表,可发货量查询三个报表。"
        '
        'UserGroupFunctionForm
        '
        Me.ClientSize = New System.Drawing.Size(827, 563)
        Me.Controls.Add(Me.pnlPower)
        Me.Name = "UserGroupFunctionForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "权限设置"
        Me.Controls.SetChildIndex(Me.pnlUIUser, 0)
        Me.Controls.SetChildIndex(Me.pnlPower, 0)
        Me.pnlUIUser.ResumeLayout(False)
        Me.pnlUser.ResumeLayout(False)
        Me.pnlUser.PerformLayout()
        Me.pnlPower.ResumeLayout(False)
        Me.pnlDeptList.ResumeLayout(False)
        Me.pnlDeptList.PerformLayout()
        CType(Me.flgDept, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblExplain As System.Windows.Forms.Label

End Class
