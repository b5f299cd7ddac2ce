<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UISupportForm

    Private components As System.ComponentModel.IContainer
    Protected Friend WithEvents tlbUISupport As System.Windows.Forms.ToolBar
    Protected Friend WithEvents imgSupport As System.Windows.Forms.ImageList
    Protected Friend WithEvents tipUISupport As System.Windows.Forms.ToolTip
    Protected Friend WithEvents tbbPDeleteLine As System.Windows.Forms.ToolBarButton
    Protected Friend WithEvents tbbPSave As System.Windows.Forms.ToolBarButton
    Protected Friend WithEvents tbbPClear As System.Windows.Forms.ToolBarButton
    Protected Friend WithEvents tbbPSeparator1 As System.Windows.Forms.ToolBarButton
    Protected Friend WithEvents tbbPPrint As System.Windows.Forms.ToolBarButton
    Protected Friend WithEvents tbbPPreview As System.Windows.Forms.ToolBarButton
    Protected Friend WithEvents tbbPSet As System.Windows.Forms.ToolBarButton
    Protected Friend WithEvents tbbPSparator2 As System.Windows.Forms.ToolBarButton
    Protected Friend WithEvents tbbPSeleStock As System.Windows.Forms.ToolBarButton
    Protected Friend WithEvents tbbPSurplus As System.Windows.Forms.ToolBarButton
    Protected Friend WithEvents tbbPShortage As System.Windows.Forms.ToolBarButton
    Protected Friend WithEvents tbbPSeleBill As System.Windows.Forms.ToolBarButton
    Protected Friend WithEvents tbbPSeparator3 As System.Windows.Forms.ToolBarButton
    Protected Friend WithEvents tbbPCalculator As System.Windows.Forms.ToolBarButton
    Protected Friend WithEvents tbbPAdding As System.Windows.Forms.ToolBarButton
    Protected Friend WithEvents tbbPModify As System.Windows.Forms.ToolBarButton
    Protected Friend WithEvents tbbPDelete As System.Windows.Forms.ToolBarButton
    Protected Friend WithEvents tbbPCancel As System.Windows.Forms.ToolBarButton
    Protected Friend WithEvents tbbPExcel As System.Windows.Forms.ToolBarButton
    Protected Friend WithEvents tbbPBill As System.Windows.Forms.ToolBarButton
    Protected Friend WithEvents tbbPSeek As System.Windows.Forms.ToolBarButton
    Protected Friend WithEvents tbbPAutoGen As System.Windows.Forms.ToolBarButton
    Protected Friend WithEvents tbbEmail As System.Windows.Forms.ToolBarButton
    Protected Friend WithEvents tbbPChkBill As System.Windows.Forms.ToolBarButton
    Protected Friend WithEvents tbbPSeparator4 As System.Windows.Forms.ToolBarButton
    Protected Friend WithEvents tbbPProduct As System.Windows.Forms.ToolBarButton
    Protected Friend WithEvents tbbPExit As System.Windows.Forms.ToolBarButton

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.tlbUISupport = New System.Windows.Forms.ToolBar
        Me.imgSupport = New System.Windows.Forms.ImageList(Me.components)
        Me.tipUISupport = New System.Windows.Forms.ToolTip(Me.components)
        Me.tbbPDeleteLine = PNewButton("PDeleteLine", "删行", 0)
        Me.tbbPSave = PNewButton("PSave", "保存", 1)
        Me.tbbPClear = PNewButton("PClear", "清除", 2)
        Me.tbbPSeparator1 = PNewButton("PSeparator1", Nothing, -1)
        Me.tbbPPrint = PNewButton("PPrint", "打印", 3)
        Me.tbbPPreview = PNewButton("PPreview", "预览", 4)
        Me.tbbPSet = PNewButton("PSet", "设置", 5)
        Me.tbbPSparator2 = PNewButton("PSparator2", Nothing, -1)
        Me.tbbPSeleStock = PNewButton("PSeleStock", "选库存", 6)
        Me.tbbPSurplus = PNewButton("PSurplus", "盘盈", 7)
        Me.tbbPShortage = PNewButton("PShortage", "盘亏", 8)
        Me.tbbPSeleBill = PNewButton("PSeleBill", "选单", 9)
        Me.tbbPSeparator3 = PNewButton("PSeparator3", Nothing, -1)
        Me.tbbPCalculator = PNewButton("PCalculator", "计算器", 10)
        Me.tbbPAdding = PNewButton("PAdding", "新增", 11)
        Me.tbbPModify = PNewButton("PModify", "修改", 12)
        Me.tbbPDelete = PNewButton("PDelete", "删除", 13)
        Me.tbbPCancel = PNewButton("PCancel", "作废", 14)
        Me.tbbPExcel = PNewButton("PExcel", "Excel", 15)
        Me.tbbPBill = PNewButton("PBill", "单据", 16)
        Me.tbbPSeek = PNewButton("PSeek", "查询", 17)
        Me.tbbPAutoGen = PNewButton("PAutoGen", "生成", 18)
        Me.tbbEmail = PNewButton("PEmail", "邮件", 19)
        Me.tbbPChkBill = PNewButton("PChkBill", "审核", 20)
        Me.tbbPSeparator4 = PNewButton("PSeparator4", Nothing, -1)
        Me.tbbPProduct = PNewButton("PProduct", "明细", 21)
        Me.tbbPExit = PNewButton("PExit", "退出", 22)
        Me.SuspendLayout()
        '
        'imgSupport：随库提供的空白占位图（0..34）
        '
        Me.imgSupport.ImageSize = New System.Drawing.Size(16, 16)
        For i As Integer = 0 To 34
            Me.imgSupport.Images.Add(New System.Drawing.Bitmap(16, 16))
        Next
        '
        'tlbUISupport
        '
        Me.tlbUISupport.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tlbUISupport.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tbbPDeleteLine, Me.tbbPSave, Me.tbbPClear, Me.tbbPSeparator1, Me.tbbPPrint, Me.tbbPPreview, Me.tbbPSet, Me.tbbPSparator2, Me.tbbPSeleStock, Me.tbbPSurplus, Me.tbbPShortage, Me.tbbPSeleBill, Me.tbbPSeparator3, Me.tbbPCalculator, Me.tbbPAdding, Me.tbbPModify, Me.tbbPDelete, Me.tbbPCancel, Me.tbbPExcel, Me.tbbPBill, Me.tbbPSeek, Me.tbbPAutoGen, Me.tbbEmail, Me.tbbPChkBill, Me.tbbPSeparator4, Me.tbbPProduct, Me.tbbPExit})
        Me.tlbUISupport.ButtonSize = New System.Drawing.Size(43, 38)
        Me.tlbUISupport.Dock = System.Windows.Forms.DockStyle.Top
        Me.tlbUISupport.DropDownArrows = True
        Me.tlbUISupport.ImageList = Me.imgSupport
        Me.tlbUISupport.Location = New System.Drawing.Point(0, 0)
        Me.tlbUISupport.Name = "tlbUISupport"
        Me.tlbUISupport.ShowToolTips = True
        Me.tlbUISupport.Size = New System.Drawing.Size(624, 40)
        Me.tlbUISupport.TabIndex = 0
        '
        'UISupportForm
        '
        Me.ClientSize = New System.Drawing.Size(624, 413)
        Me.Controls.Add(Me.tlbUISupport)
        Me.Name = "UISupportForm"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Private Function PNewButton(ByVal sTag As String, ByVal sText As String, ByVal iImage As Integer) As System.Windows.Forms.ToolBarButton
        Dim oButton As New System.Windows.Forms.ToolBarButton
        oButton.Tag = sTag
        If sText Is Nothing Then
            oButton.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        Else
            oButton.Text = sText
            oButton.ToolTipText = sText
            oButton.ImageIndex = iImage
        End If
        Return oButton
    End Function

End Class
