Partial Class UserCreateForm

    '窗体重写 Dispose，以清理组件列表。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    Friend WithEvents cmbJRole As System.Windows.Forms.ComboBox
    Friend WithEvents lblJRole As System.Windows.Forms.Label
    Friend WithEvents chkPDAchangePrice As System.Windows.Forms.CheckBox
    Friend WithEvents chkJModifyClientCredit As System.Windows.Forms.CheckBox
    Friend WithEvents lblJUserCode As System.Windows.Forms.Label
    Friend WithEvents txtJUserCode As System.Windows.Forms.TextBox
    Friend WithEvents lblJUserName As System.Windows.Forms.Label
    Friend WithEvents txtJUserName As System.Windows.Forms.TextBox
    Friend WithEvents lblJUserGroupID As System.Windows.Forms.Label
    Friend WithEvents lblJPassword As System.Windows.Forms.Label
    Friend WithEvents txtJPassword As System.Windows.Forms.TextBox
    Friend WithEvents lblJNoUse As System.Windows.Forms.Label
    Friend WithEvents chkJNoUse As System.Windows.Forms.CheckBox
    Friend WithEvents lblPassWordRePly As System.Windows.Forms.Label
    Friend WithEvents pnlPassWord As System.Windows.Forms.Panel
    Friend WithEvents grbJOtherPower As System.Windows.Forms.GroupBox
    Friend WithEvents cmbJUserGroupID As System.Windows.Forms.ComboBox
    Friend WithEvents rdbJQtyManage As System.Windows.Forms.RadioButton
    Friend WithEvents btnPSure As System.Windows.Forms.Button
    Friend WithEvents btnPCancel As System.Windows.Forms.Button
    Friend WithEvents rdbJQtyAmtManage As System.Windows.Forms.RadioButton
    Friend WithEvents lblOldPassWord As System.Windows.Forms.Label
    Friend WithEvents txtPassWord As System.Windows.Forms.TextBox
    Friend WithEvents pnlOldPassWord As System.Windows.Forms.Panel
    Friend WithEvents JPassword As System.Windows.Forms.TextBox
    Friend WithEvents pnlUserGroup As System.Windows.Forms.Panel
    Friend WithEvents chkQueryCost As System.Windows.Forms.CheckBox
    Friend WithEvents chkSendInform As System.Windows.Forms.CheckBox
    Friend WithEvents pnlBtn As System.Windows.Forms.Panel
    Friend WithEvents chkJQueryGoodsCostID As System.Windows.Forms.CheckBox
    '这个空间是由窗体设计器所需要的
    '可以使用窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UserCreateForm))
        Me.lblJUserCode = New System.Windows.Forms.Label
        Me.lblJUserName = New System.Windows.Forms.Label
        Me.txtJUserCode = New System.Windows.Forms.TextBox
        Me.txtJUserName = New System.Windows.Forms.TextBox
        Me.lblJUserGroupID = New System.Windows.Forms.Label
        Me.lblJPassword = New System.Windows.Forms.Label
        Me.lblPassWordRePly = New System.Windows.Forms.Label
        Me.txtJPassword = New System.Windows.Forms.TextBox
        Me.JPassword = New System.Windows.Forms.TextBox
        Me.lblJNoUse = New System.Windows.Forms.Label
        Me.chkJNoUse = New System.Windows.Forms.CheckBox
        Me.btnPSure = New System.Windows.Forms.Button
        Me.btnPCancel = New System.Windows.Forms.Button
        Me.pnlUserGroup = New System.Windows.Forms.Panel
        Me.cmbJRole = New System.Windows.Forms.ComboBox
        Me.lblJRole = New System.Windows.Forms.Label
        Me.cmbJUserGroupID = New System.Windows.Forms.ComboBox
        Me.lblOldPassWord = New System.Windows.Forms.Label
        Me.txtPassWord = New System.Windows.Forms.TextBox
        Me.pnlOldPassWord = New System.Windows.Forms.Panel
        Me.pnlPassWord = New System.Windows.Forms.Panel
        Me.grbJOtherPower = New System.Windows.Forms.GroupBox
        Me.chkPDAchangePrice = New System.Windows.Forms.CheckBox
        Me.chkJQueryGoodsCostID = New System.Windows.Forms.CheckBox
        Me.chkSendInform = New System.Windows.Forms.CheckBox
        Me.chkQueryCost = New System.Windows.Forms.CheckBox
        Me.rdbJQtyAmtManage = New System.Windows.Forms.RadioButton
        Me.rdbJQtyManage = New System.Windows.Forms.RadioButton
        Me.pnlBtn = New System.Windows.Forms.Panel
        Me.chkJModifyClientCredit = New System.Windows.Forms.CheckBox
        Me.pnlUIUser.SuspendLayout()
        Me.pnlUserGroup.SuspendLayout()
        Me.pnlOldPassWord.SuspendLayout()
        Me.pnlPassWord.SuspendLayout()
        Me.grbJOtherPower.SuspendLayout()
        Me.pnlBtn.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlUIUser
        '
        Me.pnlUIUser.Controls.Add(Me.pnlBtn)
        Me.pnlUIUser.Controls.Add(Me.lblJUserCode)
        Me.pnlUIUser.Controls.Add(Me.lblJUserName)
        Me.pnlUIUser.Controls.Add(Me.txtJUserCode)
        Me.pnlUIUser.Controls.Add(Me.txtJUserName)
        Me.pnlUIUser.Controls.Add(Me.pnlPassWord)
        Me.pnlUIUser.Controls.Add(Me.pnlUserGroup)
        Me.pnlUIUser.Controls.Add(Me.grbJOtherPower)
        Me.pnlUIUser.Controls.Add(Me.pnlOldPassWord)
        Me.pnlUIUser.Size = New System.Drawing.Size(318, 404)
        '
        'imgUIUser
        '
        Me.imgUIUser.ImageStream = CType(resources.GetObject("imgUIUser.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgUIUser.Images.SetKeyName(0, "")
        Me.imgUIUser.Images.SetKeyName(1, "")
        Me.imgUIUser.Images.SetKeyName(2, "")
        Me.imgUIUser.Images.SetKeyName(3, "")
        '
        'lblJUserCode
        '
        Me.lblJUserCode.AutoSize = True
        Me.lblJUserCode.Location = New System.Drawing.Point(41, 21)
        Me.lblJUserCode.Name = "lblJUserCode"
        Me.lblJUserCode.Size = New System.Drawing.Size(65, 12)
        Me.lblJUserCode.TabIndex = 0
        Me.lblJUserCode.Text = "用户编号："
        '
        'lblJUserName
        '
        Me.lblJUserName.AutoSize = True
        Me.lblJUserName.Location = New System.Drawing.Point(41, 53)
        Me.lblJUserName.Name = "lblJUserName"
        Me.lblJUserName.Size = New System.Drawing.Size(65, 12)
        Me.lblJUserName.TabIndex = 2
        Me.lblJUserName.Text = "姓    名："
        '
        'txtJUserCode
        '
        Me.txtJUserCode.BackColor = System.Drawing.SystemColors.Window
        Me.txtJUserCode.Location = New System.Drawing.Point(121, 16)
        Me.txtJUserCode.MaxLength = 20
        Me.txtJUserCode.Name = "txtJUserCode"
        Me.txtJUserCode.Size = New System.Drawing.Size(143, 21)
        Me.txtJUserCode.TabIndex = 1
        '
        'txtJUserName
        '
        Me.txtJUserName.BackColor = System.Drawing.SystemColors.Window
        Me.txtJUserName.Location = New System.Drawing.Point(121, 48)
        Me.txtJUserName.MaxLength = 30
        Me.txtJUserName.Name = "txtJUserName"
        Me.txtJUserName.Size = New System.Drawing.Size(143, 21)
        Me.txtJUserName.TabIndex = 3
        '
        'lblJUserGroupID
        '
        Me.lblJUserGroupID.AutoSize = True
        Me.lblJUserGroupID.Location = New System.Drawing.Point(-3, 12)
        Me.lblJUserGroupID.Name = "lblJUserGroupID"
        Me.lblJUserGroupID.Size = New System.Drawing.Size(77, 12)
        Me.lblJUserGroupID.TabIndex = 0
        Me.lblJUserGroupID.Text = "所属用户组："
        '
        'lblJPassword
        '
        Me.lblJPassword.AutoSize = True
        Me.lblJPassword.Location = New System.Drawing.Point(8, 8)
        Me.lblJPassword.Name = "lblJPassword"
        Me.lblJPassword.Size = New System.Drawing.Size(65, 12)
        Me.lblJPassword.TabIndex = 0
        Me.lblJPassword.Text = "密    码："
        '
        'lblPassWordRePly
        '
        Me.lblPassWordRePly.AutoSize = True
        Me.lblPassWordRePly.Location = New System.Drawing.Point(8, 40)
        Me.lblPassWordRePly.Name = "lblPassWordRePly"
        Me.lblPassWordRePly.Size = New System.Drawing.Size(65, 12)
        Me.lblPassWordRePly.TabIndex = 2
        Me.lblPassWordRePly.Text = "确认密码："
        '
        'txtJPassword
        '
        Me.txtJPassword.BackColor = System.Drawing.SystemColors.Window
        Me.txtJPassword.Location = New System.Drawing.Point(88, 3)
        Me.txtJPassword.MaxLength = 20
        Me.txtJPassword.Name = "txtJPassword"
        Me.txtJPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtJPassword.Size = New System.Drawing.Size(144, 21)
        Me.txtJPassword.TabIndex = 1
        '
        'JPassword
        '
        Me.JPassword.BackColor = System.Drawing.SystemColors.Window
        Me.JPassword.Location = New System.Drawing.Point(88, 35)
        Me.JPassword.MaxLength = 20
        Me.JPassword.Name = "JPassword"
        Me.JPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.JPassword.Size = New System.Drawing.Size(144, 21)
        Me.JPassword.TabIndex = 3
        '
        'lblJNoUse
        '
        Me.lblJNoUse.AutoSize = True
        Me.lblJNoUse.Location = New System.Drawing.Point(8, 69)
        Me.lblJNoUse.Name = "lblJNoUse"
        Me.lblJNoUse.Size = New System.Drawing.Size(65, 12)
        Me.lblJNoUse.TabIndex = 2
        Me.lblJNoUse.Text = "停用标记："
        '
        'chkJNoUse
        '
        Me.chkJNoUse.Location = New System.Drawing.Point(88, 68)
        Me.chkJNoUse.Name = "chkJNoUse"
        Me.chkJNoUse.Size = New System.Drawing.Size(16, 16)
        Me.chkJNoUse.TabIndex = 3
        '
        'btnPSure
        '
        Me.btnPSure.BackColor = System.Drawing.SystemColors.Control
        Me.btnPSure.Location = New System.Drawing.Point(0, 0)
        Me.btnPSure.Name = "btnPSure"
        Me.btnPSure.Size = New System.Drawing.Size(80, 23)
        Me.btnPSure.TabIndex = 50
        Me.btnPSure.Text = "确定(&O)"
        Me.btnPSure.UseVisualStyleBackColor = True
        '
        'btnPCancel
        '
        Me.btnPCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btnPCancel.Location = New System.Drawing.Point(140, 0)
        Me.btnPCancel.Name = "btnPCancel"
        Me.btnPCancel.Size = New System.Drawing.Size(80, 23)
        Me.btnPCancel.TabIndex = 51
        Me.btnPCancel.Text = "取消(&X)"
        Me.btnPCancel.UseVisualStyleBackColor = True
        '
        'pnlUserGroup
        '
        Me.pnlUserGroup.Controls.Add(Me.cmbJRole)
        Me.pnlUserGroup.Controls.Add(Me.lblJRole)
        Me.pnlUserGroup.Controls.Add(Me.cmbJUserGroupID)
        Me.pnlUserGroup.Controls.Add(Me.chkJNoUse)
        Me.pnlUserGroup.Controls.Add(Me.lblJNoUse)
        Me.pnlUserGroup.Controls.Add(Me.lblJUserGroupID)
        Me.pnlUserGroup.Location = New System.Drawing.Point(33, 136)
        Me.pnlUserGroup.Name = "pnlUserGroup"
        Me.pnlUserGroup.Size = New System.Drawing.Size(239, 90)
        Me.pnlUserGroup.TabIndex = 6
        '
        'cmbJRole
        '
        Me.cmbJRole.BackColor = System.Drawing.SystemColors.Window
        Me.cmbJRole.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbJRole.Items.AddRange(New Object() {"自营机构", "加盟分销商", "加盟供应商"})
        Me.cmbJRole.Location = New System.Drawing.Point(87, 38)
        Me.cmbJRole.Name = "cmbJRole"
        Me.cmbJRole.Size = New System.Drawing.Size(144, 20)
        Me.cmbJRole.TabIndex = 6
        Me.tipUIUser.SetToolTip(Me.cmbJRole, "角色为自营机构时，可设新增货品为共用货品；促销计划、货品分类打折可设全部机构。加盟分销商、加盟供应商增加的货品、促销计划和货品分类打折只能是本机构使用。")
        '
        'lblJRole
        '
        Me.lblJRole.AutoSize = True
        Me.lblJRole.Location = New System.Drawing.Point(34, 42)
        Me.lblJRole.Name = "lblJRole"
        Me.lblJRole.Size = New System.Drawing.Size(41, 12)
        Me.lblJRole.TabIndex = 5
        Me.lblJRole.Text = "角色："
        Me.tipUIUser.SetToolTip(Me.lblJRole, "角色为自营机构时，可设新增货品为共用货品；促销计划、货品分类打折可设全部机构。加盟分销商、加盟供应商增加的货品、促销计划和货品分类打折只能是本机构使用。")
        '
        'cmbJUserGroupID
        '
        Me.cmbJUserGroupID.BackColor = System.Drawing.SystemColors.Window
        Me.cmbJUserGroupID.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbJUserGroupID.Location = New System.Drawing.Point(88, 8)
        Me.cmbJUserGroupID.Name = "cmbJUserGroupID"
        Me.cmbJUserGroupID.Size = New System.Drawing.Size(144, 20)
        Me.cmbJUserGroupID.TabIndex = 4
        '
        'lblOldPassWord
        '
        Me.lblOldPassWord.AutoSize = True
        Me.lblOldPassWord.Location = New System.Drawing.Point(8, 8)
        Me.lblOldPassWord.Name = "lblOldPassWord"
        Me.lblOldPassWord.Size = New System.Drawing.Size(65, 12)
        Me.lblOldPassWord.TabIndex = 0
        Me.lblOldPassWord.Text = "原 密 码："
        '
        'txtPassWord
        '
        Me.txtPassWord.Location = New System.Drawing.Point(88, 2)
        Me.txtPassWord.MaxLength = 20
        Me.txtPassWord.Name = "txtPassWord"
        Me.txtPassWord.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassWord.Size = New System.Drawing.Size(144, 21)
        Me.txtPassWord.TabIndex = 1
        '
        'pnlOldPassWord
        '
        Me.pnlOldPassWord.Controls.Add(Me.lblOldPassWord)
        Me.pnlOldPassWord.Controls.Add(Me.txtPassWord)
        Me.pnlOldPassWord.Location = New System.Drawing.Point(32, 366)
        Me.pnlOldPassWord.Name = "pnlOldPassWord"
        Me.pnlOldPassWord.Size = New System.Drawing.Size(240, 24)
        Me.pnlOldPassWord.TabIndex = 4
        '
        'pnlPassWord
        '
        Me.pnlPassWord.Controls.Add(Me.lblJPassword)
        Me.pnlPassWord.Controls.Add(Me.lblPassWordRePly)
        Me.pnlPassWord.Controls.Add(Me.txtJPassword)
        Me.pnlPassWord.Controls.Add(Me.JPassword)
        Me.pnlPassWord.Location = New System.Drawing.Point(33, 76)
        Me.pnlPassWord.Name = "pnlPassWord"
        Me.pnlPassWord.Size = New System.Drawing.Size(239, 56)
        Me.pnlPassWord.TabIndex = 5
        '
        'grbJOtherPower
        '
        Me.grbJOtherPower.Controls.Add(Me.chkPDAchangePrice)
        Me.grbJOtherPower.Controls.Add(Me.chkJQueryGoodsCostID)
        Me.grbJOtherPower.Controls.Add(Me.chkSendInform)
        Me.grbJOtherPower.Controls.Add(Me.chkQueryCost)
        Me.grbJOtherPower.Controls.Add(Me.rdbJQtyAmtManage)
        Me.grbJOtherPower.Controls.Add(Me.rdbJQtyManage)
        Me.grbJOtherPower.Controls.Add(Me.chkJModifyClientCredit)
        Me.grbJOtherPower.Location = New System.Drawing.Point(33, 232)
        Me.grbJOtherPower.Name = "grbJOtherPower"
        Me.grbJOtherPower.Size = New System.Drawing.Size(255, 117)
        Me.grbJOtherPower.TabIndex = 7
        Me.grbJOtherPower.TabStop = False
        Me.grbJOtherPower.Text = "特别权限设置"
        '
        'chkPDAchangePrice
        '
        Me.chkPDAchangePrice.Location = New System.Drawing.Point(132, 72)
        Me.chkPDAchangePrice.Name = "chkPDAchangePrice"
        Me.chkPDAchangePrice.Size = New System.Drawing.Size(80, 18)
        Me.chkPDAchangePrice.TabIndex = 9
        Me.chkPDAchangePrice.Text = "PDA改单价"
        Me.chkPDAchangePrice.Visible = False
        '
        'chkJQueryGoodsCostID
        '
        Me.chkJQueryGoodsCostID.Location = New System.Drawing.Point(12, 72)
        Me.chkJQueryGoodsCostID.Name = "chkJQueryGoodsCostID"
        Me.chkJQueryGoodsCostID.Size = New System.Drawing.Size(164, 18)
        Me.chkJQueryGoodsCostID.TabIndex = 4
        Me.chkJQueryGoodsCostID.Text = "查看货品资料成本"
        '
        'chkSendInform
        '
        Me.chkSendInform.Location = New System.Drawing.Point(12, 48)
        Me.chkSendInform.Name = "chkSendInform"
        Me.chkSendInform.Size = New System.Drawing.Size(116, 18)
        Me.chkSendInform.TabIndex = 3
        Me.chkSendInform.Text = "信息发送权限"
        '
        'chkQueryCost
        '
        Me.chkQueryCost.Location = New System.Drawing.Point(132, 48)
        Me.chkQueryCost.Name = "chkQueryCost"
        Me.chkQueryCost.Size = New System.Drawing.Size(118, 18)
        Me.chkQueryCost.TabIndex = 2
        Me.chkQueryCost.Text = "查看报表成本"
        '
        'rdbJQtyAmtManage
        '
        Me.rdbJQtyAmtManage.Location = New System.Drawing.Point(132, 16)
        Me.rdbJQtyAmtManage.Name = "rdbJQtyAmtManage"
        Me.rdbJQtyAmtManage.Size = New System.Drawing.Size(110, 24)
        Me.rdbJQtyAmtManage.TabIndex = 1
        Me.rdbJQtyAmtManage.Text = "数量金额权限"
        Me.tipUIUser.SetToolTip(Me.rdbJQtyAmtManage, "表示该用户能处理和查询数量、单价、金额")
        '
        'rdbJQtyManage
        '
        Me.rdbJQtyManage.Location = New System.Drawing.Point(12, 16)
        Me.rdbJQtyManage.Name = "rdbJQtyManage"
        Me.rdbJQtyManage.Size = New System.Drawing.Size(92, 24)
        Me.rdbJQtyManage.TabIndex = 0
        Me.rdbJQtyManage.Text = "数量权限"
        Me.tipUIUser.SetToolTip(Me.rdbJQtyManage, "表示该用户只能处理和查询数量")
        '
        'pnlBtn
        '
        Me.pnlBtn.Controls.Add(Me.btnPCancel)
        Me.pnlBtn.Controls.Add(Me.btnPSure)
        Me.pnlBtn.Location = New System.Drawing.Point(46, 355)
        Me.pnlBtn.Name = "pnlBtn"
        Me.pnlBtn.Size = New System.Drawing.Size(220, 24)
        Me.pnlBtn.TabIndex = 8
        '
        'chkJModifyClientCredit
        '
        Me.chkJModifyClientCredit.Location = New System.Drawing.Point(12, 96)
        Me.chkJModifyClientCredit.Name = "chkJModifyClientCredit"
        Me.chkJModifyClientCredit.Size = New System.Drawing.Size(164, 18)
        Me.chkJModifyClientCredit.TabIndex = 10
        Me.chkJModifyClientCredit.Text = "修改客户信用额度"
        Me.chkJModifyClientCredit.Visible = True
        '
        'UserCreateForm
        '
        Me.ClientSize = New System.Drawing.Size(318, 404)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "UserCreateForm"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "设置用户"
        Me.pnlUIUser.ResumeLayout(False)
        Me.pnlUIUser.PerformLayout()
        Me.pnlUserGroup.ResumeLayout(False)
        Me.pnlUserGroup.PerformLayout()
        Me.pnlOldPassWord.ResumeLayout(False)
        Me.pnlOldPassWord.PerformLayout()
        Me.pnlPassWord.ResumeLayout(False)
        Me.pnlPassWord.PerformLayout()
        Me.grbJOtherPower.ResumeLayout(False)
        Me.pnlBtn.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
