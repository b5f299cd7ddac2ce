Partial Class MachineCodeMark
#Region " Windows Form Designer generated code "

    'Form 重写 Dispose，以清理组件列表。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    'Note: 以下过程是 Windows 窗体设计器所必需的
    'In Windows Form Designer, you can change it by using ms.

    'Do not modify it using in the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MachineCodeMark))
        Me.lstMachineID = New System.Windows.Forms.ListBox
        Me.txtJMachineID = New System.Windows.Forms.TextBox
        Me.lblInputMacnineID = New System.Windows.Forms.Label
        Me.tlbMachineIDMark = New System.Windows.Forms.ToolBar
        Me.tbbPSave = New System.Windows.Forms.ToolBarButton
        Me.tbbPDelete = New System.Windows.Forms.ToolBarButton
        Me.tbbPExit = New System.Windows.Forms.ToolBarButton
        Me.lblMsg = New System.Windows.Forms.Label
        Me.pnlUIServer.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlUIServer
        '
        Me.pnlUIServer.Controls.Add(Me.lblMsg)
        Me.pnlUIServer.Size = New System.Drawing.Size(520, 381)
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
        'lstMachineID
        '
        Me.lstMachineID.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lstMachineID.ColumnWidth = 100
        Me.lstMachineID.ItemHeight = 12
        Me.lstMachineID.Location = New System.Drawing.Point(0, 88)
        Me.lstMachineID.MultiColumn = True
        Me.lstMachineID.Name = "lstMachineID"
        Me.lstMachineID.Size = New System.Drawing.Size(520, 244)
        Me.lstMachineID.TabIndex = 5
        '
        'txtJMachineID
        '
        Me.txtJMachineID.Location = New System.Drawing.Point(128, 56)
        Me.txtJMachineID.Name = "txtJMachineID"
        Me.txtJMachineID.Size = New System.Drawing.Size(152, 21)
        Me.txtJMachineID.TabIndex = 4
        '
        'lblInputMacnineID
        '
        Me.lblInputMacnineID.AutoSize = True
        Me.lblInputMacnineID.BackColor = System.Drawing.Color.Transparent
        Me.lblInputMacnineID.Location = New System.Drawing.Point(16, 61)
        Me.lblInputMacnineID.Name = "lblInputMacnineID"
        Me.lblInputMacnineID.Size = New System.Drawing.Size(89, 12)
        Me.lblInputMacnineID.TabIndex = 1
        Me.lblInputMacnineID.Text = "请输入机器号："
        '
        'tlbMachineIDMark
        '
        Me.tlbMachineIDMark.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tlbMachineIDMark.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tlbMachineIDMark.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tbbPSave, Me.tbbPDelete, Me.tbbPExit})
        Me.tlbMachineIDMark.Divider = False
        Me.tlbMachineIDMark.ImageList = Me.imgUIServer
        Me.tlbMachineIDMark.Location = New System.Drawing.Point(0, 0)
        Me.tlbMachineIDMark.Name = "tlbMachineIDMark"
        Me.tlbMachineIDMark.ShowToolTips = True
        Me.tlbMachineIDMark.Size = New System.Drawing.Size(520, 40)
        Me.tlbMachineIDMark.TabIndex = 0
        Me.tlbMachineIDMark.Wrappable = False
        '
        'tbbPSave
        '
        Me.tbbPSave.ImageIndex = 6
        Me.tbbPSave.Name = "tbbPSave"
        Me.tbbPSave.Tag = "PSave"
        Me.tbbPSave.Text = " 保存 "
        '
        'tbbPDelete
        '
        Me.tbbPDelete.ImageIndex = 2
        Me.tbbPDelete.Name = "tbbPDelete"
        Me.tbbPDelete.Tag = "PDelete"
        Me.tbbPDelete.Text = "删除"
        '
        'tbbPExit
        '
        Me.tbbPExit.ImageIndex = 5
        Me.tbbPExit.Name = "tbbPExit"
        Me.tbbPExit.Tag = "PExit"
        Me.tbbPExit.Text = "退出"
        '
        'lblMsg
        '
        Me.lblMsg.Location = New System.Drawing.Point(8, 343)
        Me.lblMsg.Name = "lblMsg"
        Me.lblMsg.Size = New System.Drawing.Size(464, 32)
        Me.lblMsg.TabIndex = 0
        Me.lblMsg.Text = "请先在客户机帮助界面查出机器号，然后输入该机器号。如：在列表中有该机器号，" & _
            "    则表示该机器号的客户机可以登录服务器。如果不需工作站访问限制，则全部清空。"
        '
        'MachineCodeMark
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(520, 381)
        Me.Controls.Add(Me.tlbMachineIDMark)
        Me.Controls.Add(Me.lblInputMacnineID)
        Me.Controls.Add(Me.txtJMachineID)
        Me.Controls.Add(Me.lstMachineID)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimumSize = New System.Drawing.Size(480, 360)
        Me.Name = "MachineCodeMark"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "工作站访问权限设置"
        Me.Controls.SetChildIndex(Me.pnlUIServer, 0)
        Me.Controls.SetChildIndex(Me.lstMachineID, 0)
        Me.Controls.SetChildIndex(Me.txtJMachineID, 0)
        Me.Controls.SetChildIndex(Me.lblInputMacnineID, 0)
        Me.Controls.SetChildIndex(Me.tlbMachineIDMark, 0)
        Me.pnlUIServer.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region

    Friend WithEvents lstMachineID As System.Windows.Forms.ListBox
    Friend WithEvents txtJMachineID As System.Windows.Forms.TextBox
    Friend WithEvents lblInputMacnineID As System.Windows.Forms.Label
    Friend WithEvents tlbMachineIDMark As System.Windows.Forms.ToolBar
    Friend WithEvents tbbPSave As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbPDelete As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbPExit As System.Windows.Forms.ToolBarButton
    Friend WithEvents lblMsg As System.Windows.Forms.Label
End Class
