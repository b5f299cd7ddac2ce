Partial Class MDIForm4
    Inherits SystemShare.ImeForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the VB.NET IDE.  Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MDIForm4))
        Me.xtmmMDIForm = New DevExpress.XtraTabbedMdi.XtraTabbedMdiManager(Me.components)
        Me.badcStyle = New DevExpress.XtraBars.BarAndDockingController(Me.components)
        Me.domReportAndInfo = New DevExpress.XtraBars.Docking.DockManager(Me.components)
        Me.hideContainerRight = New DevExpress.XtraBars.Docking.AutoHideContainer
        Me.dopMsg = New DevExpress.XtraBars.Docking.DockPanel
        Me.ControlContainer2 = New DevExpress.XtraBars.Docking.ControlContainer
        Me.nbctrlMsg = New DevExpress.XtraNavBar.NavBarControl
        Me.nbgMsg = New DevExpress.XtraNavBar.NavBarGroup
        Me.nbgctrlMsg = New DevExpress.XtraNavBar.NavBarGroupControlContainer
        Me.pnl0Basic = New System.Windows.Forms.Panel
        Me.pnl1ToolBottom = New System.Windows.Forms.Panel
        Me.btnQuery = New System.Windows.Forms.Button
        Me.pnlSele = New System.Windows.Forms.Panel
        Me.cmbJUserID = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnPSend = New System.Windows.Forms.Button
        Me.pnl1Fill = New System.Windows.Forms.Panel
        Me.pnlReceiveText = New System.Windows.Forms.Panel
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
        Me.Splitter2 = New System.Windows.Forms.Splitter
        Me.pnlSendText = New System.Windows.Forms.Panel
        Me.rtxInput = New System.Windows.Forms.RichTextBox
        Me.nbgSet = New DevExpress.XtraNavBar.NavBarGroup
        Me.nbiBirthday = New DevExpress.XtraNavBar.NavBarItem
        Me.nbiSet = New DevExpress.XtraNavBar.NavBarItem
        Me.NavBarItem1 = New DevExpress.XtraNavBar.NavBarItem
        Me.imlLsvRportAndInfo = New System.Windows.Forms.ImageList(Me.components)
        Me.dopfunction = New DevExpress.XtraBars.Docking.DockPanel
        Me.DockPanel1_Container = New DevExpress.XtraBars.Docking.ControlContainer
        Me.NavBarControl1 = New DevExpress.XtraNavBar.NavBarControl
        Me.NavBarGroup2 = New DevExpress.XtraNavBar.NavBarGroup
        Me.nbiMember = New DevExpress.XtraNavBar.NavBarItem
        Me.nbiMemberConsume = New DevExpress.XtraNavBar.NavBarItem
        Me.nbiShop = New DevExpress.XtraNavBar.NavBarItem
        Me.nbiStore = New DevExpress.XtraNavBar.NavBarItem
        Me.nbiReport1 = New DevExpress.XtraNavBar.NavBarItem
        Me.nbiReport2 = New DevExpress.XtraNavBar.NavBarItem
        Me.nbiReport3 = New DevExpress.XtraNavBar.NavBarItem
        Me.nbiInfo = New DevExpress.XtraNavBar.NavBarItem
        Me.nbiSystemInfo = New DevExpress.XtraNavBar.NavBarItem
        Me.imlFunction = New System.Windows.Forms.ImageList(Me.components)
        Me.panelContainer1 = New DevExpress.XtraBars.Docking.DockPanel
        Me.dopBill = New DevExpress.XtraBars.Docking.DockPanel
        Me.DockPanel2_Container = New DevExpress.XtraBars.Docking.ControlContainer
        Me.Panel5 = New System.Windows.Forms.Panel
        Me.lsvBill = New System.Windows.Forms.ListView
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.dopInfo = New DevExpress.XtraBars.Docking.DockPanel
        Me.ControlContainer3 = New DevExpress.XtraBars.Docking.ControlContainer
        Me.Panel6 = New System.Windows.Forms.Panel
        Me.pnlMsg1 = New System.Windows.Forms.Panel
        Me.ptxMsg = New System.Windows.Forms.PictureBox
        Me.lsvInfo = New System.Windows.Forms.ListView
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.imlLsvDesktop = New System.Windows.Forms.ImageList(Me.components)
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.dlafMDIStype = New DevExpress.LookAndFeel.DefaultLookAndFeel(Me.components)
        Me.bmaMDITitle = New DevExpress.XtraBars.BarManager(Me.components)
        Me.bTitle = New DevExpress.XtraBars.Bar
        Me.bsubFile = New DevExpress.XtraBars.BarSubItem
        Me.bbtnReUser = New DevExpress.XtraBars.BarButtonItem
        Me.bbtnRePwd = New DevExpress.XtraBars.BarButtonItem
        Me.bbtnExit = New DevExpress.XtraBars.BarButtonItem
        Me.bsiWindowForm = New DevExpress.XtraBars.BarSubItem
        Me.bbtnFull = New DevExpress.XtraBars.BarButtonItem
        Me.bbtStartForm = New DevExpress.XtraBars.BarButtonItem
        Me.bsiHelp = New DevExpress.XtraBars.BarSubItem
        Me.bbtHelp = New DevExpress.XtraBars.BarButtonItem
        Me.bbtnAboutTorrelor = New DevExpress.XtraBars.BarButtonItem
        Me.Bar2 = New DevExpress.XtraBars.Bar
        Me.Bar3 = New DevExpress.XtraBars.Bar
        Me.bStatus = New DevExpress.XtraBars.Bar
        Me.btiStatus = New DevExpress.XtraBars.BarStaticItem
        Me.btiAccID = New DevExpress.XtraBars.BarStaticItem
        Me.btiTime = New DevExpress.XtraBars.BarStaticItem
        Me.btiDept = New DevExpress.XtraBars.BarStaticItem
        Me.btiUserName = New DevExpress.XtraBars.BarStaticItem
        Me.barDockControlTop = New DevExpress.XtraBars.BarDockControl
        Me.barDockControlBottom = New DevExpress.XtraBars.BarDockControl
        Me.barDockControlLeft = New DevExpress.XtraBars.BarDockControl
        Me.barDockControlRight = New DevExpress.XtraBars.BarDockControl
        Me.BarButtonItem2 = New DevExpress.XtraBars.BarButtonItem
        Me.BarMdiChildrenListItem1 = New DevExpress.XtraBars.BarMdiChildrenListItem
        Me.BarButtonItem1 = New DevExpress.XtraBars.BarButtonItem
        Me.RepositoryItemImageEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemImageEdit
        Me.RepositoryItemPictureEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemPictureEdit
        Me.RepositoryItemImageEdit2 = New DevExpress.XtraEditors.Repository.RepositoryItemImageEdit
        Me.RepositoryItemButtonEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit
        Me.RepositoryItemPictureEdit2 = New DevExpress.XtraEditors.Repository.RepositoryItemPictureEdit
        Me.RepositoryItemImageEdit3 = New DevExpress.XtraEditors.Repository.RepositoryItemImageEdit
        Me.RepositoryItemPictureEdit3 = New DevExpress.XtraEditors.Repository.RepositoryItemPictureEdit
        Me.tmeWarning = New System.Windows.Forms.Timer(Me.components)
        Me.tipShowLsvInfo = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmuLsvDesktop = New System.Windows.Forms.ContextMenu
        Me.munOpen = New System.Windows.Forms.MenuItem
        Me.RichTextBox1 = New System.Windows.Forms.RichTextBox
        Me.ControlContainer1 = New DevExpress.XtraBars.Docking.ControlContainer
        Me.hcrReport = New DevExpress.XtraBars.Docking.AutoHideContainer
        Me.Llbl = New System.Windows.Forms.LinkLabel
        Me.lblTitle = New System.Windows.Forms.Label
        Me.pnlLinkLabel = New System.Windows.Forms.Panel
        Me.lblEdition = New System.Windows.Forms.Label
        Me.NavBarGroup1 = New DevExpress.XtraNavBar.NavBarGroup
        Me.bsSendMsg = New System.ComponentModel.BackgroundWorker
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
        Me.pnl1ToolBottom.SuspendLayout()
        Me.pnlSele.SuspendLayout()
        Me.pnl1Fill.SuspendLayout()
        Me.pnlReceiveText.SuspendLayout()
        Me.pnlMsg.SuspendLayout()
        Me.pnlSendText.SuspendLayout()
        Me.dopfunction.SuspendLayout()
        Me.DockPanel1_Container.SuspendLayout()
        CType(Me.NavBarControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panelContainer1.SuspendLayout()
        Me.dopBill.SuspendLayout()
        Me.DockPanel2_Container.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.dopInfo.SuspendLayout()
        Me.ControlContainer3.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.pnlMsg1.SuspendLayout()
        CType(Me.ptxMsg, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.bmaMDITitle, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemImageEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemPictureEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemImageEdit2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemButtonEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemPictureEdit2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemImageEdit3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemPictureEdit3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlLinkLabel.SuspendLayout()
        Me.SuspendLayout()
        '
        'xtmmMDIForm
        '
        Me.xtmmMDIForm.AppearancePage.Header.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.xtmmMDIForm.AppearancePage.Header.GradientMode = System.Drawing.Drawing2D.LinearGradientMode.BackwardDiagonal
        Me.xtmmMDIForm.AppearancePage.Header.Options.UseForeColor = True
        Me.xtmmMDIForm.BorderStylePage = DevExpress.XtraEditors.Controls.BorderStyles.Simple
        Me.xtmmMDIForm.Controller = Me.badcStyle
        Me.xtmmMDIForm.MdiParent = Me
        Me.xtmmMDIForm.SetNextMdiChildMode = DevExpress.XtraTabbedMdi.SetNextMdiChildMode.Windows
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
        Me.badcStyle.LookAndFeel.SkinName = "The Asphalt World"
        Me.badcStyle.PropertiesBar.AllowLinkLighting = False
        '
        'domReportAndInfo
        '
        Me.domReportAndInfo.AutoHideContainers.AddRange(New DevExpress.XtraBars.Docking.AutoHideContainer() {Me.hideContainerRight})
        Me.domReportAndInfo.Controller = Me.badcStyle
        Me.domReportAndInfo.Form = Me
        Me.domReportAndInfo.RootPanels.AddRange(New DevExpress.XtraBars.Docking.DockPanel() {Me.dopfunction, Me.panelContainer1})
        Me.domReportAndInfo.TopZIndexControls.AddRange(New String() {"DevExpress.XtraBars.BarDockControl", "System.Windows.Forms.StatusBar"})
        '
        'hideContainerRight
        '
        Me.hideContainerRight.Controls.Add(Me.dopMsg)
        Me.hideContainerRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.hideContainerRight.Location = New System.Drawing.Point(734, 75)
        Me.hideContainerRight.Name = "hideContainerRight"
        Me.hideContainerRight.Size = New System.Drawing.Size(20, 634)
        '
        'dopMsg
        '
        Me.dopMsg.Appearance.Font = New System.Drawing.Font("Tahoma", 10.0!)
        Me.dopMsg.Appearance.Options.UseFont = True
        Me.dopMsg.Controls.Add(Me.ControlContainer2)
        Me.dopMsg.Dock = DevExpress.XtraBars.Docking.DockingStyle.Right
        Me.dopMsg.ID = New System.Guid("df7b6dc4-7fa5-4f53-bd99-b29dee6f43e4")
        Me.dopMsg.Location = New System.Drawing.Point(0, 0)
        Me.dopMsg.Name = "dopMsg"
        Me.dopMsg.Options.AllowFloating = False
        Me.dopMsg.Options.ShowCloseButton = False
        Me.dopMsg.SavedDock = DevExpress.XtraBars.Docking.DockingStyle.Right
        Me.dopMsg.SavedIndex = 0
        Me.dopMsg.Size = New System.Drawing.Size(290, 648)
        Me.dopMsg.Text = "信息管理"
        Me.dopMsg.Visibility = DevExpress.XtraBars.Docking.DockVisibility.AutoHide
        '
        'ControlContainer2
        '
        Me.ControlContainer2.Controls.Add(Me.nbctrlMsg)
        Me.ControlContainer2.Location = New System.Drawing.Point(3, 25)
        Me.ControlContainer2.Name = "ControlContainer2"
        Me.ControlContainer2.Size = New System.Drawing.Size(284, 620)
        Me.ControlContainer2.TabIndex = 0
        '
        'nbctrlMsg
        '
        Me.nbctrlMsg.ActiveGroup = Me.nbgMsg
        Me.nbctrlMsg.Appearance.GroupBackground.BackColor = System.Drawing.Color.WhiteSmoke
        Me.nbctrlMsg.Appearance.GroupBackground.BackColor2 = System.Drawing.Color.White
        Me.nbctrlMsg.Appearance.GroupBackground.Options.UseBackColor = True
        Me.nbctrlMsg.Appearance.GroupHeader.BackColor = System.Drawing.Color.White
        Me.nbctrlMsg.Appearance.GroupHeader.Options.UseBackColor = True
        Me.nbctrlMsg.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Simple
        Me.nbctrlMsg.ContentButtonHint = Nothing
        Me.nbctrlMsg.Controls.Add(Me.nbgctrlMsg)
        Me.nbctrlMsg.Dock = System.Windows.Forms.DockStyle.Fill
        Me.nbctrlMsg.Font = New System.Drawing.Font("宋体", 10.0!)
        Me.nbctrlMsg.Groups.AddRange(New DevExpress.XtraNavBar.NavBarGroup() {Me.nbgSet, Me.nbgMsg})
        Me.nbctrlMsg.Items.AddRange(New DevExpress.XtraNavBar.NavBarItem() {Me.NavBarItem1, Me.nbiSet, Me.nbiBirthday})
        Me.nbctrlMsg.Location = New System.Drawing.Point(0, 0)
        Me.nbctrlMsg.Name = "nbctrlMsg"
        Me.nbctrlMsg.OptionsNavPane.ExpandedWidth = 227
        Me.nbctrlMsg.Size = New System.Drawing.Size(284, 620)
        Me.nbctrlMsg.SmallImages = Me.imlLsvRportAndInfo
        Me.nbctrlMsg.TabIndex = 0
        Me.nbctrlMsg.View = New DevExpress.XtraNavBar.ViewInfo.SkinExplorerBarViewInfoRegistrator
        '
        'nbgMsg
        '
        Me.nbgMsg.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(232, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.nbgMsg.Appearance.BackColor2 = System.Drawing.Color.White
        Me.nbgMsg.Appearance.ForeColor = System.Drawing.Color.Black
        Me.nbgMsg.Appearance.Options.UseBackColor = True
        Me.nbgMsg.Appearance.Options.UseForeColor = True
        Me.nbgMsg.Caption = "信息栏"
        Me.nbgMsg.ControlContainer = Me.nbgctrlMsg
        Me.nbgMsg.Expanded = True
        Me.nbgMsg.GroupClientHeight = 404
        Me.nbgMsg.GroupStyle = DevExpress.XtraNavBar.NavBarGroupStyle.ControlContainer
        Me.nbgMsg.Name = "nbgMsg"
        '
        'nbgctrlMsg
        '
        Me.nbgctrlMsg.Controls.Add(Me.pnl0Basic)
        Me.nbgctrlMsg.Name = "nbgctrlMsg"
        Me.nbgctrlMsg.Size = New System.Drawing.Size(280, 402)
        Me.nbgctrlMsg.TabIndex = 0
        '
        'pnl0Basic
        '
        Me.pnl0Basic.Controls.Add(Me.pnl1ToolBottom)
        Me.pnl0Basic.Controls.Add(Me.pnl1Fill)
        Me.pnl0Basic.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnl0Basic.Location = New System.Drawing.Point(0, 0)
        Me.pnl0Basic.Name = "pnl0Basic"
        Me.pnl0Basic.Size = New System.Drawing.Size(280, 402)
        Me.pnl0Basic.TabIndex = 2
        '
        'pnl1ToolBottom
        '
        Me.pnl1ToolBottom.BackColor = System.Drawing.SystemColors.Control
        Me.pnl1ToolBottom.Controls.Add(Me.btnQuery)
        Me.pnl1ToolBottom.Controls.Add(Me.pnlSele)
        Me.pnl1ToolBottom.Controls.Add(Me.btnPSend)
        Me.pnl1ToolBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnl1ToolBottom.Location = New System.Drawing.Point(0, 362)
        Me.pnl1ToolBottom.Name = "pnl1ToolBottom"
        Me.pnl1ToolBottom.Size = New System.Drawing.Size(280, 40)
        Me.pnl1ToolBottom.TabIndex = 11
        '
        'btnQuery
        '
        Me.btnQuery.Anchor = CType(((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right) _
                    Or System.Windows.Forms.AnchorStyles.Top) _
                    Or System.Windows.Forms.AnchorStyles.Bottom, System.Windows.Forms.AnchorStyles)
        Me.btnQuery.BackColor = System.Drawing.SystemColors.Control
        Me.btnQuery.Font = New System.Drawing.Font("宋体", 10.0!)
        Me.btnQuery.ForeColor = System.Drawing.Color.Black
        Me.btnQuery.Location = New System.Drawing.Point(227, 7)
        Me.btnQuery.Name = "btnQuery"
        Me.btnQuery.Size = New System.Drawing.Size(50, 23)
        Me.btnQuery.TabIndex = 7
        Me.btnQuery.TabStop = False
        Me.btnQuery.Text = "查询"
        Me.btnQuery.UseVisualStyleBackColor = False
        '
        'pnlSele
        '
        Me.pnlSele.AllowDrop = True
        Me.pnlSele.Controls.Add(Me.cmbJUserID)
        Me.pnlSele.Controls.Add(Me.Label1)
        Me.pnlSele.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlSele.Location = New System.Drawing.Point(0, 0)
        Me.pnlSele.Name = "pnlSele"
        Me.pnlSele.Size = New System.Drawing.Size(160, 40)
        Me.pnlSele.TabIndex = 6
        '
        'cmbJUserID
        '
        Me.cmbJUserID.BackColor = System.Drawing.SystemColors.Control
        Me.cmbJUserID.Location = New System.Drawing.Point(66, 8)
        Me.cmbJUserID.Name = "cmbJUserID"
        Me.cmbJUserID.Size = New System.Drawing.Size(88, 21)
        Me.cmbJUserID.TabIndex = 3
        Me.cmbJUserID.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(4, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(63, 14)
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
        Me.btnPSend.Location = New System.Drawing.Point(160, 7)
        Me.btnPSend.Name = "btnPSend"
        Me.btnPSend.Size = New System.Drawing.Size(61, 23)
        Me.btnPSend.TabIndex = 5
        Me.btnPSend.TabStop = False
        Me.btnPSend.Text = "  发送"
        Me.btnPSend.UseVisualStyleBackColor = False
        '
        'pnl1Fill
        '
        Me.pnl1Fill.Controls.Add(Me.pnlReceiveText)
        Me.pnl1Fill.Controls.Add(Me.Splitter2)
        Me.pnl1Fill.Controls.Add(Me.pnlSendText)
        Me.pnl1Fill.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnl1Fill.Location = New System.Drawing.Point(0, 0)
        Me.pnl1Fill.Name = "pnl1Fill"
        Me.pnl1Fill.Size = New System.Drawing.Size(280, 402)
        Me.pnl1Fill.TabIndex = 13
        '
        'pnlReceiveText
        '
        Me.pnlReceiveText.Controls.Add(Me.pnlMsg)
        Me.pnlReceiveText.Controls.Add(Me.rtxDisplay)
        Me.pnlReceiveText.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlReceiveText.Location = New System.Drawing.Point(0, 0)
        Me.pnlReceiveText.Name = "pnlReceiveText"
        Me.pnlReceiveText.Size = New System.Drawing.Size(280, 256)
        Me.pnlReceiveText.TabIndex = 15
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
        Me.pnlMsg.Size = New System.Drawing.Size(280, 256)
        Me.pnlMsg.TabIndex = 22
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
        Me.rtxDisplay.Size = New System.Drawing.Size(280, 256)
        Me.rtxDisplay.TabIndex = 14
        Me.rtxDisplay.TabStop = False
        Me.rtxDisplay.Text = ""
        '
        'Splitter2
        '
        Me.Splitter2.BackColor = System.Drawing.SystemColors.Control
        Me.Splitter2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Splitter2.Location = New System.Drawing.Point(0, 256)
        Me.Splitter2.Name = "Splitter2"
        Me.Splitter2.Size = New System.Drawing.Size(280, 2)
        Me.Splitter2.TabIndex = 8
        Me.Splitter2.TabStop = False
        '
        'pnlSendText
        '
        Me.pnlSendText.Controls.Add(Me.rtxInput)
        Me.pnlSendText.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlSendText.Location = New System.Drawing.Point(0, 258)
        Me.pnlSendText.Name = "pnlSendText"
        Me.pnlSendText.Size = New System.Drawing.Size(280, 144)
        Me.pnlSendText.TabIndex = 16
        '
        'rtxInput
        '
        Me.rtxInput.BackColor = System.Drawing.Color.WhiteSmoke
        Me.rtxInput.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtxInput.Location = New System.Drawing.Point(0, 0)
        Me.rtxInput.MaxLength = 400
        Me.rtxInput.Name = "rtxInput"
        Me.rtxInput.Size = New System.Drawing.Size(280, 144)
        Me.rtxInput.TabIndex = 12
        Me.rtxInput.Text = ""
        '
        'nbgSet
        '
        Me.nbgSet.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(232, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.nbgSet.Appearance.BackColor2 = System.Drawing.Color.White
        Me.nbgSet.Appearance.Options.UseBackColor = True
        Me.nbgSet.Caption = "提醒栏"
        Me.nbgSet.ItemLinks.AddRange(New DevExpress.XtraNavBar.NavBarItemLink() {New DevExpress.XtraNavBar.NavBarItemLink(Me.nbiBirthday), New DevExpress.XtraNavBar.NavBarItemLink(Me.nbiSet)})
        Me.nbgSet.Name = "nbgSet"
        '
        'nbiBirthday
        '
        Me.nbiBirthday.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(229, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.nbiBirthday.Appearance.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(229, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.nbiBirthday.Appearance.Font = New System.Drawing.Font("Tahoma", 10.0!)
        Me.nbiBirthday.Appearance.Options.UseBackColor = True
        Me.nbiBirthday.Appearance.Options.UseFont = True
        Me.nbiBirthday.Appearance.Options.UseForeColor = True
        Me.nbiBirthday.AppearanceDisabled.Font = New System.Drawing.Font("Tahoma", 10.0!)
        Me.nbiBirthday.AppearanceDisabled.Options.UseFont = True
        Me.nbiBirthday.AppearanceHotTracked.Font = New System.Drawing.Font("Tahoma", 10.0!)
        Me.nbiBirthday.AppearanceHotTracked.Options.UseFont = True
        Me.nbiBirthday.AppearancePressed.Font = New System.Drawing.Font("Tahoma", 10.0!)
        Me.nbiBirthday.AppearancePressed.Options.UseFont = True
        Me.nbiBirthday.Caption = "会员生日"
        Me.nbiBirthday.Name = "nbiBirthday"
        Me.nbiBirthday.SmallImage = CType(resources.GetObject("nbiBirthday.SmallImage"), System.Drawing.Image)
        Me.nbiBirthday.SmallImageIndex = 1
        Me.nbiBirthday.Tag = "31201"
        '
        'nbiSet
        '
        Me.nbiSet.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(229, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.nbiSet.Appearance.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(229, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.nbiSet.Appearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(229, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.nbiSet.Appearance.Font = New System.Drawing.Font("Tahoma", 10.0!)
        Me.nbiSet.Appearance.Options.UseBackColor = True
        Me.nbiSet.Appearance.Options.UseBorderColor = True
        Me.nbiSet.Appearance.Options.UseFont = True
        Me.nbiSet.Appearance.Options.UseForeColor = True
        Me.nbiSet.AppearanceDisabled.Font = New System.Drawing.Font("Tahoma", 10.0!)
        Me.nbiSet.AppearanceDisabled.Options.UseFont = True
        Me.nbiSet.AppearanceHotTracked.Font = New System.Drawing.Font("Tahoma", 10.0!)
        Me.nbiSet.AppearanceHotTracked.Options.UseFont = True
        Me.nbiSet.AppearancePressed.Font = New System.Drawing.Font("Tahoma", 10.0!)
        Me.nbiSet.AppearancePressed.Options.UseFont = True
        Me.nbiSet.Caption = "预警设置"
        Me.nbiSet.Name = "nbiSet"
        Me.nbiSet.SmallImage = CType(resources.GetObject("nbiSet.SmallImage"), System.Drawing.Image)
        Me.nbiSet.SmallImageIndex = 1
        Me.nbiSet.Tag = "80112"
        '
        'NavBarItem1
        '
        Me.NavBarItem1.Caption = "NavBarItem1"
        Me.NavBarItem1.Name = "NavBarItem1"
        '
        'imlLsvRportAndInfo
        '
        Me.imlLsvRportAndInfo.ImageStream = CType(resources.GetObject("imlLsvRportAndInfo.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlLsvRportAndInfo.TransparentColor = System.Drawing.Color.Transparent
        Me.imlLsvRportAndInfo.Images.SetKeyName(0, "")
        '
        'dopfunction
        '
        Me.dopfunction.Appearance.Font = New System.Drawing.Font("Tahoma", 10.0!)
        Me.dopfunction.Appearance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.dopfunction.Appearance.Options.UseFont = True
        Me.dopfunction.Appearance.Options.UseForeColor = True
        Me.dopfunction.BackColor = System.Drawing.Color.WhiteSmoke
        Me.dopfunction.Controls.Add(Me.DockPanel1_Container)
        Me.dopfunction.Cursor = System.Windows.Forms.Cursors.Default
        Me.dopfunction.Dock = DevExpress.XtraBars.Docking.DockingStyle.Left
        Me.dopfunction.Font = New System.Drawing.Font("宋体", 10.0!)
        Me.dopfunction.ID = New System.Guid("1097f005-f7aa-43e4-bc2a-03aa97d398ea")
        Me.dopfunction.Location = New System.Drawing.Point(0, 75)
        Me.dopfunction.Name = "dopfunction"
        Me.dopfunction.Options.AllowFloating = False
        Me.dopfunction.Options.ShowCloseButton = False
        Me.dopfunction.Size = New System.Drawing.Size(171, 634)
        Me.dopfunction.Text = "功能管理"
        Me.tipShowLsvInfo.SetToolTip(Me.dopfunction, "全部闭合")
        '
        'DockPanel1_Container
        '
        Me.DockPanel1_Container.Controls.Add(Me.NavBarControl1)
        Me.DockPanel1_Container.Location = New System.Drawing.Point(3, 25)
        Me.DockPanel1_Container.Name = "DockPanel1_Container"
        Me.DockPanel1_Container.Size = New System.Drawing.Size(165, 606)
        Me.DockPanel1_Container.TabIndex = 0
        '
        'NavBarControl1
        '
        Me.NavBarControl1.ActiveGroup = Me.NavBarGroup2
        Me.NavBarControl1.Appearance.Background.BackColor = System.Drawing.Color.FromArgb(CType(CType(239, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.NavBarControl1.Appearance.Background.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(239, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.NavBarControl1.Appearance.Background.BorderColor = System.Drawing.Color.FromArgb(CType(CType(239, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.NavBarControl1.Appearance.Background.ForeColor = System.Drawing.Color.FromArgb(CType(CType(239, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.NavBarControl1.Appearance.Background.Options.UseBackColor = True
        Me.NavBarControl1.Appearance.Background.Options.UseBorderColor = True
        Me.NavBarControl1.Appearance.Background.Options.UseForeColor = True
        Me.NavBarControl1.Appearance.GroupBackground.BackColor = System.Drawing.Color.WhiteSmoke
        Me.NavBarControl1.Appearance.GroupBackground.BackColor2 = System.Drawing.Color.White
        Me.NavBarControl1.Appearance.GroupBackground.BorderColor = System.Drawing.Color.Transparent
        Me.NavBarControl1.Appearance.GroupBackground.Options.UseBackColor = True
        Me.NavBarControl1.Appearance.GroupBackground.Options.UseBorderColor = True
        Me.NavBarControl1.Appearance.GroupHeader.BackColor = System.Drawing.Color.FromArgb(CType(CType(214, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(237, Byte), Integer))
        Me.NavBarControl1.Appearance.GroupHeader.BackColor2 = System.Drawing.Color.Silver
        Me.NavBarControl1.Appearance.GroupHeader.BorderColor = System.Drawing.Color.FromArgb(CType(CType(239, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.NavBarControl1.Appearance.GroupHeader.Options.UseBackColor = True
        Me.NavBarControl1.Appearance.GroupHeader.Options.UseBorderColor = True
        Me.NavBarControl1.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.NavBarControl1.ContentButtonHint = Nothing
        Me.NavBarControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.NavBarControl1.Font = New System.Drawing.Font("宋体", 10.0!)
        Me.NavBarControl1.ForeColor = System.Drawing.Color.White
        Me.NavBarControl1.Groups.AddRange(New DevExpress.XtraNavBar.NavBarGroup() {Me.NavBarGroup2})
        Me.NavBarControl1.Items.AddRange(New DevExpress.XtraNavBar.NavBarItem() {Me.nbiStore, Me.nbiShop, Me.nbiMember, Me.nbiReport1, Me.nbiInfo, Me.nbiSystemInfo, Me.nbiReport2, Me.nbiReport3, Me.nbiMemberConsume})
        Me.NavBarControl1.Location = New System.Drawing.Point(0, 0)
        Me.NavBarControl1.Name = "NavBarControl1"
        Me.NavBarControl1.OptionsNavPane.ExpandedWidth = 195
        Me.NavBarControl1.Size = New System.Drawing.Size(165, 606)
        Me.NavBarControl1.SmallImages = Me.imlFunction
        Me.NavBarControl1.TabIndex = 0
        Me.NavBarControl1.Text = "NavBarControl1"
        Me.NavBarControl1.View = New DevExpress.XtraNavBar.ViewInfo.VSToolBoxViewInfoRegistrator
        '
        'NavBarGroup2
        '
        Me.NavBarGroup2.Appearance.Font = New System.Drawing.Font("Tahoma", 1.0!)
        Me.NavBarGroup2.Appearance.Options.UseFont = True
        Me.NavBarGroup2.Caption = ""
        Me.NavBarGroup2.Expanded = True
        Me.NavBarGroup2.ItemLinks.AddRange(New DevExpress.XtraNavBar.NavBarItemLink() {New DevExpress.XtraNavBar.NavBarItemLink(Me.nbiMember), New DevExpress.XtraNavBar.NavBarItemLink(Me.nbiMemberConsume), New DevExpress.XtraNavBar.NavBarItemLink(Me.nbiShop), New DevExpress.XtraNavBar.NavBarItemLink(Me.nbiStore), New DevExpress.XtraNavBar.NavBarItemLink(Me.nbiReport1), New DevExpress.XtraNavBar.NavBarItemLink(Me.nbiReport2), New DevExpress.XtraNavBar.NavBarItemLink(Me.nbiReport3), New DevExpress.XtraNavBar.NavBarItemLink(Me.nbiInfo), New DevExpress.XtraNavBar.NavBarItemLink(Me.nbiSystemInfo)})
        Me.NavBarGroup2.Name = "NavBarGroup2"
        '
        'nbiMember
        '
        Me.nbiMember.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(229, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.nbiMember.Appearance.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(229, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.nbiMember.Appearance.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Bold)
        Me.nbiMember.Appearance.ForeColor = System.Drawing.Color.DimGray
        Me.nbiMember.Appearance.Options.UseBackColor = True
        Me.nbiMember.Appearance.Options.UseFont = True
        Me.nbiMember.Appearance.Options.UseForeColor = True
        Me.nbiMember.Caption = "会员卡管理"
        Me.nbiMember.Name = "nbiMember"
        Me.nbiMember.SmallImageIndex = 2
        Me.nbiMember.Tag = "85017"
        '
        'nbiMemberConsume
        '
        Me.nbiMemberConsume.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(229, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.nbiMemberConsume.Appearance.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(229, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.nbiMemberConsume.Appearance.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Bold)
        Me.nbiMemberConsume.Appearance.ForeColor = System.Drawing.Color.DimGray
        Me.nbiMemberConsume.Appearance.Options.UseBackColor = True
        Me.nbiMemberConsume.Appearance.Options.UseFont = True
        Me.nbiMemberConsume.Appearance.Options.UseForeColor = True
        Me.nbiMemberConsume.Caption = "会员消费"
        Me.nbiMemberConsume.Name = "nbiMemberConsume"
        Me.nbiMemberConsume.SmallImageIndex = 6
        Me.nbiMemberConsume.Tag = "85018"
        '
        'nbiShop
        '
        Me.nbiShop.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(229, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.nbiShop.Appearance.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(229, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.nbiShop.Appearance.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Bold)
        Me.nbiShop.Appearance.ForeColor = System.Drawing.Color.DimGray
        Me.nbiShop.Appearance.Options.UseBackColor = True
        Me.nbiShop.Appearance.Options.UseFont = True
        Me.nbiShop.Appearance.Options.UseForeColor = True
        Me.nbiShop.Caption = "零售管理"
        Me.nbiShop.Name = "nbiShop"
        Me.nbiShop.SmallImageIndex = 1
        Me.nbiShop.Tag = "85012"
        Me.nbiShop.Visible = False
        '
        'nbiStore
        '
        Me.nbiStore.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(229, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.nbiStore.Appearance.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(229, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.nbiStore.Appearance.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Bold)
        Me.nbiStore.Appearance.ForeColor = System.Drawing.Color.DimGray
        Me.nbiStore.Appearance.Options.UseBackColor = True
        Me.nbiStore.Appearance.Options.UseFont = True
        Me.nbiStore.Appearance.Options.UseForeColor = True
        Me.nbiStore.Caption = "库存管理"
        Me.nbiStore.LargeImageIndex = 0
        Me.nbiStore.Name = "nbiStore"
        Me.nbiStore.SmallImageIndex = 0
        Me.nbiStore.Tag = "85007"
        Me.nbiStore.Visible = False
        '
        'nbiReport1
        '
        Me.nbiReport1.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(229, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.nbiReport1.Appearance.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(229, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.nbiReport1.Appearance.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Bold)
        Me.nbiReport1.Appearance.ForeColor = System.Drawing.Color.DimGray
        Me.nbiReport1.Appearance.Options.UseBackColor = True
        Me.nbiReport1.Appearance.Options.UseFont = True
        Me.nbiReport1.Appearance.Options.UseForeColor = True
        Me.nbiReport1.Caption = "进销存报表"
        Me.nbiReport1.Name = "nbiReport1"
        Me.nbiReport1.SmallImageIndex = 3
        Me.nbiReport1.Tag = "85050"
        Me.nbiReport1.Visible = False
        '
        'nbiReport2
        '
        Me.nbiReport2.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(229, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.nbiReport2.Appearance.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(229, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.nbiReport2.Appearance.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.nbiReport2.Appearance.ForeColor = System.Drawing.Color.DimGray
        Me.nbiReport2.Appearance.Options.UseBackColor = True
        Me.nbiReport2.Appearance.Options.UseFont = True
        Me.nbiReport2.Appearance.Options.UseForeColor = True
        Me.nbiReport2.Caption = "零售报表"
        Me.nbiReport2.Name = "nbiReport2"
        Me.nbiReport2.SmallImageIndex = 3
        Me.nbiReport2.Tag = "85060"
        Me.nbiReport2.Visible = False
        '
        'nbiReport3
        '
        Me.nbiReport3.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(229, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.nbiReport3.Appearance.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(229, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.nbiReport3.Appearance.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Bold)
        Me.nbiReport3.Appearance.ForeColor = System.Drawing.Color.DimGray
        Me.nbiReport3.Appearance.Options.UseBackColor = True
        Me.nbiReport3.Appearance.Options.UseFont = True
        Me.nbiReport3.Appearance.Options.UseForeColor = True
        Me.nbiReport3.Caption = "报表输出"
        Me.nbiReport3.Name = "nbiReport3"
        Me.nbiReport3.SmallImageIndex = 3
        Me.nbiReport3.Tag = "85070"
        '
        'nbiInfo
        '
        Me.nbiInfo.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(229, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.nbiInfo.Appearance.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(229, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.nbiInfo.Appearance.BorderColor = System.Drawing.Color.White
        Me.nbiInfo.Appearance.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Bold)
        Me.nbiInfo.Appearance.ForeColor = System.Drawing.Color.DimGray
        Me.nbiInfo.Appearance.Options.UseBackColor = True
        Me.nbiInfo.Appearance.Options.UseBorderColor = True
        Me.nbiInfo.Appearance.Options.UseFont = True
        Me.nbiInfo.Appearance.Options.UseForeColor = True
        Me.nbiInfo.Caption = "资料设置"
        Me.nbiInfo.Name = "nbiInfo"
        Me.nbiInfo.SmallImageIndex = 4
        Me.nbiInfo.Tag = "85032"
        '
        'nbiSystemInfo
        '
        Me.nbiSystemInfo.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(229, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.nbiSystemInfo.Appearance.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(229, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.nbiSystemInfo.Appearance.Font = New System.Drawing.Font("黑体", 12.0!, System.Drawing.FontStyle.Bold)
        Me.nbiSystemInfo.Appearance.ForeColor = System.Drawing.Color.DimGray
        Me.nbiSystemInfo.Appearance.Options.UseBackColor = True
        Me.nbiSystemInfo.Appearance.Options.UseFont = True
        Me.nbiSystemInfo.Appearance.Options.UseForeColor = True
        Me.nbiSystemInfo.CanDrag = False
        Me.nbiSystemInfo.Caption = "系统管理"
        Me.nbiSystemInfo.Name = "nbiSystemInfo"
        Me.nbiSystemInfo.SmallImageIndex = 5
        Me.nbiSystemInfo.Tag = "85041"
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
        'panelContainer1
        '
        Me.panelContainer1.ActiveChild = Me.dopBill
        Me.panelContainer1.Controls.Add(Me.dopInfo)
        Me.panelContainer1.Controls.Add(Me.dopBill)
        Me.panelContainer1.Dock = DevExpress.XtraBars.Docking.DockingStyle.Bottom
        Me.panelContainer1.FloatVertical = True
        Me.panelContainer1.ID = New System.Guid("dd27e6d7-d4d6-4ea2-afb7-eab51b9e884d")
        Me.panelContainer1.ImageIndex = 0
        Me.panelContainer1.Location = New System.Drawing.Point(171, 503)
        Me.panelContainer1.Name = "panelContainer1"
        Me.panelContainer1.Options.AllowDockFill = False
        Me.panelContainer1.Options.AllowDockLeft = False
        Me.panelContainer1.Options.AllowDockRight = False
        Me.panelContainer1.Options.AllowDockTop = False
        Me.panelContainer1.Options.AllowFloating = False
        Me.panelContainer1.Options.FloatOnDblClick = False
        Me.panelContainer1.Options.ShowCloseButton = False
        Me.panelContainer1.Size = New System.Drawing.Size(563, 206)
        Me.panelContainer1.Tabbed = True
        Me.panelContainer1.Text = "panelContainer1"
        '
        'dopBill
        '
        Me.dopBill.BackColor = System.Drawing.Color.WhiteSmoke
        Me.dopBill.Controls.Add(Me.DockPanel2_Container)
        Me.dopBill.Cursor = System.Windows.Forms.Cursors.Default
        Me.dopBill.Dock = DevExpress.XtraBars.Docking.DockingStyle.Fill
        Me.dopBill.FloatVertical = True
        Me.dopBill.ID = New System.Guid("08032260-aacb-430e-a8a1-ec3a65327248")
        Me.dopBill.ImageIndex = 0
        Me.dopBill.Location = New System.Drawing.Point(3, 25)
        Me.dopBill.Name = "dopBill"
        Me.dopBill.Options.AllowDockLeft = False
        Me.dopBill.Options.AllowDockRight = False
        Me.dopBill.Options.AllowDockTop = False
        Me.dopBill.Options.AllowFloating = False
        Me.dopBill.Options.ShowCloseButton = False
        Me.dopBill.Options.ShowMaximizeButton = False
        Me.dopBill.Size = New System.Drawing.Size(557, 155)
        Me.dopBill.Text = "  单据查询  "
        '
        'DockPanel2_Container
        '
        Me.DockPanel2_Container.Controls.Add(Me.Panel5)
        Me.DockPanel2_Container.Controls.Add(Me.Panel2)
        Me.DockPanel2_Container.Controls.Add(Me.Panel1)
        Me.DockPanel2_Container.Location = New System.Drawing.Point(0, 0)
        Me.DockPanel2_Container.Name = "DockPanel2_Container"
        Me.DockPanel2_Container.Size = New System.Drawing.Size(557, 155)
        Me.DockPanel2_Container.TabIndex = 0
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.lsvBill)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel5.Location = New System.Drawing.Point(14, 12)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(543, 143)
        Me.Panel5.TabIndex = 3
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
        Me.lsvBill.Location = New System.Drawing.Point(0, 0)
        Me.lsvBill.MultiSelect = False
        Me.lsvBill.Name = "lsvBill"
        Me.lsvBill.Size = New System.Drawing.Size(543, 143)
        Me.lsvBill.SmallImageList = Me.imlLsvRportAndInfo
        Me.lsvBill.TabIndex = 0
        Me.lsvBill.UseCompatibleStateImageBehavior = False
        Me.lsvBill.View = System.Windows.Forms.View.List
        '
        'Panel2
        '
        Me.Panel2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel2.Location = New System.Drawing.Point(0, 12)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(14, 143)
        Me.Panel2.TabIndex = 2
        '
        'Panel1
        '
        Me.Panel1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(557, 12)
        Me.Panel1.TabIndex = 1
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
        Me.dopInfo.Options.AllowDockLeft = False
        Me.dopInfo.Options.AllowDockRight = False
        Me.dopInfo.Options.AllowDockTop = False
        Me.dopInfo.Options.AllowFloating = False
        Me.dopInfo.Options.ShowCloseButton = False
        Me.dopInfo.Options.ShowMaximizeButton = False
        Me.dopInfo.Size = New System.Drawing.Size(557, 155)
        Me.dopInfo.Text = "  资料管理  "
        '
        'ControlContainer3
        '
        Me.ControlContainer3.Controls.Add(Me.Panel6)
        Me.ControlContainer3.Controls.Add(Me.Panel4)
        Me.ControlContainer3.Controls.Add(Me.Panel3)
        Me.ControlContainer3.Location = New System.Drawing.Point(0, 0)
        Me.ControlContainer3.Name = "ControlContainer3"
        Me.ControlContainer3.Size = New System.Drawing.Size(557, 155)
        Me.ControlContainer3.TabIndex = 0
        '
        'Panel6
        '
        Me.Panel6.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Panel6.Controls.Add(Me.pnlMsg1)
        Me.Panel6.Controls.Add(Me.lsvInfo)
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel6.Location = New System.Drawing.Point(14, 12)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(543, 143)
        Me.Panel6.TabIndex = 3
        '
        'pnlMsg1
        '
        Me.pnlMsg1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlMsg1.Controls.Add(Me.ptxMsg)
        Me.pnlMsg1.Location = New System.Drawing.Point(524, 124)
        Me.pnlMsg1.Name = "pnlMsg1"
        Me.pnlMsg1.Size = New System.Drawing.Size(16, 16)
        Me.pnlMsg1.TabIndex = 34
        Me.pnlMsg1.Visible = False
        '
        'ptxMsg
        '
        Me.ptxMsg.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ptxMsg.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ptxMsg.Image = CType(resources.GetObject("ptxMsg.Image"), System.Drawing.Image)
        Me.ptxMsg.Location = New System.Drawing.Point(0, 0)
        Me.ptxMsg.Name = "ptxMsg"
        Me.ptxMsg.Size = New System.Drawing.Size(16, 16)
        Me.ptxMsg.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.ptxMsg.TabIndex = 30
        Me.ptxMsg.TabStop = False
        '
        'lsvInfo
        '
        Me.lsvInfo.Alignment = System.Windows.Forms.ListViewAlignment.Default
        Me.lsvInfo.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lsvInfo.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lsvInfo.Cursor = System.Windows.Forms.Cursors.Default
        Me.lsvInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lsvInfo.LargeImageList = Me.imlLsvRportAndInfo
        Me.lsvInfo.Location = New System.Drawing.Point(0, 0)
        Me.lsvInfo.MultiSelect = False
        Me.lsvInfo.Name = "lsvInfo"
        Me.lsvInfo.Size = New System.Drawing.Size(543, 143)
        Me.lsvInfo.SmallImageList = Me.imlLsvRportAndInfo
        Me.lsvInfo.TabIndex = 0
        Me.lsvInfo.UseCompatibleStateImageBehavior = False
        Me.lsvInfo.View = System.Windows.Forms.View.List
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel4.Location = New System.Drawing.Point(0, 12)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(14, 143)
        Me.Panel4.TabIndex = 2
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(557, 12)
        Me.Panel3.TabIndex = 1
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
        Me.bmaMDITitle.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.btiStatus, Me.btiAccID, Me.btiTime, Me.btiDept, Me.btiUserName, Me.bsubFile, Me.bbtnReUser, Me.bbtnRePwd, Me.bbtnExit, Me.BarButtonItem2, Me.bsiHelp, Me.bbtHelp, Me.bbtnAboutTorrelor, Me.BarMdiChildrenListItem1, Me.bsiWindowForm, Me.bbtnFull, Me.bbtStartForm, Me.BarButtonItem1})
        Me.bmaMDITitle.MainMenu = Me.bTitle
        Me.bmaMDITitle.MaxItemId = 31
        Me.bmaMDITitle.MdiMenuMergeStyle = DevExpress.XtraBars.BarMdiMenuMergeStyle.WhenChildActivated
        Me.bmaMDITitle.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemImageEdit1, Me.RepositoryItemPictureEdit1, Me.RepositoryItemImageEdit2, Me.RepositoryItemButtonEdit1, Me.RepositoryItemPictureEdit2, Me.RepositoryItemImageEdit3, Me.RepositoryItemPictureEdit3})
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
        Me.bsubFile.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.bbtnReUser), New DevExpress.XtraBars.LinkPersistInfo(Me.bbtnRePwd), New DevExpress.XtraBars.LinkPersistInfo(Me.bbtnExit)})
        Me.bsubFile.Name = "bsubFile"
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
        Me.bsiWindowForm.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.bbtnFull), New DevExpress.XtraBars.LinkPersistInfo(Me.bbtStartForm)})
        Me.bsiWindowForm.Name = "bsiWindowForm"
        '
        'bbtnFull
        '
        Me.bbtnFull.Caption = "全屏"
        Me.bbtnFull.Id = 20
        Me.bbtnFull.Name = "bbtnFull"
        '
        'bbtStartForm
        '
        Me.bbtStartForm.Caption = "起始页面"
        Me.bbtStartForm.Id = 21
        Me.bbtStartForm.Name = "bbtStartForm"
        '
        'bsiHelp
        '
        Me.bsiHelp.Caption = " 帮助(&H) "
        Me.bsiHelp.Id = 15
        Me.bsiHelp.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.bbtHelp), New DevExpress.XtraBars.LinkPersistInfo(Me.bbtnAboutTorrelor)})
        Me.bsiHelp.Name = "bsiHelp"
        '
        'bbtHelp
        '
        Me.bbtHelp.Caption = "帮助目录"
        Me.bbtHelp.Id = 16
        Me.bbtHelp.Name = "bbtHelp"
        '
        'bbtnAboutTorrelor
        '
        Me.bbtnAboutTorrelor.Caption = "关于示例"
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
        Me.btiAccID.TextAlignment = System.Drawing.StringAlignment.Near
        Me.btiAccID.Width = 120
        '
        'btiTime
        '
        Me.btiTime.AutoSize = DevExpress.XtraBars.BarStaticItemSize.None
        Me.btiTime.Id = 2
        Me.btiTime.Name = "btiTime"
        Me.btiTime.TextAlignment = System.Drawing.StringAlignment.Near
        Me.btiTime.Width = 120
        '
        'btiDept
        '
        Me.btiDept.AutoSize = DevExpress.XtraBars.BarStaticItemSize.None
        Me.btiDept.Id = 3
        Me.btiDept.Name = "btiDept"
        Me.btiDept.TextAlignment = System.Drawing.StringAlignment.Near
        Me.btiDept.Width = 180
        '
        'btiUserName
        '
        Me.btiUserName.AutoSize = DevExpress.XtraBars.BarStaticItemSize.None
        Me.btiUserName.Id = 4
        Me.btiUserName.Name = "btiUserName"
        Me.btiUserName.TextAlignment = System.Drawing.StringAlignment.Near
        Me.btiUserName.Width = 120
        '
        'barDockControlTop
        '
        Me.barDockControlTop.CausesValidation = False
        Me.barDockControlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.barDockControlTop.Location = New System.Drawing.Point(0, 0)
        Me.barDockControlTop.Manager = Me.bmaMDITitle
        Me.barDockControlTop.Size = New System.Drawing.Size(754, 0)
        '
        'barDockControlBottom
        '
        Me.barDockControlBottom.CausesValidation = False
        Me.barDockControlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.barDockControlBottom.Location = New System.Drawing.Point(0, 732)
        Me.barDockControlBottom.Manager = Me.bmaMDITitle
        Me.barDockControlBottom.Size = New System.Drawing.Size(754, 0)
        '
        'barDockControlLeft
        '
        Me.barDockControlLeft.CausesValidation = False
        Me.barDockControlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.barDockControlLeft.Location = New System.Drawing.Point(0, 0)
        Me.barDockControlLeft.Manager = Me.bmaMDITitle
        Me.barDockControlLeft.Size = New System.Drawing.Size(0, 732)
        '
        'barDockControlRight
        '
        Me.barDockControlRight.CausesValidation = False
        Me.barDockControlRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.barDockControlRight.Location = New System.Drawing.Point(754, 0)
        Me.barDockControlRight.Manager = Me.bmaMDITitle
        Me.barDockControlRight.Size = New System.Drawing.Size(0, 732)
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
        Me.BarMdiChildrenListItem1.ItemShortcut = New DevExpress.XtraBars.BarShortcut((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.A))
        Me.BarMdiChildrenListItem1.Name = "BarMdiChildrenListItem1"
        '
        'BarButtonItem1
        '
        Me.BarButtonItem1.Caption = "BarButtonItem1"
        Me.BarButtonItem1.Id = 30
        Me.BarButtonItem1.Name = "BarButtonItem1"
        '
        'RepositoryItemImageEdit1
        '
        Me.RepositoryItemImageEdit1.AutoHeight = False
        Me.RepositoryItemImageEdit1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemImageEdit1.Name = "RepositoryItemImageEdit1"
        '
        'RepositoryItemPictureEdit1
        '
        Me.RepositoryItemPictureEdit1.Name = "RepositoryItemPictureEdit1"
        '
        'RepositoryItemImageEdit2
        '
        Me.RepositoryItemImageEdit2.AutoHeight = False
        Me.RepositoryItemImageEdit2.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemImageEdit2.Name = "RepositoryItemImageEdit2"
        '
        'RepositoryItemButtonEdit1
        '
        Me.RepositoryItemButtonEdit1.AutoHeight = False
        Me.RepositoryItemButtonEdit1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.RepositoryItemButtonEdit1.Name = "RepositoryItemButtonEdit1"
        '
        'RepositoryItemPictureEdit2
        '
        Me.RepositoryItemPictureEdit2.Name = "RepositoryItemPictureEdit2"
        '
        'RepositoryItemImageEdit3
        '
        Me.RepositoryItemImageEdit3.AutoHeight = False
        Me.RepositoryItemImageEdit3.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Glyph, CType(resources.GetObject("RepositoryItemImageEdit3.Buttons"), System.Drawing.Image), Nothing)})
        Me.RepositoryItemImageEdit3.Name = "RepositoryItemImageEdit3"
        '
        'RepositoryItemPictureEdit3
        '
        Me.RepositoryItemPictureEdit3.LookAndFeel.SkinName = "The Asphalt World"
        Me.RepositoryItemPictureEdit3.Name = "RepositoryItemPictureEdit3"
        Me.RepositoryItemPictureEdit3.PictureStoreMode = DevExpress.XtraEditors.Controls.PictureStoreMode.Image
        Me.RepositoryItemPictureEdit3.ReadOnly = True
        '
        'tmeWarning
        '
        Me.tmeWarning.Interval = 30000
        '
        'cmuLsvDesktop
        '
        Me.cmuLsvDesktop.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.munOpen})
        '
        'munOpen
        '
        Me.munOpen.Index = 0
        Me.munOpen.Text = "打开"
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
        Me.Llbl.BackColor = System.Drawing.Color.Transparent
        Me.Llbl.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Llbl.ForeColor = System.Drawing.Color.DimGray
        Me.Llbl.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.Llbl.LinkColor = System.Drawing.Color.DimGray
        Me.Llbl.Location = New System.Drawing.Point(513, 28)
        Me.Llbl.Name = "Llbl"
        Me.Llbl.Size = New System.Drawing.Size(240, 16)
        Me.Llbl.TabIndex = 1
        Me.Llbl.TabStop = True
        Me.Llbl.Text = "http://www.vendor.example"
        '
        'lblTitle
        '
        Me.lblTitle.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTitle.BackColor = System.Drawing.Color.Transparent
        Me.lblTitle.Font = New System.Drawing.Font("宋体", 14.0!, System.Drawing.FontStyle.Bold)
        Me.lblTitle.ForeColor = System.Drawing.Color.DimGray
        Me.lblTitle.Location = New System.Drawing.Point(515, 3)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(240, 31)
        Me.lblTitle.TabIndex = 0
        Me.lblTitle.Text = "示例连锁会员管理系统"
        Me.lblTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlLinkLabel
        '
        Me.pnlLinkLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right) _
                    Or System.Windows.Forms.AnchorStyles.Top), System.Windows.Forms.AnchorStyles)
        Me.pnlLinkLabel.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.pnlLinkLabel.BackgroundImage = CType(resources.GetObject("pnlLinkLabel.BackgroundImage"), System.Drawing.Image)
        Me.pnlLinkLabel.Controls.Add(Me.lblEdition)
        Me.pnlLinkLabel.Controls.Add(Me.Llbl)
        Me.pnlLinkLabel.Controls.Add(Me.lblTitle)
        Me.pnlLinkLabel.Font = New System.Drawing.Font("宋体", 10.0!)
        Me.pnlLinkLabel.Location = New System.Drawing.Point(-1, 21)
        Me.pnlLinkLabel.Name = "pnlLinkLabel"
        Me.pnlLinkLabel.Size = New System.Drawing.Size(762, 51)
        Me.pnlLinkLabel.TabIndex = 26
        '
        'lblEdition
        '
        Me.lblEdition.AutoSize = True
        Me.lblEdition.BackColor = System.Drawing.Color.Transparent
        Me.lblEdition.Font = New System.Drawing.Font("宋体", 18.0!, System.Drawing.FontStyle.Bold)
        Me.lblEdition.ForeColor = System.Drawing.Color.Red
        Me.lblEdition.Location = New System.Drawing.Point(326, 18)
        Me.lblEdition.Name = "lblEdition"
        Me.lblEdition.Size = New System.Drawing.Size(85, 24)
        Me.lblEdition.TabIndex = 8
        Me.lblEdition.Text = "试用版"
        Me.lblEdition.Visible = False
        '
        'NavBarGroup1
        '
        Me.NavBarGroup1.Caption = ""
        Me.NavBarGroup1.Expanded = True
        Me.NavBarGroup1.Name = "NavBarGroup1"
        '
        'bsSendMsg
        '
        Me.bsSendMsg.WorkerReportsProgress = True
        Me.bsSendMsg.WorkerSupportsCancellation = True
        '
        'MDIForm4
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(754, 732)
        Me.Controls.Add(Me.pnlLinkLabel)
        Me.Controls.Add(Me.panelContainer1)
        Me.Controls.Add(Me.dopfunction)
        Me.Controls.Add(Me.hideContainerRight)
        Me.Controls.Add(Me.barDockControlLeft)
        Me.Controls.Add(Me.barDockControlRight)
        Me.Controls.Add(Me.barDockControlBottom)
        Me.Controls.Add(Me.barDockControlTop)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsMdiContainer = True
        Me.Name = "MDIForm4"
        Me.Text = "示例软件"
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
        Me.pnl1ToolBottom.ResumeLayout(False)
        Me.pnlSele.ResumeLayout(False)
        Me.pnlSele.PerformLayout()
        Me.pnl1Fill.ResumeLayout(False)
        Me.pnlReceiveText.ResumeLayout(False)
        Me.pnlMsg.ResumeLayout(False)
        Me.pnlSendText.ResumeLayout(False)
        Me.dopfunction.ResumeLayout(False)
        Me.DockPanel1_Container.ResumeLayout(False)
        CType(Me.NavBarControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panelContainer1.ResumeLayout(False)
        Me.dopBill.ResumeLayout(False)
        Me.DockPanel2_Container.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.dopInfo.ResumeLayout(False)
        Me.ControlContainer3.ResumeLayout(False)
        Me.Panel6.ResumeLayout(False)
        Me.pnlMsg1.ResumeLayout(False)
        CType(Me.ptxMsg, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.bmaMDITitle, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemImageEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemPictureEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemImageEdit2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemButtonEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemPictureEdit2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemImageEdit3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemPictureEdit3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlLinkLabel.ResumeLayout(False)
        Me.pnlLinkLabel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
