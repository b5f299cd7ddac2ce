Partial Class UIUser

#Region " Windows 窗体设计器生成的代码 "

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    Protected WithEvents pnlUIUser As System.Windows.Forms.Panel
    Protected WithEvents tipUIUser As System.Windows.Forms.ToolTip
    Protected WithEvents imgUIUser As System.Windows.Forms.ImageList
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UIUser))
        Me.pnlUIUser = New System.Windows.Forms.Panel
        Me.tipUIUser = New System.Windows.Forms.ToolTip(Me.components)
        Me.imgUIUser = New System.Windows.Forms.ImageList(Me.components)
        Me.SuspendLayout()
        '
        'pnlUIUser
        '
        Me.pnlUIUser.BackColor = System.Drawing.Color.Transparent
        Me.pnlUIUser.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlUIUser.Location = New System.Drawing.Point(0, 0)
        Me.pnlUIUser.Name = "pnlUIUser"
        Me.pnlUIUser.Size = New System.Drawing.Size(648, 453)
        Me.pnlUIUser.TabIndex = 0
        '
        'tipUIUser
        '
        Me.tipUIUser.AutoPopDelay = 10000
        Me.tipUIUser.InitialDelay = 100
        Me.tipUIUser.ReshowDelay = 100
        '
        'imgUIUser
        '
        Me.imgUIUser.ImageStream = CType(resources.GetObject("imgUIUser.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgUIUser.TransparentColor = System.Drawing.Color.Transparent
        Me.imgUIUser.Images.SetKeyName(0, "")
        Me.imgUIUser.Images.SetKeyName(1, "")
        Me.imgUIUser.Images.SetKeyName(2, "")
        Me.imgUIUser.Images.SetKeyName(3, "")
        '
        'UIUser
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(648, 453)
        Me.Controls.Add(Me.pnlUIUser)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "UIUser"
        Me.ResumeLayout(False)

    End Sub

#End Region

#Region " 重载 Dispose "

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

#End Region

End Class
