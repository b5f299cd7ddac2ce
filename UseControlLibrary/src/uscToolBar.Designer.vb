<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class uscToolBar
    Inherits System.Windows.Forms.UserControl

    'UserControl 重写 Dispose，以清理组件列表。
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(uscToolBar))
        Me.tlbUISupport = New System.Windows.Forms.ToolBar()
        Me.tbbPDeleteLine = New System.Windows.Forms.ToolBarButton()
        Me.tbbPAdding = New System.Windows.Forms.ToolBarButton()
        Me.tbbPModify = New System.Windows.Forms.ToolBarButton()
        Me.tbbPCopy = New System.Windows.Forms.ToolBarButton()
        Me.tbbPSave = New System.Windows.Forms.ToolBarButton()
        Me.tbbPDelete = New System.Windows.Forms.ToolBarButton()
        Me.tbbPClear = New System.Windows.Forms.ToolBarButton()
        Me.tbbPChkBill = New System.Windows.Forms.ToolBarButton()
        Me.tbbPUnChkBill = New System.Windows.Forms.ToolBarButton()
        Me.tbbPSignBill = New System.Windows.Forms.ToolBarButton()
        Me.tbbPUnSignBill = New System.Windows.Forms.ToolBarButton()
        Me.tbbPCancel = New System.Windows.Forms.ToolBarButton()
        Me.tbbPAutoGen = New System.Windows.Forms.ToolBarButton()
        Me.tbbPSeparator1 = New System.Windows.Forms.ToolBarButton()
        Me.tbbPPrint = New System.Windows.Forms.ToolBarButton()
        Me.tbbPPreview = New System.Windows.Forms.ToolBarButton()
        Me.tbbPSet = New System.Windows.Forms.ToolBarButton()
        Me.tbbPExcel = New System.Windows.Forms.ToolBarButton()
        Me.tbbPSparator2 = New System.Windows.Forms.ToolBarButton()
        Me.tbbPSeleStock = New System.Windows.Forms.ToolBarButton()
        Me.tbbPExpense = New System.Windows.Forms.ToolBarButton()
        Me.tbbPProduct = New System.Windows.Forms.ToolBarButton()
        Me.tbbPBalance = New System.Windows.Forms.ToolBarButton()
        Me.tbbPSurplus = New System.Windows.Forms.ToolBarButton()
        Me.tbbPShortage = New System.Windows.Forms.ToolBarButton()
        Me.tbbPSeparator3 = New System.Windows.Forms.ToolBarButton()
        Me.tbbPSeleBill = New System.Windows.Forms.ToolBarButton()
        Me.tbbPBill = New System.Windows.Forms.ToolBarButton()
        Me.tbbPUnCheckBill = New System.Windows.Forms.ToolBarButton()
        Me.tbbPSeek = New System.Windows.Forms.ToolBarButton()
        Me.tbbEmail = New System.Windows.Forms.ToolBarButton()
        Me.tbbPSeleAll = New System.Windows.Forms.ToolBarButton()
        Me.tbbPSeparator4 = New System.Windows.Forms.ToolBarButton()
        Me.tbbPFirst = New System.Windows.Forms.ToolBarButton()
        Me.tbbPPrevious = New System.Windows.Forms.ToolBarButton()
        Me.tbbPNext = New System.Windows.Forms.ToolBarButton()
        Me.tbbPLast = New System.Windows.Forms.ToolBarButton()
        Me.tbbPCalculator = New System.Windows.Forms.ToolBarButton()
        Me.tbbPHelp = New System.Windows.Forms.ToolBarButton()
        Me.tbbPQuickKeyExplain = New System.Windows.Forms.ToolBarButton()
        Me.tbbPExit = New System.Windows.Forms.ToolBarButton()
        Me.imgSupport = New System.Windows.Forms.ImageList(Me.components)
        Me.tipUISupport = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'tlbUISupport
        '
        Me.tlbUISupport.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tlbUISupport.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tlbUISupport.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tbbPDeleteLine, Me.tbbPAdding, Me.tbbPModify, Me.tbbPCopy, Me.tbbPSave, Me.tbbPDelete, Me.tbbPClear, Me.tbbPChkBill, Me.tbbPUnChkBill, Me.tbbPSignBill, Me.tbbPUnSignBill, Me.tbbPCancel, Me.tbbPAutoGen, Me.tbbPSeparator1, Me.tbbPPrint, Me.tbbPPreview, Me.tbbPSet, Me.tbbPExcel, Me.tbbPSparator2, Me.tbbPSeleStock, Me.tbbPExpense, Me.tbbPProduct, Me.tbbPBalance, Me.tbbPSurplus, Me.tbbPShortage, Me.tbbPSeparator3, Me.tbbPSeleBill, Me.tbbPBill, Me.tbbPUnCheckBill, Me.tbbPSeek, Me.tbbEmail, Me.tbbPSeleAll, Me.tbbPSeparator4, Me.tbbPFirst, Me.tbbPPrevious, Me.tbbPNext, Me.tbbPLast, Me.tbbPCalculator, Me.tbbPHelp, Me.tbbPQuickKeyExplain, Me.tbbPExit})
        Me.tlbUISupport.Divider = False
        Me.tlbUISupport.DropDownArrows = True
        Me.tlbUISupport.ImageList = Me.imgSupport
        Me.tlbUISupport.Location = New System.Drawing.Point(0, 0)
        Me.tlbUISupport.Name = "tlbUISupport"
        Me.tlbUISupport.ShowToolTips = True
        Me.tlbUISupport.Size = New System.Drawing.Size(1143, 48)
        Me.tlbUISupport.TabIndex = 3
        Me.tlbUISupport.Wrappable = False
        '
        'tbbPDeleteLine
        '
        Me.tbbPDeleteLine.ImageIndex = 0
        Me.tbbPDeleteLine.Name = "tbbPDeleteLine"
        Me.tbbPDeleteLine.Tag = "PDeleteLine"
        Me.tbbPDeleteLine.Text = "删行"
        Me.tbbPDeleteLine.ToolTipText = "Ctrl+G"
        '
        'tbbPAdding
        '
        Me.tbbPAdding.ImageIndex = 1
        Me.tbbPAdding.Name = "tbbPAdding"
        Me.tbbPAdding.Tag = "PAdding"
        Me.tbbPAdding.Text = "新增"
        Me.tbbPAdding.ToolTipText = "Ctrl+A"
        '
        'tbbPModify
        '
        Me.tbbPModify.ImageIndex = 2
        Me.tbbPModify.Name = "tbbPModify"
        Me.tbbPModify.Tag = "PModify"
        Me.tbbPModify.Text = "修改"
        Me.tbbPModify.ToolTipText = "Ctrl+M"
        '
        'tbbPCopy
        '
        Me.tbbPCopy.ImageIndex = 34
        Me.tbbPCopy.Name = "tbbPCopy"
        Me.tbbPCopy.Tag = "PCopy"
        Me.tbbPCopy.Text = "复制"
        Me.tbbPCopy.ToolTipText = "复制  Ctrl+C"
        Me.tbbPCopy.Visible = False
        '
        'tbbPSave
        '
        Me.tbbPSave.ImageIndex = 3
        Me.tbbPSave.Name = "tbbPSave"
        Me.tbbPSave.Tag = "PSave"
        Me.tbbPSave.Text = "保存"
        Me.tbbPSave.ToolTipText = "Ctrl+S"
        '
        'tbbPDelete
        '
        Me.tbbPDelete.ImageIndex = 4
        Me.tbbPDelete.Name = "tbbPDelete"
        Me.tbbPDelete.Tag = "PDelete"
        Me.tbbPDelete.Text = "删除"
        Me.tbbPDelete.ToolTipText = "Ctrl+D"
        '
        'tbbPClear
        '
        Me.tbbPClear.ImageIndex = 5
        Me.tbbPClear.Name = "tbbPClear"
        Me.tbbPClear.Tag = "PClear"
        Me.tbbPClear.Text = "清空"
        Me.tbbPClear.ToolTipText = "Ctrl+N"
        Me.tbbPClear.Visible = False
        '
        'tbbPChkBill
        '
        Me.tbbPChkBill.ImageIndex = 6
        Me.tbbPChkBill.Name = "tbbPChkBill"
        Me.tbbPChkBill.Tag = "PChkBill"
        Me.tbbPChkBill.Text = "审核"
        Me.tbbPChkBill.ToolTipText = "Ctrl+H"
        Me.tbbPChkBill.Visible = False
        '
        'tbbPUnChkBill
        '
        Me.tbbPUnChkBill.ImageIndex = 27
        Me.tbbPUnChkBill.Name = "tbbPUnChkBill"
        Me.tbbPUnChkBill.Tag = "PUnChkBill"
        Me.tbbPUnChkBill.Text = "反审核"
        Me.tbbPUnChkBill.ToolTipText = "反审核"
        Me.tbbPUnChkBill.Visible = False
        '
        'tbbPSignBill
        '
        Me.tbbPSignBill.ImageIndex = 32
        Me.tbbPSignBill.Name = "tbbPSignBill"
        Me.tbbPSignBill.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        Me.tbbPSignBill.Tag = "PSignBill"
        Me.tbbPSignBill.Text = "签字"
        Me.tbbPSignBill.ToolTipText = "签字"
        Me.tbbPSignBill.Visible = False
        '
        'tbbPUnSignBill
        '
        Me.tbbPUnSignBill.ImageIndex = 33
        Me.tbbPUnSignBill.Name = "tbbPUnSignBill"
        Me.tbbPUnSignBill.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        Me.tbbPUnSignBill.Tag = "PUnSignBill"
        Me.tbbPUnSignBill.Text = "取消"
        Me.tbbPUnSignBill.ToolTipText = "取消签字"
        Me.tbbPUnSignBill.Visible = False
        '
        'tbbPCancel
        '
        Me.tbbPCancel.ImageIndex = 7
        Me.tbbPCancel.Name = "tbbPCancel"
        Me.tbbPCancel.Tag = "PCancel"
        Me.tbbPCancel.Text = "作废"
        Me.tbbPCancel.ToolTipText = "Ctrl+N"
        '
        'tbbPAutoGen
        '
        Me.tbbPAutoGen.ImageIndex = 8
        Me.tbbPAutoGen.Name = "tbbPAutoGen"
        Me.tbbPAutoGen.Tag = "PAutoGen"
        Me.tbbPAutoGen.Text = "运算"
        Me.tbbPAutoGen.ToolTipText = "Ctrl+B"
        Me.tbbPAutoGen.Visible = False
        '
        'tbbPSeparator1
        '
        Me.tbbPSeparator1.Name = "tbbPSeparator1"
        Me.tbbPSeparator1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbbPPrint
        '
        Me.tbbPPrint.ImageIndex = 9
        Me.tbbPPrint.Name = "tbbPPrint"
        Me.tbbPPrint.Tag = "PPrint"
        Me.tbbPPrint.Text = "打印"
        Me.tbbPPrint.ToolTipText = "Ctrl+P"
        '
        'tbbPPreview
        '
        Me.tbbPPreview.ImageIndex = 10
        Me.tbbPPreview.Name = "tbbPPreview"
        Me.tbbPPreview.Tag = "PPreview"
        Me.tbbPPreview.Text = "预览"
        Me.tbbPPreview.ToolTipText = "Ctrl+W"
        '
        'tbbPSet
        '
        Me.tbbPSet.ImageIndex = 11
        Me.tbbPSet.Name = "tbbPSet"
        Me.tbbPSet.Tag = "PSet"
        Me.tbbPSet.Text = "设置"
        Me.tbbPSet.ToolTipText = "打印参数设置(Ctrl+R)"
        '
        'tbbPExcel
        '
        Me.tbbPExcel.ImageIndex = 12
        Me.tbbPExcel.Name = "tbbPExcel"
        Me.tbbPExcel.Tag = "PExcel"
        Me.tbbPExcel.Text = "导出"
        Me.tbbPExcel.ToolTipText = "导出到Excel(Ctrl+O)"
        '
        'tbbPSparator2
        '
        Me.tbbPSparator2.Name = "tbbPSparator2"
        Me.tbbPSparator2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbbPSeleStock
        '
        Me.tbbPSeleStock.ImageIndex = 13
        Me.tbbPSeleStock.Name = "tbbPSeleStock"
        Me.tbbPSeleStock.Tag = "PSeleStock"
        Me.tbbPSeleStock.Text = "导入"
        Me.tbbPSeleStock.ToolTipText = "导入选定库账面数(Ctrl+I)"
        '
        'tbbPExpense
        '
        Me.tbbPExpense.ImageIndex = 14
        Me.tbbPExpense.Name = "tbbPExpense"
        Me.tbbPExpense.Tag = "PExpense"
        Me.tbbPExpense.Text = "费用"
        Me.tbbPExpense.ToolTipText = "Ctrl+E"
        '
        'tbbPProduct
        '
        Me.tbbPProduct.ImageIndex = 15
        Me.tbbPProduct.Name = "tbbPProduct"
        Me.tbbPProduct.Tag = "PProduct"
        Me.tbbPProduct.Text = "序列号"
        Me.tbbPProduct.ToolTipText = "Ctrl+T"
        '
        'tbbPBalance
        '
        Me.tbbPBalance.ImageIndex = 16
        Me.tbbPBalance.Name = "tbbPBalance"
        Me.tbbPBalance.Tag = "PBalance"
        Me.tbbPBalance.Text = "余额"
        Me.tbbPBalance.ToolTipText = "Ctrl+B"
        Me.tbbPBalance.Visible = False
        '
        'tbbPSurplus
        '
        Me.tbbPSurplus.ImageIndex = 17
        Me.tbbPSurplus.Name = "tbbPSurplus"
        Me.tbbPSurplus.Tag = "PSurplus"
        Me.tbbPSurplus.Text = "盘盈"
        Me.tbbPSurplus.ToolTipText = "Ctrl+F"
        Me.tbbPSurplus.Visible = False
        '
        'tbbPShortage
        '
        Me.tbbPShortage.ImageIndex = 18
        Me.tbbPShortage.Name = "tbbPShortage"
        Me.tbbPShortage.Tag = "PShortage"
        Me.tbbPShortage.Text = "盘亏"
        Me.tbbPShortage.ToolTipText = "Ctrl+H"
        Me.tbbPShortage.Visible = False
        '
        'tbbPSeparator3
        '
        Me.tbbPSeparator3.Name = "tbbPSeparator3"
        Me.tbbPSeparator3.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        Me.tbbPSeparator3.Visible = False
        '
        'tbbPSeleBill
        '
        Me.tbbPSeleBill.ImageIndex = 19
        Me.tbbPSeleBill.Name = "tbbPSeleBill"
        Me.tbbPSeleBill.Tag = "PSeleBill"
        Me.tbbPSeleBill.Text = "选单"
        Me.tbbPSeleBill.ToolTipText = "Ctrl+L"
        Me.tbbPSeleBill.Visible = False
        '
        'tbbPBill
        '
        Me.tbbPBill.ImageIndex = 20
        Me.tbbPBill.Name = "tbbPBill"
        Me.tbbPBill.Tag = "PBill"
        Me.tbbPBill.Text = "单据"
        Me.tbbPBill.ToolTipText = "Ctrl+L"
        Me.tbbPBill.Visible = False
        '
        'tbbPUnCheckBill
        '
        Me.tbbPUnCheckBill.ImageIndex = 27
        Me.tbbPUnCheckBill.Name = "tbbPUnCheckBill"
        Me.tbbPUnCheckBill.Tag = "PUnCheckBill"
        Me.tbbPUnCheckBill.Text = "反核销"
        Me.tbbPUnCheckBill.Visible = False
        '
        'tbbPSeek
        '
        Me.tbbPSeek.ImageIndex = 21
        Me.tbbPSeek.Name = "tbbPSeek"
        Me.tbbPSeek.Tag = "PSeek"
        Me.tbbPSeek.Text = "查询"
        Me.tbbPSeek.ToolTipText = "Ctrl+Q"
        '
        'tbbEmail
        '
        Me.tbbEmail.ImageIndex = 22
        Me.tbbEmail.Name = "tbbEmail"
        Me.tbbEmail.Tag = "PEmail"
        Me.tbbEmail.Text = "邮件"
        Me.tbbEmail.Visible = False
        '
        'tbbPSeleAll
        '
        Me.tbbPSeleAll.ImageIndex = 19
        Me.tbbPSeleAll.Name = "tbbPSeleAll"
        Me.tbbPSeleAll.Tag = "PSeleAll"
        Me.tbbPSeleAll.Text = "全选"
        Me.tbbPSeleAll.Visible = False
        '
        'tbbPSeparator4
        '
        Me.tbbPSeparator4.Name = "tbbPSeparator4"
        Me.tbbPSeparator4.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbbPFirst
        '
        Me.tbbPFirst.ImageIndex = 28
        Me.tbbPFirst.Name = "tbbPFirst"
        Me.tbbPFirst.Tag = "PFirst"
        Me.tbbPFirst.Text = "首张"
        Me.tbbPFirst.ToolTipText = "首张 按单据中的机构和月份查找"
        Me.tbbPFirst.Visible = False
        '
        'tbbPPrevious
        '
        Me.tbbPPrevious.ImageIndex = 29
        Me.tbbPPrevious.Name = "tbbPPrevious"
        Me.tbbPPrevious.Tag = "PPrevious"
        Me.tbbPPrevious.Text = "上张"
        Me.tbbPPrevious.ToolTipText = "上张 按单据中的机构和月份查找"
        '
        'tbbPNext
        '
        Me.tbbPNext.ImageIndex = 30
        Me.tbbPNext.Name = "tbbPNext"
        Me.tbbPNext.Tag = "PNext"
        Me.tbbPNext.Text = "下张"
        Me.tbbPNext.ToolTipText = "下张 按单据中的机构和月份查找"
        '
        'tbbPLast
        '
        Me.tbbPLast.ImageIndex = 31
        Me.tbbPLast.Name = "tbbPLast"
        Me.tbbPLast.Tag = "PLast"
        Me.tbbPLast.Text = "末张"
        Me.tbbPLast.ToolTipText = "末张 按单据中的机构和月份查找"
        Me.tbbPLast.Visible = False
        '
        'tbbPCalculator
        '
        Me.tbbPCalculator.ImageIndex = 23
        Me.tbbPCalculator.Name = "tbbPCalculator"
        Me.tbbPCalculator.Tag = "PCalculator"
        Me.tbbPCalculator.Text = "计算器"
        Me.tbbPCalculator.ToolTipText = "Ctrl+U"
        Me.tbbPCalculator.Visible = False
        '
        'tbbPHelp
        '
        Me.tbbPHelp.ImageIndex = 24
        Me.tbbPHelp.Name = "tbbPHelp"
        Me.tbbPHelp.Tag = "PHelp"
        Me.tbbPHelp.Text = "帮助"
        Me.tbbPHelp.ToolTipText = "F1"
        '
        'tbbPQuickKeyExplain
        '
        Me.tbbPQuickKeyExplain.ImageIndex = 22
        Me.tbbPQuickKeyExplain.Name = "tbbPQuickKeyExplain"
        Me.tbbPQuickKeyExplain.Tag = "PQuickKeyExplain"
        Me.tbbPQuickKeyExplain.Text = "快捷键"
        Me.tbbPQuickKeyExplain.ToolTipText = "F2"
        Me.tbbPQuickKeyExplain.Visible = False
        '
        'tbbPExit
        '
        Me.tbbPExit.ImageIndex = 25
        Me.tbbPExit.Name = "tbbPExit"
        Me.tbbPExit.Tag = "PExit"
        Me.tbbPExit.Text = "退出"
        Me.tbbPExit.ToolTipText = "Esc"
        '
        'imgSupport
        '
        Me.imgSupport.ImageStream = CType(resources.GetObject("imgSupport.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgSupport.TransparentColor = System.Drawing.Color.Transparent
        Me.imgSupport.Images.SetKeyName(0, "")
        Me.imgSupport.Images.SetKeyName(1, "")
        Me.imgSupport.Images.SetKeyName(2, "")
        Me.imgSupport.Images.SetKeyName(3, "")
        Me.imgSupport.Images.SetKeyName(4, "")
        Me.imgSupport.Images.SetKeyName(5, "")
        Me.imgSupport.Images.SetKeyName(6, "")
        Me.imgSupport.Images.SetKeyName(7, "")
        Me.imgSupport.Images.SetKeyName(8, "")
        Me.imgSupport.Images.SetKeyName(9, "")
        Me.imgSupport.Images.SetKeyName(10, "")
        Me.imgSupport.Images.SetKeyName(11, "")
        Me.imgSupport.Images.SetKeyName(12, "")
        Me.imgSupport.Images.SetKeyName(13, "")
        Me.imgSupport.Images.SetKeyName(14, "")
        Me.imgSupport.Images.SetKeyName(15, "")
        Me.imgSupport.Images.SetKeyName(16, "")
        Me.imgSupport.Images.SetKeyName(17, "")
        Me.imgSupport.Images.SetKeyName(18, "")
        Me.imgSupport.Images.SetKeyName(19, "")
        Me.imgSupport.Images.SetKeyName(20, "")
        Me.imgSupport.Images.SetKeyName(21, "")
        Me.imgSupport.Images.SetKeyName(22, "")
        Me.imgSupport.Images.SetKeyName(23, "")
        Me.imgSupport.Images.SetKeyName(24, "")
        Me.imgSupport.Images.SetKeyName(25, "")
        Me.imgSupport.Images.SetKeyName(26, "")
        Me.imgSupport.Images.SetKeyName(27, "")
        Me.imgSupport.Images.SetKeyName(28, "")
        Me.imgSupport.Images.SetKeyName(29, "")
        Me.imgSupport.Images.SetKeyName(30, "")
        Me.imgSupport.Images.SetKeyName(31, "")
        Me.imgSupport.Images.SetKeyName(32, "")
        Me.imgSupport.Images.SetKeyName(33, "")
        Me.imgSupport.Images.SetKeyName(34, "")
        '
        'tipUISupport
        '
        Me.tipUISupport.AutoPopDelay = 10000
        Me.tipUISupport.InitialDelay = 100
        Me.tipUISupport.ReshowDelay = 100
        Me.tipUISupport.ShowAlways = True
        '
        'uscToolBar
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.Controls.Add(Me.tlbUISupport)
        Me.Name = "uscToolBar"
        Me.Size = New System.Drawing.Size(1143, 48)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Protected WithEvents tlbUISupport As System.Windows.Forms.ToolBar
    Protected WithEvents tbbPDeleteLine As System.Windows.Forms.ToolBarButton
    Protected WithEvents tbbPAdding As System.Windows.Forms.ToolBarButton
    Protected WithEvents tbbPModify As System.Windows.Forms.ToolBarButton
    Protected WithEvents tbbPCopy As System.Windows.Forms.ToolBarButton
    Protected WithEvents tbbPSave As System.Windows.Forms.ToolBarButton
    Protected WithEvents tbbPDelete As System.Windows.Forms.ToolBarButton
    Protected WithEvents tbbPClear As System.Windows.Forms.ToolBarButton
    Protected WithEvents tbbPChkBill As System.Windows.Forms.ToolBarButton
    Protected WithEvents tbbPUnChkBill As System.Windows.Forms.ToolBarButton
    Protected WithEvents tbbPSignBill As System.Windows.Forms.ToolBarButton
    Protected WithEvents tbbPUnSignBill As System.Windows.Forms.ToolBarButton
    Protected WithEvents tbbPCancel As System.Windows.Forms.ToolBarButton
    Protected WithEvents tbbPAutoGen As System.Windows.Forms.ToolBarButton
    Protected WithEvents tbbPSeparator1 As System.Windows.Forms.ToolBarButton
    Protected WithEvents tbbPPrint As System.Windows.Forms.ToolBarButton
    Protected WithEvents tbbPPreview As System.Windows.Forms.ToolBarButton
    Protected WithEvents tbbPSet As System.Windows.Forms.ToolBarButton
    Protected WithEvents tbbPExcel As System.Windows.Forms.ToolBarButton
    Protected WithEvents tbbPSparator2 As System.Windows.Forms.ToolBarButton
    Protected WithEvents tbbPSeleStock As System.Windows.Forms.ToolBarButton
    Protected WithEvents tbbPExpense As System.Windows.Forms.ToolBarButton
    Public WithEvents tbbPProduct As System.Windows.Forms.ToolBarButton
    Protected WithEvents tbbPBalance As System.Windows.Forms.ToolBarButton
    Protected WithEvents tbbPSurplus As System.Windows.Forms.ToolBarButton
    Protected WithEvents tbbPShortage As System.Windows.Forms.ToolBarButton
    Protected WithEvents tbbPSeparator3 As System.Windows.Forms.ToolBarButton
    Protected WithEvents tbbPSeleBill As System.Windows.Forms.ToolBarButton
    Protected WithEvents tbbPBill As System.Windows.Forms.ToolBarButton
    Protected WithEvents tbbPUnCheckBill As System.Windows.Forms.ToolBarButton
    Protected WithEvents tbbPSeek As System.Windows.Forms.ToolBarButton
    Protected WithEvents tbbEmail As System.Windows.Forms.ToolBarButton
    Protected WithEvents tbbPSeleAll As System.Windows.Forms.ToolBarButton
    Protected WithEvents tbbPSeparator4 As System.Windows.Forms.ToolBarButton
    Protected WithEvents tbbPFirst As System.Windows.Forms.ToolBarButton
    Protected WithEvents tbbPPrevious As System.Windows.Forms.ToolBarButton
    Protected WithEvents tbbPNext As System.Windows.Forms.ToolBarButton
    Protected WithEvents tbbPLast As System.Windows.Forms.ToolBarButton
    Protected WithEvents tbbPCalculator As System.Windows.Forms.ToolBarButton
    Protected WithEvents tbbPHelp As System.Windows.Forms.ToolBarButton
    Protected WithEvents tbbPQuickKeyExplain As System.Windows.Forms.ToolBarButton
    Protected WithEvents tbbPExit As System.Windows.Forms.ToolBarButton
    Protected WithEvents imgSupport As System.Windows.Forms.ImageList
    Protected WithEvents tipUISupport As System.Windows.Forms.ToolTip

End Class
