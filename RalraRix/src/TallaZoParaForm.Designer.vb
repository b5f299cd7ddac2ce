Partial Class TallaZoParaForm
    Inherits UISer

    'Form 重写 Dispose，以清理组件列表。
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblTimeHandOver As System.Windows.Forms.Label
    Friend WithEvents nudTimeHandOver As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblExplain As System.Windows.Forms.Label
    Friend WithEvents btnPOK As System.Windows.Forms.Button
    Friend WithEvents btnPCancel As System.Windows.Forms.Button

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TallaZoParaForm))
    Me.lblTimeHandOver = New System.Windows.Forms.Label
    Me.nudTimeHandOver = New System.Windows.Forms.NumericUpDown
    Me.lblExplain = New System.Windows.Forms.Label
    Me.btnPOK = New System.Windows.Forms.Button
    Me.btnPCancel = New System.Windows.Forms.Button
    Me.pnlUIServer.SuspendLayout()
    CType(Me.nudTimeHandOver, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'pnlUIServer
    '
    Me.pnlUIServer.Controls.Add(Me.btnPCancel)
    Me.pnlUIServer.Controls.Add(Me.btnPOK)
    Me.pnlUIServer.Controls.Add(Me.lblExplain)
    Me.pnlUIServer.Controls.Add(Me.nudTimeHandOver)
    Me.pnlUIServer.Controls.Add(Me.lblTimeHandOver)
    Me.pnlUIServer.Size = New System.Drawing.Size(296, 117)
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
    'lblTimeHandOver
    '
    Me.lblTimeHandOver.AutoSize = True
    Me.lblTimeHandOver.Location = New System.Drawing.Point(16, 20)
    Me.lblTimeHandOver.Name = "lblTimeHandOver"
    Me.lblTimeHandOver.Size = New System.Drawing.Size(137, 12)
    Me.lblTimeHandOver.TabIndex = 0
    Me.lblTimeHandOver.Text = "IP定期提交时间(分钟)："
    '
    'nudTimeHandOver
    '
    Me.nudTimeHandOver.Location = New System.Drawing.Point(162, 16)
    Me.nudTimeHandOver.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
    Me.nudTimeHandOver.Name = "nudTimeHandOver"
    Me.nudTimeHandOver.Size = New System.Drawing.Size(48, 21)
    Me.nudTimeHandOver.TabIndex = 1
    '
    'lblExplain
    '
    Me.lblExplain.AutoSize = True
    Me.lblExplain.Location = New System.Drawing.Point(218, 20)
    Me.lblExplain.Name = "lblExplain"
    Me.lblExplain.Size = New System.Drawing.Size(65, 12)
    Me.lblExplain.TabIndex = 2
    Me.lblExplain.Text = "(0,不提交)"
    '
    'btnPOK
    '
    Me.btnPOK.Location = New System.Drawing.Point(59, 72)
    Me.btnPOK.Name = "btnPOK"
    Me.btnPOK.Size = New System.Drawing.Size(75, 23)
    Me.btnPOK.TabIndex = 3
    Me.btnPOK.Text = "确定"
    '
    'btnPCancel
    '
    Me.btnPCancel.Location = New System.Drawing.Point(163, 72)
    Me.btnPCancel.Name = "btnPCancel"
    Me.btnPCancel.Size = New System.Drawing.Size(75, 23)
    Me.btnPCancel.TabIndex = 4
    Me.btnPCancel.Text = "取消"
    '
    'TallaZoParaForm
    '
    Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
    Me.ClientSize = New System.Drawing.Size(296, 117)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "TallaZoParaForm"
    Me.ShowInTaskbar = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.Text = "启网服务器参数设置"
    Me.pnlUIServer.ResumeLayout(False)
    Me.pnlUIServer.PerformLayout()
    CType(Me.nudTimeHandOver, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)

End Sub
End Class
