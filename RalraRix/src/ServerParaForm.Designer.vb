<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ServerParaForm
    Inherits RalraRix.UISer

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

    Friend WithEvents lblJServer As System.Windows.Forms.Label
    Friend WithEvents txtJServer As System.Windows.Forms.TextBox
    Friend WithEvents btnPSure As System.Windows.Forms.Button
    Friend WithEvents btnPCancel As System.Windows.Forms.Button
    Friend WithEvents lblSplitter As System.Windows.Forms.Label
    Friend WithEvents lblSplitter2 As System.Windows.Forms.Label
    Friend WithEvents pnlSQL As System.Windows.Forms.Panel
    Friend WithEvents txtJLogUser As System.Windows.Forms.TextBox
    Friend WithEvents lblJLogUser As System.Windows.Forms.Label
    Friend WithEvents txtJLogPw As System.Windows.Forms.TextBox
    Friend WithEvents lblJLogPw As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents rdbSQL As System.Windows.Forms.RadioButton
    Friend WithEvents rdbWindows As System.Windows.Forms.RadioButton
    Friend WithEvents lblTip As System.Windows.Forms.Label
    Friend WithEvents pnlConnect As System.Windows.Forms.Panel
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ServerParaForm))
        Me.lblJServer = New System.Windows.Forms.Label
        Me.txtJServer = New System.Windows.Forms.TextBox
        Me.btnPSure = New System.Windows.Forms.Button
        Me.btnPCancel = New System.Windows.Forms.Button
        Me.lblSplitter = New System.Windows.Forms.Label
        Me.lblSplitter2 = New System.Windows.Forms.Label
        Me.pnlConnect = New System.Windows.Forms.Panel
        Me.pnlSQL = New System.Windows.Forms.Panel
        Me.txtJLogUser = New System.Windows.Forms.TextBox
        Me.lblJLogUser = New System.Windows.Forms.Label
        Me.txtJLogPw = New System.Windows.Forms.TextBox
        Me.lblJLogPw = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.rdbSQL = New System.Windows.Forms.RadioButton
        Me.rdbWindows = New System.Windows.Forms.RadioButton
        Me.lblTip = New System.Windows.Forms.Label
        Me.pnlUIServer.SuspendLayout()
        Me.pnlConnect.SuspendLayout()
        Me.pnlSQL.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlUIServer
        '
        Me.pnlUIServer.Controls.Add(Me.lblTip)
        Me.pnlUIServer.Controls.Add(Me.pnlConnect)
        Me.pnlUIServer.Controls.Add(Me.txtJServer)
        Me.pnlUIServer.Controls.Add(Me.lblJServer)
        Me.pnlUIServer.Controls.Add(Me.lblSplitter2)
        Me.pnlUIServer.Controls.Add(Me.lblSplitter)
        Me.pnlUIServer.Controls.Add(Me.btnPSure)
        Me.pnlUIServer.Controls.Add(Me.btnPCancel)
        Me.pnlUIServer.Size = New System.Drawing.Size(382, 280)
        '
        'imgUIServer
        '
        Me.imgUIServer.ImageStream = CType(resources.GetObject("imgUIServer.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgUIServer.Images.SetKeyName(0, "")
        Me.imgUIServer.Images.SetKeyName(1, "")
        Me.imgUIServer.Images.SetKeyName(2, "")
        Me.imgUIServer.Images.SetKeyName(3, "")
        Me.imgUIServer.Images.SetKeyName(4, "")
        Me.imgUIServer.Images.SetKeyName(5, "")
        '
        'lblJServer
        '
        Me.lblJServer.AutoSize = True
        Me.lblJServer.Location = New System.Drawing.Point(16, 28)
        Me.lblJServer.Name = "lblJServer"
        Me.lblJServer.Size = New System.Drawing.Size(131, 12)
        Me.lblJServer.TabIndex = 13
        Me.lblJServer.Text = "SQL服务器名称(或IP)："
        '
        'txtJServer
        '
        Me.txtJServer.Location = New System.Drawing.Point(160, 24)
        Me.txtJServer.MaxLength = 80
        Me.txtJServer.Name = "txtJServer"
        Me.txtJServer.Size = New System.Drawing.Size(152, 21)
        Me.txtJServer.TabIndex = 14
        '
        'btnPSure
        '
        Me.btnPSure.Location = New System.Drawing.Point(75, 241)
        Me.btnPSure.Name = "btnPSure"
        Me.btnPSure.Size = New System.Drawing.Size(96, 27)
        Me.btnPSure.TabIndex = 15
        Me.btnPSure.Text = "测试连接"
        '
        'btnPCancel
        '
        Me.btnPCancel.Location = New System.Drawing.Point(203, 241)
        Me.btnPCancel.Name = "btnPCancel"
        Me.btnPCancel.Size = New System.Drawing.Size(96, 27)
        Me.btnPCancel.TabIndex = 16
        Me.btnPCancel.Text = "取消"
        '
        'lblSplitter
        '
        Me.lblSplitter.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSplitter.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSplitter.Location = New System.Drawing.Point(16, 56)
        Me.lblSplitter.Name = "lblSplitter"
        Me.lblSplitter.Size = New System.Drawing.Size(351, 2)
        Me.lblSplitter.TabIndex = 17
        '
        'lblSplitter2
        '
        Me.lblSplitter2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSplitter2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSplitter2.Location = New System.Drawing.Point(16, 204)
        Me.lblSplitter2.Name = "lblSplitter2"
        Me.lblSplitter2.Size = New System.Drawing.Size(351, 2)
        Me.lblSplitter2.TabIndex = 20
        '
        'pnlConnect
        '
        Me.pnlConnect.Controls.Add(Me.pnlSQL)
        Me.pnlConnect.Controls.Add(Me.Label1)
        Me.pnlConnect.Controls.Add(Me.rdbSQL)
        Me.pnlConnect.Controls.Add(Me.rdbWindows)
        Me.pnlConnect.Location = New System.Drawing.Point(16, 62)
        Me.pnlConnect.Name = "pnlConnect"
        Me.pnlConnect.Size = New System.Drawing.Size(342, 138)
        Me.pnlConnect.TabIndex = 23
        '
        'pnlSQL
        '
        Me.pnlSQL.Controls.Add(Me.txtJLogUser)
        Me.pnlSQL.Controls.Add(Me.lblJLogUser)
        Me.pnlSQL.Controls.Add(Me.txtJLogPw)
        Me.pnlSQL.Controls.Add(Me.lblJLogPw)
        Me.pnlSQL.Location = New System.Drawing.Point(24, 72)
        Me.pnlSQL.Name = "pnlSQL"
        Me.pnlSQL.Size = New System.Drawing.Size(296, 64)
        Me.pnlSQL.TabIndex = 26
        '
        'txtJLogUser
        '
        Me.txtJLogUser.Location = New System.Drawing.Point(120, 6)
        Me.txtJLogUser.MaxLength = 30
        Me.txtJLogUser.Name = "txtJLogUser"
        Me.txtJLogUser.Size = New System.Drawing.Size(152, 21)
        Me.txtJLogUser.TabIndex = 10
        '
        'lblJLogUser
        '
        Me.lblJLogUser.AutoSize = True
        Me.lblJLogUser.Location = New System.Drawing.Point(8, 8)
        Me.lblJLogUser.Name = "lblJLogUser"
        Me.lblJLogUser.Size = New System.Drawing.Size(53, 12)
        Me.lblJLogUser.TabIndex = 9
        Me.lblJLogUser.Text = "登录名："
        '
        'txtJLogPw
        '
        Me.txtJLogPw.Location = New System.Drawing.Point(120, 34)
        Me.txtJLogPw.MaxLength = 20
        Me.txtJLogPw.Name = "txtJLogPw"
        Me.txtJLogPw.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtJLogPw.Size = New System.Drawing.Size(152, 21)
        Me.txtJLogPw.TabIndex = 12
        '
        'lblJLogPw
        '
        Me.lblJLogPw.AutoSize = True
        Me.lblJLogPw.Location = New System.Drawing.Point(8, 36)
        Me.lblJLogPw.Name = "lblJLogPw"
        Me.lblJLogPw.Size = New System.Drawing.Size(41, 12)
        Me.lblJLogPw.TabIndex = 11
        Me.lblJLogPw.Text = "密码："
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(2, 2)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 12)
        Me.Label1.TabIndex = 25
        Me.Label1.Text = "连接使用："
        '
        'rdbSQL
        '
        Me.rdbSQL.Location = New System.Drawing.Point(16, 48)
        Me.rdbSQL.Name = "rdbSQL"
        Me.rdbSQL.Size = New System.Drawing.Size(144, 24)
        Me.rdbSQL.TabIndex = 24
        Me.rdbSQL.Text = "SQL Server身份验证"
        '
        'rdbWindows
        '
        Me.rdbWindows.Location = New System.Drawing.Point(16, 22)
        Me.rdbWindows.Name = "rdbWindows"
        Me.rdbWindows.Size = New System.Drawing.Size(128, 24)
        Me.rdbWindows.TabIndex = 23
        Me.rdbWindows.Text = "Windows身份验证"
        '
        'lblTip
        '
        Me.lblTip.AutoSize = True
        Me.lblTip.Location = New System.Drawing.Point(18, 216)
        Me.lblTip.Name = "lblTip"
        Me.lblTip.Size = New System.Drawing.Size(287, 12)
        Me.lblTip.TabIndex = 24
        Me.lblTip.Text = "SQL Server 2000 请安装SQL Server 2000 SP4补丁．" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'ServerParaForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(382, 280)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(390, 310)
        Me.MinimizeBox = False
        Me.Name = "ServerParaForm"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "SQL服务器参数设置"
        Me.pnlUIServer.ResumeLayout(False)
        Me.pnlUIServer.PerformLayout()
        Me.pnlConnect.ResumeLayout(False)
        Me.pnlConnect.PerformLayout()
        Me.pnlSQL.ResumeLayout(False)
        Me.pnlSQL.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
