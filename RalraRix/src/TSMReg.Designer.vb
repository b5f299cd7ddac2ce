<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TSMReg
    Inherits UISer

    'Form 重写 Dispose，以清理组件列表。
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

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TSMReg))
        Me.lblUserCode = New System.Windows.Forms.Label
        Me.lblRegCode = New System.Windows.Forms.Label
        Me.txtUserCode = New System.Windows.Forms.TextBox
        Me.txtRegCode = New System.Windows.Forms.TextBox
        Me.btnReg = New System.Windows.Forms.Button
        Me.pnlReg = New System.Windows.Forms.Panel
        Me.pnlReg.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlUIServer
        '
        Me.pnlUIServer.Size = New System.Drawing.Size(289, 139)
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
        'lblUserCode
        '
        Me.lblUserCode.AutoSize = True
        Me.lblUserCode.Location = New System.Drawing.Point(33, 28)
        Me.lblUserCode.Name = "lblUserCode"
        Me.lblUserCode.Size = New System.Drawing.Size(53, 12)
        Me.lblUserCode.TabIndex = 0
        Me.lblUserCode.Text = "用户号："
        '
        'lblRegCode
        '
        Me.lblRegCode.AutoSize = True
        Me.lblRegCode.Location = New System.Drawing.Point(33, 69)
        Me.lblRegCode.Name = "lblRegCode"
        Me.lblRegCode.Size = New System.Drawing.Size(53, 12)
        Me.lblRegCode.TabIndex = 1
        Me.lblRegCode.Text = "注册码："
        '
        'txtUserCode
        '
        Me.txtUserCode.Enabled = False
        Me.txtUserCode.Location = New System.Drawing.Point(92, 25)
        Me.txtUserCode.Name = "txtUserCode"
        Me.txtUserCode.Size = New System.Drawing.Size(158, 21)
        Me.txtUserCode.TabIndex = 2
        '
        'txtRegCode
        '
        Me.txtRegCode.Location = New System.Drawing.Point(92, 64)
        Me.txtRegCode.Name = "txtRegCode"
        Me.txtRegCode.Size = New System.Drawing.Size(158, 21)
        Me.txtRegCode.TabIndex = 3
        '
        'btnReg
        '
        Me.btnReg.Location = New System.Drawing.Point(211, 100)
        Me.btnReg.Name = "btnReg"
        Me.btnReg.Size = New System.Drawing.Size(66, 23)
        Me.btnReg.TabIndex = 4
        Me.btnReg.Text = "注册"
        Me.btnReg.UseVisualStyleBackColor = True
        '
        'pnlReg
        '
        Me.pnlReg.BackColor = System.Drawing.Color.Transparent
        Me.pnlReg.Controls.Add(Me.txtUserCode)
        Me.pnlReg.Controls.Add(Me.btnReg)
        Me.pnlReg.Controls.Add(Me.lblUserCode)
        Me.pnlReg.Controls.Add(Me.txtRegCode)
        Me.pnlReg.Controls.Add(Me.lblRegCode)
        Me.pnlReg.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlReg.Location = New System.Drawing.Point(0, 0)
        Me.pnlReg.Name = "pnlReg"
        Me.pnlReg.Size = New System.Drawing.Size(289, 139)
        Me.pnlReg.TabIndex = 5
        '
        'TSMReg
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(289, 139)
        Me.Controls.Add(Me.pnlReg)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "TSMReg"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "移动终端注册"
        Me.Controls.SetChildIndex(Me.pnlUIServer, 0)
        Me.Controls.SetChildIndex(Me.pnlReg, 0)
        Me.pnlReg.ResumeLayout(False)
        Me.pnlReg.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblUserCode As System.Windows.Forms.Label
    Friend WithEvents lblRegCode As System.Windows.Forms.Label
    Friend WithEvents txtUserCode As System.Windows.Forms.TextBox
    Friend WithEvents txtRegCode As System.Windows.Forms.TextBox
    Friend WithEvents btnReg As System.Windows.Forms.Button
    Friend WithEvents pnlReg As System.Windows.Forms.Panel
End Class
