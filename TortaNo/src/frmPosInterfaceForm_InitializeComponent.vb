Option Explicit On
Imports system.data.common
Imports System.Data.OleDb
Partial Public Class frmPosInterfaceForm
    Inherits TortaNo.frmEventSupport
#Region "Windows 窗体代码"

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPosInterfaceForm))
        Me.lblTitle = New System.Windows.Forms.Label
        Me.lblTotalAmt = New System.Windows.Forms.Label
        Me.lblHelp = New System.Windows.Forms.Label
        Me.oTimer = New System.Windows.Forms.Timer(Me.components)
        Me.cmuOtherMenu = New System.Windows.Forms.ContextMenu
        Me.mnuUploadPosBill = New System.Windows.Forms.MenuItem
        Me.mnuDoanLoadECData = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.mnuOnDuty = New System.Windows.Forms.MenuItem
        Me.mnuOutDuty = New System.Windows.Forms.MenuItem
        Me.mnuCollectCount = New System.Windows.Forms.MenuItem
        Me.mnuPresent = New System.Windows.Forms.MenuItem
        Me.mnuWithDrawID = New System.Windows.Forms.MenuItem
        Me.mnuRealizeprice1 = New System.Windows.Forms.MenuItem
        Me.cmuCardOutPut = New System.Windows.Forms.MenuItem
        Me.cmuCardFull = New System.Windows.Forms.MenuItem
        Me.cmuCardMaintenance = New System.Windows.Forms.MenuItem
        Me.cmuReplaceCard = New System.Windows.Forms.MenuItem
        Me.cmuCardFullQuery = New System.Windows.Forms.MenuItem
        Me.mnuRealizeprice = New System.Windows.Forms.MenuItem
        Me.cmuCardOutPutQuery = New System.Windows.Forms.MenuItem
        Me.mnuMsgInfrom = New System.Windows.Forms.MenuItem
        Me.mnuModifyPaw = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.mnuSelected = New System.Windows.Forms.MenuItem
        Me.mnuCollectReport = New System.Windows.Forms.MenuItem
        Me.mnuHandlerReport = New System.Windows.Forms.MenuItem
        Me.mnuPosBillList = New System.Windows.Forms.MenuItem
        Me.mnuPosBillCollect = New System.Windows.Forms.MenuItem
        Me.mnuLocalCollect = New System.Windows.Forms.MenuItem
        Me.mnuGoodsStock = New System.Windows.Forms.MenuItem
        Me.mnuGetTeamAmt = New System.Windows.Forms.MenuItem
        Me.mnuPrintSetup = New System.Windows.Forms.MenuItem
        Me.mnuPreview = New System.Windows.Forms.MenuItem
        Me.ptbLogo = New System.Windows.Forms.PictureBox
        Me.pnlBottom = New System.Windows.Forms.Panel
        Me.pnlTop = New System.Windows.Forms.Panel
        Me.pnlBtn = New System.Windows.Forms.Panel
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel
        Me.btnF2 = New System.Windows.Forms.Button
        Me.btnF3 = New System.Windows.Forms.Button
        Me.btnF4 = New System.Windows.Forms.Button
        Me.btnF5 = New System.Windows.Forms.Button
        Me.btnF6 = New System.Windows.Forms.Button
        Me.btnF7 = New System.Windows.Forms.Button
        Me.btnF8 = New System.Windows.Forms.Button
        Me.btnF9 = New System.Windows.Forms.Button
        Me.btnF10 = New System.Windows.Forms.Button
        Me.btnF11 = New System.Windows.Forms.Button
        Me.btnF12 = New System.Windows.Forms.Button
        Me.btnIns = New System.Windows.Forms.Button
        Me.btnPrice = New System.Windows.Forms.Button
        Me.btnEnd = New System.Windows.Forms.Button
        Me.btnQty = New System.Windows.Forms.Button
        Me.btnPgDn = New System.Windows.Forms.Button
        Me.btnHome = New System.Windows.Forms.Button
        Me.btnPgUp = New System.Windows.Forms.Button
        Me.btnEnter = New System.Windows.Forms.Button
        Me.btnJTeamCode = New System.Windows.Forms.Button
        Me.btnFillBill = New System.Windows.Forms.Button
        Me.btnSaleCard = New System.Windows.Forms.Button
        Me.btnJMarkAcc = New System.Windows.Forms.Button
        Me.btnFillCard = New System.Windows.Forms.Button
        Me.btnCardMaintenance = New System.Windows.Forms.Button
        Me.btnCardReplace = New System.Windows.Forms.Button
        Me.btnEsc = New System.Windows.Forms.Button
        Me.pnlTitle = New System.Windows.Forms.Panel
        Me.lblWeather = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.rdbService = New System.Windows.Forms.RadioButton
        Me.rdbGoods = New System.Windows.Forms.RadioButton
        Me.lblCustomIDText = New System.Windows.Forms.Label
        Me.lblCustomID = New System.Windows.Forms.Label
        Me.lblJMemoTxt = New System.Windows.Forms.Label
        Me.cmbJTakeMethod = New System.Windows.Forms.ComboBox
        Me.cmbJStock = New System.Windows.Forms.ComboBox
        Me.lblJTakeMethod = New System.Windows.Forms.Label
        Me.lblJStock = New System.Windows.Forms.Label
        Me.txtJClientAddress = New System.Windows.Forms.TextBox
        Me.txtJClientName = New System.Windows.Forms.TextBox
        Me.lblJClientAddress = New System.Windows.Forms.Label
        Me.lblJClientName = New System.Windows.Forms.Label
        Me.lblJSupclientIDTxt = New System.Windows.Forms.Label
        Me.lblJSupclientID = New System.Windows.Forms.Label
        Me.lblJTeamCodeText = New System.Windows.Forms.Label
        Me.lblJTeamCode = New System.Windows.Forms.Label
        Me.lblMachineID = New System.Windows.Forms.Label
        Me.lblJMemo = New System.Windows.Forms.Label
        Me.lblMachineIDText = New System.Windows.Forms.Label
        Me.lblJHandleIDText = New System.Windows.Forms.Label
        Me.lblSequenceCodeText = New System.Windows.Forms.Label
        Me.lblUserIDText = New System.Windows.Forms.Label
        Me.lblUserID = New System.Windows.Forms.Label
        Me.lblSequenceCode = New System.Windows.Forms.Label
        Me.lblJHandleID = New System.Windows.Forms.Label
        Me.cmbMachineID = New System.Windows.Forms.ComboBox
        Me.lblBillDate = New System.Windows.Forms.Label
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.lblInput = New System.Windows.Forms.Label
        Me.txtInput = New System.Windows.Forms.TextBox
        Me.lblQtyText = New System.Windows.Forms.Label
        Me.lblName = New System.Windows.Forms.Label
        Me.rdbShowAuxAtt = New System.Windows.Forms.RadioButton
        Me.rdbOneKey = New System.Windows.Forms.RadioButton
        Me.lblPractise = New System.Windows.Forms.Label
        Me.lblExplain = New System.Windows.Forms.Label
        Me.lblPriceText = New System.Windows.Forms.Label
        Me.lblPrice = New System.Windows.Forms.Label
        Me.lblQty = New System.Windows.Forms.Label
        Me.lblReceipt = New System.Windows.Forms.Label
        Me.stbPos = New System.Windows.Forms.StatusBar
        Me.stp1 = New System.Windows.Forms.StatusBarPanel
        Me.stp6 = New System.Windows.Forms.StatusBarPanel
        Me.stp4 = New System.Windows.Forms.StatusBarPanel
        Me.stp2 = New System.Windows.Forms.StatusBarPanel
        Me.stp3 = New System.Windows.Forms.StatusBarPanel
        Me.stp5 = New System.Windows.Forms.StatusBarPanel
        Me.FlgBill = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.tipFlgBill = New System.Windows.Forms.ToolTip(Me.components)
        Me.ptOpenDia1 = New System.Windows.Forms.OpenFileDialog
        Me.btnKeyboard = New System.Windows.Forms.Button
        Me.TheadWorker = New System.ComponentModel.BackgroundWorker
        Me.Theadtimer = New System.Windows.Forms.Timer(Me.components)
        CType(Me.ptbLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlBottom.SuspendLayout()
        Me.pnlTop.SuspendLayout()
        Me.pnlBtn.SuspendLayout()
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.pnlTitle.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        CType(Me.stp1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.stp6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.stp4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.stp2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.stp3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.stp5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FlgBill, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblTitle
        '
        Me.lblTitle.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lblTitle.AutoSize = True
        Me.lblTitle.Font = New System.Drawing.Font("黑体", 20.0!, System.Drawing.FontStyle.Bold)
        Me.lblTitle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(16, Byte), Integer), CType(CType(17, Byte), Integer), CType(CType(19, Byte), Integer))
        Me.lblTitle.Location = New System.Drawing.Point(300, 14)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(285, 27)
        Me.lblTitle.TabIndex = 3
        Me.lblTitle.Text = "启网POS.NET收款系统"
        Me.lblTitle.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblTotalAmt
        '
        Me.lblTotalAmt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTotalAmt.BackColor = System.Drawing.Color.Transparent
        Me.lblTotalAmt.Font = New System.Drawing.Font("Arial", 56.0!, System.Drawing.FontStyle.Bold)
        Me.lblTotalAmt.ForeColor = System.Drawing.Color.FromArgb(CType(CType(16, Byte), Integer), CType(CType(17, Byte), Integer), CType(CType(19, Byte), Integer))
        Me.lblTotalAmt.Location = New System.Drawing.Point(406, 6)
        Me.lblTotalAmt.Name = "lblTotalAmt"
        Me.lblTotalAmt.Size = New System.Drawing.Size(510, 89)
        Me.lblTotalAmt.TabIndex = 9
        Me.lblTotalAmt.Text = "0.00"
        Me.lblTotalAmt.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblHelp
        '
        Me.lblHelp.AutoSize = True
        Me.lblHelp.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblHelp.ForeColor = System.Drawing.Color.FromArgb(CType(CType(16, Byte), Integer), CType(CType(17, Byte), Integer), CType(CType(19, Byte), Integer))
        Me.lblHelp.Location = New System.Drawing.Point(19, 56)
        Me.lblHelp.Name = "lblHelp"
        Me.lblHelp.Size = New System.Drawing.Size(120, 16)
        Me.lblHelp.TabIndex = 11
        Me.lblHelp.Text = "【F1 快捷键】"
        Me.lblHelp.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'oTimer
        '
        Me.oTimer.Interval = 1000
        '
        'cmuOtherMenu
        '
        Me.cmuOtherMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuUploadPosBill, Me.mnuDoanLoadECData, Me.MenuItem3, Me.mnuOnDuty, Me.mnuOutDuty, Me.mnuCollectCount, Me.mnuPresent, Me.mnuWithDrawID, Me.mnuRealizeprice1, Me.mnuMsgInfrom, Me.mnuModifyPaw, Me.MenuItem1, Me.mnuSelected, Me.mnuPrintSetup, Me.mnuPreview})
        '
        'mnuUploadPosBill
        '
        Me.mnuUploadPosBill.Index = 0
        Me.mnuUploadPosBill.Text = "上传单据"
        '
        'mnuDoanLoadECData
        '
        Me.mnuDoanLoadECData.Index = 1
        Me.mnuDoanLoadECData.Text = "下载电子秤数据"
        Me.mnuDoanLoadECData.Visible = False
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 2
        Me.MenuItem3.Text = "-"
        '
        'mnuOnDuty
        '
        Me.mnuOnDuty.Index = 3
        Me.mnuOnDuty.Text = "当班"
        '
        'mnuOutDuty
        '
        Me.mnuOutDuty.Index = 4
        Me.mnuOutDuty.Text = "交班"
        '
        'mnuCollectCount
        '
        Me.mnuCollectCount.Index = 5
        Me.mnuCollectCount.Text = "交班清款"
        '
        'mnuPresent
        '
        Me.mnuPresent.Index = 6
        Me.mnuPresent.Text = "开始赠送"
        '
        'mnuWithDrawID
        '
        Me.mnuWithDrawID.Index = 7
        Me.mnuWithDrawID.Text = "开始退货"
        '
        'mnuRealizeprice1
        '
        Me.mnuRealizeprice1.Index = 8
        Me.mnuRealizeprice1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.cmuCardOutPut, Me.cmuCardFull, Me.cmuCardMaintenance, Me.cmuReplaceCard, Me.cmuCardFullQuery, Me.mnuRealizeprice, Me.cmuCardOutPutQuery})
        Me.mnuRealizeprice1.Text = "充值卡操作"
        '
        'cmuCardOutPut
        '
        Me.cmuCardOutPut.Index = 0
        Me.cmuCardOutPut.Text = "充值卡发放"
        Me.cmuCardOutPut.Visible = False
        '
        'cmuCardFull
        '
        Me.cmuCardFull.Index = 1
        Me.cmuCardFull.Text = "充值卡充值"
        Me.cmuCardFull.Visible = False
        '
        'cmuCardMaintenance
        '
        Me.cmuCardMaintenance.Index = 2
        Me.cmuCardMaintenance.Text = "充值卡维护"
        Me.cmuCardMaintenance.Visible = False
        '
        'cmuReplaceCard
        '
        Me.cmuReplaceCard.Index = 3
        Me.cmuReplaceCard.Text = "充值卡换卡"
        Me.cmuReplaceCard.Visible = False
        '
        'cmuCardFullQuery
        '
        Me.cmuCardFullQuery.Index = 4
        Me.cmuCardFullQuery.Text = "充值查询"
        '
        'mnuRealizeprice
        '
        Me.mnuRealizeprice.Index = 5
        Me.mnuRealizeprice.Text = "积分兑奖"
        '
        'cmuCardOutPutQuery
        '
        Me.cmuCardOutPutQuery.Index = 6
        Me.cmuCardOutPutQuery.Text = "发放查询"
        '
        'mnuMsgInfrom
        '
        Me.mnuMsgInfrom.Index = 9
        Me.mnuMsgInfrom.Text = "信息通知"
        Me.mnuMsgInfrom.Visible = False
        '
        'mnuModifyPaw
        '
        Me.mnuModifyPaw.Index = 10
        Me.mnuModifyPaw.Text = "修改密码"
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 11
        Me.MenuItem1.Text = "-"
        Me.MenuItem1.Visible = False
        '
        'mnuSelected
        '
        Me.mnuSelected.Index = 12
        Me.mnuSelected.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuCollectReport, Me.mnuHandlerReport, Me.mnuPosBillList, Me.mnuPosBillCollect, Me.mnuLocalCollect, Me.mnuGoodsStock, Me.mnuGetTeamAmt})
        Me.mnuSelected.Text = "数据查询"
        Me.mnuSelected.Visible = False
        '
        'mnuCollectReport
        '
        Me.mnuCollectReport.Index = 0
        Me.mnuCollectReport.Text = "收款员日报表"
        '
        'mnuHandlerReport
        '
        Me.mnuHandlerReport.Index = 1
        Me.mnuHandlerReport.Text = "营业员日报表"
        '
        'mnuPosBillList
        '
        Me.mnuPosBillList.Index = 2
        Me.mnuPosBillList.Text = "零售单据浏览"
        '
        'mnuPosBillCollect
        '
        Me.mnuPosBillCollect.Index = 3
        Me.mnuPosBillCollect.Text = "零售日收款汇总表"
        '
        'mnuLocalCollect
        '
        Me.mnuLocalCollect.Index = 4
        Me.mnuLocalCollect.Text = "未上传单据收款查询"
        '
        'mnuGoodsStock
        '
        Me.mnuGoodsStock.Index = 5
        Me.mnuGoodsStock.Text = "库存查询"
        '
        'mnuGetTeamAmt
        '
        Me.mnuGetTeamAmt.Index = 6
        Me.mnuGetTeamAmt.Text = "团购日消费查询"
        '
        'mnuPrintSetup
        '
        Me.mnuPrintSetup.Index = 13
        Me.mnuPrintSetup.Text = "打印设置(适合单据打印)"
        Me.mnuPrintSetup.Visible = False
        '
        'mnuPreview
        '
        Me.mnuPreview.Index = 14
        Me.mnuPreview.Text = "打印预览(适合单据打印)"
        Me.mnuPreview.Visible = False
        '
        'ptbLogo
        '
        Me.ptbLogo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ptbLogo.BackColor = System.Drawing.Color.Transparent
        Me.ptbLogo.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ptbLogo.Image = CType(resources.GetObject("ptbLogo.Image"), System.Drawing.Image)
        Me.ptbLogo.Location = New System.Drawing.Point(793, 21)
        Me.ptbLogo.Name = "ptbLogo"
        Me.ptbLogo.Size = New System.Drawing.Size(100, 42)
        Me.ptbLogo.TabIndex = 21
        Me.ptbLogo.TabStop = False
        Me.tipFlgBill.SetToolTip(Me.ptbLogo, "点击更换Logo，大小100*42的BMP图片")
        '
        'pnlBottom
        '
        Me.pnlBottom.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlBottom.BackColor = System.Drawing.Color.FromArgb(CType(CType(231, Byte), Integer), CType(CType(231, Byte), Integer), CType(CType(231, Byte), Integer))
        Me.pnlBottom.Controls.Add(Me.lblTotalAmt)
        Me.pnlBottom.Location = New System.Drawing.Point(0, 343)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(908, 103)
        Me.pnlBottom.TabIndex = 22
        '
        'pnlTop
        '
        Me.pnlTop.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlTop.BackColor = System.Drawing.Color.FromArgb(CType(CType(231, Byte), Integer), CType(CType(231, Byte), Integer), CType(CType(231, Byte), Integer))
        Me.pnlTop.Controls.Add(Me.ptbLogo)
        Me.pnlTop.Controls.Add(Me.pnlBtn)
        Me.pnlTop.Controls.Add(Me.pnlTitle)
        Me.pnlTop.Controls.Add(Me.lblTitle)
        Me.pnlTop.Controls.Add(Me.lblHelp)
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(908, 166)
        Me.pnlTop.TabIndex = 23
        '
        'pnlBtn
        '
        Me.pnlBtn.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlBtn.Controls.Add(Me.FlowLayoutPanel1)
        Me.pnlBtn.Location = New System.Drawing.Point(0, 0)
        Me.pnlBtn.Name = "pnlBtn"
        Me.pnlBtn.Size = New System.Drawing.Size(908, 80)
        Me.pnlBtn.TabIndex = 31
        Me.pnlBtn.Visible = False
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.Controls.Add(Me.btnF2)
        Me.FlowLayoutPanel1.Controls.Add(Me.btnF3)
        Me.FlowLayoutPanel1.Controls.Add(Me.btnF4)
        Me.FlowLayoutPanel1.Controls.Add(Me.btnF5)
        Me.FlowLayoutPanel1.Controls.Add(Me.btnF6)
        Me.FlowLayoutPanel1.Controls.Add(Me.btnF7)
        Me.FlowLayoutPanel1.Controls.Add(Me.btnF8)
        Me.FlowLayoutPanel1.Controls.Add(Me.btnF9)
        Me.FlowLayoutPanel1.Controls.Add(Me.btnF10)
        Me.FlowLayoutPanel1.Controls.Add(Me.btnF11)
        Me.FlowLayoutPanel1.Controls.Add(Me.btnF12)
        Me.FlowLayoutPanel1.Controls.Add(Me.btnIns)
        Me.FlowLayoutPanel1.Controls.Add(Me.btnPrice)
        Me.FlowLayoutPanel1.Controls.Add(Me.btnEnd)
        Me.FlowLayoutPanel1.Controls.Add(Me.btnQty)
        Me.FlowLayoutPanel1.Controls.Add(Me.btnPgDn)
        Me.FlowLayoutPanel1.Controls.Add(Me.btnHome)
        Me.FlowLayoutPanel1.Controls.Add(Me.btnPgUp)
        Me.FlowLayoutPanel1.Controls.Add(Me.btnEnter)
        Me.FlowLayoutPanel1.Controls.Add(Me.btnJTeamCode)
        Me.FlowLayoutPanel1.Controls.Add(Me.btnFillBill)
        Me.FlowLayoutPanel1.Controls.Add(Me.btnSaleCard)
        Me.FlowLayoutPanel1.Controls.Add(Me.btnJMarkAcc)
        Me.FlowLayoutPanel1.Controls.Add(Me.btnFillCard)
        Me.FlowLayoutPanel1.Controls.Add(Me.btnCardMaintenance)
        Me.FlowLayoutPanel1.Controls.Add(Me.btnCardReplace)
        Me.FlowLayoutPanel1.Controls.Add(Me.btnEsc)
        Me.FlowLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Left
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(826, 80)
        Me.FlowLayoutPanel1.TabIndex = 116
        '
        'btnF2
        '
        Me.btnF2.BackColor = System.Drawing.Color.Transparent
        Me.btnF2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnF2.Font = New System.Drawing.Font("宋体", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnF2.Image = CType(resources.GetObject("btnF2.Image"), System.Drawing.Image)
        Me.btnF2.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnF2.Location = New System.Drawing.Point(0, 0)
        Me.btnF2.Margin = New System.Windows.Forms.Padding(0)
        Me.btnF2.Name = "btnF2"
        Me.btnF2.Size = New System.Drawing.Size(58, 40)
        Me.btnF2.TabIndex = 5
        Me.btnF2.TabStop = False
        Me.btnF2.Text = "锁机"
        Me.btnF2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnF2.UseVisualStyleBackColor = False
        '
        'btnF3
        '
        Me.btnF3.BackColor = System.Drawing.Color.Transparent
        Me.btnF3.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnF3.Font = New System.Drawing.Font("宋体", 9.75!, System.Drawing.FontStyle.Bold)
        Me.btnF3.Image = CType(resources.GetObject("btnF3.Image"), System.Drawing.Image)
        Me.btnF3.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnF3.Location = New System.Drawing.Point(58, 0)
        Me.btnF3.Margin = New System.Windows.Forms.Padding(0)
        Me.btnF3.Name = "btnF3"
        Me.btnF3.Size = New System.Drawing.Size(58, 40)
        Me.btnF3.TabIndex = 10
        Me.btnF3.TabStop = False
        Me.btnF3.Text = "挂取单"
        Me.btnF3.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnF3.UseVisualStyleBackColor = False
        '
        'btnF4
        '
        Me.btnF4.BackColor = System.Drawing.Color.Transparent
        Me.btnF4.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnF4.Font = New System.Drawing.Font("宋体", 9.75!, System.Drawing.FontStyle.Bold)
        Me.btnF4.Image = CType(resources.GetObject("btnF4.Image"), System.Drawing.Image)
        Me.btnF4.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnF4.Location = New System.Drawing.Point(116, 0)
        Me.btnF4.Margin = New System.Windows.Forms.Padding(0)
        Me.btnF4.Name = "btnF4"
        Me.btnF4.Size = New System.Drawing.Size(58, 40)
        Me.btnF4.TabIndex = 15
        Me.btnF4.TabStop = False
        Me.btnF4.Text = "备注"
        Me.btnF4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnF4.UseVisualStyleBackColor = False
        '
        'btnF5
        '
        Me.btnF5.BackColor = System.Drawing.Color.Transparent
        Me.btnF5.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnF5.Font = New System.Drawing.Font("宋体", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.btnF5.Image = CType(resources.GetObject("btnF5.Image"), System.Drawing.Image)
        Me.btnF5.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnF5.Location = New System.Drawing.Point(174, 0)
        Me.btnF5.Margin = New System.Windows.Forms.Padding(0)
        Me.btnF5.Name = "btnF5"
        Me.btnF5.Size = New System.Drawing.Size(58, 40)
        Me.btnF5.TabIndex = 20
        Me.btnF5.TabStop = False
        Me.btnF5.Text = "补打"
        Me.btnF5.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnF5.UseVisualStyleBackColor = False
        '
        'btnF6
        '
        Me.btnF6.BackColor = System.Drawing.Color.Transparent
        Me.btnF6.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnF6.Font = New System.Drawing.Font("宋体", 9.75!, System.Drawing.FontStyle.Bold)
        Me.btnF6.Image = CType(resources.GetObject("btnF6.Image"), System.Drawing.Image)
        Me.btnF6.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnF6.Location = New System.Drawing.Point(232, 0)
        Me.btnF6.Margin = New System.Windows.Forms.Padding(0)
        Me.btnF6.Name = "btnF6"
        Me.btnF6.Size = New System.Drawing.Size(58, 40)
        Me.btnF6.TabIndex = 25
        Me.btnF6.TabStop = False
        Me.btnF6.Text = "冲货"
        Me.btnF6.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnF6.UseVisualStyleBackColor = False
        '
        'btnF7
        '
        Me.btnF7.BackColor = System.Drawing.Color.Transparent
        Me.btnF7.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnF7.Font = New System.Drawing.Font("宋体", 9.75!, System.Drawing.FontStyle.Bold)
        Me.btnF7.Image = CType(resources.GetObject("btnF7.Image"), System.Drawing.Image)
        Me.btnF7.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnF7.Location = New System.Drawing.Point(290, 0)
        Me.btnF7.Margin = New System.Windows.Forms.Padding(0)
        Me.btnF7.Name = "btnF7"
        Me.btnF7.Size = New System.Drawing.Size(58, 40)
        Me.btnF7.TabIndex = 30
        Me.btnF7.TabStop = False
        Me.btnF7.Text = "会员"
        Me.btnF7.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnF7.UseVisualStyleBackColor = False
        '
        'btnF8
        '
        Me.btnF8.BackColor = System.Drawing.Color.Transparent
        Me.btnF8.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnF8.Font = New System.Drawing.Font("宋体", 9.75!, System.Drawing.FontStyle.Bold)
        Me.btnF8.Image = CType(resources.GetObject("btnF8.Image"), System.Drawing.Image)
        Me.btnF8.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnF8.Location = New System.Drawing.Point(348, 0)
        Me.btnF8.Margin = New System.Windows.Forms.Padding(0)
        Me.btnF8.Name = "btnF8"
        Me.btnF8.Size = New System.Drawing.Size(58, 40)
        Me.btnF8.TabIndex = 35
        Me.btnF8.TabStop = False
        Me.btnF8.Text = " 设置"
        Me.btnF8.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnF8.UseVisualStyleBackColor = False
        '
        'btnF9
        '
        Me.btnF9.BackColor = System.Drawing.Color.Transparent
        Me.btnF9.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnF9.Font = New System.Drawing.Font("宋体", 9.75!, System.Drawing.FontStyle.Bold)
        Me.btnF9.Image = CType(resources.GetObject("btnF9.Image"), System.Drawing.Image)
        Me.btnF9.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnF9.Location = New System.Drawing.Point(406, 0)
        Me.btnF9.Margin = New System.Windows.Forms.Padding(0)
        Me.btnF9.Name = "btnF9"
        Me.btnF9.Size = New System.Drawing.Size(58, 40)
        Me.btnF9.TabIndex = 40
        Me.btnF9.TabStop = False
        Me.btnF9.Text = "营业员"
        Me.btnF9.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnF9.UseVisualStyleBackColor = False
        Me.btnF9.Visible = False
        '
        'btnF10
        '
        Me.btnF10.BackColor = System.Drawing.Color.Transparent
        Me.btnF10.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnF10.Font = New System.Drawing.Font("宋体", 9.75!, System.Drawing.FontStyle.Bold)
        Me.btnF10.Image = CType(resources.GetObject("btnF10.Image"), System.Drawing.Image)
        Me.btnF10.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnF10.Location = New System.Drawing.Point(464, 0)
        Me.btnF10.Margin = New System.Windows.Forms.Padding(0)
        Me.btnF10.Name = "btnF10"
        Me.btnF10.Size = New System.Drawing.Size(58, 40)
        Me.btnF10.TabIndex = 45
        Me.btnF10.TabStop = False
        Me.btnF10.Text = "其他"
        Me.btnF10.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnF10.UseVisualStyleBackColor = False
        '
        'btnF11
        '
        Me.btnF11.BackColor = System.Drawing.Color.Transparent
        Me.btnF11.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnF11.Font = New System.Drawing.Font("宋体", 9.75!, System.Drawing.FontStyle.Bold)
        Me.btnF11.Image = CType(resources.GetObject("btnF11.Image"), System.Drawing.Image)
        Me.btnF11.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnF11.Location = New System.Drawing.Point(522, 0)
        Me.btnF11.Margin = New System.Windows.Forms.Padding(0)
        Me.btnF11.Name = "btnF11"
        Me.btnF11.Size = New System.Drawing.Size(58, 40)
        Me.btnF11.TabIndex = 50
        Me.btnF11.TabStop = False
        Me.btnF11.Text = "特殊价"
        Me.btnF11.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnF11.UseVisualStyleBackColor = False
        Me.btnF11.Visible = False
        '
        'btnF12
        '
        Me.btnF12.BackColor = System.Drawing.Color.Transparent
        Me.btnF12.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnF12.Font = New System.Drawing.Font("宋体", 9.75!, System.Drawing.FontStyle.Bold)
        Me.btnF12.Image = CType(resources.GetObject("btnF12.Image"), System.Drawing.Image)
        Me.btnF12.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnF12.Location = New System.Drawing.Point(580, 0)
        Me.btnF12.Margin = New System.Windows.Forms.Padding(0)
        Me.btnF12.Name = "btnF12"
        Me.btnF12.Size = New System.Drawing.Size(58, 40)
        Me.btnF12.TabIndex = 55
        Me.btnF12.TabStop = False
        Me.btnF12.Text = "发票"
        Me.btnF12.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnF12.UseVisualStyleBackColor = False
        Me.btnF12.Visible = False
        '
        'btnIns
        '
        Me.btnIns.BackColor = System.Drawing.Color.Transparent
        Me.btnIns.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnIns.Font = New System.Drawing.Font("宋体", 9.75!, System.Drawing.FontStyle.Bold)
        Me.btnIns.Image = CType(resources.GetObject("btnIns.Image"), System.Drawing.Image)
        Me.btnIns.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnIns.Location = New System.Drawing.Point(638, 0)
        Me.btnIns.Margin = New System.Windows.Forms.Padding(0)
        Me.btnIns.Name = "btnIns"
        Me.btnIns.Size = New System.Drawing.Size(58, 40)
        Me.btnIns.TabIndex = 80
        Me.btnIns.TabStop = False
        Me.btnIns.Text = "开新单"
        Me.btnIns.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnIns.UseVisualStyleBackColor = False
        '
        'btnPrice
        '
        Me.btnPrice.BackColor = System.Drawing.Color.Transparent
        Me.btnPrice.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnPrice.Font = New System.Drawing.Font("宋体", 9.75!, System.Drawing.FontStyle.Bold)
        Me.btnPrice.Image = CType(resources.GetObject("btnPrice.Image"), System.Drawing.Image)
        Me.btnPrice.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnPrice.Location = New System.Drawing.Point(696, 0)
        Me.btnPrice.Margin = New System.Windows.Forms.Padding(0)
        Me.btnPrice.Name = "btnPrice"
        Me.btnPrice.Size = New System.Drawing.Size(58, 40)
        Me.btnPrice.TabIndex = 65
        Me.btnPrice.TabStop = False
        Me.btnPrice.Text = "单价"
        Me.btnPrice.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnPrice.UseVisualStyleBackColor = False
        Me.btnPrice.Visible = False
        '
        'btnEnd
        '
        Me.btnEnd.BackColor = System.Drawing.Color.Transparent
        Me.btnEnd.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnEnd.Font = New System.Drawing.Font("宋体", 9.75!, System.Drawing.FontStyle.Bold)
        Me.btnEnd.Image = CType(resources.GetObject("btnEnd.Image"), System.Drawing.Image)
        Me.btnEnd.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnEnd.Location = New System.Drawing.Point(754, 0)
        Me.btnEnd.Margin = New System.Windows.Forms.Padding(0)
        Me.btnEnd.Name = "btnEnd"
        Me.btnEnd.Size = New System.Drawing.Size(58, 40)
        Me.btnEnd.TabIndex = 70
        Me.btnEnd.TabStop = False
        Me.btnEnd.Text = "收款"
        Me.btnEnd.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnEnd.UseVisualStyleBackColor = False
        '
        'btnQty
        '
        Me.btnQty.BackColor = System.Drawing.Color.Transparent
        Me.btnQty.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnQty.Font = New System.Drawing.Font("宋体", 9.75!, System.Drawing.FontStyle.Bold)
        Me.btnQty.Image = CType(resources.GetObject("btnQty.Image"), System.Drawing.Image)
        Me.btnQty.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnQty.Location = New System.Drawing.Point(0, 40)
        Me.btnQty.Margin = New System.Windows.Forms.Padding(0)
        Me.btnQty.Name = "btnQty"
        Me.btnQty.Size = New System.Drawing.Size(58, 40)
        Me.btnQty.TabIndex = 60
        Me.btnQty.TabStop = False
        Me.btnQty.Text = "数量"
        Me.btnQty.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnQty.UseVisualStyleBackColor = False
        '
        'btnPgDn
        '
        Me.btnPgDn.BackColor = System.Drawing.Color.Transparent
        Me.btnPgDn.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnPgDn.Font = New System.Drawing.Font("宋体", 9.75!, System.Drawing.FontStyle.Bold)
        Me.btnPgDn.Image = CType(resources.GetObject("btnPgDn.Image"), System.Drawing.Image)
        Me.btnPgDn.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnPgDn.Location = New System.Drawing.Point(58, 40)
        Me.btnPgDn.Margin = New System.Windows.Forms.Padding(0)
        Me.btnPgDn.Name = "btnPgDn"
        Me.btnPgDn.Size = New System.Drawing.Size(58, 40)
        Me.btnPgDn.TabIndex = 90
        Me.btnPgDn.TabStop = False
        Me.btnPgDn.Text = "整单折"
        Me.btnPgDn.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnPgDn.UseVisualStyleBackColor = False
        Me.btnPgDn.Visible = False
        '
        'btnHome
        '
        Me.btnHome.BackColor = System.Drawing.Color.Transparent
        Me.btnHome.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnHome.Font = New System.Drawing.Font("宋体", 9.75!, System.Drawing.FontStyle.Bold)
        Me.btnHome.Image = CType(resources.GetObject("btnHome.Image"), System.Drawing.Image)
        Me.btnHome.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnHome.Location = New System.Drawing.Point(116, 40)
        Me.btnHome.Margin = New System.Windows.Forms.Padding(0)
        Me.btnHome.Name = "btnHome"
        Me.btnHome.Size = New System.Drawing.Size(58, 40)
        Me.btnHome.TabIndex = 85
        Me.btnHome.TabStop = False
        Me.btnHome.Text = "单品折"
        Me.btnHome.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnHome.UseVisualStyleBackColor = False
        '
        'btnPgUp
        '
        Me.btnPgUp.BackColor = System.Drawing.Color.Transparent
        Me.btnPgUp.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnPgUp.Font = New System.Drawing.Font("宋体", 9.75!, System.Drawing.FontStyle.Bold)
        Me.btnPgUp.Image = CType(resources.GetObject("btnPgUp.Image"), System.Drawing.Image)
        Me.btnPgUp.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnPgUp.Location = New System.Drawing.Point(174, 40)
        Me.btnPgUp.Margin = New System.Windows.Forms.Padding(0)
        Me.btnPgUp.Name = "btnPgUp"
        Me.btnPgUp.Size = New System.Drawing.Size(58, 40)
        Me.btnPgUp.TabIndex = 95
        Me.btnPgUp.TabStop = False
        Me.btnPgUp.Text = "弹钱箱"
        Me.btnPgUp.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnPgUp.UseVisualStyleBackColor = False
        '
        'btnEnter
        '
        Me.btnEnter.BackColor = System.Drawing.Color.Transparent
        Me.btnEnter.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnEnter.Font = New System.Drawing.Font("宋体", 9.75!, System.Drawing.FontStyle.Bold)
        Me.btnEnter.Image = CType(resources.GetObject("btnEnter.Image"), System.Drawing.Image)
        Me.btnEnter.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnEnter.Location = New System.Drawing.Point(232, 40)
        Me.btnEnter.Margin = New System.Windows.Forms.Padding(0)
        Me.btnEnter.Name = "btnEnter"
        Me.btnEnter.Size = New System.Drawing.Size(58, 40)
        Me.btnEnter.TabIndex = 75
        Me.btnEnter.TabStop = False
        Me.btnEnter.Text = "输入"
        Me.btnEnter.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnEnter.UseVisualStyleBackColor = False
        '
        'btnJTeamCode
        '
        Me.btnJTeamCode.BackColor = System.Drawing.Color.Transparent
        Me.btnJTeamCode.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnJTeamCode.Font = New System.Drawing.Font("宋体", 9.75!, System.Drawing.FontStyle.Bold)
        Me.btnJTeamCode.Image = CType(resources.GetObject("btnJTeamCode.Image"), System.Drawing.Image)
        Me.btnJTeamCode.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnJTeamCode.Location = New System.Drawing.Point(290, 40)
        Me.btnJTeamCode.Margin = New System.Windows.Forms.Padding(0)
        Me.btnJTeamCode.Name = "btnJTeamCode"
        Me.btnJTeamCode.Size = New System.Drawing.Size(58, 40)
        Me.btnJTeamCode.TabIndex = 105
        Me.btnJTeamCode.TabStop = False
        Me.btnJTeamCode.Text = "团购"
        Me.btnJTeamCode.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnJTeamCode.UseVisualStyleBackColor = False
        Me.btnJTeamCode.Visible = False
        '
        'btnFillBill
        '
        Me.btnFillBill.BackColor = System.Drawing.Color.Transparent
        Me.btnFillBill.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnFillBill.Font = New System.Drawing.Font("宋体", 9.75!, System.Drawing.FontStyle.Bold)
        Me.btnFillBill.Image = CType(resources.GetObject("btnFillBill.Image"), System.Drawing.Image)
        Me.btnFillBill.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnFillBill.Location = New System.Drawing.Point(348, 40)
        Me.btnFillBill.Margin = New System.Windows.Forms.Padding(0)
        Me.btnFillBill.Name = "btnFillBill"
        Me.btnFillBill.Size = New System.Drawing.Size(58, 40)
        Me.btnFillBill.TabIndex = 110
        Me.btnFillBill.TabStop = False
        Me.btnFillBill.Text = "补录"
        Me.btnFillBill.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnFillBill.UseVisualStyleBackColor = False
        Me.btnFillBill.Visible = False
        '
        'btnSaleCard
        '
        Me.btnSaleCard.BackColor = System.Drawing.Color.Transparent
        Me.btnSaleCard.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSaleCard.Font = New System.Drawing.Font("宋体", 9.75!, System.Drawing.FontStyle.Bold)
        Me.btnSaleCard.Image = CType(resources.GetObject("btnSaleCard.Image"), System.Drawing.Image)
        Me.btnSaleCard.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnSaleCard.Location = New System.Drawing.Point(406, 40)
        Me.btnSaleCard.Margin = New System.Windows.Forms.Padding(0)
        Me.btnSaleCard.Name = "btnSaleCard"
        Me.btnSaleCard.Size = New System.Drawing.Size(58, 40)
        Me.btnSaleCard.TabIndex = 111
        Me.btnSaleCard.TabStop = False
        Me.btnSaleCard.Text = "售卡"
        Me.btnSaleCard.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnSaleCard.UseVisualStyleBackColor = False
        '
        'btnJMarkAcc
        '
        Me.btnJMarkAcc.BackColor = System.Drawing.Color.Transparent
        Me.btnJMarkAcc.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnJMarkAcc.Font = New System.Drawing.Font("宋体", 9.75!, System.Drawing.FontStyle.Bold)
        Me.btnJMarkAcc.Image = CType(resources.GetObject("btnJMarkAcc.Image"), System.Drawing.Image)
        Me.btnJMarkAcc.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnJMarkAcc.Location = New System.Drawing.Point(464, 40)
        Me.btnJMarkAcc.Margin = New System.Windows.Forms.Padding(0)
        Me.btnJMarkAcc.Name = "btnJMarkAcc"
        Me.btnJMarkAcc.Size = New System.Drawing.Size(58, 40)
        Me.btnJMarkAcc.TabIndex = 100
        Me.btnJMarkAcc.TabStop = False
        Me.btnJMarkAcc.Text = "挂账"
        Me.btnJMarkAcc.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnJMarkAcc.UseVisualStyleBackColor = False
        Me.btnJMarkAcc.Visible = False
        '
        'btnFillCard
        '
        Me.btnFillCard.BackColor = System.Drawing.Color.Transparent
        Me.btnFillCard.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnFillCard.Font = New System.Drawing.Font("宋体", 9.75!, System.Drawing.FontStyle.Bold)
        Me.btnFillCard.Image = CType(resources.GetObject("btnFillCard.Image"), System.Drawing.Image)
        Me.btnFillCard.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnFillCard.Location = New System.Drawing.Point(522, 40)
        Me.btnFillCard.Margin = New System.Windows.Forms.Padding(0)
        Me.btnFillCard.Name = "btnFillCard"
        Me.btnFillCard.Size = New System.Drawing.Size(57, 40)
        Me.btnFillCard.TabIndex = 113
        Me.btnFillCard.TabStop = False
        Me.btnFillCard.Text = "卡充值"
        Me.btnFillCard.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnFillCard.UseVisualStyleBackColor = False
        '
        'btnCardMaintenance
        '
        Me.btnCardMaintenance.BackColor = System.Drawing.Color.Transparent
        Me.btnCardMaintenance.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnCardMaintenance.Font = New System.Drawing.Font("宋体", 9.75!, System.Drawing.FontStyle.Bold)
        Me.btnCardMaintenance.Image = CType(resources.GetObject("btnCardMaintenance.Image"), System.Drawing.Image)
        Me.btnCardMaintenance.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnCardMaintenance.Location = New System.Drawing.Point(579, 40)
        Me.btnCardMaintenance.Margin = New System.Windows.Forms.Padding(0)
        Me.btnCardMaintenance.Name = "btnCardMaintenance"
        Me.btnCardMaintenance.Size = New System.Drawing.Size(58, 40)
        Me.btnCardMaintenance.TabIndex = 114
        Me.btnCardMaintenance.TabStop = False
        Me.btnCardMaintenance.Text = "卡维护"
        Me.btnCardMaintenance.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnCardMaintenance.UseVisualStyleBackColor = False
        '
        'btnCardReplace
        '
        Me.btnCardReplace.BackColor = System.Drawing.Color.Transparent
        Me.btnCardReplace.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnCardReplace.Font = New System.Drawing.Font("宋体", 9.75!, System.Drawing.FontStyle.Bold)
        Me.btnCardReplace.Image = CType(resources.GetObject("btnCardReplace.Image"), System.Drawing.Image)
        Me.btnCardReplace.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnCardReplace.Location = New System.Drawing.Point(637, 40)
        Me.btnCardReplace.Margin = New System.Windows.Forms.Padding(0)
        Me.btnCardReplace.Name = "btnCardReplace"
        Me.btnCardReplace.Size = New System.Drawing.Size(58, 40)
        Me.btnCardReplace.TabIndex = 115
        Me.btnCardReplace.TabStop = False
        Me.btnCardReplace.Text = "换卡"
        Me.btnCardReplace.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnCardReplace.UseVisualStyleBackColor = False
        '
        'btnEsc
        '
        Me.btnEsc.BackColor = System.Drawing.Color.Transparent
        Me.btnEsc.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnEsc.Font = New System.Drawing.Font("宋体", 9.75!, System.Drawing.FontStyle.Bold)
        Me.btnEsc.Image = CType(resources.GetObject("btnEsc.Image"), System.Drawing.Image)
        Me.btnEsc.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnEsc.Location = New System.Drawing.Point(695, 40)
        Me.btnEsc.Margin = New System.Windows.Forms.Padding(0)
        Me.btnEsc.Name = "btnEsc"
        Me.btnEsc.Size = New System.Drawing.Size(58, 40)
        Me.btnEsc.TabIndex = 40
        Me.btnEsc.TabStop = False
        Me.btnEsc.Text = "退出"
        Me.btnEsc.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnEsc.UseVisualStyleBackColor = False
        '
        'pnlTitle
        '
        Me.pnlTitle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlTitle.BackColor = System.Drawing.Color.FromArgb(CType(CType(206, Byte), Integer), CType(CType(203, Byte), Integer), CType(CType(206, Byte), Integer))
        Me.pnlTitle.Controls.Add(Me.lblJSupclientIDTxt)
        Me.pnlTitle.Controls.Add(Me.lblWeather)
        Me.pnlTitle.Controls.Add(Me.Panel1)
        Me.pnlTitle.Controls.Add(Me.lblCustomIDText)
        Me.pnlTitle.Controls.Add(Me.lblCustomID)
        Me.pnlTitle.Controls.Add(Me.lblJMemoTxt)
        Me.pnlTitle.Controls.Add(Me.cmbJTakeMethod)
        Me.pnlTitle.Controls.Add(Me.cmbJStock)
        Me.pnlTitle.Controls.Add(Me.lblJTakeMethod)
        Me.pnlTitle.Controls.Add(Me.lblJStock)
        Me.pnlTitle.Controls.Add(Me.txtJClientAddress)
        Me.pnlTitle.Controls.Add(Me.txtJClientName)
        Me.pnlTitle.Controls.Add(Me.lblJClientAddress)
        Me.pnlTitle.Controls.Add(Me.lblJClientName)
        Me.pnlTitle.Controls.Add(Me.lblJSupclientID)
        Me.pnlTitle.Controls.Add(Me.lblJTeamCodeText)
        Me.pnlTitle.Controls.Add(Me.lblJTeamCode)
        Me.pnlTitle.Controls.Add(Me.lblMachineID)
        Me.pnlTitle.Controls.Add(Me.lblJMemo)
        Me.pnlTitle.Controls.Add(Me.lblMachineIDText)
        Me.pnlTitle.Controls.Add(Me.lblJHandleIDText)
        Me.pnlTitle.Controls.Add(Me.lblSequenceCodeText)
        Me.pnlTitle.Controls.Add(Me.lblUserIDText)
        Me.pnlTitle.Controls.Add(Me.lblUserID)
        Me.pnlTitle.Controls.Add(Me.lblSequenceCode)
        Me.pnlTitle.Controls.Add(Me.lblJHandleID)
        Me.pnlTitle.Controls.Add(Me.cmbMachineID)
        Me.pnlTitle.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pnlTitle.Location = New System.Drawing.Point(0, 80)
        Me.pnlTitle.Name = "pnlTitle"
        Me.pnlTitle.Size = New System.Drawing.Size(908, 85)
        Me.pnlTitle.TabIndex = 22
        '
        'lblWeather
        '
        Me.lblWeather.Location = New System.Drawing.Point(864, 4)
        Me.lblWeather.Name = "lblWeather"
        Me.lblWeather.Size = New System.Drawing.Size(182, 52)
        Me.lblWeather.TabIndex = 128
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.rdbService)
        Me.Panel1.Controls.Add(Me.rdbGoods)
        Me.Panel1.Location = New System.Drawing.Point(758, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(147, 54)
        Me.Panel1.TabIndex = 127
        '
        'rdbService
        '
        Me.rdbService.Location = New System.Drawing.Point(18, 6)
        Me.rdbService.Name = "rdbService"
        Me.rdbService.Size = New System.Drawing.Size(104, 24)
        Me.rdbService.TabIndex = 125
        Me.rdbService.Text = "服务项目"
        '
        'rdbGoods
        '
        Me.rdbGoods.Location = New System.Drawing.Point(18, 28)
        Me.rdbGoods.Name = "rdbGoods"
        Me.rdbGoods.Size = New System.Drawing.Size(104, 24)
        Me.rdbGoods.TabIndex = 126
        Me.rdbGoods.Text = "产品销售"
        '
        'lblCustomIDText
        '
        Me.lblCustomIDText.AutoSize = True
        Me.lblCustomIDText.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCustomIDText.Location = New System.Drawing.Point(80, 32)
        Me.lblCustomIDText.Name = "lblCustomIDText"
        Me.lblCustomIDText.Size = New System.Drawing.Size(0, 16)
        Me.lblCustomIDText.TabIndex = 5
        Me.lblCustomIDText.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblCustomID
        '
        Me.lblCustomID.AutoSize = True
        Me.lblCustomID.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCustomID.Location = New System.Drawing.Point(16, 32)
        Me.lblCustomID.Name = "lblCustomID"
        Me.lblCustomID.Size = New System.Drawing.Size(76, 16)
        Me.lblCustomID.TabIndex = 2
        Me.lblCustomID.Text = "会员卡："
        Me.lblCustomID.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblJMemoTxt
        '
        Me.lblJMemoTxt.AutoSize = True
        Me.lblJMemoTxt.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblJMemoTxt.Location = New System.Drawing.Point(464, 32)
        Me.lblJMemoTxt.Name = "lblJMemoTxt"
        Me.lblJMemoTxt.Size = New System.Drawing.Size(0, 16)
        Me.lblJMemoTxt.TabIndex = 16
        Me.lblJMemoTxt.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbJTakeMethod
        '
        Me.cmbJTakeMethod.Font = New System.Drawing.Font("宋体", 11.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.cmbJTakeMethod.Location = New System.Drawing.Point(612, 35)
        Me.cmbJTakeMethod.Name = "cmbJTakeMethod"
        Me.cmbJTakeMethod.Size = New System.Drawing.Size(112, 23)
        Me.cmbJTakeMethod.TabIndex = 124
        Me.cmbJTakeMethod.Visible = False
        '
        'cmbJStock
        '
        Me.cmbJStock.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbJStock.Font = New System.Drawing.Font("宋体", 11.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.cmbJStock.Location = New System.Drawing.Point(312, 31)
        Me.cmbJStock.Name = "cmbJStock"
        Me.cmbJStock.Size = New System.Drawing.Size(95, 23)
        Me.cmbJStock.TabIndex = 123
        Me.cmbJStock.Visible = False
        '
        'lblJTakeMethod
        '
        Me.lblJTakeMethod.AutoSize = True
        Me.lblJTakeMethod.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblJTakeMethod.Location = New System.Drawing.Point(556, 36)
        Me.lblJTakeMethod.Name = "lblJTakeMethod"
        Me.lblJTakeMethod.Size = New System.Drawing.Size(59, 16)
        Me.lblJTakeMethod.TabIndex = 122
        Me.lblJTakeMethod.Text = "提货："
        Me.lblJTakeMethod.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblJTakeMethod.Visible = False
        '
        'lblJStock
        '
        Me.lblJStock.AutoSize = True
        Me.lblJStock.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblJStock.Location = New System.Drawing.Point(256, 32)
        Me.lblJStock.Name = "lblJStock"
        Me.lblJStock.Size = New System.Drawing.Size(59, 16)
        Me.lblJStock.TabIndex = 121
        Me.lblJStock.Text = "仓库："
        Me.lblJStock.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblJStock.Visible = False
        '
        'txtJClientAddress
        '
        Me.txtJClientAddress.BackColor = System.Drawing.Color.FromArgb(CType(CType(206, Byte), Integer), CType(CType(203, Byte), Integer), CType(CType(206, Byte), Integer))
        Me.txtJClientAddress.Font = New System.Drawing.Font("宋体", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtJClientAddress.Location = New System.Drawing.Point(544, 58)
        Me.txtJClientAddress.Name = "txtJClientAddress"
        Me.txtJClientAddress.Size = New System.Drawing.Size(215, 23)
        Me.txtJClientAddress.TabIndex = 120
        Me.txtJClientAddress.Visible = False
        '
        'txtJClientName
        '
        Me.txtJClientName.BackColor = System.Drawing.Color.FromArgb(CType(CType(206, Byte), Integer), CType(CType(203, Byte), Integer), CType(CType(206, Byte), Integer))
        Me.txtJClientName.Font = New System.Drawing.Font("宋体", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtJClientName.Location = New System.Drawing.Point(368, 56)
        Me.txtJClientName.Name = "txtJClientName"
        Me.txtJClientName.Size = New System.Drawing.Size(120, 23)
        Me.txtJClientName.TabIndex = 115
        Me.txtJClientName.Visible = False
        '
        'lblJClientAddress
        '
        Me.lblJClientAddress.AutoSize = True
        Me.lblJClientAddress.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblJClientAddress.Location = New System.Drawing.Point(488, 59)
        Me.lblJClientAddress.Name = "lblJClientAddress"
        Me.lblJClientAddress.Size = New System.Drawing.Size(59, 16)
        Me.lblJClientAddress.TabIndex = 52
        Me.lblJClientAddress.Text = "地址："
        Me.lblJClientAddress.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblJClientAddress.Visible = False
        '
        'lblJClientName
        '
        Me.lblJClientName.AutoSize = True
        Me.lblJClientName.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblJClientName.Location = New System.Drawing.Point(312, 57)
        Me.lblJClientName.Name = "lblJClientName"
        Me.lblJClientName.Size = New System.Drawing.Size(59, 16)
        Me.lblJClientName.TabIndex = 51
        Me.lblJClientName.Text = "客户："
        Me.lblJClientName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblJClientName.Visible = False
        '
        'lblJSupclientIDTxt
        '
        Me.lblJSupclientIDTxt.AutoSize = True
        Me.lblJSupclientIDTxt.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblJSupclientIDTxt.Location = New System.Drawing.Point(601, 7)
        Me.lblJSupclientIDTxt.Name = "lblJSupclientIDTxt"
        Me.lblJSupclientIDTxt.Size = New System.Drawing.Size(0, 16)
        Me.lblJSupclientIDTxt.TabIndex = 50
        Me.lblJSupclientIDTxt.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblJSupclientIDTxt.Visible = False
        '
        'lblJSupclientID
        '
        Me.lblJSupclientID.AutoSize = True
        Me.lblJSupclientID.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblJSupclientID.Location = New System.Drawing.Point(553, 7)
        Me.lblJSupclientID.Name = "lblJSupclientID"
        Me.lblJSupclientID.Size = New System.Drawing.Size(59, 16)
        Me.lblJSupclientID.TabIndex = 49
        Me.lblJSupclientID.Text = "挂账："
        Me.lblJSupclientID.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblJSupclientID.Visible = False
        '
        'lblJTeamCodeText
        '
        Me.lblJTeamCodeText.AutoSize = True
        Me.lblJTeamCodeText.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblJTeamCodeText.Location = New System.Drawing.Point(80, 34)
        Me.lblJTeamCodeText.Name = "lblJTeamCodeText"
        Me.lblJTeamCodeText.Size = New System.Drawing.Size(0, 16)
        Me.lblJTeamCodeText.TabIndex = 48
        Me.lblJTeamCodeText.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblJTeamCodeText.Visible = False
        '
        'lblJTeamCode
        '
        Me.lblJTeamCode.AutoSize = True
        Me.lblJTeamCode.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblJTeamCode.Location = New System.Drawing.Point(32, 34)
        Me.lblJTeamCode.Name = "lblJTeamCode"
        Me.lblJTeamCode.Size = New System.Drawing.Size(59, 16)
        Me.lblJTeamCode.TabIndex = 47
        Me.lblJTeamCode.Text = "团号："
        Me.lblJTeamCode.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblJTeamCode.Visible = False
        '
        'lblMachineID
        '
        Me.lblMachineID.AutoSize = True
        Me.lblMachineID.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMachineID.Location = New System.Drawing.Point(412, 8)
        Me.lblMachineID.Name = "lblMachineID"
        Me.lblMachineID.Size = New System.Drawing.Size(59, 16)
        Me.lblMachineID.TabIndex = 0
        Me.lblMachineID.Text = "台号："
        Me.lblMachineID.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblJMemo
        '
        Me.lblJMemo.AutoSize = True
        Me.lblJMemo.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblJMemo.Location = New System.Drawing.Point(416, 32)
        Me.lblJMemo.Name = "lblJMemo"
        Me.lblJMemo.Size = New System.Drawing.Size(59, 16)
        Me.lblJMemo.TabIndex = 15
        Me.lblJMemo.Text = "备注："
        Me.lblJMemo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblMachineIDText
        '
        Me.lblMachineIDText.AutoSize = True
        Me.lblMachineIDText.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMachineIDText.Location = New System.Drawing.Point(392, 8)
        Me.lblMachineIDText.Name = "lblMachineIDText"
        Me.lblMachineIDText.Size = New System.Drawing.Size(0, 16)
        Me.lblMachineIDText.TabIndex = 3
        Me.lblMachineIDText.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblJHandleIDText
        '
        Me.lblJHandleIDText.AutoSize = True
        Me.lblJHandleIDText.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblJHandleIDText.Location = New System.Drawing.Point(760, 7)
        Me.lblJHandleIDText.Name = "lblJHandleIDText"
        Me.lblJHandleIDText.Size = New System.Drawing.Size(0, 16)
        Me.lblJHandleIDText.TabIndex = 14
        Me.lblJHandleIDText.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblJHandleIDText.Visible = False
        '
        'lblSequenceCodeText
        '
        Me.lblSequenceCodeText.AutoSize = True
        Me.lblSequenceCodeText.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSequenceCodeText.Location = New System.Drawing.Point(304, 6)
        Me.lblSequenceCodeText.Name = "lblSequenceCodeText"
        Me.lblSequenceCodeText.Size = New System.Drawing.Size(0, 16)
        Me.lblSequenceCodeText.TabIndex = 4
        Me.lblSequenceCodeText.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblUserIDText
        '
        Me.lblUserIDText.AutoSize = True
        Me.lblUserIDText.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUserIDText.Location = New System.Drawing.Point(80, 8)
        Me.lblUserIDText.Name = "lblUserIDText"
        Me.lblUserIDText.Size = New System.Drawing.Size(0, 16)
        Me.lblUserIDText.TabIndex = 12
        Me.lblUserIDText.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblUserID
        '
        Me.lblUserID.AutoSize = True
        Me.lblUserID.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUserID.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblUserID.Location = New System.Drawing.Point(16, 8)
        Me.lblUserID.Name = "lblUserID"
        Me.lblUserID.Size = New System.Drawing.Size(76, 16)
        Me.lblUserID.TabIndex = 9
        Me.lblUserID.Text = "收款员："
        Me.lblUserID.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblSequenceCode
        '
        Me.lblSequenceCode.AutoSize = True
        Me.lblSequenceCode.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSequenceCode.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblSequenceCode.Location = New System.Drawing.Point(256, 8)
        Me.lblSequenceCode.Name = "lblSequenceCode"
        Me.lblSequenceCode.Size = New System.Drawing.Size(59, 16)
        Me.lblSequenceCode.TabIndex = 1
        Me.lblSequenceCode.Text = "单号："
        Me.lblSequenceCode.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblJHandleID
        '
        Me.lblJHandleID.AutoSize = True
        Me.lblJHandleID.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblJHandleID.Location = New System.Drawing.Point(696, 7)
        Me.lblJHandleID.Name = "lblJHandleID"
        Me.lblJHandleID.Size = New System.Drawing.Size(76, 16)
        Me.lblJHandleID.TabIndex = 13
        Me.lblJHandleID.Text = "营业员："
        Me.lblJHandleID.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblJHandleID.Visible = False
        '
        'cmbMachineID
        '
        Me.cmbMachineID.BackColor = System.Drawing.SystemColors.Window
        Me.cmbMachineID.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMachineID.Enabled = False
        Me.cmbMachineID.Font = New System.Drawing.Font("宋体", 11.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbMachineID.Location = New System.Drawing.Point(472, 7)
        Me.cmbMachineID.Name = "cmbMachineID"
        Me.cmbMachineID.Size = New System.Drawing.Size(60, 23)
        Me.cmbMachineID.TabIndex = 111
        '
        'lblBillDate
        '
        Me.lblBillDate.AutoSize = True
        Me.lblBillDate.Font = New System.Drawing.Font("宋体", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblBillDate.Location = New System.Drawing.Point(24, 86)
        Me.lblBillDate.Name = "lblBillDate"
        Me.lblBillDate.Size = New System.Drawing.Size(0, 14)
        Me.lblBillDate.TabIndex = 17
        Me.lblBillDate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblBillDate.Visible = False
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Panel2.BackColor = System.Drawing.Color.FromArgb(CType(CType(231, Byte), Integer), CType(CType(231, Byte), Integer), CType(CType(231, Byte), Integer))
        Me.Panel2.Controls.Add(Me.Panel3)
        Me.Panel2.Controls.Add(Me.lblQtyText)
        Me.Panel2.Controls.Add(Me.lblName)
        Me.Panel2.Controls.Add(Me.rdbShowAuxAtt)
        Me.Panel2.Controls.Add(Me.rdbOneKey)
        Me.Panel2.Controls.Add(Me.lblPractise)
        Me.Panel2.Controls.Add(Me.lblExplain)
        Me.Panel2.Controls.Add(Me.lblPriceText)
        Me.Panel2.Controls.Add(Me.lblPrice)
        Me.Panel2.Controls.Add(Me.lblQty)
        Me.Panel2.Controls.Add(Me.lblBillDate)
        Me.Panel2.Controls.Add(Me.lblReceipt)
        Me.Panel2.Location = New System.Drawing.Point(3, 343)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(398, 96)
        Me.Panel2.TabIndex = 24
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.FromArgb(CType(CType(206, Byte), Integer), CType(CType(203, Byte), Integer), CType(CType(206, Byte), Integer))
        Me.Panel3.Controls.Add(Me.lblInput)
        Me.Panel3.Controls.Add(Me.txtInput)
        Me.Panel3.Location = New System.Drawing.Point(4, 26)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(239, 59)
        Me.Panel3.TabIndex = 29
        '
        'lblInput
        '
        Me.lblInput.AutoSize = True
        Me.lblInput.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInput.ForeColor = System.Drawing.Color.FromArgb(CType(CType(16, Byte), Integer), CType(CType(17, Byte), Integer), CType(CType(19, Byte), Integer))
        Me.lblInput.Location = New System.Drawing.Point(9, 18)
        Me.lblInput.Name = "lblInput"
        Me.lblInput.Size = New System.Drawing.Size(59, 16)
        Me.lblInput.TabIndex = 5
        Me.lblInput.Text = "输入："
        Me.lblInput.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtInput
        '
        Me.txtInput.Font = New System.Drawing.Font("宋体", 13.0!, System.Drawing.FontStyle.Bold)
        Me.txtInput.Location = New System.Drawing.Point(71, 16)
        Me.txtInput.Name = "txtInput"
        Me.txtInput.Size = New System.Drawing.Size(144, 27)
        Me.txtInput.TabIndex = 125
        '
        'lblQtyText
        '
        Me.lblQtyText.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblQtyText.Location = New System.Drawing.Point(296, 32)
        Me.lblQtyText.Name = "lblQtyText"
        Me.lblQtyText.Size = New System.Drawing.Size(100, 18)
        Me.lblQtyText.TabIndex = 36
        '
        'lblName
        '
        Me.lblName.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblName.Location = New System.Drawing.Point(248, 56)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(148, 38)
        Me.lblName.TabIndex = 35
        '
        'rdbShowAuxAtt
        '
        Me.rdbShowAuxAtt.Location = New System.Drawing.Point(304, 0)
        Me.rdbShowAuxAtt.Name = "rdbShowAuxAtt"
        Me.rdbShowAuxAtt.Size = New System.Drawing.Size(72, 24)
        Me.rdbShowAuxAtt.TabIndex = 33
        Me.rdbShowAuxAtt.Text = "显示属性"
        Me.rdbShowAuxAtt.Visible = False
        '
        'rdbOneKey
        '
        Me.rdbOneKey.Location = New System.Drawing.Point(224, 0)
        Me.rdbOneKey.Name = "rdbOneKey"
        Me.rdbOneKey.Size = New System.Drawing.Size(72, 24)
        Me.rdbOneKey.TabIndex = 32
        Me.rdbOneKey.Text = "一码到底"
        Me.rdbOneKey.Visible = False
        '
        'lblPractise
        '
        Me.lblPractise.AutoSize = True
        Me.lblPractise.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblPractise.ForeColor = System.Drawing.Color.Sienna
        Me.lblPractise.Location = New System.Drawing.Point(130, 7)
        Me.lblPractise.Name = "lblPractise"
        Me.lblPractise.Size = New System.Drawing.Size(94, 16)
        Me.lblPractise.TabIndex = 31
        Me.lblPractise.Text = "[小票练习]"
        Me.lblPractise.Visible = False
        '
        'lblExplain
        '
        Me.lblExplain.AutoSize = True
        Me.lblExplain.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblExplain.Location = New System.Drawing.Point(17, 6)
        Me.lblExplain.Name = "lblExplain"
        Me.lblExplain.Size = New System.Drawing.Size(42, 16)
        Me.lblExplain.TabIndex = 30
        Me.lblExplain.Text = "收款"
        Me.lblExplain.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblPriceText
        '
        Me.lblPriceText.Font = New System.Drawing.Font("宋体", 13.0!, System.Drawing.FontStyle.Bold)
        Me.lblPriceText.ForeColor = System.Drawing.Color.FromArgb(CType(CType(16, Byte), Integer), CType(CType(17, Byte), Integer), CType(CType(19, Byte), Integer))
        Me.lblPriceText.Location = New System.Drawing.Point(152, 48)
        Me.lblPriceText.Name = "lblPriceText"
        Me.lblPriceText.Size = New System.Drawing.Size(83, 25)
        Me.lblPriceText.TabIndex = 28
        Me.lblPriceText.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblPriceText.Visible = False
        '
        'lblPrice
        '
        Me.lblPrice.AutoSize = True
        Me.lblPrice.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPrice.ForeColor = System.Drawing.Color.FromArgb(CType(CType(16, Byte), Integer), CType(CType(17, Byte), Integer), CType(CType(19, Byte), Integer))
        Me.lblPrice.Location = New System.Drawing.Point(98, 50)
        Me.lblPrice.Name = "lblPrice"
        Me.lblPrice.Size = New System.Drawing.Size(59, 16)
        Me.lblPrice.TabIndex = 26
        Me.lblPrice.Text = "单价："
        Me.lblPrice.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblPrice.Visible = False
        '
        'lblQty
        '
        Me.lblQty.AutoSize = True
        Me.lblQty.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblQty.ForeColor = System.Drawing.Color.FromArgb(CType(CType(16, Byte), Integer), CType(CType(17, Byte), Integer), CType(CType(19, Byte), Integer))
        Me.lblQty.Location = New System.Drawing.Point(250, 32)
        Me.lblQty.Name = "lblQty"
        Me.lblQty.Size = New System.Drawing.Size(59, 16)
        Me.lblQty.TabIndex = 25
        Me.lblQty.Text = "数量："
        Me.lblQty.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblReceipt
        '
        Me.lblReceipt.AutoSize = True
        Me.lblReceipt.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblReceipt.Location = New System.Drawing.Point(77, 6)
        Me.lblReceipt.Name = "lblReceipt"
        Me.lblReceipt.Size = New System.Drawing.Size(0, 16)
        Me.lblReceipt.TabIndex = 37
        Me.lblReceipt.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'stbPos
        '
        Me.stbPos.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.stbPos.Location = New System.Drawing.Point(0, 447)
        Me.stbPos.Name = "stbPos"
        Me.stbPos.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.stp1, Me.stp6, Me.stp4, Me.stp2, Me.stp3, Me.stp5})
        Me.stbPos.ShowPanels = True
        Me.stbPos.Size = New System.Drawing.Size(908, 22)
        Me.stbPos.SizingGrip = False
        Me.stbPos.TabIndex = 25
        '
        'stp1
        '
        Me.stp1.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.stp1.Name = "stp1"
        Me.stp1.Width = 682
        '
        'stp6
        '
        Me.stp6.Name = "stp6"
        Me.stp6.Text = "网络状态"
        '
        'stp4
        '
        Me.stp4.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.stp4.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.stp4.Name = "stp4"
        Me.stp4.Width = 10
        '
        'stp2
        '
        Me.stp2.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.stp2.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.stp2.Name = "stp2"
        Me.stp2.Text = "销售"
        Me.stp2.Width = 49
        '
        'stp3
        '
        Me.stp3.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.stp3.Name = "stp3"
        Me.stp3.Width = 10
        '
        'stp5
        '
        Me.stp5.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.stp5.Name = "stp5"
        Me.stp5.Text = "数量:"
        Me.stp5.Width = 57
        '
        'FlgBill
        '
        Me.FlgBill.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FlgBill.BackColor = System.Drawing.SystemColors.Window
        Me.FlgBill.ColumnInfo = "10,1,0,0,0,115,Columns:0{Width:38;TextAlign:CenterCenter;}" & Global.Microsoft.VisualBasic.ChrW(9)
        Me.FlgBill.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.FlgBill.ForeColor = System.Drawing.Color.Black
        Me.FlgBill.Location = New System.Drawing.Point(-1, 138)
        Me.FlgBill.Name = "FlgBill"
        Me.FlgBill.Rows.MinSize = 25
        Me.FlgBill.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.RowRange
        Me.FlgBill.Size = New System.Drawing.Size(906, 207)
        Me.FlgBill.Styles = New C1.Win.C1FlexGrid.CellStyleCollection(resources.GetString("FlgBill.Styles"))
        Me.FlgBill.TabIndex = 26
        '
        'ptOpenDia1
        '
        Me.ptOpenDia1.Filter = "BMP文件(尺寸为100*42)|*.bmp"
        '
        'btnKeyboard
        '
        Me.btnKeyboard.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnKeyboard.BackColor = System.Drawing.Color.FromArgb(CType(CType(231, Byte), Integer), CType(CType(231, Byte), Integer), CType(CType(231, Byte), Integer))
        Me.btnKeyboard.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnKeyboard.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold)
        Me.btnKeyboard.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnKeyboard.Image = CType(resources.GetObject("btnKeyboard.Image"), System.Drawing.Image)
        Me.btnKeyboard.Location = New System.Drawing.Point(859, 289)
        Me.btnKeyboard.Name = "btnKeyboard"
        Me.btnKeyboard.Size = New System.Drawing.Size(46, 56)
        Me.btnKeyboard.TabIndex = 28
        Me.btnKeyboard.UseVisualStyleBackColor = False
        '
        'TheadWorker
        '
        Me.TheadWorker.WorkerReportsProgress = True
        Me.TheadWorker.WorkerSupportsCancellation = True
        '
        'Theadtimer
        '
        Me.Theadtimer.Interval = 10
        '
        'frmPosInterfaceForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(908, 469)
        Me.Controls.Add(Me.btnKeyboard)
        Me.Controls.Add(Me.FlgBill)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.pnlTop)
        Me.Controls.Add(Me.pnlBottom)
        Me.Controls.Add(Me.stbPos)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmPosInterfaceForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "启网软件 POS.NET"
        CType(Me.ptbLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlBottom.ResumeLayout(False)
        Me.pnlTop.ResumeLayout(False)
        Me.pnlTop.PerformLayout()
        Me.pnlBtn.ResumeLayout(False)
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.pnlTitle.ResumeLayout(False)
        Me.pnlTitle.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        CType(Me.stp1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.stp6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.stp4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.stp2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.stp3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.stp5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FlgBill, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region
End Class
