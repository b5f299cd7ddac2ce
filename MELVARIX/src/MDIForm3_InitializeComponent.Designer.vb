Partial Class MDIForm3
    Inherits SystemShare.ImeForm

    Friend WithEvents btnQuery As System.Windows.Forms.Button
    Private WithEvents bsubFile As DevExpress.XtraBars.BarSubItem
    Private WithEvents bbtnReUser As DevExpress.XtraBars.BarButtonItem
    Private WithEvents Bar2 As DevExpress.XtraBars.Bar
    Private WithEvents Bar3 As DevExpress.XtraBars.Bar
    Private WithEvents btiStatus As DevExpress.XtraBars.BarStaticItem
    Private WithEvents btiAccID As DevExpress.XtraBars.BarStaticItem
    Private WithEvents btiTime As DevExpress.XtraBars.BarStaticItem
    Private WithEvents btiDept As DevExpress.XtraBars.BarStaticItem
    Private WithEvents btiUserName As DevExpress.XtraBars.BarStaticItem
    Private WithEvents RepositoryItemLookUpEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit
    Private WithEvents RepositoryItemPictureEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemPictureEdit

    Friend WithEvents bgwBackUp As System.ComponentModel.BackgroundWorker
    Friend WithEvents bwSendMes As System.ComponentModel.BackgroundWorker

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MDIForm3))
        Me.xtmmMDIForm = New DevExpress.XtraTabbedMdi.XtraTabbedMdiManager(Me.components)
        Me.badcStyle = New DevExpress.XtraBars.BarAndDockingController(Me.components)
        Me.domReportAndInfo = New DevExpress.XtraBars.Docking.DockManager(Me.components)
        Me.hideContainerRight = New DevExpress.XtraBars.Docking.AutoHideContainer()
        Me.dopMsg = New DevExpress.XtraBars.Docking.DockPanel()
        Me.ControlContainer2 = New DevExpress.XtraBars.Docking.ControlContainer()
        Me.nbctrlMsg = New DevExpress.XtraNavBar.NavBarControl()
        Me.nbgMsg = New DevExpress.XtraNavBar.NavBarGroup()
        Me.nbgctrlMsg = New DevExpress.XtraNavBar.NavBarGroupControlContainer()
        Me.pnl0Basic = New System.Windows.Forms.Panel()
        Me.pnl1Fill = New System.Windows.Forms.Panel()
        Me.pnlReceiveText = New System.Windows.Forms.Panel()
        Me.pnlMsg = New System.Windows.Forms.Panel()
        Me.lklbl7 = New System.Windows.Forms.LinkLabel()
        Me.lblTitle7 = New System.Windows.Forms.Label()
        Me.lklbl6 = New System.Windows.Forms.LinkLabel()
        Me.lblTitle6 = New System.Windows.Forms.Label()
        Me.lklbl5 = New System.Windows.Forms.LinkLabel()
        Me.lblTitle5 = New System.Windows.Forms.Label()
        Me.lblTitle1 = New System.Windows.Forms.Label()
        Me.lklbl4 = New System.Windows.Forms.LinkLabel()
        Me.lblTitle4 = New System.Windows.Forms.Label()
        Me.lklbl1 = New System.Windows.Forms.LinkLabel()
        Me.lblTitle2 = New System.Windows.Forms.Label()
        Me.lklbl2 = New System.Windows.Forms.LinkLabel()
        Me.lbltitle3 = New System.Windows.Forms.Label()
        Me.lklbl3 = New System.Windows.Forms.LinkLabel()
        Me.rtxDisplay = New System.Windows.Forms.RichTextBox()
        Me.Splitter2 = New System.Windows.Forms.Splitter()
        Me.pnlSendText = New System.Windows.Forms.Panel()
        Me.rtxInput = New System.Windows.Forms.RichTextBox()
        Me.pnl1ToolBottom = New System.Windows.Forms.Panel()
        Me.btnQuery = New System.Windows.Forms.Button()
        Me.pnlSele = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmbJUserID = New System.Windows.Forms.ComboBox()
        Me.btnPSend = New System.Windows.Forms.Button()
        Me.dopWarning = New DevExpress.XtraBars.Docking.DockPanel()
        Me.ControlContainer4 = New DevExpress.XtraBars.Docking.ControlContainer()
        Me.NavBarControl1 = New DevExpress.XtraNavBar.NavBarControl()
        Me.NavBarGroup2 = New DevExpress.XtraNavBar.NavBarGroup()
        Me.NavBarGroupControlContainer2 = New DevExpress.XtraNavBar.NavBarGroupControlContainer()
        Me.pnlWarning = New System.Windows.Forms.Panel()
        Me.lsvWarning = New System.Windows.Forms.ListView()
        Me.imgWarning = New System.Windows.Forms.ImageList(Me.components)
        Me.dopFunction = New DevExpress.XtraBars.Docking.DockPanel()
        Me.DockPanel1_Container = New DevExpress.XtraBars.Docking.ControlContainer()
        Me.trvSystemFun = New System.Windows.Forms.TreeView()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.pctInfoAndReport = New DevExpress.XtraBars.Docking.DockPanel()
        Me.dopInfo = New DevExpress.XtraBars.Docking.DockPanel()
        Me.ControlContainer3 = New DevExpress.XtraBars.Docking.ControlContainer()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.lsvInfo = New System.Windows.Forms.ListView()
        Me.cmuLsvInfo = New System.Windows.Forms.ContextMenu()
        Me.munLoadSet = New System.Windows.Forms.MenuItem()
        Me.imlLsvRportAndInfo = New System.Windows.Forms.ImageList(Me.components)
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.lblSetInfo = New System.Windows.Forms.Label()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.dopReport = New DevExpress.XtraBars.Docking.DockPanel()
        Me.cmuLsvReport = New System.Windows.Forms.ContextMenu()
        Me.MeuSet = New System.Windows.Forms.MenuItem()
        Me.DockPanel2_Container = New DevExpress.XtraBars.Docking.ControlContainer()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.lsvReport = New System.Windows.Forms.ListView()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.lblSetReport = New System.Windows.Forms.Label()
        Me.imlLsvDesktop = New System.Windows.Forms.ImageList(Me.components)
        Me.Splitter1 = New System.Windows.Forms.Splitter()
        Me.dlafMDIStype = New DevExpress.LookAndFeel.DefaultLookAndFeel(Me.components)
        Me.bmaMDITitle = New DevExpress.XtraBars.BarManager(Me.components)
        Me.bTitle = New DevExpress.XtraBars.Bar()
        Me.bsubFile = New DevExpress.XtraBars.BarSubItem()
        Me.bbtnOldDesk = New DevExpress.XtraBars.BarButtonItem()
        Me.bbtnReUser = New DevExpress.XtraBars.BarButtonItem()
        Me.bbtnRePwd = New DevExpress.XtraBars.BarButtonItem()
        Me.bbtnExit = New DevExpress.XtraBars.BarButtonItem()
        Me.bsiWindowForm = New DevExpress.XtraBars.BarSubItem()
        Me.bbtnFull = New DevExpress.XtraBars.BarButtonItem()
        Me.bbtnFunction = New DevExpress.XtraBars.BarButtonItem()
        Me.bbtnMsg = New DevExpress.XtraBars.BarButtonItem()
        Me.bbtnInfoAndReport = New DevExpress.XtraBars.BarButtonItem()
        Me.bsiHelp = New DevExpress.XtraBars.BarSubItem()
        Me.bbtHelp = New DevExpress.XtraBars.BarButtonItem()
        Me.bbtnProblem = New DevExpress.XtraBars.BarButtonItem()
        Me.bbtnGainErrlog = New DevExpress.XtraBars.BarButtonItem()
        Me.bbtnAboutTorrelor = New DevExpress.XtraBars.BarButtonItem()
        Me.Bar2 = New DevExpress.XtraBars.Bar()
        Me.Bar3 = New DevExpress.XtraBars.Bar()
        Me.bStatus = New DevExpress.XtraBars.Bar()
        Me.btiStatus = New DevExpress.XtraBars.BarStaticItem()
        Me.btiAccID = New DevExpress.XtraBars.BarStaticItem()
        Me.btiTime = New DevExpress.XtraBars.BarStaticItem()
        Me.btiDept = New DevExpress.XtraBars.BarStaticItem()
        Me.btiUserName = New DevExpress.XtraBars.BarStaticItem()
        Me.barDockControlTop = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlBottom = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlLeft = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlRight = New DevExpress.XtraBars.BarDockControl()
        Me.BarButtonItem2 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarMdiChildrenListItem1 = New DevExpress.XtraBars.BarMdiChildrenListItem()
        Me.BarButtonItem1 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem3 = New DevExpress.XtraBars.BarButtonItem()
        Me.bbtnOldDesk1 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarSubItem1 = New DevExpress.XtraBars.BarSubItem()
        Me.BarButtonItem4 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem5 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem7 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarListItem1 = New DevExpress.XtraBars.BarListItem()
        Me.RepositoryItemLookUpEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit()
        Me.RepositoryItemPictureEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemPictureEdit()
        Me.tmeWarning = New System.Windows.Forms.Timer(Me.components)
        Me.tipShowLsvInfo = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmuLsvDesktop = New System.Windows.Forms.ContextMenu()
        Me.munOpen = New System.Windows.Forms.MenuItem()
        Me.munSetLsv = New System.Windows.Forms.MenuItem()
        Me.RichTextBox1 = New System.Windows.Forms.RichTextBox()
        Me.ControlContainer1 = New DevExpress.XtraBars.Docking.ControlContainer()
        Me.hcrReport = New DevExpress.XtraBars.Docking.AutoHideContainer()
        Me.Llbl = New System.Windows.Forms.LinkLabel()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.pnlLinkLabel = New System.Windows.Forms.Panel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lblEdition = New System.Windows.Forms.Label()
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.bgwBackUp = New System.ComponentModel.BackgroundWorker()
        Me.bwSendMes = New System.ComponentModel.BackgroundWorker()
        CType(Me.xtmmMDIForm, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.badcStyle, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.domReportAndInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.hideContainerRight.SuspendLayout()
        Me.dopMsg.SuspendLayout()
        Me.ControlContainer2.SuspendLayout()
        CType(Me.nbctrlMsg, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.nbctrlMsg.SuspendLayout()
        Me.nbgctrlMsg.SuspendLayout()
        Me.pnl0Basic.SuspendLayout()
        Me.pnl1Fill.SuspendLayout()
        Me.pnlReceiveText.SuspendLayout()
        Me.pnlMsg.SuspendLayout()
        Me.pnlSendText.SuspendLayout()
        Me.pnl1ToolBottom.SuspendLayout()
        Me.pnlSele.SuspendLayout()
        Me.dopWarning.SuspendLayout()
        Me.ControlContainer4.SuspendLayout()
        CType(Me.NavBarControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.NavBarControl1.SuspendLayout()
        Me.NavBarGroupControlContainer2.SuspendLayout()
        Me.pnlWarning.SuspendLayout()
        Me.dopFunction.SuspendLayout()
        Me.DockPanel1_Container.SuspendLayout()
        Me.pctInfoAndReport.SuspendLayout()
        Me.dopInfo.SuspendLayout()
        Me.ControlContainer3.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.dopReport.SuspendLayout()
        Me.DockPanel2_Container.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.bmaMDITitle, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemLookUpEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemPictureEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlLinkLabel.SuspendLayout()
        Me.SuspendLayout()
        '
        'xtmmMDIForm
        '
        Me.xtmmMDIForm.AppearancePage.Header.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.xtmmMDIForm.AppearancePage.Header.Image = CType(resources.GetObject("xtmmMDIForm.AppearancePage.Header.Image"), System.Drawing.Image)
        Me.xtmmMDIForm.AppearancePage.Header.Options.UseForeColor = True
        Me.xtmmMDIForm.AppearancePage.Header.Options.UseImage = True
        Me.xtmmMDIForm.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.xtmmMDIForm.BorderStylePage = DevExpress.XtraEditors.Controls.BorderStyles.Simple
        Me.xtmmMDIForm.Controller = Me.badcStyle
        Me.xtmmMDIForm.MdiParent = Me
        Me.xtmmMDIForm.ShowHeaderFocus = DevExpress.Utils.DefaultBoolean.[False]
        Me.xtmmMDIForm.ShowToolTips = DevExpress.Utils.DefaultBoolean.[False]
        '
        'badcStyle
        '
        Me.badcStyle.AppearancesBar.Dock.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.badcStyle.AppearancesBar.Dock.Options.UseBackColor = True
        Me.badcStyle.AppearancesBar.Dock.Options.UseBorderColor = True
        Me.badcStyle.AppearancesBar.Dock.Options.UseFont = True
        Me.badcStyle.AppearancesBar.Dock.Options.UseForeColor = True
        Me.badcStyle.AppearancesBar.Dock.Options.UseImage = True
        Me.badcStyle.AppearancesBar.Dock.Options.UseTextOptions = True
        Me.badcStyle.AppearancesBar.ItemsFont = New System.Drawing.Font("宋体", 9.0!)
        Me.badcStyle.LookAndFeel.SkinName = "iMaginary"
        Me.badcStyle.PaintStyleName = "Skin"
        Me.badcStyle.PropertiesBar.AllowLinkLighting = False
        '
        'domReportAndInfo
        '
        Me.domReportAndInfo.AutoHideContainers.AddRange(New DevExpress.XtraBars.Docking.AutoHideContainer() {Me.hideContainerRight})
        Me.domReportAndInfo.Controller = Me.badcStyle
        Me.domReportAndInfo.DockingOptions.ShowCloseButton = False
        Me.domReportAndInfo.Form = Me
        Me.domReportAndInfo.RootPanels.AddRange(New DevExpress.XtraBars.Docking.DockPanel() {Me.dopFunction, Me.pctInfoAndReport})
        Me.domReportAndInfo.TopZIndexControls.AddRange(New String() {"DevExpress.XtraBars.BarDockControl", "System.Windows.Forms.StatusBar"})
        '
        'hideContainerRight
        '
        Me.hideContainerRight.Controls.Add(Me.dopMsg)
        Me.hideContainerRight.Controls.Add(Me.dopWarning)
        Me.hideContainerRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.hideContainerRight.Location = New System.Drawing.Point(790, 75)
        Me.hideContainerRight.Name = "hideContainerRight"
        Me.hideContainerRight.Size = New System.Drawing.Size(20, 517)
        '
        'dopMsg
        '
        Me.dopMsg.Appearance.Options.UseImage = True
        Me.dopMsg.Controls.Add(Me.ControlContainer2)
        Me.dopMsg.Dock = DevExpress.XtraBars.Docking.DockingStyle.Right
        Me.dopMsg.FloatVertical = True
        Me.dopMsg.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.dopMsg.ForeColor = System.Drawing.SystemColors.ControlText
        Me.dopMsg.ID = New System.Guid("df7b6dc4-7fa5-4f53-bd99-b29dee6f43e4")
        Me.dopMsg.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.dopMsg.Location = New System.Drawing.Point(0, 0)
        Me.dopMsg.Name = "dopMsg"
        Me.dopMsg.Options.AllowDockBottom = False
        Me.dopMsg.Options.AllowDockLeft = False
        Me.dopMsg.Options.AllowDockTop = False
        Me.dopMsg.Options.AllowFloating = False
        Me.dopMsg.Options.ShowCloseButton = False
        Me.dopMsg.Options.ShowMaximizeButton = False
        Me.dopMsg.SavedDock = DevExpress.XtraBars.Docking.DockingStyle.Fill
        Me.dopMsg.SavedIndex = 1
        Me.dopMsg.SavedParent = Me.dopWarning
        Me.dopMsg.SavedTabbed = True
        Me.dopMsg.Size = New System.Drawing.Size(326, 517)
        Me.dopMsg.TabsPosition = CType(4, DevExpress.XtraBars.Docking.TabsPosition)
        Me.dopMsg.Text = "信息管理 "
        Me.dopMsg.Visibility = DevExpress.XtraBars.Docking.DockVisibility.AutoHide
        '
        'ControlContainer2
        '
        Me.ControlContainer2.Controls.Add(Me.nbctrlMsg)
        Me.ControlContainer2.Location = New System.Drawing.Point(3, 25)
        Me.ControlContainer2.Name = "ControlContainer2"
        Me.ControlContainer2.Size = New System.Drawing.Size(320, 489)
        Me.ControlContainer2.TabIndex = 0
        '
        'nbctrlMsg
        '
        Me.nbctrlMsg.ActiveGroup = Me.nbgMsg
        Me.nbctrlMsg.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Simple
        Me.nbctrlMsg.ContentButtonHint = Nothing
        Me.nbctrlMsg.Controls.Add(Me.nbgctrlMsg)
        Me.nbctrlMsg.Dock = System.Windows.Forms.DockStyle.Fill
        Me.nbctrlMsg.Groups.AddRange(New DevExpress.XtraNavBar.NavBarGroup() {Me.nbgMsg})
        Me.nbctrlMsg.Location = New System.Drawing.Point(0, 0)
        Me.nbctrlMsg.Name = "nbctrlMsg"
        Me.nbctrlMsg.OptionsNavPane.ExpandedWidth = 229
        Me.nbctrlMsg.Size = New System.Drawing.Size(320, 489)
        Me.nbctrlMsg.TabIndex = 0
        Me.nbctrlMsg.View = New DevExpress.XtraNavBar.ViewInfo.SkinExplorerBarViewInfoRegistrator()
        '
        'nbgMsg
        '
        Me.nbgMsg.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.nbgMsg.Appearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(147, Byte), Integer), CType(CType(202, Byte), Integer), CType(CType(254, Byte), Integer))
        Me.nbgMsg.Appearance.ForeColor = System.Drawing.Color.Black
        Me.nbgMsg.Appearance.Options.UseBackColor = True
        Me.nbgMsg.Appearance.Options.UseBorderColor = True
        Me.nbgMsg.Appearance.Options.UseForeColor = True
        Me.nbgMsg.Caption = "信息栏"
        Me.nbgMsg.ControlContainer = Me.nbgctrlMsg
        Me.nbgMsg.Expanded = True
        Me.nbgMsg.GroupClientHeight = 450
        Me.nbgMsg.GroupStyle = DevExpress.XtraNavBar.NavBarGroupStyle.ControlContainer
        Me.nbgMsg.Name = "nbgMsg"
        '
        'nbgctrlMsg
        '
        Me.nbgctrlMsg.Controls.Add(Me.pnl0Basic)
        Me.nbgctrlMsg.Name = "nbgctrlMsg"
        Me.nbgctrlMsg.Size = New System.Drawing.Size(316, 448)
        Me.nbgctrlMsg.TabIndex = 0
        '
        'pnl0Basic
        '
        Me.pnl0Basic.Controls.Add(Me.pnl1Fill)
        Me.pnl0Basic.Controls.Add(Me.pnl1ToolBottom)
        Me.pnl0Basic.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnl0Basic.Location = New System.Drawing.Point(0, 0)
        Me.pnl0Basic.Name = "pnl0Basic"
        Me.pnl0Basic.Size = New System.Drawing.Size(316, 448)
        Me.pnl0Basic.TabIndex = 2
        '
        'pnl1Fill
        '
        Me.pnl1Fill.Controls.Add(Me.pnlReceiveText)
        Me.pnl1Fill.Controls.Add(Me.Splitter2)
        Me.pnl1Fill.Controls.Add(Me.pnlSendText)
        Me.pnl1Fill.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnl1Fill.Location = New System.Drawing.Point(0, 0)
        Me.pnl1Fill.Name = "pnl1Fill"
        Me.pnl1Fill.Size = New System.Drawing.Size(316, 394)
        Me.pnl1Fill.TabIndex = 13
        '
        'pnlReceiveText
        '
        Me.pnlReceiveText.Controls.Add(Me.pnlMsg)
        Me.pnlReceiveText.Controls.Add(Me.rtxDisplay)
        Me.pnlReceiveText.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlReceiveText.Location = New System.Drawing.Point(0, 0)
        Me.pnlReceiveText.Name = "pnlReceiveText"
        Me.pnlReceiveText.Size = New System.Drawing.Size(316, 294)
        Me.pnlReceiveText.TabIndex = 15
        '
        'pnlMsg
        '
        Me.pnlMsg.BackColor = System.Drawing.Color.WhiteSmoke
        Me.pnlMsg.Controls.Add(Me.lklbl7)
        Me.pnlMsg.Controls.Add(Me.lblTitle7)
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
        Me.pnlMsg.Size = New System.Drawing.Size(316, 294)
        Me.pnlMsg.TabIndex = 22
        '
        'lklbl7
        '
        Me.lklbl7.ActiveLinkColor = System.Drawing.Color.Blue
        Me.lklbl7.LinkColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lklbl7.Location = New System.Drawing.Point(8, 288)
        Me.lklbl7.Name = "lklbl7"
        Me.lklbl7.Size = New System.Drawing.Size(256, 16)
        Me.lklbl7.TabIndex = 37
        Me.lklbl7.VisitedLinkColor = System.Drawing.SystemColors.ControlDarkDark
        '
        'lblTitle7
        '
        Me.lblTitle7.Location = New System.Drawing.Point(8, 269)
        Me.lblTitle7.Name = "lblTitle7"
        Me.lblTitle7.Size = New System.Drawing.Size(232, 17)
        Me.lblTitle7.TabIndex = 36
        '
        'lklbl6
        '
        Me.lklbl6.ActiveLinkColor = System.Drawing.Color.Blue
        Me.lklbl6.LinkColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lklbl6.Location = New System.Drawing.Point(8, 244)
        Me.lklbl6.Name = "lklbl6"
        Me.lklbl6.Size = New System.Drawing.Size(256, 16)
        Me.lklbl6.TabIndex = 35
        Me.lklbl6.VisitedLinkColor = System.Drawing.SystemColors.ControlDarkDark
        '
        'lblTitle6
        '
        Me.lblTitle6.Location = New System.Drawing.Point(8, 225)
        Me.lblTitle6.Name = "lblTitle6"
        Me.lblTitle6.Size = New System.Drawing.Size(232, 17)
        Me.lblTitle6.TabIndex = 34
        '
        'lklbl5
        '
        Me.lklbl5.ActiveLinkColor = System.Drawing.Color.Blue
        Me.lklbl5.LinkColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lklbl5.Location = New System.Drawing.Point(8, 200)
        Me.lklbl5.Name = "lklbl5"
        Me.lklbl5.Size = New System.Drawing.Size(256, 16)
        Me.lklbl5.TabIndex = 33
        Me.lklbl5.VisitedLinkColor = System.Drawing.SystemColors.ControlDarkDark
        '
        'lblTitle5
        '
        Me.lblTitle5.Location = New System.Drawing.Point(8, 181)
        Me.lblTitle5.Name = "lblTitle5"
        Me.lblTitle5.Size = New System.Drawing.Size(232, 17)
        Me.lblTitle5.TabIndex = 32
        '
        'lblTitle1
        '
        Me.lblTitle1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblTitle1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTitle1.Location = New System.Drawing.Point(8, 5)
        Me.lblTitle1.Name = "lblTitle1"
        Me.lblTitle1.Size = New System.Drawing.Size(224, 17)
        Me.lblTitle1.TabIndex = 31
        '
        'lklbl4
        '
        Me.lklbl4.ActiveLinkColor = System.Drawing.Color.Blue
        Me.lklbl4.LinkColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lklbl4.Location = New System.Drawing.Point(8, 156)
        Me.lklbl4.Name = "lklbl4"
        Me.lklbl4.Size = New System.Drawing.Size(256, 16)
        Me.lklbl4.TabIndex = 30
        Me.lklbl4.VisitedLinkColor = System.Drawing.SystemColors.ControlDarkDark
        '
        'lblTitle4
        '
        Me.lblTitle4.Location = New System.Drawing.Point(8, 137)
        Me.lblTitle4.Name = "lblTitle4"
        Me.lblTitle4.Size = New System.Drawing.Size(232, 17)
        Me.lblTitle4.TabIndex = 29
        '
        'lklbl1
        '
        Me.lklbl1.ActiveLinkColor = System.Drawing.Color.Blue
        Me.lklbl1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lklbl1.LinkColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lklbl1.Location = New System.Drawing.Point(8, 24)
        Me.lklbl1.Name = "lklbl1"
        Me.lklbl1.Size = New System.Drawing.Size(256, 17)
        Me.lklbl1.TabIndex = 24
        Me.lklbl1.VisitedLinkColor = System.Drawing.SystemColors.ControlDarkDark
        '
        'lblTitle2
        '
        Me.lblTitle2.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblTitle2.Location = New System.Drawing.Point(8, 49)
        Me.lblTitle2.Name = "lblTitle2"
        Me.lblTitle2.Size = New System.Drawing.Size(232, 17)
        Me.lblTitle2.TabIndex = 25
        '
        'lklbl2
        '
        Me.lklbl2.ActiveLinkColor = System.Drawing.Color.Blue
        Me.lklbl2.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lklbl2.LinkColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lklbl2.Location = New System.Drawing.Point(8, 68)
        Me.lklbl2.Name = "lklbl2"
        Me.lklbl2.Size = New System.Drawing.Size(256, 17)
        Me.lklbl2.TabIndex = 26
        Me.lklbl2.VisitedLinkColor = System.Drawing.SystemColors.ControlDarkDark
        '
        'lbltitle3
        '
        Me.lbltitle3.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lbltitle3.Location = New System.Drawing.Point(8, 93)
        Me.lbltitle3.Name = "lbltitle3"
        Me.lbltitle3.Size = New System.Drawing.Size(224, 17)
        Me.lbltitle3.TabIndex = 27
        '
        'lklbl3
        '
        Me.lklbl3.ActiveLinkColor = System.Drawing.Color.Blue
        Me.lklbl3.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lklbl3.LinkColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lklbl3.Location = New System.Drawing.Point(8, 112)
        Me.lklbl3.Name = "lklbl3"
        Me.lklbl3.Size = New System.Drawing.Size(256, 17)
        Me.lklbl3.TabIndex = 28
        Me.lklbl3.VisitedLinkColor = System.Drawing.SystemColors.ControlDarkDark
        '
        'rtxDisplay
        '
        Me.rtxDisplay.BackColor = System.Drawing.Color.WhiteSmoke
        Me.rtxDisplay.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtxDisplay.EnableAutoDragDrop = True
        Me.rtxDisplay.Location = New System.Drawing.Point(0, 0)
        Me.rtxDisplay.Name = "rtxDisplay"
        Me.rtxDisplay.ReadOnly = True
        Me.rtxDisplay.ShowSelectionMargin = True
        Me.rtxDisplay.Size = New System.Drawing.Size(316, 294)
        Me.rtxDisplay.TabIndex = 14
        Me.rtxDisplay.TabStop = False
        Me.rtxDisplay.Text = ""
        '
        'Splitter2
        '
        Me.Splitter2.BackColor = System.Drawing.SystemColors.Control
        Me.Splitter2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Splitter2.Location = New System.Drawing.Point(0, 294)
        Me.Splitter2.Name = "Splitter2"
        Me.Splitter2.Size = New System.Drawing.Size(316, 4)
        Me.Splitter2.TabIndex = 8
        Me.Splitter2.TabStop = False
        '
        'pnlSendText
        '
        Me.pnlSendText.Controls.Add(Me.rtxInput)
        Me.pnlSendText.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlSendText.Location = New System.Drawing.Point(0, 298)
        Me.pnlSendText.Name = "pnlSendText"
        Me.pnlSendText.Size = New System.Drawing.Size(316, 96)
        Me.pnlSendText.TabIndex = 16
        '
        'rtxInput
        '
        Me.rtxInput.BackColor = System.Drawing.Color.WhiteSmoke
        Me.rtxInput.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtxInput.Location = New System.Drawing.Point(0, 0)
        Me.rtxInput.MaxLength = 400
        Me.rtxInput.Name = "rtxInput"
        Me.rtxInput.Size = New System.Drawing.Size(316, 96)
        Me.rtxInput.TabIndex = 12
        Me.rtxInput.Text = ""
        '
        'pnl1ToolBottom
        '
        Me.pnl1ToolBottom.BackColor = System.Drawing.Color.Transparent
        Me.pnl1ToolBottom.Controls.Add(Me.btnQuery)
        Me.pnl1ToolBottom.Controls.Add(Me.pnlSele)
        Me.pnl1ToolBottom.Controls.Add(Me.btnPSend)
        Me.pnl1ToolBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnl1ToolBottom.Location = New System.Drawing.Point(0, 394)
        Me.pnl1ToolBottom.Name = "pnl1ToolBottom"
        Me.pnl1ToolBottom.Size = New System.Drawing.Size(316, 54)
        Me.pnl1ToolBottom.TabIndex = 11
        '
        'btnQuery
        '
        Me.btnQuery.BackColor = System.Drawing.Color.Transparent
        Me.btnQuery.ForeColor = System.Drawing.Color.Black
        Me.btnQuery.Location = New System.Drawing.Point(246, 15)
        Me.btnQuery.Name = "btnQuery"
        Me.btnQuery.Size = New System.Drawing.Size(61, 23)
        Me.btnQuery.TabIndex = 7
        Me.btnQuery.TabStop = False
        Me.btnQuery.Text = "查询"
        Me.btnQuery.UseVisualStyleBackColor = False
        '
        'pnlSele
        '
        Me.pnlSele.AllowDrop = True
        Me.pnlSele.Controls.Add(Me.Label1)
        Me.pnlSele.Controls.Add(Me.cmbJUserID)
        Me.pnlSele.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlSele.Location = New System.Drawing.Point(0, 0)
        Me.pnlSele.Name = "pnlSele"
        Me.pnlSele.Size = New System.Drawing.Size(160, 54)
        Me.pnlSele.TabIndex = 6
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(9, 19)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(53, 12)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "接收人："
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'cmbJUserID
        '
        Me.cmbJUserID.BackColor = System.Drawing.SystemColors.Window
        Me.cmbJUserID.Location = New System.Drawing.Point(63, 17)
        Me.cmbJUserID.Name = "cmbJUserID"
        Me.cmbJUserID.Size = New System.Drawing.Size(88, 20)
        Me.cmbJUserID.TabIndex = 3
        Me.cmbJUserID.TabStop = False
        '
        'btnPSend
        '
        Me.btnPSend.BackColor = System.Drawing.Color.Transparent
        Me.btnPSend.ForeColor = System.Drawing.Color.Black
        Me.btnPSend.Image = CType(resources.GetObject("btnPSend.Image"), System.Drawing.Image)
        Me.btnPSend.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnPSend.Location = New System.Drawing.Point(166, 14)
        Me.btnPSend.Name = "btnPSend"
        Me.btnPSend.Size = New System.Drawing.Size(61, 23)
        Me.btnPSend.TabIndex = 5
        Me.btnPSend.TabStop = False
        Me.btnPSend.Text = "  发送"
        Me.btnPSend.UseVisualStyleBackColor = False
        '
        'dopWarning
        '
        Me.dopWarning.Controls.Add(Me.ControlContainer4)
        Me.dopWarning.Dock = DevExpress.XtraBars.Docking.DockingStyle.Right
        Me.dopWarning.ID = New System.Guid("d3793d17-e3ef-45e9-9717-9b5e205c0cf4")
        Me.dopWarning.Location = New System.Drawing.Point(0, 0)
        Me.dopWarning.Name = "dopWarning"
        Me.dopWarning.Options.AllowDockBottom = False
        Me.dopWarning.Options.AllowDockLeft = False
        Me.dopWarning.Options.AllowDockTop = False
        Me.dopWarning.Options.AllowFloating = False
        Me.dopWarning.Options.ShowCloseButton = False
        Me.dopWarning.Options.ShowMaximizeButton = False
        Me.dopWarning.SavedDock = DevExpress.XtraBars.Docking.DockingStyle.Right
        Me.dopWarning.SavedIndex = 0
        Me.dopWarning.Size = New System.Drawing.Size(320, 517)
        Me.dopWarning.TabsPosition = CType(4, DevExpress.XtraBars.Docking.TabsPosition)
        Me.dopWarning.Text = "预警信息"
        Me.dopWarning.Visibility = DevExpress.XtraBars.Docking.DockVisibility.AutoHide
        '
        'ControlContainer4
        '
        Me.ControlContainer4.Controls.Add(Me.NavBarControl1)
        Me.ControlContainer4.Dock = System.Windows.Forms.DockStyle.Right
        Me.ControlContainer4.Location = New System.Drawing.Point(3, 25)
        Me.ControlContainer4.Name = "ControlContainer4"
        Me.ControlContainer4.Size = New System.Drawing.Size(314, 489)
        Me.ControlContainer4.TabIndex = 0
        '
        'NavBarControl1
        '
        Me.NavBarControl1.ActiveGroup = Me.NavBarGroup2
        Me.NavBarControl1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Simple
        Me.NavBarControl1.ContentButtonHint = Nothing
        Me.NavBarControl1.Controls.Add(Me.NavBarGroupControlContainer2)
        Me.NavBarControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.NavBarControl1.Groups.AddRange(New DevExpress.XtraNavBar.NavBarGroup() {Me.NavBarGroup2})
        Me.NavBarControl1.Location = New System.Drawing.Point(0, 0)
        Me.NavBarControl1.Name = "NavBarControl1"
        Me.NavBarControl1.OptionsNavPane.ExpandedWidth = 229
        Me.NavBarControl1.Size = New System.Drawing.Size(314, 489)
        Me.NavBarControl1.TabIndex = 1
        Me.NavBarControl1.View = New DevExpress.XtraNavBar.ViewInfo.SkinExplorerBarViewInfoRegistrator()
        '
        'NavBarGroup2
        '
        Me.NavBarGroup2.Caption = "预警信息"
        Me.NavBarGroup2.ControlContainer = Me.NavBarGroupControlContainer2
        Me.NavBarGroup2.Expanded = True
        Me.NavBarGroup2.GroupClientHeight = 362
        Me.NavBarGroup2.GroupStyle = DevExpress.XtraNavBar.NavBarGroupStyle.ControlContainer
        Me.NavBarGroup2.Name = "NavBarGroup2"
        '
        'NavBarGroupControlContainer2
        '
        Me.NavBarGroupControlContainer2.Controls.Add(Me.pnlWarning)
        Me.NavBarGroupControlContainer2.Name = "NavBarGroupControlContainer2"
        Me.NavBarGroupControlContainer2.Size = New System.Drawing.Size(310, 360)
        Me.NavBarGroupControlContainer2.TabIndex = 0
        '
        'pnlWarning
        '
        Me.pnlWarning.BackColor = System.Drawing.Color.WhiteSmoke
        Me.pnlWarning.Controls.Add(Me.lsvWarning)
        Me.pnlWarning.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlWarning.Location = New System.Drawing.Point(0, 0)
        Me.pnlWarning.Name = "pnlWarning"
        Me.pnlWarning.Size = New System.Drawing.Size(310, 360)
        Me.pnlWarning.TabIndex = 1
        '
        'lsvWarning
        '
        Me.lsvWarning.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lsvWarning.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lsvWarning.FullRowSelect = True
        Me.lsvWarning.LargeImageList = Me.imgWarning
        Me.lsvWarning.Location = New System.Drawing.Point(0, 0)
        Me.lsvWarning.MultiSelect = False
        Me.lsvWarning.Name = "lsvWarning"
        Me.lsvWarning.Size = New System.Drawing.Size(310, 360)
        Me.lsvWarning.TabIndex = 0
        Me.lsvWarning.UseCompatibleStateImageBehavior = False
        '
        'imgWarning
        '
        Me.imgWarning.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.imgWarning.ImageSize = New System.Drawing.Size(48, 48)
        Me.imgWarning.TransparentColor = System.Drawing.Color.Transparent
        '
        'dopFunction
        '
        Me.dopFunction.Appearance.Font = New System.Drawing.Font("Tahoma", 10.0!)
        Me.dopFunction.Appearance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.dopFunction.Appearance.Options.UseFont = True
        Me.dopFunction.Appearance.Options.UseForeColor = True
        Me.dopFunction.BackColor = System.Drawing.Color.Gray
        Me.dopFunction.Controls.Add(Me.DockPanel1_Container)
        Me.dopFunction.Cursor = System.Windows.Forms.Cursors.Default
        Me.dopFunction.Dock = DevExpress.XtraBars.Docking.DockingStyle.Left
        Me.dopFunction.Font = New System.Drawing.Font("宋体", 10.0!)
        Me.dopFunction.ID = New System.Guid("1097f005-f7aa-43e4-bc2a-03aa97d398ea")
        Me.dopFunction.Location = New System.Drawing.Point(0, 75)
        Me.dopFunction.Name = "dopFunction"
        Me.dopFunction.Options.AllowDockBottom = False
        Me.dopFunction.Options.AllowDockFill = False
        Me.dopFunction.Options.AllowDockRight = False
        Me.dopFunction.Options.AllowDockTop = False
        Me.dopFunction.Options.AllowFloating = False
        Me.dopFunction.Options.ShowCloseButton = False
        Me.dopFunction.Size = New System.Drawing.Size(253, 517)
        Me.dopFunction.Text = "功能管理"
        '
        'DockPanel1_Container
        '
        Me.DockPanel1_Container.Controls.Add(Me.trvSystemFun)
        Me.DockPanel1_Container.Location = New System.Drawing.Point(3, 25)
        Me.DockPanel1_Container.Name = "DockPanel1_Container"
        Me.DockPanel1_Container.Size = New System.Drawing.Size(247, 489)
        Me.DockPanel1_Container.TabIndex = 0
        '
        'trvSystemFun
        '
        Me.trvSystemFun.BackColor = System.Drawing.Color.WhiteSmoke
        Me.trvSystemFun.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.trvSystemFun.Dock = System.Windows.Forms.DockStyle.Fill
        Me.trvSystemFun.Font = New System.Drawing.Font("宋体", 10.0!)
        Me.trvSystemFun.ImageIndex = 0
        Me.trvSystemFun.ImageList = Me.ImageList1
        Me.trvSystemFun.Indent = 24
        Me.trvSystemFun.ItemHeight = 24
        Me.trvSystemFun.Location = New System.Drawing.Point(0, 0)
        Me.trvSystemFun.Margin = New System.Windows.Forms.Padding(0)
        Me.trvSystemFun.Name = "trvSystemFun"
        Me.trvSystemFun.SelectedImageIndex = 0
        Me.trvSystemFun.ShowNodeToolTips = True
        Me.trvSystemFun.Size = New System.Drawing.Size(247, 489)
        Me.trvSystemFun.TabIndex = 0
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "")
        '
        'pctInfoAndReport
        '
        Me.pctInfoAndReport.ActiveChild = Me.dopInfo
        Me.pctInfoAndReport.Controls.Add(Me.dopInfo)
        Me.pctInfoAndReport.Controls.Add(Me.dopReport)
        Me.pctInfoAndReport.Dock = DevExpress.XtraBars.Docking.DockingStyle.Bottom
        Me.pctInfoAndReport.FloatVertical = True
        Me.pctInfoAndReport.ID = New System.Guid("88da0ee7-66f5-46cb-8cf8-84aae662ce26")
        Me.pctInfoAndReport.ImageIndex = 1
        Me.pctInfoAndReport.Location = New System.Drawing.Point(253, 396)
        Me.pctInfoAndReport.Name = "pctInfoAndReport"
        Me.pctInfoAndReport.Options.AllowDockFill = False
        Me.pctInfoAndReport.Options.AllowDockLeft = False
        Me.pctInfoAndReport.Options.AllowDockRight = False
        Me.pctInfoAndReport.Options.AllowDockTop = False
        Me.pctInfoAndReport.Options.AllowFloating = False
        Me.pctInfoAndReport.Options.ShowCloseButton = False
        Me.pctInfoAndReport.Options.ShowMaximizeButton = False
        Me.pctInfoAndReport.Size = New System.Drawing.Size(537, 196)
        Me.pctInfoAndReport.Tabbed = True
        Me.pctInfoAndReport.Text = "panelContainer1"
        '
        'dopInfo
        '
        Me.dopInfo.Controls.Add(Me.ControlContainer3)
        Me.dopInfo.Dock = DevExpress.XtraBars.Docking.DockingStyle.Fill
        Me.dopInfo.FloatVertical = True
        Me.dopInfo.ID = New System.Guid("4d62aa27-8aaa-4651-a8f6-6ad6af0e9783")
        Me.dopInfo.ImageIndex = 1
        Me.dopInfo.Location = New System.Drawing.Point(3, 25)
        Me.dopInfo.Name = "dopInfo"
        Me.dopInfo.Options.AllowDockBottom = False
        Me.dopInfo.Options.AllowDockLeft = False
        Me.dopInfo.Options.AllowDockRight = False
        Me.dopInfo.Options.AllowDockTop = False
        Me.dopInfo.Options.AllowFloating = False
        Me.dopInfo.Options.ShowCloseButton = False
        Me.dopInfo.Options.ShowMaximizeButton = False
        Me.dopInfo.Size = New System.Drawing.Size(531, 145)
        Me.dopInfo.Text = "  基本资料  "
        '
        'ControlContainer3
        '
        Me.ControlContainer3.Controls.Add(Me.Panel7)
        Me.ControlContainer3.Controls.Add(Me.Panel6)
        Me.ControlContainer3.Controls.Add(Me.Panel5)
        Me.ControlContainer3.Location = New System.Drawing.Point(0, 0)
        Me.ControlContainer3.Name = "ControlContainer3"
        Me.ControlContainer3.Size = New System.Drawing.Size(531, 145)
        Me.ControlContainer3.TabIndex = 0
        '
        'Panel7
        '
        Me.Panel7.Controls.Add(Me.lsvInfo)
        Me.Panel7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel7.Location = New System.Drawing.Point(16, 16)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(515, 129)
        Me.Panel7.TabIndex = 3
        '
        'lsvInfo
        '
        Me.lsvInfo.Alignment = System.Windows.Forms.ListViewAlignment.[Default]
        Me.lsvInfo.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lsvInfo.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lsvInfo.ContextMenu = Me.cmuLsvInfo
        Me.lsvInfo.Cursor = System.Windows.Forms.Cursors.Default
        Me.lsvInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lsvInfo.LargeImageList = Me.imlLsvRportAndInfo
        Me.lsvInfo.Location = New System.Drawing.Point(0, 0)
        Me.lsvInfo.MultiSelect = False
        Me.lsvInfo.Name = "lsvInfo"
        Me.lsvInfo.Size = New System.Drawing.Size(515, 129)
        Me.lsvInfo.SmallImageList = Me.imlLsvRportAndInfo
        Me.lsvInfo.TabIndex = 0
        Me.tipShowLsvInfo.SetToolTip(Me.lsvInfo, "自定义图标")
        Me.lsvInfo.UseCompatibleStateImageBehavior = False
        Me.lsvInfo.View = System.Windows.Forms.View.List
        '
        'cmuLsvInfo
        '
        Me.cmuLsvInfo.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.munLoadSet})
        '
        'munLoadSet
        '
        Me.munLoadSet.Index = 0
        Me.munLoadSet.Text = "设置"
        '
        'imlLsvRportAndInfo
        '
        Me.imlLsvRportAndInfo.ImageStream = CType(resources.GetObject("imlLsvRportAndInfo.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlLsvRportAndInfo.TransparentColor = System.Drawing.Color.Transparent
        Me.imlLsvRportAndInfo.Images.SetKeyName(0, "")
        Me.imlLsvRportAndInfo.Images.SetKeyName(1, "")
        Me.imlLsvRportAndInfo.Images.SetKeyName(2, "")
        Me.imlLsvRportAndInfo.Images.SetKeyName(3, "")
        Me.imlLsvRportAndInfo.Images.SetKeyName(4, "")
        Me.imlLsvRportAndInfo.Images.SetKeyName(5, "")
        Me.imlLsvRportAndInfo.Images.SetKeyName(6, "")
        Me.imlLsvRportAndInfo.Images.SetKeyName(7, "")
        Me.imlLsvRportAndInfo.Images.SetKeyName(8, "")
        Me.imlLsvRportAndInfo.Images.SetKeyName(9, "")
        Me.imlLsvRportAndInfo.Images.SetKeyName(10, "")
        Me.imlLsvRportAndInfo.Images.SetKeyName(11, "")
        Me.imlLsvRportAndInfo.Images.SetKeyName(12, "")
        Me.imlLsvRportAndInfo.Images.SetKeyName(13, "")
        Me.imlLsvRportAndInfo.Images.SetKeyName(14, "")
        Me.imlLsvRportAndInfo.Images.SetKeyName(15, "")
        Me.imlLsvRportAndInfo.Images.SetKeyName(16, "")
        Me.imlLsvRportAndInfo.Images.SetKeyName(17, "")
        '
        'Panel6
        '
        Me.Panel6.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Panel6.Controls.Add(Me.lblSetInfo)
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel6.Location = New System.Drawing.Point(16, 0)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(515, 16)
        Me.Panel6.TabIndex = 2
        '
        'lblSetInfo
        '
        Me.lblSetInfo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSetInfo.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblSetInfo.Image = CType(resources.GetObject("lblSetInfo.Image"), System.Drawing.Image)
        Me.lblSetInfo.Location = New System.Drawing.Point(499, 0)
        Me.lblSetInfo.Name = "lblSetInfo"
        Me.lblSetInfo.Size = New System.Drawing.Size(16, 16)
        Me.lblSetInfo.TabIndex = 0
        Me.tipShowLsvInfo.SetToolTip(Me.lblSetInfo, "自定义图标")
        '
        'Panel5
        '
        Me.Panel5.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel5.Location = New System.Drawing.Point(0, 0)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(16, 145)
        Me.Panel5.TabIndex = 1
        '
        'dopReport
        '
        Me.dopReport.BackColor = System.Drawing.Color.WhiteSmoke
        Me.dopReport.ContextMenu = Me.cmuLsvReport
        Me.dopReport.Controls.Add(Me.DockPanel2_Container)
        Me.dopReport.Dock = DevExpress.XtraBars.Docking.DockingStyle.Fill
        Me.dopReport.FloatVertical = True
        Me.dopReport.ID = New System.Guid("08032260-aacb-430e-a8a1-ec3a65327248")
        Me.dopReport.ImageIndex = 0
        Me.dopReport.Location = New System.Drawing.Point(3, 25)
        Me.dopReport.Name = "dopReport"
        Me.dopReport.Options.AllowDockBottom = False
        Me.dopReport.Options.AllowDockLeft = False
        Me.dopReport.Options.AllowDockRight = False
        Me.dopReport.Options.AllowDockTop = False
        Me.dopReport.Options.AllowFloating = False
        Me.dopReport.Options.ShowCloseButton = False
        Me.dopReport.Options.ShowMaximizeButton = False
        Me.dopReport.Size = New System.Drawing.Size(531, 145)
        Me.dopReport.Text = "  我的报表  "
        Me.tipShowLsvInfo.SetToolTip(Me.dopReport, "自定义图标")
        '
        'cmuLsvReport
        '
        Me.cmuLsvReport.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MeuSet})
        '
        'MeuSet
        '
        Me.MeuSet.Index = 0
        Me.MeuSet.Text = "设置"
        '
        'DockPanel2_Container
        '
        Me.DockPanel2_Container.Controls.Add(Me.Panel4)
        Me.DockPanel2_Container.Controls.Add(Me.Panel3)
        Me.DockPanel2_Container.Controls.Add(Me.Panel2)
        Me.DockPanel2_Container.Location = New System.Drawing.Point(0, 0)
        Me.DockPanel2_Container.Name = "DockPanel2_Container"
        Me.DockPanel2_Container.Size = New System.Drawing.Size(531, 145)
        Me.DockPanel2_Container.TabIndex = 0
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.lsvReport)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel4.Location = New System.Drawing.Point(16, 16)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(515, 129)
        Me.Panel4.TabIndex = 3
        '
        'lsvReport
        '
        Me.lsvReport.Alignment = System.Windows.Forms.ListViewAlignment.SnapToGrid
        Me.lsvReport.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lsvReport.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lsvReport.ContextMenu = Me.cmuLsvReport
        Me.lsvReport.Cursor = System.Windows.Forms.Cursors.Default
        Me.lsvReport.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lsvReport.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.lsvReport.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lsvReport.LargeImageList = Me.imlLsvRportAndInfo
        Me.lsvReport.Location = New System.Drawing.Point(0, 0)
        Me.lsvReport.MultiSelect = False
        Me.lsvReport.Name = "lsvReport"
        Me.lsvReport.Size = New System.Drawing.Size(515, 129)
        Me.lsvReport.SmallImageList = Me.imlLsvRportAndInfo
        Me.lsvReport.TabIndex = 0
        Me.lsvReport.UseCompatibleStateImageBehavior = False
        Me.lsvReport.View = System.Windows.Forms.View.List
        '
        'Panel3
        '
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel3.Location = New System.Drawing.Point(0, 16)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(16, 129)
        Me.Panel3.TabIndex = 2
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.lblSetReport)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(531, 16)
        Me.Panel2.TabIndex = 1
        '
        'lblSetReport
        '
        Me.lblSetReport.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSetReport.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblSetReport.Image = CType(resources.GetObject("lblSetReport.Image"), System.Drawing.Image)
        Me.lblSetReport.Location = New System.Drawing.Point(513, 0)
        Me.lblSetReport.Name = "lblSetReport"
        Me.lblSetReport.Size = New System.Drawing.Size(16, 16)
        Me.lblSetReport.TabIndex = 1
        Me.tipShowLsvInfo.SetToolTip(Me.lblSetReport, "自定义图标")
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
        Me.imlLsvDesktop.Images.SetKeyName(29, "")
        Me.imlLsvDesktop.Images.SetKeyName(30, "")
        Me.imlLsvDesktop.Images.SetKeyName(31, "")
        Me.imlLsvDesktop.Images.SetKeyName(32, "")
        Me.imlLsvDesktop.Images.SetKeyName(33, "")
        Me.imlLsvDesktop.Images.SetKeyName(34, "")
        Me.imlLsvDesktop.Images.SetKeyName(35, "")
        Me.imlLsvDesktop.Images.SetKeyName(36, "")
        Me.imlLsvDesktop.Images.SetKeyName(37, "")
        Me.imlLsvDesktop.Images.SetKeyName(38, "")
        Me.imlLsvDesktop.Images.SetKeyName(39, "")
        Me.imlLsvDesktop.Images.SetKeyName(40, "")
        Me.imlLsvDesktop.Images.SetKeyName(41, "")
        Me.imlLsvDesktop.Images.SetKeyName(42, "")
        Me.imlLsvDesktop.Images.SetKeyName(43, "")
        Me.imlLsvDesktop.Images.SetKeyName(44, "")
        Me.imlLsvDesktop.Images.SetKeyName(45, "")
        Me.imlLsvDesktop.Images.SetKeyName(46, "")
        Me.imlLsvDesktop.Images.SetKeyName(47, "")
        Me.imlLsvDesktop.Images.SetKeyName(48, "")
        Me.imlLsvDesktop.Images.SetKeyName(49, "")
        Me.imlLsvDesktop.Images.SetKeyName(50, "")
        Me.imlLsvDesktop.Images.SetKeyName(51, "")
        Me.imlLsvDesktop.Images.SetKeyName(52, "")
        Me.imlLsvDesktop.Images.SetKeyName(53, "")
        Me.imlLsvDesktop.Images.SetKeyName(54, "")
        Me.imlLsvDesktop.Images.SetKeyName(55, "")
        Me.imlLsvDesktop.Images.SetKeyName(56, "")
        Me.imlLsvDesktop.Images.SetKeyName(57, "")
        Me.imlLsvDesktop.Images.SetKeyName(58, "")
        Me.imlLsvDesktop.Images.SetKeyName(59, "")
        '
        'Splitter1
        '
        Me.Splitter1.BackColor = System.Drawing.SystemColors.Control
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Splitter1.Location = New System.Drawing.Point(0, 167)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(274, 5)
        Me.Splitter1.TabIndex = 8
        Me.Splitter1.TabStop = False
        '
        'dlafMDIStype
        '
        Me.dlafMDIStype.LookAndFeel.SkinName = "The Asphalt World"
        '
        'bmaMDITitle
        '
        Me.bmaMDITitle.AllowCustomization = False
        Me.bmaMDITitle.AllowMoveBarOnToolbar = False
        Me.bmaMDITitle.AllowQuickCustomization = False
        Me.bmaMDITitle.AllowShowToolbarsPopup = False
        Me.bmaMDITitle.Bars.AddRange(New DevExpress.XtraBars.Bar() {Me.bTitle, Me.Bar2, Me.Bar3, Me.bStatus})
        Me.bmaMDITitle.CloseButtonAffectAllTabs = False
        Me.bmaMDITitle.Controller = Me.badcStyle
        Me.bmaMDITitle.DockControls.Add(Me.barDockControlTop)
        Me.bmaMDITitle.DockControls.Add(Me.barDockControlBottom)
        Me.bmaMDITitle.DockControls.Add(Me.barDockControlLeft)
        Me.bmaMDITitle.DockControls.Add(Me.barDockControlRight)
        Me.bmaMDITitle.DockManager = Me.domReportAndInfo
        Me.bmaMDITitle.Form = Me
        Me.bmaMDITitle.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.btiStatus, Me.btiAccID, Me.btiTime, Me.btiDept, Me.btiUserName, Me.bsubFile, Me.bbtnReUser, Me.bbtnRePwd, Me.bbtnExit, Me.BarButtonItem2, Me.bsiHelp, Me.bbtHelp, Me.bbtnAboutTorrelor, Me.BarMdiChildrenListItem1, Me.bsiWindowForm, Me.bbtnFull, Me.BarButtonItem1, Me.BarButtonItem3, Me.bbtnFunction, Me.bbtnMsg, Me.bbtnInfoAndReport, Me.bbtnOldDesk1, Me.bbtnOldDesk, Me.BarSubItem1, Me.BarButtonItem4, Me.BarButtonItem5, Me.bbtnGainErrlog, Me.BarButtonItem7, Me.BarListItem1, Me.bbtnProblem})
        Me.bmaMDITitle.MainMenu = Me.bTitle
        Me.bmaMDITitle.MaxItemId = 39
        Me.bmaMDITitle.MdiMenuMergeStyle = DevExpress.XtraBars.BarMdiMenuMergeStyle.WhenChildActivated
        Me.bmaMDITitle.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemLookUpEdit1, Me.RepositoryItemPictureEdit1})
        Me.bmaMDITitle.StatusBar = Me.bStatus
        '
        'bTitle
        '
        Me.bTitle.BarName = "Custom 1"
        Me.bTitle.CanDockStyle = CType((DevExpress.XtraBars.BarCanDockStyle.Top Or DevExpress.XtraBars.BarCanDockStyle.Bottom), DevExpress.XtraBars.BarCanDockStyle)
        Me.bTitle.DockCol = 0
        Me.bTitle.DockRow = 0
        Me.bTitle.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
        Me.bTitle.FloatSize = New System.Drawing.Size(1, 1)
        Me.bTitle.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.bsubFile), New DevExpress.XtraBars.LinkPersistInfo(Me.bsiWindowForm), New DevExpress.XtraBars.LinkPersistInfo(Me.bsiHelp)})
        Me.bTitle.OptionsBar.AllowQuickCustomization = False
        Me.bTitle.OptionsBar.DrawDragBorder = False
        Me.bTitle.OptionsBar.MultiLine = True
        Me.bTitle.OptionsBar.RotateWhenVertical = False
        Me.bTitle.OptionsBar.UseWholeRow = True
        Me.bTitle.Text = "Custom 1"
        '
        'bsubFile
        '
        Me.bsubFile.Caption = " 文件(&F) "
        Me.bsubFile.Id = 5
        Me.bsubFile.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.bbtnOldDesk), New DevExpress.XtraBars.LinkPersistInfo(Me.bbtnReUser), New DevExpress.XtraBars.LinkPersistInfo(Me.bbtnRePwd), New DevExpress.XtraBars.LinkPersistInfo(Me.bbtnExit)})
        Me.bsubFile.Name = "bsubFile"
        '
        'bbtnOldDesk
        '
        Me.bbtnOldDesk.Caption = "切换到传统界面"
        Me.bbtnOldDesk.Id = 29
        Me.bbtnOldDesk.Name = "bbtnOldDesk"
        '
        'bbtnReUser
        '
        Me.bbtnReUser.Caption = "更改操作员"
        Me.bbtnReUser.Id = 7
        Me.bbtnReUser.Name = "bbtnReUser"
        '
        'bbtnRePwd
        '
        Me.bbtnRePwd.Caption = "更改密码"
        Me.bbtnRePwd.Id = 8
        Me.bbtnRePwd.Name = "bbtnRePwd"
        '
        'bbtnExit
        '
        Me.bbtnExit.Caption = "退出"
        Me.bbtnExit.Id = 9
        Me.bbtnExit.Name = "bbtnExit"
        '
        'bsiWindowForm
        '
        Me.bsiWindowForm.Caption = " 窗口(&W) "
        Me.bsiWindowForm.Id = 19
        Me.bsiWindowForm.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.bbtnFull), New DevExpress.XtraBars.LinkPersistInfo(Me.bbtnFunction, True), New DevExpress.XtraBars.LinkPersistInfo(Me.bbtnMsg), New DevExpress.XtraBars.LinkPersistInfo(Me.bbtnInfoAndReport)})
        Me.bsiWindowForm.Name = "bsiWindowForm"
        '
        'bbtnFull
        '
        Me.bbtnFull.Caption = "全屏"
        Me.bbtnFull.Id = 20
        Me.bbtnFull.Name = "bbtnFull"
        '
        'bbtnFunction
        '
        Me.bbtnFunction.Caption = "功能管理"
        Me.bbtnFunction.Id = 25
        Me.bbtnFunction.Name = "bbtnFunction"
        '
        'bbtnMsg
        '
        Me.bbtnMsg.Caption = "信息管理"
        Me.bbtnMsg.Id = 26
        Me.bbtnMsg.Name = "bbtnMsg"
        '
        'bbtnInfoAndReport
        '
        Me.bbtnInfoAndReport.Caption = "自定义管理"
        Me.bbtnInfoAndReport.Id = 27
        Me.bbtnInfoAndReport.Name = "bbtnInfoAndReport"
        '
        'bsiHelp
        '
        Me.bsiHelp.Caption = " 帮助(&H) "
        Me.bsiHelp.Id = 15
        Me.bsiHelp.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.bbtHelp), New DevExpress.XtraBars.LinkPersistInfo(Me.bbtnProblem), New DevExpress.XtraBars.LinkPersistInfo(Me.bbtnGainErrlog), New DevExpress.XtraBars.LinkPersistInfo(Me.bbtnAboutTorrelor)})
        Me.bsiHelp.Name = "bsiHelp"
        '
        'bbtHelp
        '
        Me.bbtHelp.Caption = "帮助目录"
        Me.bbtHelp.Id = 16
        Me.bbtHelp.Name = "bbtHelp"
        '
        'bbtnProblem
        '
        Me.bbtnProblem.Caption = "常见问题查询"
        Me.bbtnProblem.Id = 38
        Me.bbtnProblem.Name = "bbtnProblem"
        '
        'bbtnGainErrlog
        '
        Me.bbtnGainErrlog.Caption = "获取服务器错误信息"
        Me.bbtnGainErrlog.Id = 35
        Me.bbtnGainErrlog.Name = "bbtnGainErrlog"
        '
        'bbtnAboutTorrelor
        '
        Me.bbtnAboutTorrelor.Caption = "关于启网"
        Me.bbtnAboutTorrelor.Id = 17
        Me.bbtnAboutTorrelor.Name = "bbtnAboutTorrelor"
        '
        'Bar2
        '
        Me.Bar2.Appearance.BackColor = System.Drawing.Color.Yellow
        Me.Bar2.Appearance.BackColor2 = System.Drawing.Color.Yellow
        Me.Bar2.Appearance.BorderColor = System.Drawing.Color.Yellow
        Me.Bar2.Appearance.ForeColor = System.Drawing.Color.Yellow
        Me.Bar2.Appearance.Options.UseBackColor = True
        Me.Bar2.Appearance.Options.UseBorderColor = True
        Me.Bar2.Appearance.Options.UseForeColor = True
        Me.Bar2.BarName = "Custom 2"
        Me.Bar2.CanDockStyle = DevExpress.XtraBars.BarCanDockStyle.Top
        Me.Bar2.DockCol = 0
        Me.Bar2.DockRow = 2
        Me.Bar2.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
        Me.Bar2.OptionsBar.AllowQuickCustomization = False
        Me.Bar2.OptionsBar.DrawDragBorder = False
        Me.Bar2.OptionsBar.MultiLine = True
        Me.Bar2.OptionsBar.RotateWhenVertical = False
        Me.Bar2.OptionsBar.UseWholeRow = True
        Me.Bar2.Text = "Custom 2"
        '
        'Bar3
        '
        Me.Bar3.BarName = "Custom 3"
        Me.Bar3.CanDockStyle = DevExpress.XtraBars.BarCanDockStyle.Top
        Me.Bar3.DockCol = 0
        Me.Bar3.DockRow = 1
        Me.Bar3.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
        Me.Bar3.OptionsBar.AllowQuickCustomization = False
        Me.Bar3.OptionsBar.DrawDragBorder = False
        Me.Bar3.OptionsBar.RotateWhenVertical = False
        Me.Bar3.OptionsBar.UseWholeRow = True
        Me.Bar3.Text = "Custom 3"
        '
        'bStatus
        '
        Me.bStatus.BarName = "Custom 4"
        Me.bStatus.CanDockStyle = DevExpress.XtraBars.BarCanDockStyle.Bottom
        Me.bStatus.DockCol = 0
        Me.bStatus.DockRow = 0
        Me.bStatus.DockStyle = DevExpress.XtraBars.BarDockStyle.Bottom
        Me.bStatus.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.btiStatus), New DevExpress.XtraBars.LinkPersistInfo(Me.btiAccID), New DevExpress.XtraBars.LinkPersistInfo(Me.btiTime), New DevExpress.XtraBars.LinkPersistInfo(Me.btiDept), New DevExpress.XtraBars.LinkPersistInfo(Me.btiUserName)})
        Me.bStatus.OptionsBar.AllowQuickCustomization = False
        Me.bStatus.OptionsBar.DrawDragBorder = False
        Me.bStatus.OptionsBar.RotateWhenVertical = False
        Me.bStatus.OptionsBar.UseWholeRow = True
        Me.bStatus.Text = "Custom 4"
        '
        'btiStatus
        '
        Me.btiStatus.AutoSize = DevExpress.XtraBars.BarStaticItemSize.Spring
        Me.btiStatus.Id = 0
        Me.btiStatus.Name = "btiStatus"
        Me.btiStatus.TextAlignment = System.Drawing.StringAlignment.Near
        Me.btiStatus.Width = 32
        '
        'btiAccID
        '
        Me.btiAccID.AutoSize = DevExpress.XtraBars.BarStaticItemSize.None
        Me.btiAccID.Id = 1
        Me.btiAccID.Name = "btiAccID"
        Me.btiAccID.TextAlignment = System.Drawing.StringAlignment.Center
        Me.btiAccID.Width = 120
        '
        'btiTime
        '
        Me.btiTime.AutoSize = DevExpress.XtraBars.BarStaticItemSize.None
        Me.btiTime.Id = 2
        Me.btiTime.Name = "btiTime"
        Me.btiTime.TextAlignment = System.Drawing.StringAlignment.Center
        Me.btiTime.Width = 160
        '
        'btiDept
        '
        Me.btiDept.AutoSize = DevExpress.XtraBars.BarStaticItemSize.None
        Me.btiDept.Id = 3
        Me.btiDept.Name = "btiDept"
        Me.btiDept.TextAlignment = System.Drawing.StringAlignment.Center
        Me.btiDept.Width = 220
        '
        'btiUserName
        '
        Me.btiUserName.AutoSize = DevExpress.XtraBars.BarStaticItemSize.None
        Me.btiUserName.Id = 4
        Me.btiUserName.Name = "btiUserName"
        Me.btiUserName.TextAlignment = System.Drawing.StringAlignment.Center
        Me.btiUserName.Width = 140
        '
        'BarButtonItem2
        '
        Me.BarButtonItem2.Caption = "起始页面"
        Me.BarButtonItem2.Id = 13
        Me.BarButtonItem2.Name = "BarButtonItem2"
        '
        'BarMdiChildrenListItem1
        '
        Me.BarMdiChildrenListItem1.Caption = "BarMdiChildrenListItem1"
        Me.BarMdiChildrenListItem1.Id = 18
        Me.BarMdiChildrenListItem1.Name = "BarMdiChildrenListItem1"
        '
        'BarButtonItem1
        '
        Me.BarButtonItem1.ButtonStyle = DevExpress.XtraBars.BarButtonStyle.DropDown
        Me.BarButtonItem1.Caption = "BarButtonItem1"
        Me.BarButtonItem1.Down = True
        Me.BarButtonItem1.Id = 23
        Me.BarButtonItem1.Name = "BarButtonItem1"
        '
        'BarButtonItem3
        '
        Me.BarButtonItem3.Caption = "BarButtonItem3"
        Me.BarButtonItem3.Id = 24
        Me.BarButtonItem3.Name = "BarButtonItem3"
        '
        'bbtnOldDesk1
        '
        Me.bbtnOldDesk1.Caption = "切换到传统界面"
        Me.bbtnOldDesk1.Id = 28
        Me.bbtnOldDesk1.Name = "bbtnOldDesk1"
        '
        'BarSubItem1
        '
        Me.BarSubItem1.Caption = "测试"
        Me.BarSubItem1.Id = 32
        Me.BarSubItem1.Name = "BarSubItem1"
        '
        'BarButtonItem4
        '
        Me.BarButtonItem4.Caption = "测试"
        Me.BarButtonItem4.Id = 33
        Me.BarButtonItem4.Name = "BarButtonItem4"
        '
        'BarButtonItem5
        '
        Me.BarButtonItem5.Caption = "BarButtonItem5"
        Me.BarButtonItem5.Id = 34
        Me.BarButtonItem5.Name = "BarButtonItem5"
        '
        'BarButtonItem7
        '
        Me.BarButtonItem7.Caption = "－"
        Me.BarButtonItem7.Id = 36
        Me.BarButtonItem7.Name = "BarButtonItem7"
        '
        'BarListItem1
        '
        Me.BarListItem1.Caption = "－"
        Me.BarListItem1.Id = 37
        Me.BarListItem1.Name = "BarListItem1"
        '
        'RepositoryItemLookUpEdit1
        '
        Me.RepositoryItemLookUpEdit1.AutoHeight = False
        Me.RepositoryItemLookUpEdit1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemLookUpEdit1.Name = "RepositoryItemLookUpEdit1"
        '
        'RepositoryItemPictureEdit1
        '
        Me.RepositoryItemPictureEdit1.Name = "RepositoryItemPictureEdit1"
        '
        'tmeWarning
        '
        Me.tmeWarning.Interval = 30000
        '
        'cmuLsvDesktop
        '
        Me.cmuLsvDesktop.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.munOpen, Me.munSetLsv})
        '
        'munOpen
        '
        Me.munOpen.Index = 0
        Me.munOpen.Text = "打开"
        Me.munOpen.Visible = False
        '
        'munSetLsv
        '
        Me.munSetLsv.Index = 1
        Me.munSetLsv.Text = "设置"
        '
        'RichTextBox1
        '
        Me.RichTextBox1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.RichTextBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RichTextBox1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.RichTextBox1.Location = New System.Drawing.Point(0, 0)
        Me.RichTextBox1.MaxLength = 30000
        Me.RichTextBox1.Name = "RichTextBox1"
        Me.RichTextBox1.ReadOnly = True
        Me.RichTextBox1.Size = New System.Drawing.Size(354, 128)
        Me.RichTextBox1.TabIndex = 14
        Me.RichTextBox1.TabStop = False
        Me.RichTextBox1.Text = ""
        '
        'ControlContainer1
        '
        Me.ControlContainer1.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.ControlContainer1.Location = New System.Drawing.Point(3, 25)
        Me.ControlContainer1.Name = "ControlContainer1"
        Me.ControlContainer1.Size = New System.Drawing.Size(312, 400)
        Me.ControlContainer1.TabIndex = 0
        '
        'hcrReport
        '
        Me.hcrReport.Dock = System.Windows.Forms.DockStyle.Right
        Me.hcrReport.Location = New System.Drawing.Point(724, 58)
        Me.hcrReport.Name = "hcrReport"
        Me.hcrReport.Size = New System.Drawing.Size(20, 428)
        '
        'Llbl
        '
        Me.Llbl.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Llbl.AutoSize = True
        Me.Llbl.BackColor = System.Drawing.Color.Transparent
        Me.Llbl.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Llbl.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.Llbl.LinkColor = System.Drawing.Color.Gray
        Me.Llbl.Location = New System.Drawing.Point(594, 29)
        Me.Llbl.Name = "Llbl"
        Me.Llbl.Size = New System.Drawing.Size(187, 18)
        Me.Llbl.TabIndex = 1
        Me.Llbl.TabStop = True
        Me.Llbl.Text = "http://www.tallazo.com.cn"
        Me.Llbl.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Llbl.VisitedLinkColor = System.Drawing.Color.DimGray
        '
        'lblTitle
        '
        Me.lblTitle.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTitle.AutoSize = True
        Me.lblTitle.BackColor = System.Drawing.Color.Transparent
        Me.lblTitle.Font = New System.Drawing.Font("宋体", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblTitle.ForeColor = System.Drawing.Color.Gray
        Me.lblTitle.Location = New System.Drawing.Point(594, 3)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(179, 20)
        Me.lblTitle.TabIndex = 0
        Me.lblTitle.Text = "启网分销连锁.NET"
        Me.lblTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlLinkLabel
        '
        Me.pnlLinkLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlLinkLabel.BackgroundImage = My.Resources.title
        Me.pnlLinkLabel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.pnlLinkLabel.Controls.Add(Me.Panel1)
        Me.pnlLinkLabel.Controls.Add(Me.lblEdition)
        Me.pnlLinkLabel.Controls.Add(Me.Llbl)
        Me.pnlLinkLabel.Controls.Add(Me.lblTitle)
        Me.pnlLinkLabel.Font = New System.Drawing.Font("宋体", 10.0!)
        Me.pnlLinkLabel.Location = New System.Drawing.Point(-1, 21)
        Me.pnlLinkLabel.Name = "pnlLinkLabel"
        Me.pnlLinkLabel.Size = New System.Drawing.Size(818, 51)
        Me.pnlLinkLabel.TabIndex = 26
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Transparent
        Me.Panel1.BackgroundImage = My.Resources.tallazo
        Me.Panel1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.Panel1.Location = New System.Drawing.Point(76, 7)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(118, 44)
        Me.Panel1.TabIndex = 3
        '
        'lblEdition
        '
        Me.lblEdition.AutoSize = True
        Me.lblEdition.BackColor = System.Drawing.Color.Transparent
        Me.lblEdition.Font = New System.Drawing.Font("宋体", 18.0!)
        Me.lblEdition.ForeColor = System.Drawing.Color.Red
        Me.lblEdition.Location = New System.Drawing.Point(200, 20)
        Me.lblEdition.Name = "lblEdition"
        Me.lblEdition.Size = New System.Drawing.Size(82, 24)
        Me.lblEdition.TabIndex = 2
        Me.lblEdition.Text = "试用版"
        Me.lblEdition.Visible = False
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.Text = "NotifyIcon1"
        Me.NotifyIcon1.Visible = True
        '
        'bgwBackUp
        '
        Me.bgwBackUp.WorkerReportsProgress = True
        Me.bgwBackUp.WorkerSupportsCancellation = True
        '
        'bwSendMes
        '
        Me.bwSendMes.WorkerReportsProgress = True
        Me.bwSendMes.WorkerSupportsCancellation = True
        '
        'MDIForm3
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ClientSize = New System.Drawing.Size(810, 615)
        Me.Controls.Add(Me.pnlLinkLabel)
        Me.Controls.Add(Me.pctInfoAndReport)
        Me.Controls.Add(Me.dopFunction)
        Me.Controls.Add(Me.hideContainerRight)
        Me.Controls.Add(Me.barDockControlLeft)
        Me.Controls.Add(Me.barDockControlRight)
        Me.Controls.Add(Me.barDockControlBottom)
        Me.Controls.Add(Me.barDockControlTop)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.DisableTheme = True
        Me.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsMdiContainer = True
        Me.Name = "MDIForm3"
        Me.Text = "启网软件"
        CType(Me.xtmmMDIForm, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.badcStyle, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.domReportAndInfo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.hideContainerRight.ResumeLayout(False)
        Me.dopMsg.ResumeLayout(False)
        Me.ControlContainer2.ResumeLayout(False)
        CType(Me.nbctrlMsg, System.ComponentModel.ISupportInitialize).EndInit()
        Me.nbctrlMsg.ResumeLayout(False)
        Me.nbgctrlMsg.ResumeLayout(False)
        Me.pnl0Basic.ResumeLayout(False)
        Me.pnl1Fill.ResumeLayout(False)
        Me.pnlReceiveText.ResumeLayout(False)
        Me.pnlMsg.ResumeLayout(False)
        Me.pnlSendText.ResumeLayout(False)
        Me.pnl1ToolBottom.ResumeLayout(False)
        Me.pnlSele.ResumeLayout(False)
        Me.pnlSele.PerformLayout()
        Me.dopWarning.ResumeLayout(False)
        Me.ControlContainer4.ResumeLayout(False)
        CType(Me.NavBarControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.NavBarControl1.ResumeLayout(False)
        Me.NavBarGroupControlContainer2.ResumeLayout(False)
        Me.pnlWarning.ResumeLayout(False)
        Me.dopFunction.ResumeLayout(False)
        Me.DockPanel1_Container.ResumeLayout(False)
        Me.pctInfoAndReport.ResumeLayout(False)
        Me.dopInfo.ResumeLayout(False)
        Me.ControlContainer3.ResumeLayout(False)
        Me.Panel7.ResumeLayout(False)
        Me.Panel6.ResumeLayout(False)
        Me.dopReport.ResumeLayout(False)
        Me.DockPanel2_Container.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        CType(Me.bmaMDITitle, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemLookUpEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemPictureEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlLinkLabel.ResumeLayout(False)
        Me.pnlLinkLabel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
