Partial Class UserLoginForm

    'Form 重写 Dispose，以清理组件列表。
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer
    Friend WithEvents lblJUserID As System.Windows.Forms.Label
    Friend WithEvents lblJAccountSetID As System.Windows.Forms.Label
    Friend WithEvents txtJUserID As System.Windows.Forms.TextBox
    Friend WithEvents btnPSure As System.Windows.Forms.Button
    Friend WithEvents btnPCancel As System.Windows.Forms.Button
    Friend WithEvents pnlJAccountSetID As System.Windows.Forms.Panel
    Friend WithEvents pnlUserLogin As System.Windows.Forms.Panel
    Friend WithEvents txtJAccountSetID As System.Windows.Forms.TextBox
    Friend WithEvents lblDate As System.Windows.Forms.Label
    Friend WithEvents lblDateText As System.Windows.Forms.Label
    Friend WithEvents txtJPassword As System.Windows.Forms.TextBox
    Friend WithEvents lblJPassword As System.Windows.Forms.Label
    Friend WithEvents pnlUser As System.Windows.Forms.Panel
    Friend WithEvents btnAccManage As System.Windows.Forms.Button


    ''NOTE: The following procedure is required by the Windows Form Designer
    ''It can be modified using the Windows Form Designer.
    ''Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UserLoginForm))
        Me.lblJUserID = New System.Windows.Forms.Label()
        Me.lblJAccountSetID = New System.Windows.Forms.Label()
        Me.txtJUserID = New System.Windows.Forms.TextBox()
        Me.btnPSure = New System.Windows.Forms.Button()
        Me.btnPCancel = New System.Windows.Forms.Button()
        Me.pnlJAccountSetID = New System.Windows.Forms.Panel()
        Me.txtJAccountSetID = New System.Windows.Forms.TextBox()
        Me.cmbJAccountSetID = New System.Windows.Forms.ComboBox()
        Me.pnlUserLogin = New System.Windows.Forms.Panel()
        Me.lblDateText = New System.Windows.Forms.Label()
        Me.lblDate = New System.Windows.Forms.Label()
        Me.pnlUser = New System.Windows.Forms.Panel()
        Me.txtJPassword = New System.Windows.Forms.TextBox()
        Me.lblJPassword = New System.Windows.Forms.Label()
        Me.btnAccManage = New System.Windows.Forms.Button()
        Me.TimerScreen = New System.Windows.Forms.Timer(Me.components)
        Me.bwTheadWorker = New System.ComponentModel.BackgroundWorker()
        Me.lblUserName = New System.Windows.Forms.Label()
        Me.pnlJAccountSetID.SuspendLayout()
        Me.pnlUserLogin.SuspendLayout()
        Me.pnlUser.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlUIUser
        '
        Me.pnlUIUser.BackColor = System.Drawing.SystemColors.Control
        Me.pnlUIUser.Dock = System.Windows.Forms.DockStyle.None
        Me.pnlUIUser.Size = New System.Drawing.Size(171, 280)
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
        'lblJUserID
        '
        Me.lblJUserID.AutoSize = True
        Me.lblJUserID.Location = New System.Drawing.Point(31, 11)
        Me.lblJUserID.Name = "lblJUserID"
        Me.lblJUserID.Size = New System.Drawing.Size(65, 12)
        Me.lblJUserID.TabIndex = 3
        Me.lblJUserID.Text = "操 作 员："
        '
        'lblJAccountSetID
        '
        Me.lblJAccountSetID.AutoSize = True
        Me.lblJAccountSetID.Location = New System.Drawing.Point(31, 11)
        Me.lblJAccountSetID.Name = "lblJAccountSetID"
        Me.lblJAccountSetID.Size = New System.Drawing.Size(65, 12)
        Me.lblJAccountSetID.TabIndex = 1
        Me.lblJAccountSetID.Text = "账套编号："
        '
        'txtJUserID
        '
        Me.txtJUserID.BackColor = System.Drawing.SystemColors.Window
        Me.txtJUserID.Location = New System.Drawing.Point(96, 6)
        Me.txtJUserID.MaxLength = 20
        Me.txtJUserID.Name = "txtJUserID"
        Me.txtJUserID.Size = New System.Drawing.Size(124, 21)
        Me.txtJUserID.TabIndex = 3
        Me.tipUIUser.SetToolTip(Me.txtJUserID, "输入内容后按回车")
        '
        'btnPSure
        '
        Me.btnPSure.BackColor = System.Drawing.SystemColors.Control
        Me.btnPSure.Font = New System.Drawing.Font("宋体", 10.0!)
        Me.btnPSure.Location = New System.Drawing.Point(224, 216)
        Me.btnPSure.Margin = New System.Windows.Forms.Padding(0)
        Me.btnPSure.Name = "btnPSure"
        Me.btnPSure.Size = New System.Drawing.Size(75, 32)
        Me.btnPSure.TabIndex = 9
        Me.btnPSure.Text = "确认(&O)"
        Me.btnPSure.UseVisualStyleBackColor = True
        '
        'btnPCancel
        '
        Me.btnPCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btnPCancel.Font = New System.Drawing.Font("宋体", 10.0!)
        Me.btnPCancel.Location = New System.Drawing.Point(314, 216)
        Me.btnPCancel.Margin = New System.Windows.Forms.Padding(0)
        Me.btnPCancel.Name = "btnPCancel"
        Me.btnPCancel.Size = New System.Drawing.Size(75, 32)
        Me.btnPCancel.TabIndex = 10
        Me.btnPCancel.Text = "取消(&X)"
        Me.btnPCancel.UseVisualStyleBackColor = True
        '
        'pnlJAccountSetID
        '
        Me.pnlJAccountSetID.BackColor = System.Drawing.Color.Transparent
        Me.pnlJAccountSetID.Controls.Add(Me.txtJAccountSetID)
        Me.pnlJAccountSetID.Controls.Add(Me.cmbJAccountSetID)
        Me.pnlJAccountSetID.Controls.Add(Me.lblJAccountSetID)
        Me.pnlJAccountSetID.Location = New System.Drawing.Point(169, 91)
        Me.pnlJAccountSetID.Name = "pnlJAccountSetID"
        Me.pnlJAccountSetID.Size = New System.Drawing.Size(228, 32)
        Me.pnlJAccountSetID.TabIndex = 0
        '
        'txtJAccountSetID
        '
        Me.txtJAccountSetID.Location = New System.Drawing.Point(96, 6)
        Me.txtJAccountSetID.MaxLength = 20
        Me.txtJAccountSetID.Name = "txtJAccountSetID"
        Me.txtJAccountSetID.Size = New System.Drawing.Size(124, 21)
        Me.txtJAccountSetID.TabIndex = 2
        Me.tipUIUser.SetToolTip(Me.txtJAccountSetID, "输入内容后按回车")
        '
        'cmbJAccountSetID
        '
        Me.cmbJAccountSetID.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbJAccountSetID.Items.AddRange(New Object() {"1001"})
        Me.cmbJAccountSetID.Location = New System.Drawing.Point(96, 7)
        Me.cmbJAccountSetID.Name = "cmbJAccountSetID"
        Me.cmbJAccountSetID.Size = New System.Drawing.Size(124, 20)
        Me.cmbJAccountSetID.TabIndex = 3
        Me.cmbJAccountSetID.Visible = False
        '
        'pnlUserLogin
        '
        Me.pnlUserLogin.BackColor = System.Drawing.Color.Transparent
        Me.pnlUserLogin.Controls.Add(Me.lblDateText)
        Me.pnlUserLogin.Controls.Add(Me.lblDate)
        Me.pnlUserLogin.Location = New System.Drawing.Point(169, 191)
        Me.pnlUserLogin.Name = "pnlUserLogin"
        Me.pnlUserLogin.Size = New System.Drawing.Size(229, 32)
        Me.pnlUserLogin.TabIndex = 3
        '
        'lblDateText
        '
        Me.lblDateText.Location = New System.Drawing.Point(96, 6)
        Me.lblDateText.Name = "lblDateText"
        Me.lblDateText.Size = New System.Drawing.Size(124, 21)
        Me.lblDateText.TabIndex = 12
        Me.lblDateText.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblDate
        '
        Me.lblDate.AutoSize = True
        Me.lblDate.Location = New System.Drawing.Point(31, 10)
        Me.lblDate.Name = "lblDate"
        Me.lblDate.Size = New System.Drawing.Size(65, 12)
        Me.lblDate.TabIndex = 11
        Me.lblDate.Text = "日　　期："
        '
        'pnlUser
        '
        Me.pnlUser.BackColor = System.Drawing.Color.Transparent
        Me.pnlUser.Controls.Add(Me.txtJPassword)
        Me.pnlUser.Controls.Add(Me.txtJUserID)
        Me.pnlUser.Controls.Add(Me.lblJUserID)
        Me.pnlUser.Controls.Add(Me.lblJPassword)
        Me.pnlUser.Location = New System.Drawing.Point(169, 127)
        Me.pnlUser.Name = "pnlUser"
        Me.pnlUser.Size = New System.Drawing.Size(229, 64)
        Me.pnlUser.TabIndex = 1
        '
        'txtJPassword
        '
        Me.txtJPassword.Location = New System.Drawing.Point(96, 40)
        Me.txtJPassword.MaxLength = 20
        Me.txtJPassword.Name = "txtJPassword"
        Me.txtJPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtJPassword.Size = New System.Drawing.Size(124, 21)
        Me.txtJPassword.TabIndex = 4
        '
        'lblJPassword
        '
        Me.lblJPassword.AutoSize = True
        Me.lblJPassword.Location = New System.Drawing.Point(31, 45)
        Me.lblJPassword.Name = "lblJPassword"
        Me.lblJPassword.Size = New System.Drawing.Size(65, 12)
        Me.lblJPassword.TabIndex = 9
        Me.lblJPassword.Text = "密    码："
        '
        'btnAccManage
        '
        Me.btnAccManage.BackColor = System.Drawing.SystemColors.Control
        Me.btnAccManage.Font = New System.Drawing.Font("宋体", 10.0!)
        Me.btnAccManage.Location = New System.Drawing.Point(330, 216)
        Me.btnAccManage.Margin = New System.Windows.Forms.Padding(0)
        Me.btnAccManage.Name = "btnAccManage"
        Me.btnAccManage.Size = New System.Drawing.Size(75, 32)
        Me.btnAccManage.TabIndex = 6
        Me.btnAccManage.Text = "账套管理"
        Me.btnAccManage.UseVisualStyleBackColor = True
        Me.btnAccManage.Visible = False
        '
        'TimerScreen
        '
        Me.TimerScreen.Interval = 5000
        '
        'bwTheadWorker
        '
        Me.bwTheadWorker.WorkerReportsProgress = True
        Me.bwTheadWorker.WorkerSupportsCancellation = True
        '
        'lblUserName
        '
        Me.lblUserName.AutoSize = True
        Me.lblUserName.BackColor = System.Drawing.Color.Transparent
        Me.lblUserName.Location = New System.Drawing.Point(399, 100)
        Me.lblUserName.Name = "lblUserName"
        Me.lblUserName.Size = New System.Drawing.Size(41, 12)
        Me.lblUserName.TabIndex = 11
        Me.lblUserName.Text = "Label1"
        Me.lblUserName.Visible = False
        '
        'UserLoginForm
        '
        Me.ClientSize = New System.Drawing.Size(460, 280)
        Me.Controls.Add(Me.lblUserName)
        Me.Controls.Add(Me.btnAccManage)
        Me.Controls.Add(Me.pnlJAccountSetID)
        Me.Controls.Add(Me.pnlUser)
        Me.Controls.Add(Me.btnPCancel)
        Me.Controls.Add(Me.btnPSure)
        Me.Controls.Add(Me.pnlUserLogin)
        Me.DisableTheme = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "UserLoginForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "登录窗口"
        Me.Controls.SetChildIndex(Me.pnlUserLogin, 0)
        Me.Controls.SetChildIndex(Me.btnPSure, 0)
        Me.Controls.SetChildIndex(Me.btnPCancel, 0)
        Me.Controls.SetChildIndex(Me.pnlUser, 0)
        Me.Controls.SetChildIndex(Me.pnlJAccountSetID, 0)
        Me.Controls.SetChildIndex(Me.btnAccManage, 0)
        Me.Controls.SetChildIndex(Me.pnlUIUser, 0)
        Me.Controls.SetChildIndex(Me.lblUserName, 0)
        Me.pnlJAccountSetID.ResumeLayout(False)
        Me.pnlJAccountSetID.PerformLayout()
        Me.pnlUserLogin.ResumeLayout(False)
        Me.pnlUserLogin.PerformLayout()
        Me.pnlUser.ResumeLayout(False)
        Me.pnlUser.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents TimerScreen As System.Windows.Forms.Timer
    Friend WithEvents cmbJAccountSetID As System.Windows.Forms.ComboBox
    Friend WithEvents bwTheadWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents lblUserName As System.Windows.Forms.Label

End Class
