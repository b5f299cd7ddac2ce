<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DeptLoginForm
    Inherits UserManage.UIUser

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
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

    Friend WithEvents lblOperDeptID As System.Windows.Forms.Label
    Friend WithEvents cmbOperDeptID As System.Windows.Forms.ComboBox
    Friend WithEvents pnlJAccountSetID As System.Windows.Forms.Panel
    Friend WithEvents lblJAccountSetNameText As System.Windows.Forms.Label
    Friend WithEvents lblJAccountSetName As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents lblJUserNameText As System.Windows.Forms.Label
    Friend WithEvents lblJUserName As System.Windows.Forms.Label
    Friend WithEvents pnlAccountName As System.Windows.Forms.Panel
    Friend WithEvents lblAccountNameText As System.Windows.Forms.Label
    Friend WithEvents lblAccountName As System.Windows.Forms.Label
    Friend WithEvents pnlUserName As System.Windows.Forms.Panel
    Friend WithEvents btnPSure As System.Windows.Forms.Button
    Friend WithEvents btnPCancel As System.Windows.Forms.Button
    '注: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DeptLoginForm))
        Me.lblOperDeptID = New System.Windows.Forms.Label
        Me.cmbOperDeptID = New System.Windows.Forms.ComboBox
        Me.pnlJAccountSetID = New System.Windows.Forms.Panel
        Me.lblJAccountSetNameText = New System.Windows.Forms.Label
        Me.lblJAccountSetName = New System.Windows.Forms.Label
        Me.pnlAccountName = New System.Windows.Forms.Panel
        Me.lblAccountNameText = New System.Windows.Forms.Label
        Me.lblAccountName = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.pnlUserName = New System.Windows.Forms.Panel
        Me.lblJUserNameText = New System.Windows.Forms.Label
        Me.lblJUserName = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.btnPSure = New System.Windows.Forms.Button
        Me.btnPCancel = New System.Windows.Forms.Button
        Me.pnlJAccountSetID.SuspendLayout()
        Me.pnlAccountName.SuspendLayout()
        Me.pnlUserName.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlUIUser
        '
        Me.pnlUIUser.BackColor = System.Drawing.SystemColors.Control
        Me.pnlUIUser.Dock = System.Windows.Forms.DockStyle.None
        Me.pnlUIUser.Size = New System.Drawing.Size(181, 280)
        Me.pnlUIUser.Visible = False
        '
        'imgUIUser
        '
        Me.imgUIUser.ImageStream = CType(resources.GetObject("imgUIUser.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgUIUser.Images.SetKeyName(0, "")
        Me.imgUIUser.Images.SetKeyName(1, "")
        Me.imgUIUser.Images.SetKeyName(2, "")
        Me.imgUIUser.Images.SetKeyName(3, "")
        '
        'lblOperDeptID
        '
        Me.lblOperDeptID.AutoSize = True
        Me.lblOperDeptID.Location = New System.Drawing.Point(25, 8)
        Me.lblOperDeptID.Name = "lblOperDeptID"
        Me.lblOperDeptID.Size = New System.Drawing.Size(65, 12)
        Me.lblOperDeptID.TabIndex = 11
        Me.lblOperDeptID.Text = "业务机构："
        '
        'cmbOperDeptID
        '
        Me.cmbOperDeptID.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbOperDeptID.Location = New System.Drawing.Point(90, 4)
        Me.cmbOperDeptID.MaxLength = 10
        Me.cmbOperDeptID.Name = "cmbOperDeptID"
        Me.cmbOperDeptID.Size = New System.Drawing.Size(136, 20)
        Me.cmbOperDeptID.TabIndex = 12
        '
        'pnlJAccountSetID
        '
        Me.pnlJAccountSetID.BackColor = System.Drawing.Color.Transparent
        Me.pnlJAccountSetID.Controls.Add(Me.lblJAccountSetNameText)
        Me.pnlJAccountSetID.Controls.Add(Me.lblJAccountSetName)
        Me.pnlJAccountSetID.Controls.Add(Me.cmbOperDeptID)
        Me.pnlJAccountSetID.Controls.Add(Me.lblOperDeptID)
        Me.pnlJAccountSetID.Location = New System.Drawing.Point(178, 154)
        Me.pnlJAccountSetID.Name = "pnlJAccountSetID"
        Me.pnlJAccountSetID.Size = New System.Drawing.Size(240, 32)
        Me.pnlJAccountSetID.TabIndex = 13
        '
        'lblJAccountSetNameText
        '
        Me.lblJAccountSetNameText.Location = New System.Drawing.Point(96, 40)
        Me.lblJAccountSetNameText.Name = "lblJAccountSetNameText"
        Me.lblJAccountSetNameText.Size = New System.Drawing.Size(136, 16)
        Me.lblJAccountSetNameText.TabIndex = 4
        '
        'lblJAccountSetName
        '
        Me.lblJAccountSetName.Location = New System.Drawing.Point(8, 40)
        Me.lblJAccountSetName.Name = "lblJAccountSetName"
        Me.lblJAccountSetName.Size = New System.Drawing.Size(72, 16)
        Me.lblJAccountSetName.TabIndex = 3
        Me.lblJAccountSetName.Text = "账套名称："
        '
        'pnlAccountName
        '
        Me.pnlAccountName.BackColor = System.Drawing.Color.Transparent
        Me.pnlAccountName.Controls.Add(Me.lblAccountNameText)
        Me.pnlAccountName.Controls.Add(Me.lblAccountName)
        Me.pnlAccountName.Controls.Add(Me.Label1)
        Me.pnlAccountName.Controls.Add(Me.Label2)
        Me.pnlAccountName.Location = New System.Drawing.Point(178, 90)
        Me.pnlAccountName.Name = "pnlAccountName"
        Me.pnlAccountName.Size = New System.Drawing.Size(240, 32)
        Me.pnlAccountName.TabIndex = 14
        '
        'lblAccountNameText
        '
        Me.lblAccountNameText.BackColor = System.Drawing.SystemColors.Window
        Me.lblAccountNameText.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblAccountNameText.Location = New System.Drawing.Point(90, 6)
        Me.lblAccountNameText.Name = "lblAccountNameText"
        Me.lblAccountNameText.Size = New System.Drawing.Size(136, 21)
        Me.lblAccountNameText.TabIndex = 6
        Me.lblAccountNameText.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblAccountName
        '
        Me.lblAccountName.AutoSize = True
        Me.lblAccountName.Location = New System.Drawing.Point(25, 11)
        Me.lblAccountName.Name = "lblAccountName"
        Me.lblAccountName.Size = New System.Drawing.Size(65, 12)
        Me.lblAccountName.TabIndex = 5
        Me.lblAccountName.Text = "账套编号："
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(96, 40)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(136, 16)
        Me.Label1.TabIndex = 4
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(72, 16)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "账套名称："
        '
        'pnlUserName
        '
        Me.pnlUserName.BackColor = System.Drawing.Color.Transparent
        Me.pnlUserName.Controls.Add(Me.lblJUserNameText)
        Me.pnlUserName.Controls.Add(Me.lblJUserName)
        Me.pnlUserName.Controls.Add(Me.Label7)
        Me.pnlUserName.Controls.Add(Me.Label8)
        Me.pnlUserName.Location = New System.Drawing.Point(178, 122)
        Me.pnlUserName.Name = "pnlUserName"
        Me.pnlUserName.Size = New System.Drawing.Size(240, 32)
        Me.pnlUserName.TabIndex = 15
        '
        'lblJUserNameText
        '
        Me.lblJUserNameText.BackColor = System.Drawing.SystemColors.Window
        Me.lblJUserNameText.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblJUserNameText.Location = New System.Drawing.Point(90, 6)
        Me.lblJUserNameText.Name = "lblJUserNameText"
        Me.lblJUserNameText.Size = New System.Drawing.Size(136, 21)
        Me.lblJUserNameText.TabIndex = 8
        Me.lblJUserNameText.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblJUserName
        '
        Me.lblJUserName.AutoSize = True
        Me.lblJUserName.Location = New System.Drawing.Point(25, 11)
        Me.lblJUserName.Name = "lblJUserName"
        Me.lblJUserName.Size = New System.Drawing.Size(65, 12)
        Me.lblJUserName.TabIndex = 7
        Me.lblJUserName.Text = "操 作 员："
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(96, 40)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(136, 16)
        Me.Label7.TabIndex = 4
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(8, 40)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(72, 16)
        Me.Label8.TabIndex = 3
        Me.Label8.Text = "账套名称："
        '
        'btnPSure
        '
        Me.btnPSure.BackColor = System.Drawing.SystemColors.Control
        Me.btnPSure.Font = New System.Drawing.Font("宋体", 10.0!)
        Me.btnPSure.Location = New System.Drawing.Point(223, 217)
        Me.btnPSure.Margin = New System.Windows.Forms.Padding(0)
        Me.btnPSure.Name = "btnPSure"
        Me.btnPSure.Size = New System.Drawing.Size(75, 32)
        Me.btnPSure.TabIndex = 22
        Me.btnPSure.Text = "确认(&O)"
        Me.btnPSure.UseVisualStyleBackColor = True
        '
        'btnPCancel
        '
        Me.btnPCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btnPCancel.Font = New System.Drawing.Font("宋体", 10.0!)
        Me.btnPCancel.Location = New System.Drawing.Point(313, 217)
        Me.btnPCancel.Margin = New System.Windows.Forms.Padding(0)
        Me.btnPCancel.Name = "btnPCancel"
        Me.btnPCancel.Size = New System.Drawing.Size(75, 32)
        Me.btnPCancel.TabIndex = 23
        Me.btnPCancel.Text = "取消(&X)"
        Me.btnPCancel.UseVisualStyleBackColor = True
        '
        'DeptLoginForm
        '
        Me.ClientSize = New System.Drawing.Size(460, 280)
        Me.Controls.Add(Me.btnPSure)
        Me.Controls.Add(Me.btnPCancel)
        Me.Controls.Add(Me.pnlAccountName)
        Me.Controls.Add(Me.pnlUserName)
        Me.Controls.Add(Me.pnlJAccountSetID)
        Me.DisableTheme = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.Name = "DeptLoginForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "选择业务机构"
        Me.Controls.SetChildIndex(Me.pnlUIUser, 0)
        Me.Controls.SetChildIndex(Me.pnlJAccountSetID, 0)
        Me.Controls.SetChildIndex(Me.pnlUserName, 0)
        Me.Controls.SetChildIndex(Me.pnlAccountName, 0)
        Me.Controls.SetChildIndex(Me.btnPCancel, 0)
        Me.Controls.SetChildIndex(Me.btnPSure, 0)
        Me.pnlJAccountSetID.ResumeLayout(False)
        Me.pnlJAccountSetID.PerformLayout()
        Me.pnlAccountName.ResumeLayout(False)
        Me.pnlAccountName.PerformLayout()
        Me.pnlUserName.ResumeLayout(False)
        Me.pnlUserName.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
