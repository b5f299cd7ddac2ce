<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AdminPasswordForm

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

    '为 Windows 窗体设计器的必需
    Private components As System.ComponentModel.IContainer

    Friend WithEvents btnPCancel As System.Windows.Forms.Button
    Friend WithEvents btnPSure As System.Windows.Forms.Button
    Friend WithEvents txtOldPw As System.Windows.Forms.TextBox
    Friend WithEvents lblOldPw As System.Windows.Forms.Label
    Friend WithEvents txtAdmin As System.Windows.Forms.TextBox
    Friend WithEvents lblAdmin As System.Windows.Forms.Label
    Friend WithEvents pnlnewPw As System.Windows.Forms.Panel
    Friend WithEvents txtPwSure As System.Windows.Forms.TextBox
    Friend WithEvents txtNewPw As System.Windows.Forms.TextBox
    Friend WithEvents lblPwSure As System.Windows.Forms.Label
    Friend WithEvents lblNewPw As System.Windows.Forms.Label
    Friend WithEvents pnlBtn As System.Windows.Forms.Panel
    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AdminPasswordForm))
        Me.txtOldPw = New System.Windows.Forms.TextBox
        Me.lblOldPw = New System.Windows.Forms.Label
        Me.btnPCancel = New System.Windows.Forms.Button
        Me.btnPSure = New System.Windows.Forms.Button
        Me.txtAdmin = New System.Windows.Forms.TextBox
        Me.lblAdmin = New System.Windows.Forms.Label
        Me.pnlnewPw = New System.Windows.Forms.Panel
        Me.txtPwSure = New System.Windows.Forms.TextBox
        Me.txtNewPw = New System.Windows.Forms.TextBox
        Me.lblPwSure = New System.Windows.Forms.Label
        Me.lblNewPw = New System.Windows.Forms.Label
        Me.pnlBtn = New System.Windows.Forms.Panel
        Me.pnlUIServer.SuspendLayout()
        Me.pnlnewPw.SuspendLayout()
        Me.pnlBtn.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlUIServer
        '
        Me.pnlUIServer.Controls.Add(Me.pnlBtn)
        Me.pnlUIServer.Controls.Add(Me.pnlnewPw)
        Me.pnlUIServer.Controls.Add(Me.txtAdmin)
        Me.pnlUIServer.Controls.Add(Me.lblAdmin)
        Me.pnlUIServer.Controls.Add(Me.txtOldPw)
        Me.pnlUIServer.Controls.Add(Me.lblOldPw)
        Me.pnlUIServer.Size = New System.Drawing.Size(312, 220)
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
        'txtOldPw
        '
        Me.txtOldPw.Location = New System.Drawing.Point(128, 59)
        Me.txtOldPw.MaxLength = 20
        Me.txtOldPw.Name = "txtOldPw"
        Me.txtOldPw.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtOldPw.Size = New System.Drawing.Size(128, 21)
        Me.txtOldPw.TabIndex = 4
        '
        'lblOldPw
        '
        Me.lblOldPw.AutoSize = True
        Me.lblOldPw.Location = New System.Drawing.Point(56, 64)
        Me.lblOldPw.Name = "lblOldPw"
        Me.lblOldPw.Size = New System.Drawing.Size(53, 12)
        Me.lblOldPw.TabIndex = 3
        Me.lblOldPw.Text = "原密码："
        '
        'btnPCancel
        '
        Me.btnPCancel.BackColor = System.Drawing.Color.Transparent
        Me.btnPCancel.Location = New System.Drawing.Point(120, 8)
        Me.btnPCancel.Name = "btnPCancel"
        Me.btnPCancel.Size = New System.Drawing.Size(80, 23)
        Me.btnPCancel.TabIndex = 21
        Me.btnPCancel.Text = "取消(&X)"
        Me.btnPCancel.UseVisualStyleBackColor = False
        '
        'btnPSure
        '
        Me.btnPSure.BackColor = System.Drawing.Color.Transparent
        Me.btnPSure.Location = New System.Drawing.Point(8, 8)
        Me.btnPSure.Name = "btnPSure"
        Me.btnPSure.Size = New System.Drawing.Size(80, 23)
        Me.btnPSure.TabIndex = 20
        Me.btnPSure.Text = "确定(&O)"
        Me.btnPSure.UseVisualStyleBackColor = False
        '
        'txtAdmin
        '
        Me.txtAdmin.BackColor = System.Drawing.SystemColors.Window
        Me.txtAdmin.Enabled = False
        Me.txtAdmin.Location = New System.Drawing.Point(128, 29)
        Me.txtAdmin.MaxLength = 30
        Me.txtAdmin.Name = "txtAdmin"
        Me.txtAdmin.Size = New System.Drawing.Size(128, 21)
        Me.txtAdmin.TabIndex = 2
        Me.txtAdmin.Text = "服务器管理员"
        '
        'lblAdmin
        '
        Me.lblAdmin.AutoSize = True
        Me.lblAdmin.Location = New System.Drawing.Point(56, 32)
        Me.lblAdmin.Name = "lblAdmin"
        Me.lblAdmin.Size = New System.Drawing.Size(53, 12)
        Me.lblAdmin.TabIndex = 1
        Me.lblAdmin.Text = "用户名："
        '
        'pnlnewPw
        '
        Me.pnlnewPw.Controls.Add(Me.txtPwSure)
        Me.pnlnewPw.Controls.Add(Me.txtNewPw)
        Me.pnlnewPw.Controls.Add(Me.lblPwSure)
        Me.pnlnewPw.Controls.Add(Me.lblNewPw)
        Me.pnlnewPw.Location = New System.Drawing.Point(48, 80)
        Me.pnlnewPw.Name = "pnlnewPw"
        Me.pnlnewPw.Size = New System.Drawing.Size(224, 64)
        Me.pnlnewPw.TabIndex = 5
        '
        'txtPwSure
        '
        Me.txtPwSure.Location = New System.Drawing.Point(80, 40)
        Me.txtPwSure.MaxLength = 20
        Me.txtPwSure.Name = "txtPwSure"
        Me.txtPwSure.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPwSure.Size = New System.Drawing.Size(128, 21)
        Me.txtPwSure.TabIndex = 3
        '
        'txtNewPw
        '
        Me.txtNewPw.Location = New System.Drawing.Point(80, 8)
        Me.txtNewPw.MaxLength = 20
        Me.txtNewPw.Name = "txtNewPw"
        Me.txtNewPw.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtNewPw.Size = New System.Drawing.Size(128, 21)
        Me.txtNewPw.TabIndex = 1
        '
        'lblPwSure
        '
        Me.lblPwSure.AutoSize = True
        Me.lblPwSure.Location = New System.Drawing.Point(8, 45)
        Me.lblPwSure.Name = "lblPwSure"
        Me.lblPwSure.Size = New System.Drawing.Size(65, 12)
        Me.lblPwSure.TabIndex = 2
        Me.lblPwSure.Text = "密码确认："
        '
        'lblNewPw
        '
        Me.lblNewPw.AutoSize = True
        Me.lblNewPw.Location = New System.Drawing.Point(8, 13)
        Me.lblNewPw.Name = "lblNewPw"
        Me.lblNewPw.Size = New System.Drawing.Size(53, 12)
        Me.lblNewPw.TabIndex = 0
        Me.lblNewPw.Text = "新密码："
        '
        'pnlBtn
        '
        Me.pnlBtn.Controls.Add(Me.btnPSure)
        Me.pnlBtn.Controls.Add(Me.btnPCancel)
        Me.pnlBtn.Location = New System.Drawing.Point(53, 160)
        Me.pnlBtn.Name = "pnlBtn"
        Me.pnlBtn.Size = New System.Drawing.Size(206, 40)
        Me.pnlBtn.TabIndex = 22
        '
        'AdminPasswordForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(312, 220)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Name = "AdminPasswordForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "更改管理员密码"
        Me.pnlUIServer.ResumeLayout(False)
        Me.pnlUIServer.PerformLayout()
        Me.pnlnewPw.ResumeLayout(False)
        Me.pnlnewPw.PerformLayout()
        Me.pnlBtn.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
