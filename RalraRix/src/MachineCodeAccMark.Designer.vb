<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MachineCodeAccMark
    Inherits RalraRix.MachineCodeMark

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意:  以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MachineCodeAccMark))
        Me.lblSelectAccountSetID = New System.Windows.Forms.Label()
        Me.chdlstAccountSetID = New System.Windows.Forms.CheckedListBox()
        Me.pnlUIServer.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlUIServer
        '
        Me.pnlUIServer.Controls.Add(Me.chdlstAccountSetID)
        Me.pnlUIServer.Controls.Add(Me.lblSelectAccountSetID)
        Me.pnlUIServer.Controls.SetChildIndex(Me.lblSelectAccountSetID, 0)
        Me.pnlUIServer.Controls.SetChildIndex(Me.chdlstAccountSetID, 0)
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
        Me.imgUIServer.Images.SetKeyName(6, "")
        '
        'lblSelectAccountSetID
        '
        Me.lblSelectAccountSetID.AutoSize = True
        Me.lblSelectAccountSetID.Location = New System.Drawing.Point(325, 61)
        Me.lblSelectAccountSetID.Name = "lblSelectAccountSetID"
        Me.lblSelectAccountSetID.Size = New System.Drawing.Size(65, 12)
        Me.lblSelectAccountSetID.TabIndex = 1
        Me.lblSelectAccountSetID.Text = "选择账套："
        '
        'chdlstAccountSetID
        '
        Me.chdlstAccountSetID.FormattingEnabled = True
        Me.chdlstAccountSetID.Location = New System.Drawing.Point(230, 88)
        Me.chdlstAccountSetID.Name = "chdlstAccountSetID"
        Me.chdlstAccountSetID.Size = New System.Drawing.Size(290, 244)
        Me.chdlstAccountSetID.TabIndex = 2
        '
        'MachineCodeAccMark
        '
        Me.ClientSize = New System.Drawing.Size(520, 381)
        Me.Name = "MachineCodeAccMark"
        Me.Text = "工作站/账套访问权限设置"
        Me.pnlUIServer.ResumeLayout(False)
        Me.pnlUIServer.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblSelectAccountSetID As System.Windows.Forms.Label
    Friend WithEvents chdlstAccountSetID As System.Windows.Forms.CheckedListBox
End Class
