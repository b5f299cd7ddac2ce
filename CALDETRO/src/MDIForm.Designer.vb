Partial Class MDIForm
    Inherits SystemShare.ImeForm

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MDIForm))
        Me.stbMDI = New System.Windows.Forms.StatusBar
        Me.StatusBarPanel1 = New System.Windows.Forms.StatusBarPanel
        Me.StatusBarPanel6 = New System.Windows.Forms.StatusBarPanel
        Me.StatusBarPanel2 = New System.Windows.Forms.StatusBarPanel
        Me.StatusBarPanel3 = New System.Windows.Forms.StatusBarPanel
        Me.StatusBarPanel4 = New System.Windows.Forms.StatusBarPanel
        Me.tmeWarning = New System.Windows.Forms.Timer(Me.components)
        Me.mnuMDI = New System.Windows.Forms.MainMenu(Me.components)
        Me.mnuFile = New System.Windows.Forms.MenuItem
        Me.mnuReplaceInput = New System.Windows.Forms.MenuItem
        Me.mnuReplacePassWord = New System.Windows.Forms.MenuItem
        Me.mnuExitSystem = New System.Windows.Forms.MenuItem
        Me.mnuVoucher = New System.Windows.Forms.MenuItem
        Me.mnuAccAdd = New System.Windows.Forms.MenuItem
        Me.mnuAccSign = New System.Windows.Forms.MenuItem
        Me.mnuAccChk = New System.Windows.Forms.MenuItem
        Me.mnuSeparator1 = New System.Windows.Forms.MenuItem
        Me.mnuAccMark = New System.Windows.Forms.MenuItem
        Me.mnuBackAccMark = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.mnuReOrderBillCode = New System.Windows.Forms.MenuItem
        Me.mnuSeparator2 = New System.Windows.Forms.MenuItem
        Me.mnuAccBrowse = New System.Windows.Forms.MenuItem
        Me.mnuAccBillPrint = New System.Windows.Forms.MenuItem
        Me.mnuCreateAccBill = New System.Windows.Forms.MenuItem
        Me.mnuCreateAccForBill = New System.Windows.Forms.MenuItem
        Me.mnuCreateBillForCost = New System.Windows.Forms.MenuItem
        Me.mnuCreateUFAcc = New System.Windows.Forms.MenuItem
        Me.mnuCreateCostUFAcc = New System.Windows.Forms.MenuItem
        Me.MumGroupAcc = New System.Windows.Forms.MenuItem
        Me.MumoffAdd = New System.Windows.Forms.MenuItem
        Me.MumoffsetChk = New System.Windows.Forms.MenuItem
        Me.MumoffsetBrowse = New System.Windows.Forms.MenuItem
        Me.MenuItem12 = New System.Windows.Forms.MenuItem
        Me.mnuGroupReport = New System.Windows.Forms.MenuItem
        Me.mnuFixedAssets = New System.Windows.Forms.MenuItem
        Me.mnuAssetsClass = New System.Windows.Forms.MenuItem
        Me.mnuAssetsAdd = New System.Windows.Forms.MenuItem
        Me.mnuAssetSub = New System.Windows.Forms.MenuItem
        Me.mnuAssetStatus = New System.Windows.Forms.MenuItem
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.mnuAssetAdd = New System.Windows.Forms.MenuItem
        Me.mnuAssetTrans = New System.Windows.Forms.MenuItem
        Me.mnuAssetSubtract = New System.Windows.Forms.MenuItem
        Me.mnuDepreInput = New System.Windows.Forms.MenuItem
        Me.mnuUsedDepre = New System.Windows.Forms.MenuItem
        Me.MenuItem10 = New System.Windows.Forms.MenuItem
        Me.mnuAssetBrowser = New System.Windows.Forms.MenuItem
        Me.mnuAssetChangeBrowse = New System.Windows.Forms.MenuItem
        Me.MenuItem9 = New System.Windows.Forms.MenuItem
        Me.mnuAssetReport = New System.Windows.Forms.MenuItem
        Me.mnuAssetAccReportDetail = New System.Windows.Forms.MenuItem
        Me.mnuOutMomey = New System.Windows.Forms.MenuItem
        Me.mnuBankSettleAmt = New System.Windows.Forms.MenuItem
        Me.mnuBankBanlce = New System.Windows.Forms.MenuItem
        Me.MenuItem13 = New System.Windows.Forms.MenuItem
        Me.mnuMoneyDaylist = New System.Windows.Forms.MenuItem
        Me.mnuBankBill = New System.Windows.Forms.MenuItem
        Me.MenuItem14 = New System.Windows.Forms.MenuItem
        Me.mnuBankcomparison = New System.Windows.Forms.MenuItem
        Me.mnuBankBalanceAcc = New System.Windows.Forms.MenuItem
        Me.mnuCasherAcc = New System.Windows.Forms.MenuItem
        Me.MenuItem11 = New System.Windows.Forms.MenuItem
        Me.mnuCheckIn = New System.Windows.Forms.MenuItem
        Me.mnuAccBook = New System.Windows.Forms.MenuItem
        Me.mnuAccBalance = New System.Windows.Forms.MenuItem
        Me.mnuBalanceGroup = New System.Windows.Forms.MenuItem
        Me.MenuItem7 = New System.Windows.Forms.MenuItem
        Me.mnuGeneralLedger = New System.Windows.Forms.MenuItem
        Me.mnuAccList_Click = New System.Windows.Forms.MenuItem
        Me.mnuMuiltColAcc = New System.Windows.Forms.MenuItem
        Me.mnuAccDayList_Click = New System.Windows.Forms.MenuItem
        Me.MenuItem8 = New System.Windows.Forms.MenuItem
        Me.mnuPersonBalance = New System.Windows.Forms.MenuItem
        Me.mnuAcc = New System.Windows.Forms.MenuItem
        Me.mnuPerson = New System.Windows.Forms.MenuItem
        Me.mnuPersonDetial = New System.Windows.Forms.MenuItem
        Me.mnuDeptBalance = New System.Windows.Forms.MenuItem
        Me.mnuDeptAcc = New System.Windows.Forms.MenuItem
        Me.mnuDeptDeptAcc = New System.Windows.Forms.MenuItem
        Me.mnuDeptDetial = New System.Windows.Forms.MenuItem
        Me.mnuClientBalance = New System.Windows.Forms.MenuItem
        Me.mnuClientAcc = New System.Windows.Forms.MenuItem
        Me.mnuClientClientAcc = New System.Windows.Forms.MenuItem
        Me.mnuSupplierBalance = New System.Windows.Forms.MenuItem
        Me.mnuSupplierAcc = New System.Windows.Forms.MenuItem
        Me.mnuSpuSuplierAcc = New System.Windows.Forms.MenuItem
        Me.mnuItemBalance = New System.Windows.Forms.MenuItem
        Me.mnuItemAcc = New System.Windows.Forms.MenuItem
        Me.mnuItemItemAcc = New System.Windows.Forms.MenuItem
        Me.mnuInnerClientBalance = New System.Windows.Forms.MenuItem
        Me.mnuInnerClientAcc = New System.Windows.Forms.MenuItem
        Me.mnuInnerClientClientAcc = New System.Windows.Forms.MenuItem
        Me.mnuInnerSupClientBalance = New System.Windows.Forms.MenuItem
        Me.mnuInnerSupClientAcc = New System.Windows.Forms.MenuItem
        Me.mnuInnerSupClientSupClientAcc = New System.Windows.Forms.MenuItem
        Me.mnuIOitem = New System.Windows.Forms.MenuItem
        Me.mnuIOIOAcc = New System.Windows.Forms.MenuItem
        Me.mnuIOAcc = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.mnuUserReport = New System.Windows.Forms.MenuItem
        Me.mnuEnd = New System.Windows.Forms.MenuItem
        Me.mnuCarryOverEndProfit = New System.Windows.Forms.MenuItem
        Me.mnuAutoTransfer = New System.Windows.Forms.MenuItem
        Me.mnuToNextMonth = New System.Windows.Forms.MenuItem
        Me.mnuToLastMonth = New System.Windows.Forms.MenuItem
        Me.mnuBasicData = New System.Windows.Forms.MenuItem
        Me.mnuAgency = New System.Windows.Forms.MenuItem
        Me.mnuLeagueSaler = New System.Windows.Forms.MenuItem
        Me.mnuLeagueSupply = New System.Windows.Forms.MenuItem
        Me.mnuDept = New System.Windows.Forms.MenuItem
        Me.MenuItem15 = New System.Windows.Forms.MenuItem
        Me.mnuAccount = New System.Windows.Forms.MenuItem
        Me.mnuAccBillClass = New System.Windows.Forms.MenuItem
        Me.mnuAccClass = New System.Windows.Forms.MenuItem
        Me.mnuAccMemo = New System.Windows.Forms.MenuItem
        Me.mnuTransferDefine = New System.Windows.Forms.MenuItem
        Me.mnuFinancePara = New System.Windows.Forms.MenuItem
        Me.mnuSeparator6 = New System.Windows.Forms.MenuItem
        Me.mnuClient = New System.Windows.Forms.MenuItem
        Me.mnuClientSort = New System.Windows.Forms.MenuItem
        Me.mnuClientList = New System.Windows.Forms.MenuItem
        Me.mnuSupply = New System.Windows.Forms.MenuItem
        Me.mnuSupplySort = New System.Windows.Forms.MenuItem
        Me.mnuSupplyList = New System.Windows.Forms.MenuItem
        Me.mnuGoods = New System.Windows.Forms.MenuItem
        Me.mnuGoodsSort = New System.Windows.Forms.MenuItem
        Me.mnuGoodsDetails = New System.Windows.Forms.MenuItem
        Me.MnuItem = New System.Windows.Forms.MenuItem
        Me.mnuEmployee = New System.Windows.Forms.MenuItem
        Me.mnucount = New System.Windows.Forms.MenuItem
        Me.mnuCountType = New System.Windows.Forms.MenuItem
        Me.mnuBankCount = New System.Windows.Forms.MenuItem
        Me.mnuStock = New System.Windows.Forms.MenuItem
        Me.mnuSettlement = New System.Windows.Forms.MenuItem
        Me.mnuExpenses = New System.Windows.Forms.MenuItem
        Me.mnuSeparator7 = New System.Windows.Forms.MenuItem
        Me.mnuAccountAcc = New System.Windows.Forms.MenuItem
        Me.mnuAccForBill = New System.Windows.Forms.MenuItem
        Me.mnuAccForGoodsClass = New System.Windows.Forms.MenuItem
        Me.mnuAccForBank = New System.Windows.Forms.MenuItem
        Me.mnuAccForIncomeExpenses = New System.Windows.Forms.MenuItem
        Me.mnuAccForFixedAsset = New System.Windows.Forms.MenuItem
        Me.mnuAccForDeferredCharge = New System.Windows.Forms.MenuItem
        Me.mnuAccForInOutType = New System.Windows.Forms.MenuItem
        Me.mnuAccForOtherItem = New System.Windows.Forms.MenuItem
        Me.AccForPosSettlement = New System.Windows.Forms.MenuItem
        Me.mnuSystemManager = New System.Windows.Forms.MenuItem
        Me.mnuUserMana = New System.Windows.Forms.MenuItem
        Me.mnuSeparator4 = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.mnuCloseServer = New System.Windows.Forms.MenuItem
        Me.mnuHelp = New System.Windows.Forms.MenuItem
        Me.MnuHelpList = New System.Windows.Forms.MenuItem
        Me.MnuAboutSoft = New System.Windows.Forms.MenuItem
        Me.MenuItem6 = New System.Windows.Forms.MenuItem
        Me.MenuItem5 = New System.Windows.Forms.MenuItem
        Me.domReportAndInfo = New DevExpress.XtraBars.Docking.DockManager(Me.components)
        Me.hideContainerLeft = New DevExpress.XtraBars.Docking.AutoHideContainer
        Me.DockPanel1 = New DevExpress.XtraBars.Docking.DockPanel
        Me.ControlContainer1 = New DevExpress.XtraBars.Docking.ControlContainer
        Me.dopMsg = New DevExpress.XtraBars.Docking.DockPanel
        Me.DockPanel2_Container = New DevExpress.XtraBars.Docking.ControlContainer
        Me.NavBarControl1 = New DevExpress.XtraNavBar.NavBarControl
        Me.nbgMsg = New DevExpress.XtraNavBar.NavBarGroup
        Me.NavBarGroupControlContainer1 = New DevExpress.XtraNavBar.NavBarGroupControlContainer
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.pnlMsg = New System.Windows.Forms.Panel
        Me.lklbl6 = New System.Windows.Forms.LinkLabel
        Me.lblTitle6 = New System.Windows.Forms.Label
        Me.lklbl5 = New System.Windows.Forms.LinkLabel
        Me.lblTitle5 = New System.Windows.Forms.Label
        Me.lblTitle1 = New System.Windows.Forms.Label
        Me.lklbl4 = New System.Windows.Forms.LinkLabel
        Me.lblTitle4 = New System.Windows.Forms.Label
        Me.lklbl1 = New System.Windows.Forms.LinkLabel
        Me.lblTitle2 = New System.Windows.Forms.Label
        Me.lklbl2 = New System.Windows.Forms.LinkLabel
        Me.lbltitle3 = New System.Windows.Forms.Label
        Me.lklbl3 = New System.Windows.Forms.LinkLabel
        Me.rtxDisplay = New System.Windows.Forms.RichTextBox
        Me.pnl1ToolBottom = New System.Windows.Forms.Panel
        Me.btnQuery = New System.Windows.Forms.Button
        Me.pnlSele = New System.Windows.Forms.Panel
        Me.cmbJUserID = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnPSend = New System.Windows.Forms.Button
        Me.rtxInput = New System.Windows.Forms.RichTextBox
        Me.dopBill = New DevExpress.XtraBars.Docking.DockPanel
        Me.DockPanel1_Container = New DevExpress.XtraBars.Docking.ControlContainer
        Me.lsvBill = New System.Windows.Forms.ListView
        Me.imlLsvRportAndInfo = New System.Windows.Forms.ImageList(Me.components)
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.xtmmMDIForm = New DevExpress.XtraTabbedMdi.XtraTabbedMdiManager(Me.components)
        Me.BarManager1 = New DevExpress.XtraBars.BarManager(Me.components)
        Me.Bar1 = New DevExpress.XtraBars.Bar
        Me.Bar2 = New DevExpress.XtraBars.Bar
        Me.Bar3 = New DevExpress.XtraBars.Bar
        Me.barDockControlTop = New DevExpress.XtraBars.BarDockControl
        Me.barDockControlBottom = New DevExpress.XtraBars.BarDockControl
        Me.barDockControlLeft = New DevExpress.XtraBars.BarDockControl
        Me.barDockControlRight = New DevExpress.XtraBars.BarDockControl
        Me.pnl1TopTop = New System.Windows.Forms.Panel
        Me.pnlLinkLabel = New System.Windows.Forms.Panel
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel
        Me.lblTitle = New System.Windows.Forms.Label
        Me.lblCopyRight = New System.Windows.Forms.Label
        Me.imlLsvDesktop = New System.Windows.Forms.ImageList(Me.components)
        Me.imlFunction = New System.Windows.Forms.ImageList(Me.components)
        Me.bgwWarning = New System.ComponentModel.BackgroundWorker
        Me.bwSendMes = New System.ComponentModel.BackgroundWorker
        CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarPanel6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarPanel2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarPanel3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarPanel4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.domReportAndInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.hideContainerLeft.SuspendLayout()
        Me.DockPanel1.SuspendLayout()
        Me.dopMsg.SuspendLayout()
        Me.DockPanel2_Container.SuspendLayout()
        CType(Me.NavBarControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.NavBarControl1.SuspendLayout()
        Me.NavBarGroupControlContainer1.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.pnlMsg.SuspendLayout()
        Me.pnl1ToolBottom.SuspendLayout()
        Me.pnlSele.SuspendLayout()
        Me.dopBill.SuspendLayout()
        Me.DockPanel1_Container.SuspendLayout()
        CType(Me.xtmmMDIForm, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnl1TopTop.SuspendLayout()
        Me.pnlLinkLabel.SuspendLayout()
        Me.SuspendLayout()
        '
        'stbMDI
        '
        Me.stbMDI.Location = New System.Drawing.Point(0, 597)
        Me.stbMDI.Name = "stbMDI"
        Me.stbMDI.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.StatusBarPanel1, Me.StatusBarPanel6, Me.StatusBarPanel2, Me.StatusBarPanel3, Me.StatusBarPanel4})
        Me.stbMDI.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.stbMDI.ShowPanels = True
        Me.stbMDI.Size = New System.Drawing.Size(964, 22)
        Me.stbMDI.TabIndex = 1
        '
        'StatusBarPanel1
        '
        Me.StatusBarPanel1.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.StatusBarPanel1.Name = "StatusBarPanel1"
        Me.StatusBarPanel1.Width = 367
        '
        'StatusBarPanel6
        '
        Me.StatusBarPanel6.Name = "StatusBarPanel6"
        Me.StatusBarPanel6.Width = 120
        '
        'StatusBarPanel2
        '
        Me.StatusBarPanel2.Name = "StatusBarPanel2"
        Me.StatusBarPanel2.Width = 140
        '
        'StatusBarPanel3
        '
        Me.StatusBarPanel3.Name = "StatusBarPanel3"
        Me.StatusBarPanel3.Width = 200
        '
        'StatusBarPanel4
        '
        Me.StatusBarPanel4.Name = "StatusBarPanel4"
        Me.StatusBarPanel4.Width = 120
        '
        'tmeWarning
        '
        Me.tmeWarning.Interval = 60000
        '
        'mnuMDI
        '
        Me.mnuMDI.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFile, Me.mnuVoucher, Me.MumGroupAcc, Me.mnuFixedAssets, Me.mnuOutMomey, Me.mnuAccBook, Me.mnuEnd, Me.mnuBasicData, Me.mnuSystemManager, Me.mnuHelp})
        '
        'mnuFile
        '
        Me.mnuFile.Index = 0
        Me.mnuFile.MdiList = True
        Me.mnuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuReplaceInput, Me.mnuReplacePassWord, Me.mnuExitSystem})
        Me.mnuFile.Text = "文件(&F)"
        '
        'mnuReplaceInput
        '
        Me.mnuReplaceInput.Index = 0
        Me.mnuReplaceInput.Text = "更换操作员"
        '
        'mnuReplacePassWord
        '
        Me.mnuReplacePassWord.Index = 1
        Me.mnuReplacePassWord.Text = "更改密码"
        '
        'mnuExitSystem
        '
        Me.mnuExitSystem.Index = 2
        Me.mnuExitSystem.Text = "退出"
        '
        'mnuVoucher
        '
        Me.mnuVoucher.Index = 1
        Me.mnuVoucher.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuAccAdd, Me.mnuAccSign, Me.mnuAccChk, Me.mnuSeparator1, Me.mnuAccMark, Me.mnuBackAccMark, Me.MenuItem2, Me.mnuReOrderBillCode, Me.mnuSeparator2, Me.mnuAccBrowse, Me.mnuAccBillPrint, Me.mnuCreateAccBill})
        Me.mnuVoucher.Text = "凭证(&V)"
        '
        'mnuAccAdd
        '
        Me.mnuAccAdd.Index = 0
        Me.mnuAccAdd.Text = "填制凭证"
        '
        'mnuAccSign
        '
        Me.mnuAccSign.Index = 1
        Me.mnuAccSign.Text = "出纳签字"
        '
        'mnuAccChk
        '
        Me.mnuAccChk.Index = 2
        Me.mnuAccChk.Text = "凭证审核"
        '
        'mnuSeparator1
        '
        Me.mnuSeparator1.Index = 3
        Me.mnuSeparator1.Text = "-"
        '
        'mnuAccMark
        '
        Me.mnuAccMark.Index = 4
        Me.mnuAccMark.Text = "记账"
        '
        'mnuBackAccMark
        '
        Me.mnuBackAccMark.Index = 5
        Me.mnuBackAccMark.Text = "反记账"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 6
        Me.MenuItem2.Text = "-"
        '
        'mnuReOrderBillCode
        '
        Me.mnuReOrderBillCode.Index = 7
        Me.mnuReOrderBillCode.Text = "凭证号重排"
        '
        'mnuSeparator2
        '
        Me.mnuSeparator2.Index = 8
        Me.mnuSeparator2.Text = "-"
        '
        'mnuAccBrowse
        '
        Me.mnuAccBrowse.Index = 9
        Me.mnuAccBrowse.Text = "凭证查询"
        '
        'mnuAccBillPrint
        '
        Me.mnuAccBillPrint.Index = 10
        Me.mnuAccBillPrint.Text = "凭证打印"
        '
        'mnuCreateAccBill
        '
        Me.mnuCreateAccBill.Index = 11
        Me.mnuCreateAccBill.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuCreateAccForBill, Me.mnuCreateBillForCost, Me.mnuCreateUFAcc, Me.mnuCreateCostUFAcc})
        Me.mnuCreateAccBill.Text = "生成凭证"
        '
        'mnuCreateAccForBill
        '
        Me.mnuCreateAccForBill.Index = 0
        Me.mnuCreateAccForBill.Text = "单据生成凭证"
        '
        'mnuCreateBillForCost
        '
        Me.mnuCreateBillForCost.Index = 1
        Me.mnuCreateBillForCost.Text = "期末销售成本生成凭证"
        '
        'mnuCreateUFAcc
        '
        Me.mnuCreateUFAcc.Index = 2
        Me.mnuCreateUFAcc.Text = "单据生成用友(U8)凭证"
        '
        'mnuCreateCostUFAcc
        '
        Me.mnuCreateCostUFAcc.Index = 3
        Me.mnuCreateCostUFAcc.Text = "期末销售成本生成用友(U8)凭证"
        '
        'MumGroupAcc
        '
        Me.MumGroupAcc.Index = 2
        Me.MumGroupAcc.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MumoffAdd, Me.MumoffsetChk, Me.MumoffsetBrowse, Me.MenuItem12, Me.mnuGroupReport})
        Me.MumGroupAcc.Text = "集团财务(&D)"
        '
        'MumoffAdd
        '
        Me.MumoffAdd.Index = 0
        Me.MumoffAdd.Text = "抵销分录填制"
        '
        'MumoffsetChk
        '
        Me.MumoffsetChk.Index = 1
        Me.MumoffsetChk.Text = "抵销分录凭证审核"
        '
        'MumoffsetBrowse
        '
        Me.MumoffsetBrowse.Index = 2
        Me.MumoffsetBrowse.Text = "抵销分录凭证查询"
        '
        'MenuItem12
        '
        Me.MenuItem12.Index = 3
        Me.MenuItem12.Text = "-"
        '
        'mnuGroupReport
        '
        Me.mnuGroupReport.Index = 4
        Me.mnuGroupReport.Text = "集团财务报表"
        '
        'mnuFixedAssets
        '
        Me.mnuFixedAssets.Index = 3
        Me.mnuFixedAssets.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuAssetsClass, Me.mnuAssetsAdd, Me.mnuAssetSub, Me.mnuAssetStatus, Me.MenuItem4, Me.mnuAssetAdd, Me.mnuAssetTrans, Me.mnuAssetSubtract, Me.mnuDepreInput, Me.mnuUsedDepre, Me.MenuItem10, Me.mnuAssetBrowser, Me.mnuAssetChangeBrowse, Me.MenuItem9, Me.mnuAssetReport, Me.mnuAssetAccReportDetail})
        Me.mnuFixedAssets.Text = "固定资产(&A)"
        '
        'mnuAssetsClass
        '
        Me.mnuAssetsClass.Index = 0
        Me.mnuAssetsClass.Text = "固定资产类别(&C)"
        '
        'mnuAssetsAdd
        '
        Me.mnuAssetsAdd.Index = 1
        Me.mnuAssetsAdd.Text = "增加方式(&A)"
        '
        'mnuAssetSub
        '
        Me.mnuAssetSub.Index = 2
        Me.mnuAssetSub.Text = "减少方式(&D)"
        '
        'mnuAssetStatus
        '
        Me.mnuAssetStatus.Index = 3
        Me.mnuAssetStatus.Text = "使用状态(&S)"
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 4
        Me.MenuItem4.Text = "-"
        '
        'mnuAssetAdd
        '
        Me.mnuAssetAdd.Index = 5
        Me.mnuAssetAdd.Text = "固定资产增加(&N)"
        '
        'mnuAssetTrans
        '
        Me.mnuAssetTrans.Index = 6
        Me.mnuAssetTrans.Text = "固定资产变动(&T)"
        '
        'mnuAssetSubtract
        '
        Me.mnuAssetSubtract.Index = 7
        Me.mnuAssetSubtract.Text = "固定资产减少(&B)"
        '
        'mnuDepreInput
        '
        Me.mnuDepreInput.Index = 8
        Me.mnuDepreInput.Text = "工作量录入(&I)"
        '
        'mnuUsedDepre
        '
        Me.mnuUsedDepre.Index = 9
        Me.mnuUsedDepre.Text = "计提折旧(&D)"
        '
        'MenuItem10
        '
        Me.MenuItem10.Index = 10
        Me.MenuItem10.Text = "-"
        '
        'mnuAssetBrowser
        '
        Me.mnuAssetBrowser.Index = 11
        Me.mnuAssetBrowser.Text = "固定资产资料管理(&M)"
        '
        'mnuAssetChangeBrowse
        '
        Me.mnuAssetChangeBrowse.Index = 12
        Me.mnuAssetChangeBrowse.Text = "固定资产变动浏览(&Q)"
        '
        'MenuItem9
        '
        Me.MenuItem9.Index = 13
        Me.MenuItem9.Text = "-"
        '
        'mnuAssetReport
        '
        Me.mnuAssetReport.Index = 14
        Me.mnuAssetReport.Text = "固定资产及折旧汇总表(&R)"
        '
        'mnuAssetAccReportDetail
        '
        Me.mnuAssetAccReportDetail.Index = 15
        Me.mnuAssetAccReportDetail.Text = "固定资产及折旧明细表(&L)"
        '
        'mnuOutMomey
        '
        Me.mnuOutMomey.Index = 4
        Me.mnuOutMomey.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuBankSettleAmt, Me.mnuBankBanlce, Me.MenuItem13, Me.mnuMoneyDaylist, Me.mnuBankBill, Me.MenuItem14, Me.mnuBankcomparison, Me.mnuBankBalanceAcc, Me.mnuCasherAcc, Me.MenuItem11, Me.mnuCheckIn})
        Me.mnuOutMomey.Text = "出纳(C)"
        '
        'mnuBankSettleAmt
        '
        Me.mnuBankSettleAmt.Index = 0
        Me.mnuBankSettleAmt.Text = "账户期初"
        '
        'mnuBankBanlce
        '
        Me.mnuBankBanlce.Index = 1
        Me.mnuBankBanlce.Text = "初始未达项录入"
        '
        'MenuItem13
        '
        Me.MenuItem13.Index = 2
        Me.MenuItem13.Text = "-"
        '
        'mnuMoneyDaylist
        '
        Me.mnuMoneyDaylist.Index = 3
        Me.mnuMoneyDaylist.Text = "出纳日记账录入"
        '
        'mnuBankBill
        '
        Me.mnuBankBill.Index = 4
        Me.mnuBankBill.Text = "银行对账单录入"
        '
        'MenuItem14
        '
        Me.MenuItem14.Index = 5
        Me.MenuItem14.Text = "-"
        '
        'mnuBankcomparison
        '
        Me.mnuBankcomparison.Index = 6
        Me.mnuBankcomparison.Text = "对账"
        '
        'mnuBankBalanceAcc
        '
        Me.mnuBankBalanceAcc.Index = 7
        Me.mnuBankBalanceAcc.Text = "余额调节表"
        '
        'mnuCasherAcc
        '
        Me.mnuCasherAcc.Index = 8
        Me.mnuCasherAcc.Text = "出纳结账"
        '
        'MenuItem11
        '
        Me.MenuItem11.Index = 9
        Me.MenuItem11.Text = "-"
        '
        'mnuCheckIn
        '
        Me.mnuCheckIn.Index = 10
        Me.mnuCheckIn.Text = "支票登记簿"
        '
        'mnuAccBook
        '
        Me.mnuAccBook.Index = 5
        Me.mnuAccBook.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuAccBalance, Me.mnuBalanceGroup, Me.MenuItem7, Me.mnuGeneralLedger, Me.mnuAccList_Click, Me.mnuMuiltColAcc, Me.mnuAccDayList_Click, Me.MenuItem8, Me.mnuPersonBalance, Me.mnuDeptBalance, Me.mnuClientBalance, Me.mnuSupplierBalance, Me.mnuItemBalance, Me.mnuInnerClientBalance, Me.mnuInnerSupClientBalance, Me.mnuIOitem, Me.MenuItem3, Me.mnuUserReport})
        Me.mnuAccBook.Text = "账簿(&G)"
        '
        'mnuAccBalance
        '
        Me.mnuAccBalance.Index = 0
        Me.mnuAccBalance.Text = "科目余额表"
        '
        'mnuBalanceGroup
        '
        Me.mnuBalanceGroup.Index = 1
        Me.mnuBalanceGroup.Text = "科目汇总表"
        '
        'MenuItem7
        '
        Me.MenuItem7.Index = 2
        Me.MenuItem7.Text = "-"
        '
        'mnuGeneralLedger
        '
        Me.mnuGeneralLedger.Index = 3
        Me.mnuGeneralLedger.Text = "总账"
        '
        'mnuAccList_Click
        '
        Me.mnuAccList_Click.Index = 4
        Me.mnuAccList_Click.Text = "三栏式明细账"
        '
        'mnuMuiltColAcc
        '
        Me.mnuMuiltColAcc.Index = 5
        Me.mnuMuiltColAcc.Text = "多栏式明细账"
        '
        'mnuAccDayList_Click
        '
        Me.mnuAccDayList_Click.Index = 6
        Me.mnuAccDayList_Click.Text = "日记账"
        '
        'MenuItem8
        '
        Me.MenuItem8.Index = 7
        Me.MenuItem8.Text = "-"
        '
        'mnuPersonBalance
        '
        Me.mnuPersonBalance.Index = 8
        Me.mnuPersonBalance.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuAcc, Me.mnuPerson, Me.mnuPersonDetial})
        Me.mnuPersonBalance.Text = "个人往来"
        '
        'mnuAcc
        '
        Me.mnuAcc.Index = 0
        Me.mnuAcc.Text = "个人科目余额表"
        '
        'mnuPerson
        '
        Me.mnuPerson.Index = 1
        Me.mnuPerson.Text = "个人余额表"
        '
        'mnuPersonDetial
        '
        Me.mnuPersonDetial.Index = 2
        Me.mnuPersonDetial.Text = "明细账"
        Me.mnuPersonDetial.Visible = False
        '
        'mnuDeptBalance
        '
        Me.mnuDeptBalance.Index = 9
        Me.mnuDeptBalance.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuDeptAcc, Me.mnuDeptDeptAcc, Me.mnuDeptDetial})
        Me.mnuDeptBalance.Text = "部门往来"
        '
        'mnuDeptAcc
        '
        Me.mnuDeptAcc.Index = 0
        Me.mnuDeptAcc.Text = "部门科目余额表"
        '
        'mnuDeptDeptAcc
        '
        Me.mnuDeptDeptAcc.Index = 1
        Me.mnuDeptDeptAcc.Text = "部门余额表"
        '
        'mnuDeptDetial
        '
        Me.mnuDeptDetial.Index = 2
        Me.mnuDeptDetial.Text = "明细账"
        Me.mnuDeptDetial.Visible = False
        '
        'mnuClientBalance
        '
        Me.mnuClientBalance.Index = 10
        Me.mnuClientBalance.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuClientAcc, Me.mnuClientClientAcc})
        Me.mnuClientBalance.Text = "外部客户往来"
        '
        'mnuClientAcc
        '
        Me.mnuClientAcc.Index = 0
        Me.mnuClientAcc.Text = "外部客户科目余额表"
        '
        'mnuClientClientAcc
        '
        Me.mnuClientClientAcc.Index = 1
        Me.mnuClientClientAcc.Text = "外部客户余额表"
        '
        'mnuSupplierBalance
        '
        Me.mnuSupplierBalance.Index = 11
        Me.mnuSupplierBalance.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuSupplierAcc, Me.mnuSpuSuplierAcc})
        Me.mnuSupplierBalance.Text = "外部供应商往来"
        '
        'mnuSupplierAcc
        '
        Me.mnuSupplierAcc.Index = 0
        Me.mnuSupplierAcc.Text = "外部供应商科目余额表"
        '
        'mnuSpuSuplierAcc
        '
        Me.mnuSpuSuplierAcc.Index = 1
        Me.mnuSpuSuplierAcc.Text = "外部供应商余额表"
        '
        'mnuItemBalance
        '
        Me.mnuItemBalance.Index = 12
        Me.mnuItemBalance.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuItemAcc, Me.mnuItemItemAcc})
        Me.mnuItemBalance.Text = "项目往来"
        '
        'mnuItemAcc
        '
        Me.mnuItemAcc.Index = 0
        Me.mnuItemAcc.Text = "项目科目余额表"
        '
        'mnuItemItemAcc
        '
        Me.mnuItemItemAcc.Index = 1
        Me.mnuItemItemAcc.Text = "项目余额表"
        '
        'mnuInnerClientBalance
        '
        Me.mnuInnerClientBalance.Index = 13
        Me.mnuInnerClientBalance.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuInnerClientAcc, Me.mnuInnerClientClientAcc})
        Me.mnuInnerClientBalance.Text = "内部客户往来"
        '
        'mnuInnerClientAcc
        '
        Me.mnuInnerClientAcc.Index = 0
        Me.mnuInnerClientAcc.Text = "内部客户科目余额表"
        '
        'mnuInnerClientClientAcc
        '
        Me.mnuInnerClientClientAcc.Index = 1
        Me.mnuInnerClientClientAcc.Text = "内部客户余额表"
        '
        'mnuInnerSupClientBalance
        '
        Me.mnuInnerSupClientBalance.Index = 14
        Me.mnuInnerSupClientBalance.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuInnerSupClientAcc, Me.mnuInnerSupClientSupClientAcc})
        Me.mnuInnerSupClientBalance.Text = "内部供应商往来"
        '
        'mnuInnerSupClientAcc
        '
        Me.mnuInnerSupClientAcc.Index = 0
        Me.mnuInnerSupClientAcc.Text = "内部供应商科目余额表"
        '
        'mnuInnerSupClientSupClientAcc
        '
        Me.mnuInnerSupClientSupClientAcc.Index = 1
        Me.mnuInnerSupClientSupClientAcc.Text = "内部供应商余额表"
        '
        'mnuIOitem
        '
        Me.mnuIOitem.Index = 15
        Me.mnuIOitem.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuIOIOAcc, Me.mnuIOAcc})
        Me.mnuIOitem.Text = "收支项目往来"
        '
        'mnuIOIOAcc
        '
        Me.mnuIOIOAcc.Index = 0
        Me.mnuIOIOAcc.Text = "收支项目科目余额表"
        '
        'mnuIOAcc
        '
        Me.mnuIOAcc.Index = 1
        Me.mnuIOAcc.Text = "收支项目余额表"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 16
        Me.MenuItem3.Text = "-"
        '
        'mnuUserReport
        '
        Me.mnuUserReport.Index = 17
        Me.mnuUserReport.Text = "我的报表"
        '
        'mnuEnd
        '
        Me.mnuEnd.Index = 6
        Me.mnuEnd.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuCarryOverEndProfit, Me.mnuAutoTransfer, Me.mnuToNextMonth, Me.mnuToLastMonth})
        Me.mnuEnd.Text = "期末(E)"
        '
        'mnuCarryOverEndProfit
        '
        Me.mnuCarryOverEndProfit.Index = 0
        Me.mnuCarryOverEndProfit.Text = "期间损益结转"
        '
        'mnuAutoTransfer
        '
        Me.mnuAutoTransfer.Index = 1
        Me.mnuAutoTransfer.Text = "自动转账"
        '
        'mnuToNextMonth
        '
        Me.mnuToNextMonth.Index = 2
        Me.mnuToNextMonth.Text = "结账"
        '
        'mnuToLastMonth
        '
        Me.mnuToLastMonth.Index = 3
        Me.mnuToLastMonth.Text = "反结账"
        '
        'mnuBasicData
        '
        Me.mnuBasicData.Index = 7
        Me.mnuBasicData.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuAgency, Me.mnuLeagueSaler, Me.mnuLeagueSupply, Me.mnuDept, Me.MenuItem15, Me.mnuAccount, Me.mnuAccBillClass, Me.mnuAccClass, Me.mnuAccMemo, Me.mnuTransferDefine, Me.mnuFinancePara, Me.mnuSeparator6, Me.mnuClient, Me.mnuSupply, Me.mnuGoods, Me.MnuItem, Me.mnuEmployee, Me.mnucount, Me.mnuStock, Me.mnuSettlement, Me.mnuExpenses, Me.mnuSeparator7, Me.mnuAccountAcc, Me.mnuAccForBill})
        Me.mnuBasicData.Text = "资料(&B)"
        '
        'mnuAgency
        '
        Me.mnuAgency.Index = 0
        Me.mnuAgency.Text = "自营机构资料"
        '
        'mnuLeagueSaler
        '
        Me.mnuLeagueSaler.Index = 1
        Me.mnuLeagueSaler.Text = "加盟分销商资料"
        '
        'mnuLeagueSupply
        '
        Me.mnuLeagueSupply.Index = 2
        Me.mnuLeagueSupply.Text = "加盟供应商资料"
        '
        'mnuDept
        '
        Me.mnuDept.Index = 3
        Me.mnuDept.Text = "部门资料"
        '
        'MenuItem15
        '
        Me.MenuItem15.Index = 4
        Me.MenuItem15.Text = "-"
        '
        'mnuAccount
        '
        Me.mnuAccount.Index = 5
        Me.mnuAccount.Text = "会计科目"
        '
        'mnuAccBillClass
        '
        Me.mnuAccBillClass.Index = 6
        Me.mnuAccBillClass.Text = "凭证类别"
        '
        'mnuAccClass
        '
        Me.mnuAccClass.Index = 7
        Me.mnuAccClass.Text = "科目类型"
        '
        'mnuAccMemo
        '
        Me.mnuAccMemo.Index = 8
        Me.mnuAccMemo.Text = "摘要内容"
        '
        'mnuTransferDefine
        '
        Me.mnuTransferDefine.Index = 9
        Me.mnuTransferDefine.Text = "自动转账定义"
        '
        'mnuFinancePara
        '
        Me.mnuFinancePara.Index = 10
        Me.mnuFinancePara.Text = "公共参数设置"
        '
        'mnuSeparator6
        '
        Me.mnuSeparator6.Index = 11
        Me.mnuSeparator6.Text = "-"
        '
        'mnuClient
        '
        Me.mnuClient.Index = 12
        Me.mnuClient.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuClientSort, Me.mnuClientList})
        Me.mnuClient.Text = "客户资料"
        '
        'mnuClientSort
        '
        Me.mnuClientSort.Index = 0
        Me.mnuClientSort.Text = "客户分类"
        '
        'mnuClientList
        '
        Me.mnuClientList.Index = 1
        Me.mnuClientList.Text = "客户明细资料"
        '
        'mnuSupply
        '
        Me.mnuSupply.Index = 13
        Me.mnuSupply.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuSupplySort, Me.mnuSupplyList})
        Me.mnuSupply.Text = "供应商资料"
        '
        'mnuSupplySort
        '
        Me.mnuSupplySort.Index = 0
        Me.mnuSupplySort.Text = "供应商分类"
        '
        'mnuSupplyList
        '
        Me.mnuSupplyList.Index = 1
        Me.mnuSupplyList.Text = "供应商明细资料"
        '
        'mnuGoods
        '
        Me.mnuGoods.Index = 14
        Me.mnuGoods.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuGoodsSort, Me.mnuGoodsDetails})
        Me.mnuGoods.Text = "货品资料"
        Me.mnuGoods.Visible = False
        '
        'mnuGoodsSort
        '
        Me.mnuGoodsSort.Index = 0
        Me.mnuGoodsSort.Text = "货品分类"
        '
        'mnuGoodsDetails
        '
        Me.mnuGoodsDetails.Index = 1
        Me.mnuGoodsDetails.Text = "货品明细资料"
        '
        'MnuItem
        '
        Me.MnuItem.Index = 15
        Me.MnuItem.Text = "项目资料"
        '
        'mnuEmployee
        '
        Me.mnuEmployee.Index = 16
        Me.mnuEmployee.Text = "职员资料"
        '
        'mnucount
        '
        Me.mnucount.Index = 17
        Me.mnucount.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuCountType, Me.mnuBankCount})
        Me.mnucount.Text = "账户资料"
        '
        'mnuCountType
        '
        Me.mnuCountType.Index = 0
        Me.mnuCountType.Text = "账户分类"
        '
        'mnuBankCount
        '
        Me.mnuBankCount.Index = 1
        Me.mnuBankCount.Text = "现金银行账户"
        '
        'mnuStock
        '
        Me.mnuStock.Index = 18
        Me.mnuStock.Text = "仓库资料"
        '
        'mnuSettlement
        '
        Me.mnuSettlement.Index = 19
        Me.mnuSettlement.Text = "结算方式"
        '
        'mnuExpenses
        '
        Me.mnuExpenses.Index = 20
        Me.mnuExpenses.Text = "收支项目"
        '
        'mnuSeparator7
        '
        Me.mnuSeparator7.Index = 21
        Me.mnuSeparator7.Text = "-"
        '
        'mnuAccountAcc
        '
        Me.mnuAccountAcc.Index = 22
        Me.mnuAccountAcc.Text = "期初金额"
        '
        'mnuAccForBill
        '
        Me.mnuAccForBill.Index = 23
        Me.mnuAccForBill.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuAccForGoodsClass, Me.mnuAccForBank, Me.mnuAccForIncomeExpenses, Me.mnuAccForFixedAsset, Me.mnuAccForDeferredCharge, Me.mnuAccForInOutType, Me.mnuAccForOtherItem, Me.AccForPosSettlement})
        Me.mnuAccForBill.Text = "单据转凭证对应科目设置"
        '
        'mnuAccForGoodsClass
        '
        Me.mnuAccForGoodsClass.Index = 0
        Me.mnuAccForGoodsClass.Text = "货品分类会计科目设置"
        '
        'mnuAccForBank
        '
        Me.mnuAccForBank.Index = 1
        Me.mnuAccForBank.Text = "现金银行会计科目设置"
        '
        'mnuAccForIncomeExpenses
        '
        Me.mnuAccForIncomeExpenses.Index = 2
        Me.mnuAccForIncomeExpenses.Text = "收支项目会计科目设置"
        '
        'mnuAccForFixedAsset
        '
        Me.mnuAccForFixedAsset.Index = 3
        Me.mnuAccForFixedAsset.Text = "固定资产会计科目设置"
        Me.mnuAccForFixedAsset.Visible = False
        '
        'mnuAccForDeferredCharge
        '
        Me.mnuAccForDeferredCharge.Index = 4
        Me.mnuAccForDeferredCharge.Text = "待摊费用会计科目设置"
        Me.mnuAccForDeferredCharge.Visible = False
        '
        'mnuAccForInOutType
        '
        Me.mnuAccForInOutType.Index = 5
        Me.mnuAccForInOutType.Text = "出入库类型会计科目设置"
        '
        'mnuAccForOtherItem
        '
        Me.mnuAccForOtherItem.Index = 6
        Me.mnuAccForOtherItem.Text = "其他项目会计科目设置"
        '
        'AccForPosSettlement
        '
        Me.AccForPosSettlement.Index = 7
        Me.AccForPosSettlement.Text = "零售收款方式科目设置"
        '
        'mnuSystemManager
        '
        Me.mnuSystemManager.Index = 8
        Me.mnuSystemManager.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuUserMana, Me.mnuSeparator4, Me.MenuItem1, Me.mnuCloseServer})
        Me.mnuSystemManager.Text = "系统(&M)"
        '
        'mnuUserMana
        '
        Me.mnuUserMana.Index = 0
        Me.mnuUserMana.Text = "用户及权限设置"
        '
        'mnuSeparator4
        '
        Me.mnuSeparator4.Index = 1
        Me.mnuSeparator4.Text = "-"
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 2
        Me.MenuItem1.Text = "内部信息通知"
        '
        'mnuCloseServer
        '
        Me.mnuCloseServer.Index = 3
        Me.mnuCloseServer.Text = "关闭远程服务器"
        '
        'mnuHelp
        '
        Me.mnuHelp.Index = 9
        Me.mnuHelp.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MnuHelpList, Me.MnuAboutSoft, Me.MenuItem6, Me.MenuItem5})
        Me.mnuHelp.Text = "帮助(&H)"
        '
        'MnuHelpList
        '
        Me.MnuHelpList.Index = 0
        Me.MnuHelpList.Text = "帮助目录"
        '
        'MnuAboutSoft
        '
        Me.MnuAboutSoft.Index = 1
        Me.MnuAboutSoft.Text = "关于启网财务.NET"
        '
        'MenuItem6
        '
        Me.MenuItem6.Index = 2
        Me.MenuItem6.Text = "-"
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 3
        Me.MenuItem5.Text = "获取服务器错误信息"
        '
        'domReportAndInfo
        '
        Me.domReportAndInfo.AutoHideContainers.AddRange(New DevExpress.XtraBars.Docking.AutoHideContainer() {Me.hideContainerLeft})
        Me.domReportAndInfo.DockingOptions.ShowCloseButton = False
        Me.domReportAndInfo.Form = Me
        Me.domReportAndInfo.RootPanels.AddRange(New DevExpress.XtraBars.Docking.DockPanel() {Me.dopMsg, Me.dopBill})
        Me.domReportAndInfo.TopZIndexControls.AddRange(New String() {"DevExpress.XtraBars.BarDockControl", "System.Windows.Forms.StatusBar", "DevExpress.XtraBars.Ribbon.RibbonStatusBar", "DevExpress.XtraBars.Ribbon.RibbonControl"})
        '
        'hideContainerLeft
        '
        Me.hideContainerLeft.Controls.Add(Me.DockPanel1)
        Me.hideContainerLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.hideContainerLeft.Location = New System.Drawing.Point(0, 75)
        Me.hideContainerLeft.Name = "hideContainerLeft"
        Me.hideContainerLeft.Size = New System.Drawing.Size(20, 522)
        '
        'DockPanel1
        '
        Me.DockPanel1.CausesValidation = False
        Me.DockPanel1.Controls.Add(Me.ControlContainer1)
        Me.DockPanel1.Dock = DevExpress.XtraBars.Docking.DockingStyle.Left
        Me.DockPanel1.Enabled = False
        Me.DockPanel1.FloatSize = New System.Drawing.Size(0, 200)
        Me.DockPanel1.ID = New System.Guid("ec6db8b0-11cf-4395-8e8c-de0bc71aeb7b")
        Me.DockPanel1.Location = New System.Drawing.Point(0, 0)
        Me.DockPanel1.Name = "DockPanel1"
        Me.DockPanel1.Options.ShowCloseButton = False
        Me.DockPanel1.Options.ShowMaximizeButton = False
        Me.DockPanel1.SavedDock = DevExpress.XtraBars.Docking.DockingStyle.Left
        Me.DockPanel1.SavedIndex = 0
        Me.DockPanel1.Size = New System.Drawing.Size(63, 501)
        Me.DockPanel1.TabStop = False
        Me.DockPanel1.Visibility = DevExpress.XtraBars.Docking.DockVisibility.AutoHide
        '
        'ControlContainer1
        '
        Me.ControlContainer1.Location = New System.Drawing.Point(3, 25)
        Me.ControlContainer1.Name = "ControlContainer1"
        Me.ControlContainer1.Size = New System.Drawing.Size(57, 473)
        Me.ControlContainer1.TabIndex = 0
        '
        'dopMsg
        '
        Me.dopMsg.Controls.Add(Me.DockPanel2_Container)
        Me.dopMsg.Dock = DevExpress.XtraBars.Docking.DockingStyle.Right
        Me.dopMsg.ID = New System.Guid("654594ca-d352-4284-be95-c58712977802")
        Me.dopMsg.Location = New System.Drawing.Point(678, 75)
        Me.dopMsg.Name = "dopMsg"
        Me.dopMsg.Options.AllowFloating = False
        Me.dopMsg.Options.ShowCloseButton = False
        Me.dopMsg.Size = New System.Drawing.Size(286, 522)
        Me.dopMsg.Text = "信息管理"
        '
        'DockPanel2_Container
        '
        Me.DockPanel2_Container.Controls.Add(Me.NavBarControl1)
        Me.DockPanel2_Container.Location = New System.Drawing.Point(3, 25)
        Me.DockPanel2_Container.Name = "DockPanel2_Container"
        Me.DockPanel2_Container.Size = New System.Drawing.Size(280, 494)
        Me.DockPanel2_Container.TabIndex = 0
        '
        'NavBarControl1
        '
        Me.NavBarControl1.ActiveGroup = Me.nbgMsg
        Me.NavBarControl1.ContentButtonHint = Nothing
        Me.NavBarControl1.Controls.Add(Me.NavBarGroupControlContainer1)
        Me.NavBarControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.NavBarControl1.Groups.AddRange(New DevExpress.XtraNavBar.NavBarGroup() {Me.nbgMsg})
        Me.NavBarControl1.Location = New System.Drawing.Point(0, 0)
        Me.NavBarControl1.Name = "NavBarControl1"
        Me.NavBarControl1.OptionsNavPane.ExpandedWidth = 316
        Me.NavBarControl1.Size = New System.Drawing.Size(280, 494)
        Me.NavBarControl1.TabIndex = 0
        Me.NavBarControl1.Text = "NavBarControl1"
        '
        'nbgMsg
        '
        Me.nbgMsg.Caption = "信息栏"
        Me.nbgMsg.ControlContainer = Me.NavBarGroupControlContainer1
        Me.nbgMsg.Expanded = True
        Me.nbgMsg.GroupClientHeight = 450
        Me.nbgMsg.GroupStyle = DevExpress.XtraNavBar.NavBarGroupStyle.ControlContainer
        Me.nbgMsg.Name = "nbgMsg"
        '
        'NavBarGroupControlContainer1
        '
        Me.NavBarGroupControlContainer1.Controls.Add(Me.SplitContainer1)
        Me.NavBarGroupControlContainer1.Name = "NavBarGroupControlContainer1"
        Me.NavBarGroupControlContainer1.Size = New System.Drawing.Size(276, 448)
        Me.NavBarGroupControlContainer1.TabIndex = 0
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.pnlMsg)
        Me.SplitContainer1.Panel1.Controls.Add(Me.rtxDisplay)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.pnl1ToolBottom)
        Me.SplitContainer1.Panel2.Controls.Add(Me.rtxInput)
        Me.SplitContainer1.Size = New System.Drawing.Size(276, 448)
        Me.SplitContainer1.SplitterDistance = 228
        Me.SplitContainer1.TabIndex = 1
        '
        'pnlMsg
        '
        Me.pnlMsg.BackColor = System.Drawing.Color.WhiteSmoke
        Me.pnlMsg.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlMsg.Controls.Add(Me.lklbl6)
        Me.pnlMsg.Controls.Add(Me.lblTitle6)
        Me.pnlMsg.Controls.Add(Me.lklbl5)
        Me.pnlMsg.Controls.Add(Me.lblTitle5)
        Me.pnlMsg.Controls.Add(Me.lblTitle1)
        Me.pnlMsg.Controls.Add(Me.lklbl4)
        Me.pnlMsg.Controls.Add(Me.lblTitle4)
        Me.pnlMsg.Controls.Add(Me.lklbl1)
        Me.pnlMsg.Controls.Add(Me.lblTitle2)
        Me.pnlMsg.Controls.Add(Me.lklbl2)
        Me.pnlMsg.Controls.Add(Me.lbltitle3)
        Me.pnlMsg.Controls.Add(Me.lklbl3)
        Me.pnlMsg.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMsg.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.pnlMsg.Location = New System.Drawing.Point(0, 0)
        Me.pnlMsg.Name = "pnlMsg"
        Me.pnlMsg.Size = New System.Drawing.Size(276, 228)
        Me.pnlMsg.TabIndex = 23
        '
        'lklbl6
        '
        Me.lklbl6.ActiveLinkColor = System.Drawing.Color.Blue
        Me.lklbl6.LinkColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lklbl6.Location = New System.Drawing.Point(8, 237)
        Me.lklbl6.Name = "lklbl6"
        Me.lklbl6.Size = New System.Drawing.Size(256, 16)
        Me.lklbl6.TabIndex = 35
        Me.lklbl6.VisitedLinkColor = System.Drawing.SystemColors.ControlDarkDark
        '
        'lblTitle6
        '
        Me.lblTitle6.Location = New System.Drawing.Point(8, 220)
        Me.lblTitle6.Name = "lblTitle6"
        Me.lblTitle6.Size = New System.Drawing.Size(232, 17)
        Me.lblTitle6.TabIndex = 34
        '
        'lklbl5
        '
        Me.lklbl5.ActiveLinkColor = System.Drawing.Color.Blue
        Me.lklbl5.LinkColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lklbl5.Location = New System.Drawing.Point(8, 195)
        Me.lklbl5.Name = "lklbl5"
        Me.lklbl5.Size = New System.Drawing.Size(256, 16)
        Me.lklbl5.TabIndex = 33
        Me.lklbl5.VisitedLinkColor = System.Drawing.SystemColors.ControlDarkDark
        '
        'lblTitle5
        '
        Me.lblTitle5.Location = New System.Drawing.Point(8, 178)
        Me.lblTitle5.Name = "lblTitle5"
        Me.lblTitle5.Size = New System.Drawing.Size(232, 17)
        Me.lblTitle5.TabIndex = 32
        '
        'lblTitle1
        '
        Me.lblTitle1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblTitle1.Location = New System.Drawing.Point(8, 10)
        Me.lblTitle1.Name = "lblTitle1"
        Me.lblTitle1.Size = New System.Drawing.Size(224, 17)
        Me.lblTitle1.TabIndex = 31
        '
        'lklbl4
        '
        Me.lklbl4.ActiveLinkColor = System.Drawing.Color.Blue
        Me.lklbl4.LinkColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lklbl4.Location = New System.Drawing.Point(8, 153)
        Me.lklbl4.Name = "lklbl4"
        Me.lklbl4.Size = New System.Drawing.Size(256, 16)
        Me.lklbl4.TabIndex = 30
        Me.lklbl4.VisitedLinkColor = System.Drawing.SystemColors.ControlDarkDark
        '
        'lblTitle4
        '
        Me.lblTitle4.Location = New System.Drawing.Point(8, 136)
        Me.lblTitle4.Name = "lblTitle4"
        Me.lblTitle4.Size = New System.Drawing.Size(232, 17)
        Me.lblTitle4.TabIndex = 29
        '
        'lklbl1
        '
        Me.lklbl1.ActiveLinkColor = System.Drawing.Color.Blue
        Me.lklbl1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lklbl1.LinkColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lklbl1.Location = New System.Drawing.Point(8, 27)
        Me.lklbl1.Name = "lklbl1"
        Me.lklbl1.Size = New System.Drawing.Size(256, 17)
        Me.lklbl1.TabIndex = 24
        Me.lklbl1.VisitedLinkColor = System.Drawing.SystemColors.ControlDarkDark
        '
        'lblTitle2
        '
        Me.lblTitle2.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblTitle2.Location = New System.Drawing.Point(8, 52)
        Me.lblTitle2.Name = "lblTitle2"
        Me.lblTitle2.Size = New System.Drawing.Size(232, 17)
        Me.lblTitle2.TabIndex = 25
        '
        'lklbl2
        '
        Me.lklbl2.ActiveLinkColor = System.Drawing.Color.Blue
        Me.lklbl2.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lklbl2.LinkColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lklbl2.Location = New System.Drawing.Point(8, 69)
        Me.lklbl2.Name = "lklbl2"
        Me.lklbl2.Size = New System.Drawing.Size(256, 17)
        Me.lklbl2.TabIndex = 26
        Me.lklbl2.VisitedLinkColor = System.Drawing.SystemColors.ControlDarkDark
        '
        'lbltitle3
        '
        Me.lbltitle3.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lbltitle3.Location = New System.Drawing.Point(8, 94)
        Me.lbltitle3.Name = "lbltitle3"
        Me.lbltitle3.Size = New System.Drawing.Size(224, 17)
        Me.lbltitle3.TabIndex = 27
        '
        'lklbl3
        '
        Me.lklbl3.ActiveLinkColor = System.Drawing.Color.Blue
        Me.lklbl3.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lklbl3.LinkColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lklbl3.Location = New System.Drawing.Point(8, 111)
        Me.lklbl3.Name = "lklbl3"
        Me.lklbl3.Size = New System.Drawing.Size(256, 17)
        Me.lklbl3.TabIndex = 28
        Me.lklbl3.VisitedLinkColor = System.Drawing.SystemColors.ControlDarkDark
        '
        'rtxDisplay
        '
        Me.rtxDisplay.BackColor = System.Drawing.Color.WhiteSmoke
        Me.rtxDisplay.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtxDisplay.ForeColor = System.Drawing.SystemColors.WindowText
        Me.rtxDisplay.Location = New System.Drawing.Point(0, 0)
        Me.rtxDisplay.MaxLength = 30000
        Me.rtxDisplay.Name = "rtxDisplay"
        Me.rtxDisplay.ReadOnly = True
        Me.rtxDisplay.Size = New System.Drawing.Size(276, 228)
        Me.rtxDisplay.TabIndex = 15
        Me.rtxDisplay.TabStop = False
        Me.rtxDisplay.Text = ""
        '
        'pnl1ToolBottom
        '
        Me.pnl1ToolBottom.BackColor = System.Drawing.Color.Transparent
        Me.pnl1ToolBottom.Controls.Add(Me.btnQuery)
        Me.pnl1ToolBottom.Controls.Add(Me.pnlSele)
        Me.pnl1ToolBottom.Controls.Add(Me.btnPSend)
        Me.pnl1ToolBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnl1ToolBottom.Location = New System.Drawing.Point(0, 176)
        Me.pnl1ToolBottom.Name = "pnl1ToolBottom"
        Me.pnl1ToolBottom.Size = New System.Drawing.Size(276, 40)
        Me.pnl1ToolBottom.TabIndex = 14
        '
        'btnQuery
        '
        Me.btnQuery.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnQuery.BackColor = System.Drawing.SystemColors.Control
        Me.btnQuery.Font = New System.Drawing.Font("宋体", 10.0!)
        Me.btnQuery.ForeColor = System.Drawing.Color.Black
        Me.btnQuery.Location = New System.Drawing.Point(216, 7)
        Me.btnQuery.Name = "btnQuery"
        Me.btnQuery.Size = New System.Drawing.Size(46, 23)
        Me.btnQuery.TabIndex = 7
        Me.btnQuery.TabStop = False
        Me.btnQuery.Text = "查询"
        Me.btnQuery.UseVisualStyleBackColor = True
        '
        'pnlSele
        '
        Me.pnlSele.AllowDrop = True
        Me.pnlSele.BackColor = System.Drawing.Color.Transparent
        Me.pnlSele.Controls.Add(Me.cmbJUserID)
        Me.pnlSele.Controls.Add(Me.Label1)
        Me.pnlSele.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlSele.Location = New System.Drawing.Point(0, 0)
        Me.pnlSele.Name = "pnlSele"
        Me.pnlSele.Size = New System.Drawing.Size(148, 40)
        Me.pnlSele.TabIndex = 6
        '
        'cmbJUserID
        '
        Me.cmbJUserID.BackColor = System.Drawing.SystemColors.Window
        Me.cmbJUserID.Location = New System.Drawing.Point(55, 8)
        Me.cmbJUserID.Name = "cmbJUserID"
        Me.cmbJUserID.Size = New System.Drawing.Size(88, 20)
        Me.cmbJUserID.TabIndex = 3
        Me.cmbJUserID.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(4, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(53, 12)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "接收人："
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'btnPSend
        '
        Me.btnPSend.BackColor = System.Drawing.SystemColors.Control
        Me.btnPSend.ForeColor = System.Drawing.Color.Black
        Me.btnPSend.Image = CType(resources.GetObject("btnPSend.Image"), System.Drawing.Image)
        Me.btnPSend.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnPSend.Location = New System.Drawing.Point(152, 7)
        Me.btnPSend.Name = "btnPSend"
        Me.btnPSend.Size = New System.Drawing.Size(61, 23)
        Me.btnPSend.TabIndex = 5
        Me.btnPSend.TabStop = False
        Me.btnPSend.Text = "  发送"
        Me.btnPSend.UseVisualStyleBackColor = True
        '
        'rtxInput
        '
        Me.rtxInput.BackColor = System.Drawing.Color.WhiteSmoke
        Me.rtxInput.Dock = System.Windows.Forms.DockStyle.Top
        Me.rtxInput.Location = New System.Drawing.Point(0, 0)
        Me.rtxInput.MaxLength = 400
        Me.rtxInput.Name = "rtxInput"
        Me.rtxInput.Size = New System.Drawing.Size(276, 249)
        Me.rtxInput.TabIndex = 13
        Me.rtxInput.Text = ""
        '
        'dopBill
        '
        Me.dopBill.BackColor = System.Drawing.Color.WhiteSmoke
        Me.dopBill.Controls.Add(Me.DockPanel1_Container)
        Me.dopBill.Cursor = System.Windows.Forms.Cursors.Default
        Me.dopBill.Dock = DevExpress.XtraBars.Docking.DockingStyle.Bottom
        Me.dopBill.FloatVertical = True
        Me.dopBill.ID = New System.Guid("5ce10522-39c0-403e-a247-125f091c71bb")
        Me.dopBill.Location = New System.Drawing.Point(20, 434)
        Me.dopBill.Name = "dopBill"
        Me.dopBill.Options.AllowDockLeft = False
        Me.dopBill.Options.AllowDockRight = False
        Me.dopBill.Options.AllowDockTop = False
        Me.dopBill.Options.AllowFloating = False
        Me.dopBill.Options.ShowCloseButton = False
        Me.dopBill.Options.ShowMaximizeButton = False
        Me.dopBill.Size = New System.Drawing.Size(658, 163)
        Me.dopBill.Text = "  账簿查询"
        '
        'DockPanel1_Container
        '
        Me.DockPanel1_Container.Controls.Add(Me.lsvBill)
        Me.DockPanel1_Container.Controls.Add(Me.Panel2)
        Me.DockPanel1_Container.Controls.Add(Me.Panel1)
        Me.DockPanel1_Container.Location = New System.Drawing.Point(3, 25)
        Me.DockPanel1_Container.Name = "DockPanel1_Container"
        Me.DockPanel1_Container.Size = New System.Drawing.Size(652, 135)
        Me.DockPanel1_Container.TabIndex = 0
        '
        'lsvBill
        '
        Me.lsvBill.Alignment = System.Windows.Forms.ListViewAlignment.SnapToGrid
        Me.lsvBill.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lsvBill.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lsvBill.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lsvBill.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lsvBill.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.lsvBill.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lsvBill.LargeImageList = Me.imlLsvRportAndInfo
        Me.lsvBill.Location = New System.Drawing.Point(14, 12)
        Me.lsvBill.MultiSelect = False
        Me.lsvBill.Name = "lsvBill"
        Me.lsvBill.Size = New System.Drawing.Size(638, 123)
        Me.lsvBill.SmallImageList = Me.imlLsvRportAndInfo
        Me.lsvBill.TabIndex = 6
        Me.lsvBill.UseCompatibleStateImageBehavior = False
        Me.lsvBill.View = System.Windows.Forms.View.List
        '
        'imlLsvRportAndInfo
        '
        Me.imlLsvRportAndInfo.ImageStream = CType(resources.GetObject("imlLsvRportAndInfo.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlLsvRportAndInfo.TransparentColor = System.Drawing.Color.Transparent
        Me.imlLsvRportAndInfo.Images.SetKeyName(0, "")
        '
        'Panel2
        '
        Me.Panel2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel2.Location = New System.Drawing.Point(0, 12)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(14, 123)
        Me.Panel2.TabIndex = 8
        '
        'Panel1
        '
        Me.Panel1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(652, 12)
        Me.Panel1.TabIndex = 7
        '
        'xtmmMDIForm
        '
        Me.xtmmMDIForm.AppearancePage.Header.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.xtmmMDIForm.AppearancePage.Header.GradientMode = System.Drawing.Drawing2D.LinearGradientMode.BackwardDiagonal
        Me.xtmmMDIForm.AppearancePage.Header.Options.UseForeColor = True
        Me.xtmmMDIForm.BorderStylePage = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.xtmmMDIForm.HeaderButtons = DevExpress.XtraTab.TabButtons.None
        Me.xtmmMDIForm.HeaderButtonsShowMode = DevExpress.XtraTab.TabButtonShowMode.Never
        Me.xtmmMDIForm.MdiParent = Me
        Me.xtmmMDIForm.SetNextMdiChildMode = DevExpress.XtraTabbedMdi.SetNextMdiChildMode.Windows
        Me.xtmmMDIForm.ShowToolTips = DevExpress.Utils.DefaultBoolean.False
        '
        'BarManager1
        '
        Me.BarManager1.Bars.AddRange(New DevExpress.XtraBars.Bar() {Me.Bar1, Me.Bar2, Me.Bar3})
        Me.BarManager1.DockControls.Add(Me.barDockControlTop)
        Me.BarManager1.DockControls.Add(Me.barDockControlBottom)
        Me.BarManager1.DockControls.Add(Me.barDockControlLeft)
        Me.BarManager1.DockControls.Add(Me.barDockControlRight)
        Me.BarManager1.DockManager = Me.domReportAndInfo
        Me.BarManager1.Form = Me
        Me.BarManager1.MaxItemId = 0
        '
        'Bar1
        '
        Me.Bar1.BarItemHorzIndent = 0
        Me.Bar1.BarItemVertIndent = 0
        Me.Bar1.BarName = "Custom 1"
        Me.Bar1.CanDockStyle = DevExpress.XtraBars.BarCanDockStyle.Top
        Me.Bar1.DockCol = 0
        Me.Bar1.DockRow = 0
        Me.Bar1.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
        Me.Bar1.FloatSize = New System.Drawing.Size(0, 10)
        Me.Bar1.OptionsBar.AllowQuickCustomization = False
        Me.Bar1.OptionsBar.DrawDragBorder = False
        Me.Bar1.OptionsBar.RotateWhenVertical = False
        Me.Bar1.OptionsBar.UseWholeRow = True
        Me.Bar1.Text = "Custom 1"
        '
        'Bar2
        '
        Me.Bar2.BarName = "Custom 2"
        Me.Bar2.CanDockStyle = DevExpress.XtraBars.BarCanDockStyle.Top
        Me.Bar2.DockCol = 0
        Me.Bar2.DockRow = 1
        Me.Bar2.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
        Me.Bar2.FloatSize = New System.Drawing.Size(0, 10)
        Me.Bar2.OptionsBar.AllowQuickCustomization = False
        Me.Bar2.OptionsBar.AllowRename = True
        Me.Bar2.OptionsBar.RotateWhenVertical = False
        Me.Bar2.OptionsBar.UseWholeRow = True
        Me.Bar2.Text = "Custom 2"
        '
        'Bar3
        '
        Me.Bar3.BarName = "Custom 3"
        Me.Bar3.CanDockStyle = DevExpress.XtraBars.BarCanDockStyle.Top
        Me.Bar3.DockCol = 0
        Me.Bar3.DockRow = 2
        Me.Bar3.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
        Me.Bar3.FloatSize = New System.Drawing.Size(0, 10)
        Me.Bar3.OptionsBar.AllowQuickCustomization = False
        Me.Bar3.OptionsBar.RotateWhenVertical = False
        Me.Bar3.OptionsBar.UseWholeRow = True
        Me.Bar3.Text = "Custom 3"
        '
        'pnl1TopTop
        '
        Me.pnl1TopTop.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnl1TopTop.BackgroundImage = CType(resources.GetObject("pnl1TopTop.BackgroundImage"), System.Drawing.Image)
        Me.pnl1TopTop.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnl1TopTop.Controls.Add(Me.pnlLinkLabel)
        Me.pnl1TopTop.Controls.Add(Me.lblCopyRight)
        Me.pnl1TopTop.Location = New System.Drawing.Point(-1, 0)
        Me.pnl1TopTop.Name = "pnl1TopTop"
        Me.pnl1TopTop.Size = New System.Drawing.Size(967, 75)
        Me.pnl1TopTop.TabIndex = 45
        '
        'pnlLinkLabel
        '
        Me.pnlLinkLabel.BackColor = System.Drawing.Color.Transparent
        Me.pnlLinkLabel.Controls.Add(Me.LinkLabel1)
        Me.pnlLinkLabel.Controls.Add(Me.lblTitle)
        Me.pnlLinkLabel.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlLinkLabel.Location = New System.Drawing.Point(643, 0)
        Me.pnlLinkLabel.Name = "pnlLinkLabel"
        Me.pnlLinkLabel.Size = New System.Drawing.Size(320, 71)
        Me.pnlLinkLabel.TabIndex = 1
        '
        'LinkLabel1
        '
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.LinkLabel1.LinkColor = System.Drawing.SystemColors.GrayText
        Me.LinkLabel1.Location = New System.Drawing.Point(45, 41)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(242, 16)
        Me.LinkLabel1.TabIndex = 1
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "http://www.tallazo.example"
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.Font = New System.Drawing.Font("宋体", 21.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblTitle.ForeColor = System.Drawing.Color.DimGray
        Me.lblTitle.Location = New System.Drawing.Point(56, 8)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(197, 29)
        Me.lblTitle.TabIndex = 0
        Me.lblTitle.Text = "启网财务.NET"
        Me.lblTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblCopyRight
        '
        Me.lblCopyRight.BackColor = System.Drawing.Color.Transparent
        Me.lblCopyRight.Location = New System.Drawing.Point(200, 8)
        Me.lblCopyRight.Name = "lblCopyRight"
        Me.lblCopyRight.Size = New System.Drawing.Size(250, 28)
        Me.lblCopyRight.TabIndex = 0
        Me.lblCopyRight.Text = "Copyright(C) TallaZo SoftWare Co.,Ltd"
        Me.lblCopyRight.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblCopyRight.Visible = False
        '
        'imlLsvDesktop
        '
        Me.imlLsvDesktop.ImageStream = CType(resources.GetObject("imlLsvDesktop.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlLsvDesktop.TransparentColor = System.Drawing.Color.Transparent
        Me.imlLsvDesktop.Images.SetKeyName(0, "")
        Me.imlLsvDesktop.Images.SetKeyName(1, "")
        Me.imlLsvDesktop.Images.SetKeyName(2, "")
        Me.imlLsvDesktop.Images.SetKeyName(3, "")
        Me.imlLsvDesktop.Images.SetKeyName(4, "")
        Me.imlLsvDesktop.Images.SetKeyName(5, "")
        Me.imlLsvDesktop.Images.SetKeyName(6, "")
        Me.imlLsvDesktop.Images.SetKeyName(7, "")
        Me.imlLsvDesktop.Images.SetKeyName(8, "")
        Me.imlLsvDesktop.Images.SetKeyName(9, "")
        Me.imlLsvDesktop.Images.SetKeyName(10, "")
        Me.imlLsvDesktop.Images.SetKeyName(11, "")
        Me.imlLsvDesktop.Images.SetKeyName(12, "")
        Me.imlLsvDesktop.Images.SetKeyName(13, "")
        Me.imlLsvDesktop.Images.SetKeyName(14, "")
        Me.imlLsvDesktop.Images.SetKeyName(15, "")
        Me.imlLsvDesktop.Images.SetKeyName(16, "")
        Me.imlLsvDesktop.Images.SetKeyName(17, "")
        Me.imlLsvDesktop.Images.SetKeyName(18, "")
        Me.imlLsvDesktop.Images.SetKeyName(19, "")
        Me.imlLsvDesktop.Images.SetKeyName(20, "")
        Me.imlLsvDesktop.Images.SetKeyName(21, "")
        Me.imlLsvDesktop.Images.SetKeyName(22, "")
        Me.imlLsvDesktop.Images.SetKeyName(23, "")
        Me.imlLsvDesktop.Images.SetKeyName(24, "")
        Me.imlLsvDesktop.Images.SetKeyName(25, "")
        Me.imlLsvDesktop.Images.SetKeyName(26, "")
        Me.imlLsvDesktop.Images.SetKeyName(27, "")
        Me.imlLsvDesktop.Images.SetKeyName(28, "")
        '
        'imlFunction
        '
        Me.imlFunction.ImageStream = CType(resources.GetObject("imlFunction.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlFunction.TransparentColor = System.Drawing.Color.Transparent
        Me.imlFunction.Images.SetKeyName(0, "")
        Me.imlFunction.Images.SetKeyName(1, "")
        Me.imlFunction.Images.SetKeyName(2, "")
        Me.imlFunction.Images.SetKeyName(3, "")
        Me.imlFunction.Images.SetKeyName(4, "")
        Me.imlFunction.Images.SetKeyName(5, "")
        Me.imlFunction.Images.SetKeyName(6, "")
        '
        'bgwWarning
        '
        Me.bgwWarning.WorkerReportsProgress = True
        Me.bgwWarning.WorkerSupportsCancellation = True
        '
        'bwSendMes
        '
        Me.bwSendMes.WorkerReportsProgress = True
        Me.bwSendMes.WorkerSupportsCancellation = True
        '
        'MDIForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(964, 619)
        Me.Controls.Add(Me.pnl1TopTop)
        Me.Controls.Add(Me.dopBill)
        Me.Controls.Add(Me.dopMsg)
        Me.Controls.Add(Me.hideContainerLeft)
        Me.Controls.Add(Me.stbMDI)
        Me.Controls.Add(Me.barDockControlLeft)
        Me.Controls.Add(Me.barDockControlRight)
        Me.Controls.Add(Me.barDockControlBottom)
        Me.Controls.Add(Me.barDockControlTop)
        Me.DisableTheme = True
        Me.DoubleBuffered = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsMdiContainer = True
        Me.KeyPreview = True
        Me.Menu = Me.mnuMDI
        Me.Name = "MDIForm"
        Me.Text = "启网财务.NET"
        CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarPanel6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarPanel2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarPanel3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarPanel4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.domReportAndInfo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.hideContainerLeft.ResumeLayout(False)
        Me.DockPanel1.ResumeLayout(False)
        Me.dopMsg.ResumeLayout(False)
        Me.DockPanel2_Container.ResumeLayout(False)
        CType(Me.NavBarControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.NavBarControl1.ResumeLayout(False)
        Me.NavBarGroupControlContainer1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.pnlMsg.ResumeLayout(False)
        Me.pnl1ToolBottom.ResumeLayout(False)
        Me.pnlSele.ResumeLayout(False)
        Me.pnlSele.PerformLayout()
        Me.dopBill.ResumeLayout(False)
        Me.DockPanel1_Container.ResumeLayout(False)
        CType(Me.xtmmMDIForm, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnl1TopTop.ResumeLayout(False)
        Me.pnlLinkLabel.ResumeLayout(False)
        Me.pnlLinkLabel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
