Partial Class UISer
    Inherits SystemShare.ImeForm

    'Form 重写 Dispose，以清理组件列表。
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UISer))
        Me.pnlUIServer = New System.Windows.Forms.Panel
        Me.imgUIServer = New System.Windows.Forms.ImageList(Me.components)
        Me.tipServer = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'pnlUIServer
        '
        Me.pnlUIServer.BackColor = System.Drawing.Color.Transparent
        Me.pnlUIServer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlUIServer.Location = New System.Drawing.Point(0, 0)
        Me.pnlUIServer.Name = "pnlUIServer"
        Me.pnlUIServer.Size = New System.Drawing.Size(648, 429)
        Me.pnlUIServer.TabIndex = 1
        '
        'imgUIServer
        '
        Me.imgUIServer.ImageStream = CType(resources.GetObject("imgUIServer.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgUIServer.TransparentColor = System.Drawing.Color.Transparent
        Me.imgUIServer.Images.SetKeyName(0, "")
        Me.imgUIServer.Images.SetKeyName(1, "")
        Me.imgUIServer.Images.SetKeyName(2, "")
        Me.imgUIServer.Images.SetKeyName(3, "")
        Me.imgUIServer.Images.SetKeyName(4, "")
        Me.imgUIServer.Images.SetKeyName(5, "")
        '
        'UISer
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(648, 429)
        Me.Controls.Add(Me.pnlUIServer)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "UISer"
        Me.ResumeLayout(False)

    End Sub
    Protected WithEvents pnlUIServer As System.Windows.Forms.Panel
    Protected WithEvents imgUIServer As System.Windows.Forms.ImageList
    Protected WithEvents tipServer As System.Windows.Forms.ToolTip
End Class
