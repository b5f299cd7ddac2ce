<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SetServerIP
#Region "Windows 窗体设计器生成的代码 "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SetServerIP))
        Me.btnYes = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.lblServerIP = New System.Windows.Forms.Label
        Me.lblServerPort = New System.Windows.Forms.Label
        Me.txtHttpAdress = New System.Windows.Forms.TextBox
        Me.txtHttpPort = New System.Windows.Forms.TextBox
        Me.lblMsg = New System.Windows.Forms.Label
        Me.pnlUIUser.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlUIUser
        '
        Me.pnlUIUser.Controls.Add(Me.lblMsg)
        Me.pnlUIUser.Controls.Add(Me.btnYes)
        Me.pnlUIUser.Controls.Add(Me.btnCancel)
        Me.pnlUIUser.Controls.Add(Me.lblServerIP)
        Me.pnlUIUser.Controls.Add(Me.lblServerPort)
        Me.pnlUIUser.Controls.Add(Me.txtHttpAdress)
        Me.pnlUIUser.Controls.Add(Me.txtHttpPort)
        Me.pnlUIUser.Size = New System.Drawing.Size(338, 199)
        '
        'imgUIUser
        '
        Me.imgUIUser.ImageStream = CType(resources.GetObject("imgUIUser.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgUIUser.Images.SetKeyName(0, "")
        Me.imgUIUser.Images.SetKeyName(1, "")
        Me.imgUIUser.Images.SetKeyName(2, "")
        Me.imgUIUser.Images.SetKeyName(3, "")
        '
        'btnYes
        '
        Me.btnYes.Location = New System.Drawing.Point(81, 154)
        Me.btnYes.Name = "btnYes"
        Me.btnYes.Size = New System.Drawing.Size(74, 22)
        Me.btnYes.TabIndex = 6
        Me.btnYes.Text = "连接"
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(183, 154)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(74, 22)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = "取消"
        '
        'lblServerIP
        '
        Me.lblServerIP.AutoSize = True
        Me.lblServerIP.Location = New System.Drawing.Point(39, 74)
        Me.lblServerIP.Name = "lblServerIP"
        Me.lblServerIP.Size = New System.Drawing.Size(77, 12)
        Me.lblServerIP.TabIndex = 2
        Me.lblServerIP.Text = "服务器地址："
        '
        'lblServerPort
        '
        Me.lblServerPort.AutoSize = True
        Me.lblServerPort.Location = New System.Drawing.Point(39, 111)
        Me.lblServerPort.Name = "lblServerPort"
        Me.lblServerPort.Size = New System.Drawing.Size(77, 12)
        Me.lblServerPort.TabIndex = 3
        Me.lblServerPort.Text = "服务器端口："
        '
        'txtHttpAdress
        '
        Me.txtHttpAdress.Location = New System.Drawing.Point(128, 69)
        Me.txtHttpAdress.Name = "txtHttpAdress"
        Me.txtHttpAdress.Size = New System.Drawing.Size(155, 21)
        Me.txtHttpAdress.TabIndex = 4
        '
        'txtHttpPort
        '
        Me.txtHttpPort.Location = New System.Drawing.Point(129, 107)
        Me.txtHttpPort.Name = "txtHttpPort"
        Me.txtHttpPort.Size = New System.Drawing.Size(155, 21)
        Me.txtHttpPort.TabIndex = 5
        Me.txtHttpPort.Text = "8088"
        '
        'lblMsg
        '
        Me.lblMsg.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMsg.Location = New System.Drawing.Point(59, 17)
        Me.lblMsg.Name = "lblMsg"
        Me.lblMsg.Size = New System.Drawing.Size(240, 32)
        Me.lblMsg.TabIndex = 8
        Me.lblMsg.Text = "未能连接到服务器,请输入服务器地址！"
        Me.lblMsg.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SetServerIP
        '
        Me.ClientSize = New System.Drawing.Size(338, 199)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SetServerIP"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "设置服务器地址"
        Me.pnlUIUser.ResumeLayout(False)
        Me.pnlUIUser.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
#End Region
    Friend WithEvents txtHttpPort As System.Windows.Forms.TextBox
    Friend WithEvents txtHttpAdress As System.Windows.Forms.TextBox
    Friend WithEvents btnYes As System.Windows.Forms.Button
    Friend WithEvents lblServerIP As System.Windows.Forms.Label
    Friend WithEvents lblServerPort As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblMsg As System.Windows.Forms.Label

End Class
