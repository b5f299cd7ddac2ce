Partial Public Class TSReportOutputForm
    Inherits ClientShare.UIBrowseForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TSReportOutputForm))
        Me.pnlTitleAndGrid = New System.Windows.Forms.Panel
        Me.flgDetail = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.pnlReportTitle = New System.Windows.Forms.Panel
        Me.lblSeleDate = New System.Windows.Forms.Label
        Me.pnlItemID = New System.Windows.Forms.Panel
        Me.cmbItemID = New System.Windows.Forms.ComboBox
        Me.lblItemID = New System.Windows.Forms.Label
        Me.pnlReportFormatID = New System.Windows.Forms.Panel
        Me.tlbReportFormatID = New System.Windows.Forms.ToolBar
        Me.tbbFormatID0 = New System.Windows.Forms.ToolBarButton
        Me.tbbFormatID2 = New System.Windows.Forms.ToolBarButton
        Me.tbbFormatID3 = New System.Windows.Forms.ToolBarButton
        Me.pnlJInExID = New System.Windows.Forms.Panel
        Me.cmbJInExID = New System.Windows.Forms.ComboBox
        Me.lblJInExID = New System.Windows.Forms.Label
        Me.pnlJInnerSupClient = New System.Windows.Forms.Panel
        Me.cmbJInnerSupClient = New System.Windows.Forms.ComboBox
        Me.lblJInnerSupClient = New System.Windows.Forms.Label
        Me.lblDescription = New System.Windows.Forms.Label
        Me.pnlSupClientID = New System.Windows.Forms.Panel
        Me.lblSupClientID = New System.Windows.Forms.Label
        Me.cmbSupClientID = New System.Windows.Forms.ComboBox
        Me.lblTeamCommintion = New System.Windows.Forms.Label
        Me.pnlDeptID = New System.Windows.Forms.Panel
        Me.lblDeptID = New System.Windows.Forms.Label
        Me.cmbDeptID = New System.Windows.Forms.ComboBox
        Me.pnlPersonID = New System.Windows.Forms.Panel
        Me.cmbPersonID = New System.Windows.Forms.ComboBox
        Me.lblPersonID = New System.Windows.Forms.Label
        Me.cmbAccFormat = New System.Windows.Forms.ComboBox
        Me.pnlAccID = New System.Windows.Forms.Panel
        Me.lblAccID = New System.Windows.Forms.Label
        Me.cmbAccID = New System.Windows.Forms.ComboBox
        Me.pnlLittleItem = New System.Windows.Forms.Panel
        Me.lblJGoodsID = New System.Windows.Forms.Label
        Me.lblJModel = New System.Windows.Forms.Label
        Me.lblJStockID = New System.Windows.Forms.Label
        Me.lblJGoodsName = New System.Windows.Forms.Label
        Me.lblJUnit = New System.Windows.Forms.Label
        Me.lblJSupClientID = New System.Windows.Forms.Label
        Me.lblJClassID = New System.Windows.Forms.Label
        Me.lblJBankID = New System.Windows.Forms.Label
        Me.lblJSecondDeptID = New System.Windows.Forms.Label
        Me.lblJAccID = New System.Windows.Forms.Label
        Me.lblJMoveInStockID = New System.Windows.Forms.Label
        Me.lblJInputrID = New System.Windows.Forms.Label
        Me.lblJSaleTypeName = New System.Windows.Forms.Label
        Me.lblJSaleAmt = New System.Windows.Forms.Label
        Me.lblJDeptID = New System.Windows.Forms.Label
        Me.lblReportTitle = New System.Windows.Forms.Label
        Me.pnlAmt = New System.Windows.Forms.Panel
        Me.txtPAL = New System.Windows.Forms.Label
        Me.lblPAL = New System.Windows.Forms.Label
        Me.txtPayment = New System.Windows.Forms.Label
        Me.lblPayment = New System.Windows.Forms.Label
        Me.txtBalance = New System.Windows.Forms.Label
        Me.lblBalance = New System.Windows.Forms.Label
        Me.txtGathering = New System.Windows.Forms.Label
        Me.lblGathering = New System.Windows.Forms.Label
        Me.lblReportDate = New System.Windows.Forms.Label
        Me.grdList = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.cmClipboard = New System.Windows.Forms.ContextMenu
        Me.cmiCopyReport = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.cmiCopyRow = New System.Windows.Forms.MenuItem
        Me.cmiCopyCell = New System.Windows.Forms.MenuItem
        Me.cmnReport = New System.Windows.Forms.ContextMenu
        Me.mnuColSetup = New System.Windows.Forms.MenuItem
        Me.mnuPageSetup = New System.Windows.Forms.MenuItem
        Me.mnuFresszing = New System.Windows.Forms.MenuItem
        Me.pnlTitleAndGrid.SuspendLayout()
        CType(Me.flgDetail, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlReportTitle.SuspendLayout()
        Me.pnlItemID.SuspendLayout()
        Me.pnlReportFormatID.SuspendLayout()
        Me.pnlJInExID.SuspendLayout()
        Me.pnlJInnerSupClient.SuspendLayout()
        Me.pnlSupClientID.SuspendLayout()
        Me.pnlDeptID.SuspendLayout()
        Me.pnlPersonID.SuspendLayout()
        Me.pnlAccID.SuspendLayout()
        Me.pnlLittleItem.SuspendLayout()
        Me.pnlAmt.SuspendLayout()
        CType(Me.grdList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlUIBrowse
        '
        Me.pnlUIBrowse.BackColor = System.Drawing.SystemColors.Control
        Me.pnlUIBrowse.Size = New System.Drawing.Size(790, 565)
        '
        'tbbPDeleteLine
        '
        Me.tbbPDeleteLine.Visible = false
        '
        'tbbPSave
        '
        Me.tbbPSave.Visible = false
        '
        'tbbPClear
        '
        Me.tbbPClear.Visible = false
        '
        'tbbPSeparator1
        '
        Me.tbbPSeparator1.Visible = false
        '
        'tbbPSet
        '
        Me.tbbPSet.DropDownMenu = Me.cmnReport
        Me.tbbPSet.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        '
        'tbbPSparator2
        '
        Me.tbbPSparator2.Visible = false
        '
        'tbbPSeleStock
        '
        Me.tbbPSeleStock.Visible = false
        '
        'tbbPSurplus
        '
        Me.tbbPSurplus.Visible = false
        '
        'tbbPShortage
        '
        Me.tbbPShortage.Visible = false
        '
        'tbbPSeleBill
        '
        Me.tbbPSeleBill.Visible = false
        '
        'tbbPSeparator3
        '
        Me.tbbPSeparator3.Visible = false
        '
        'tbbPCalculator
        '
        Me.tbbPCalculator.Visible = false
        '
        'tbbPAdding
        '
        Me.tbbPAdding.Visible = false
        '
        'tbbPModify
        '
        Me.tbbPModify.Visible = false
        '
        'tbbPDelete
        '
        Me.tbbPDelete.Visible = false
        '
        'tbbPCancel
        '
        Me.tbbPCancel.Visible = false
        '
        'tbbPBill
        '
        Me.tbbPBill.Visible = false
        '
        'tbbPAutoGen
        '
        Me.tbbPAutoGen.Visible = false
        '
        'tbbEmail
        '
        Me.tbbEmail.Visible = false
        '
        'tbbPChkBill
        '
        Me.tbbPChkBill.Visible = false
        '
        'tbbPSeparator4
        '
        Me.tbbPSeparator4.Visible = false
        '
        'imgSupport
        '
        Me.imgSupport.ImageStream = CType(resources.GetObject("imgSupport.ImageStream"), System.Windows.Forms.ImageListStreamer)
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
        '
        'tbbPProduct
        '
        Me.tbbPProduct.Visible = false
        '
        'tlbUISupport
        '
        Me.tlbUISupport.ButtonSize = New System.Drawing.Size(43, 38)
        Me.tlbUISupport.Size = New System.Drawing.Size(790, 40)
        '
        'pnlTitleAndGrid
        '
        Me.pnlTitleAndGrid.BackColor = System.Drawing.Color.Transparent
        Me.pnlTitleAndGrid.Controls.Add(Me.flgDetail)
        Me.pnlTitleAndGrid.Controls.Add(Me.pnlReportTitle)
        Me.pnlTitleAndGrid.Controls.Add(Me.grdList)
        Me.pnlTitleAndGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlTitleAndGrid.Location = New System.Drawing.Point(0, 0)
        Me.pnlTitleAndGrid.Name = "pnlTitleAndGrid"
        Me.pnlTitleAndGrid.Size = New System.Drawing.Size(790, 565)
        Me.pnlTitleAndGrid.TabIndex = 3
        '
        'flgDetail
        '
        Me.flgDetail.AllowEditing = false
        Me.flgDetail.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.Both
        Me.flgDetail.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.flgDetail.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flgDetail.BackColor = System.Drawing.Color.Transparent
        Me.flgDetail.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Light3D
        Me.flgDetail.ColumnInfo = "10,1,0,0,0,75,Columns:0{Width:32;}" & Global.Microsoft.VisualBasic.ChrW(9) & "1{AllowEditing:False;}" & Global.Microsoft.VisualBasic.ChrW(9) & "2{AllowEditing:False;}" & Global.Microsoft.VisualBasic.ChrW(9) & ""
        Me.flgDetail.ForeColor = System.Drawing.SystemColors.WindowText
        Me.flgDetail.Location = New System.Drawing.Point(63, 250)
        Me.flgDetail.Margin = New System.Windows.Forms.Padding(0)
        Me.flgDetail.Name = "flgDetail"
        Me.flgDetail.Size = New System.Drawing.Size(652, 254)
        Me.flgDetail.Styles = New C1.Win.C1FlexGrid.CellStyleCollection(resources.GetString("flgDetail.Styles"))
        Me.flgDetail.SubtotalPosition = C1.Win.C1FlexGrid.SubtotalPositionEnum.BelowData
        Me.flgDetail.TabIndex = 4
        Me.flgDetail.Visible = false
        '
        'pnlReportTitle
        '
        Me.pnlReportTitle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlReportTitle.BackColor = System.Drawing.Color.WhiteSmoke
        Me.pnlReportTitle.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlReportTitle.Controls.Add(Me.pnlItemID)
        Me.pnlReportTitle.Controls.Add(Me.pnlReportFormatID)
        Me.pnlReportTitle.Controls.Add(Me.pnlJInExID)
        Me.pnlReportTitle.Controls.Add(Me.pnlJInnerSupClient)
        Me.pnlReportTitle.Controls.Add(Me.lblDescription)
        Me.pnlReportTitle.Controls.Add(Me.pnlSupClientID)
        Me.pnlReportTitle.Controls.Add(Me.lblTeamCommintion)
        Me.pnlReportTitle.Controls.Add(Me.pnlDeptID)
        Me.pnlReportTitle.Controls.Add(Me.pnlPersonID)
        Me.pnlReportTitle.Controls.Add(Me.cmbAccFormat)
        Me.pnlReportTitle.Controls.Add(Me.pnlAccID)
        Me.pnlReportTitle.Controls.Add(Me.pnlLittleItem)
        Me.pnlReportTitle.Controls.Add(Me.lblReportTitle)
        Me.pnlReportTitle.Controls.Add(Me.pnlAmt)
        Me.pnlReportTitle.Controls.Add(Me.lblReportDate)
        Me.pnlReportTitle.Controls.Add(Me.lblSeleDate)
        Me.pnlReportTitle.Location = New System.Drawing.Point(0, 40)
        Me.pnlReportTitle.Name = "pnlReportTitle"
        Me.pnlReportTitle.Size = New System.Drawing.Size(790, 128)
        Me.pnlReportTitle.TabIndex = 1
        '
        'lblSeleDate
        '
        Me.lblSeleDate.AutoSize = true
        Me.lblSeleDate.Location = New System.Drawing.Point(315, 39)
        Me.lblSeleDate.Name = "lblSeleDate"
        Me.lblSeleDate.Size = New System.Drawing.Size(0, 12)
        Me.lblSeleDate.TabIndex = 18
        Me.lblSeleDate.Visible = false
        '
        'pnlItemID
        '
        Me.pnlItemID.BackColor = System.Drawing.Color.Transparent
        Me.pnlItemID.Controls.Add(Me.cmbItemID)
        Me.pnlItemID.Controls.Add(Me.lblItemID)
        Me.pnlItemID.Location = New System.Drawing.Point(16, 92)
        Me.pnlItemID.Name = "pnlItemID"
        Me.pnlItemID.Size = New System.Drawing.Size(250, 22)
        Me.pnlItemID.TabIndex = 15
        Me.pnlItemID.Visible = false
        '
        'cmbItemID
        '
        Me.cmbItemID.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbItemID.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbItemID.Location = New System.Drawing.Point(45, 1)
        Me.cmbItemID.Name = "cmbItemID"
        Me.cmbItemID.Size = New System.Drawing.Size(180, 20)
        Me.cmbItemID.TabIndex = 6
        '
        'lblItemID
        '
        Me.lblItemID.AutoSize = true
        Me.lblItemID.Location = New System.Drawing.Point(2, 4)
        Me.lblItemID.Name = "lblItemID"
        Me.lblItemID.Size = New System.Drawing.Size(29, 12)
        Me.lblItemID.TabIndex = 0
        Me.lblItemID.Text = "项目"
        '
        'pnlReportFormatID
        '
        Me.pnlReportFormatID.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlReportFormatID.Controls.Add(Me.tlbReportFormatID)
        Me.pnlReportFormatID.Location = New System.Drawing.Point(666, 24)
        Me.pnlReportFormatID.Name = "pnlReportFormatID"
        Me.pnlReportFormatID.Size = New System.Drawing.Size(111, 32)
        Me.pnlReportFormatID.TabIndex = 9
        Me.pnlReportFormatID.Visible = false
        '
        'tlbReportFormatID
        '
        Me.tlbReportFormatID.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlbReportFormatID.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tlbReportFormatID.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tbbFormatID0, Me.tbbFormatID2, Me.tbbFormatID3})
        Me.tlbReportFormatID.ButtonSize = New System.Drawing.Size(16, 16)
        Me.tlbReportFormatID.Dock = System.Windows.Forms.DockStyle.None
        Me.tlbReportFormatID.DropDownArrows = true
        Me.tlbReportFormatID.Font = New System.Drawing.Font("宋体", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.tlbReportFormatID.ImageList = Me.imgSupport
        Me.tlbReportFormatID.Location = New System.Drawing.Point(3, 2)
        Me.tlbReportFormatID.Name = "tlbReportFormatID"
        Me.tlbReportFormatID.ShowToolTips = true
        Me.tlbReportFormatID.Size = New System.Drawing.Size(100, 28)
        Me.tlbReportFormatID.TabIndex = 8
        '
        'tbbFormatID0
        '
        Me.tbbFormatID0.ImageIndex = 28
        Me.tbbFormatID0.Name = "tbbFormatID0"
        Me.tbbFormatID0.Tag = "PFormatID0"
        Me.tbbFormatID0.ToolTipText = "总量方式显示"
        '
        'tbbFormatID2
        '
        Me.tbbFormatID2.ImageIndex = 30
        Me.tbbFormatID2.Name = "tbbFormatID2"
        Me.tbbFormatID2.Tag = "PFormatID2"
        Me.tbbFormatID2.ToolTipText = "尺码多列显示"
        Me.tbbFormatID2.Visible = false
        '
        'tbbFormatID3
        '
        Me.tbbFormatID3.ImageIndex = 29
        Me.tbbFormatID3.Name = "tbbFormatID3"
        Me.tbbFormatID3.Tag = "PFormatID3"
        Me.tbbFormatID3.ToolTipText = "竖排"
        '
        'pnlJInExID
        '
        Me.pnlJInExID.BackColor = System.Drawing.Color.Transparent
        Me.pnlJInExID.Controls.Add(Me.cmbJInExID)
        Me.pnlJInExID.Controls.Add(Me.lblJInExID)
        Me.pnlJInExID.Location = New System.Drawing.Point(266, 102)
        Me.pnlJInExID.Name = "pnlJInExID"
        Me.pnlJInExID.Size = New System.Drawing.Size(250, 22)
        Me.pnlJInExID.TabIndex = 16
        Me.pnlJInExID.Visible = false
        '
        'cmbJInExID
        '
        Me.cmbJInExID.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbJInExID.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbJInExID.Location = New System.Drawing.Point(55, -1)
        Me.cmbJInExID.Name = "cmbJInExID"
        Me.cmbJInExID.Size = New System.Drawing.Size(180, 20)
        Me.cmbJInExID.TabIndex = 6
        '
        'lblJInExID
        '
        Me.lblJInExID.AutoSize = true
        Me.lblJInExID.Location = New System.Drawing.Point(2, 4)
        Me.lblJInExID.Name = "lblJInExID"
        Me.lblJInExID.Size = New System.Drawing.Size(53, 12)
        Me.lblJInExID.TabIndex = 0
        Me.lblJInExID.Text = "收支项目"
        '
        'pnlJInnerSupClient
        '
        Me.pnlJInnerSupClient.BackColor = System.Drawing.Color.Transparent
        Me.pnlJInnerSupClient.Controls.Add(Me.cmbJInnerSupClient)
        Me.pnlJInnerSupClient.Controls.Add(Me.lblJInnerSupClient)
        Me.pnlJInnerSupClient.Location = New System.Drawing.Point(16, 111)
        Me.pnlJInnerSupClient.Name = "pnlJInnerSupClient"
        Me.pnlJInnerSupClient.Size = New System.Drawing.Size(250, 22)
        Me.pnlJInnerSupClient.TabIndex = 17
        Me.pnlJInnerSupClient.Visible = false
        '
        'cmbJInnerSupClient
        '
        Me.cmbJInnerSupClient.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbJInnerSupClient.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbJInnerSupClient.Location = New System.Drawing.Point(45, 1)
        Me.cmbJInnerSupClient.Name = "cmbJInnerSupClient"
        Me.cmbJInnerSupClient.Size = New System.Drawing.Size(180, 20)
        Me.cmbJInnerSupClient.TabIndex = 6
        '
        'lblJInnerSupClient
        '
        Me.lblJInnerSupClient.AutoSize = true
        Me.lblJInnerSupClient.Location = New System.Drawing.Point(2, 4)
        Me.lblJInnerSupClient.Name = "lblJInnerSupClient"
        Me.lblJInnerSupClient.Size = New System.Drawing.Size(29, 12)
        Me.lblJInnerSupClient.TabIndex = 0
        Me.lblJInnerSupClient.Text = "客户"
        '
        'lblDescription
        '
        Me.lblDescription.AutoSize = true
        Me.lblDescription.Location = New System.Drawing.Point(50, 75)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(0, 12)
        Me.lblDescription.TabIndex = 14
        Me.lblDescription.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblDescription.Visible = false
        '
        'pnlSupClientID
        '
        Me.pnlSupClientID.BackColor = System.Drawing.Color.Transparent
        Me.pnlSupClientID.Controls.Add(Me.lblSupClientID)
        Me.pnlSupClientID.Controls.Add(Me.cmbSupClientID)
        Me.pnlSupClientID.Location = New System.Drawing.Point(16, 8)
        Me.pnlSupClientID.Name = "pnlSupClientID"
        Me.pnlSupClientID.Size = New System.Drawing.Size(250, 22)
        Me.pnlSupClientID.TabIndex = 13
        Me.pnlSupClientID.Visible = false
        '
        'lblSupClientID
        '
        Me.lblSupClientID.AutoSize = true
        Me.lblSupClientID.Location = New System.Drawing.Point(2, 4)
        Me.lblSupClientID.Name = "lblSupClientID"
        Me.lblSupClientID.Size = New System.Drawing.Size(29, 12)
        Me.lblSupClientID.TabIndex = 0
        Me.lblSupClientID.Text = "客户"
        '
        'cmbSupClientID
        '
        Me.cmbSupClientID.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbSupClientID.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSupClientID.Location = New System.Drawing.Point(55, 1)
        Me.cmbSupClientID.Name = "cmbSupClientID"
        Me.cmbSupClientID.Size = New System.Drawing.Size(180, 20)
        Me.cmbSupClientID.TabIndex = 5
        '
        'lblTeamCommintion
        '
        Me.lblTeamCommintion.AutoSize = true
        Me.lblTeamCommintion.Location = New System.Drawing.Point(20, 70)
        Me.lblTeamCommintion.Name = "lblTeamCommintion"
        Me.lblTeamCommintion.Size = New System.Drawing.Size(0, 12)
        Me.lblTeamCommintion.TabIndex = 12
        Me.lblTeamCommintion.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblTeamCommintion.Visible = false
        '
        'pnlDeptID
        '
        Me.pnlDeptID.BackColor = System.Drawing.Color.Transparent
        Me.pnlDeptID.Controls.Add(Me.lblDeptID)
        Me.pnlDeptID.Controls.Add(Me.cmbDeptID)
        Me.pnlDeptID.Location = New System.Drawing.Point(16, 48)
        Me.pnlDeptID.Name = "pnlDeptID"
        Me.pnlDeptID.Size = New System.Drawing.Size(250, 22)
        Me.pnlDeptID.TabIndex = 11
        Me.pnlDeptID.Visible = false
        '
        'lblDeptID
        '
        Me.lblDeptID.AutoSize = true
        Me.lblDeptID.Location = New System.Drawing.Point(2, 4)
        Me.lblDeptID.Name = "lblDeptID"
        Me.lblDeptID.Size = New System.Drawing.Size(29, 12)
        Me.lblDeptID.TabIndex = 0
        Me.lblDeptID.Text = "部门"
        '
        'cmbDeptID
        '
        Me.cmbDeptID.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbDeptID.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDeptID.Location = New System.Drawing.Point(45, 1)
        Me.cmbDeptID.Name = "cmbDeptID"
        Me.cmbDeptID.Size = New System.Drawing.Size(180, 20)
        Me.cmbDeptID.TabIndex = 5
        '
        'pnlPersonID
        '
        Me.pnlPersonID.BackColor = System.Drawing.Color.Transparent
        Me.pnlPersonID.Controls.Add(Me.cmbPersonID)
        Me.pnlPersonID.Controls.Add(Me.lblPersonID)
        Me.pnlPersonID.Location = New System.Drawing.Point(16, 71)
        Me.pnlPersonID.Name = "pnlPersonID"
        Me.pnlPersonID.Size = New System.Drawing.Size(250, 22)
        Me.pnlPersonID.TabIndex = 10
        Me.pnlPersonID.Visible = false
        '
        'cmbPersonID
        '
        Me.cmbPersonID.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbPersonID.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPersonID.Location = New System.Drawing.Point(45, 1)
        Me.cmbPersonID.Name = "cmbPersonID"
        Me.cmbPersonID.Size = New System.Drawing.Size(180, 20)
        Me.cmbPersonID.TabIndex = 6
        '
        'lblPersonID
        '
        Me.lblPersonID.AutoSize = true
        Me.lblPersonID.Location = New System.Drawing.Point(2, 4)
        Me.lblPersonID.Name = "lblPersonID"
        Me.lblPersonID.Size = New System.Drawing.Size(29, 12)
        Me.lblPersonID.TabIndex = 0
        Me.lblPersonID.Text = "个人"
        '
        'cmbAccFormat
        '
        Me.cmbAccFormat.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbAccFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAccFormat.Location = New System.Drawing.Point(622, 45)
        Me.cmbAccFormat.Name = "cmbAccFormat"
        Me.cmbAccFormat.Size = New System.Drawing.Size(100, 20)
        Me.cmbAccFormat.TabIndex = 4
        Me.cmbAccFormat.Visible = false
        '
        'pnlAccID
        '
        Me.pnlAccID.BackColor = System.Drawing.Color.Transparent
        Me.pnlAccID.Controls.Add(Me.lblAccID)
        Me.pnlAccID.Controls.Add(Me.cmbAccID)
        Me.pnlAccID.Location = New System.Drawing.Point(16, 25)
        Me.pnlAccID.Name = "pnlAccID"
        Me.pnlAccID.Size = New System.Drawing.Size(250, 22)
        Me.pnlAccID.TabIndex = 6
        Me.pnlAccID.Visible = false
        '
        'lblAccID
        '
        Me.lblAccID.AutoSize = true
        Me.lblAccID.Location = New System.Drawing.Point(2, 4)
        Me.lblAccID.Name = "lblAccID"
        Me.lblAccID.Size = New System.Drawing.Size(29, 12)
        Me.lblAccID.TabIndex = 0
        Me.lblAccID.Text = "科目"
        '
        'cmbAccID
        '
        Me.cmbAccID.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbAccID.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAccID.Location = New System.Drawing.Point(45, 1)
        Me.cmbAccID.Name = "cmbAccID"
        Me.cmbAccID.Size = New System.Drawing.Size(180, 20)
        Me.cmbAccID.TabIndex = 5
        '
        'pnlLittleItem
        '
        Me.pnlLittleItem.BackColor = System.Drawing.Color.Transparent
        Me.pnlLittleItem.Controls.Add(Me.lblJGoodsID)
        Me.pnlLittleItem.Controls.Add(Me.lblJModel)
        Me.pnlLittleItem.Controls.Add(Me.lblJStockID)
        Me.pnlLittleItem.Controls.Add(Me.lblJGoodsName)
        Me.pnlLittleItem.Controls.Add(Me.lblJUnit)
        Me.pnlLittleItem.Controls.Add(Me.lblJSupClientID)
        Me.pnlLittleItem.Controls.Add(Me.lblJClassID)
        Me.pnlLittleItem.Controls.Add(Me.lblJBankID)
        Me.pnlLittleItem.Controls.Add(Me.lblJSecondDeptID)
        Me.pnlLittleItem.Controls.Add(Me.lblJAccID)
        Me.pnlLittleItem.Controls.Add(Me.lblJMoveInStockID)
        Me.pnlLittleItem.Controls.Add(Me.lblJInputrID)
        Me.pnlLittleItem.Controls.Add(Me.lblJSaleTypeName)
        Me.pnlLittleItem.Controls.Add(Me.lblJSaleAmt)
        Me.pnlLittleItem.Controls.Add(Me.lblJDeptID)
        Me.pnlLittleItem.Location = New System.Drawing.Point(0, 56)
        Me.pnlLittleItem.Name = "pnlLittleItem"
        Me.pnlLittleItem.Size = New System.Drawing.Size(796, 40)
        Me.pnlLittleItem.TabIndex = 3
        '
        'lblJGoodsID
        '
        Me.lblJGoodsID.Location = New System.Drawing.Point(8, 0)
        Me.lblJGoodsID.Name = "lblJGoodsID"
        Me.lblJGoodsID.Size = New System.Drawing.Size(250, 18)
        Me.lblJGoodsID.TabIndex = 0
        Me.lblJGoodsID.Text = "货品编码："
        '
        'lblJModel
        '
        Me.lblJModel.Location = New System.Drawing.Point(512, 0)
        Me.lblJModel.Name = "lblJModel"
        Me.lblJModel.Size = New System.Drawing.Size(250, 18)
        Me.lblJModel.TabIndex = 1
        Me.lblJModel.Text = "规    格："
        '
        'lblJStockID
        '
        Me.lblJStockID.Location = New System.Drawing.Point(264, 18)
        Me.lblJStockID.Name = "lblJStockID"
        Me.lblJStockID.Size = New System.Drawing.Size(250, 18)
        Me.lblJStockID.TabIndex = 2
        Me.lblJStockID.Text = "仓    库："
        '
        'lblJGoodsName
        '
        Me.lblJGoodsName.Location = New System.Drawing.Point(264, 0)
        Me.lblJGoodsName.Name = "lblJGoodsName"
        Me.lblJGoodsName.Size = New System.Drawing.Size(250, 18)
        Me.lblJGoodsName.TabIndex = 3
        Me.lblJGoodsName.Text = "货品名称："
        '
        'lblJUnit
        '
        Me.lblJUnit.BackColor = System.Drawing.Color.Transparent
        Me.lblJUnit.Location = New System.Drawing.Point(8, 18)
        Me.lblJUnit.Name = "lblJUnit"
        Me.lblJUnit.Size = New System.Drawing.Size(250, 18)
        Me.lblJUnit.TabIndex = 4
        Me.lblJUnit.Text = "单    位："
        '
        'lblJSupClientID
        '
        Me.lblJSupClientID.Location = New System.Drawing.Point(264, 54)
        Me.lblJSupClientID.Name = "lblJSupClientID"
        Me.lblJSupClientID.Size = New System.Drawing.Size(250, 18)
        Me.lblJSupClientID.TabIndex = 7
        Me.lblJSupClientID.Text = "往来单位："
        '
        'lblJClassID
        '
        Me.lblJClassID.Location = New System.Drawing.Point(512, 18)
        Me.lblJClassID.Name = "lblJClassID"
        Me.lblJClassID.Size = New System.Drawing.Size(250, 18)
        Me.lblJClassID.TabIndex = 5
        Me.lblJClassID.Text = "所属分类："
        '
        'lblJBankID
        '
        Me.lblJBankID.Location = New System.Drawing.Point(512, 54)
        Me.lblJBankID.Name = "lblJBankID"
        Me.lblJBankID.Size = New System.Drawing.Size(250, 18)
        Me.lblJBankID.TabIndex = 8
        Me.lblJBankID.Text = "账    户："
        '
        'lblJSecondDeptID
        '
        Me.lblJSecondDeptID.Location = New System.Drawing.Point(264, 36)
        Me.lblJSecondDeptID.Name = "lblJSecondDeptID"
        Me.lblJSecondDeptID.Size = New System.Drawing.Size(250, 18)
        Me.lblJSecondDeptID.TabIndex = 9
        Me.lblJSecondDeptID.Text = "去向机构："
        '
        'lblJAccID
        '
        Me.lblJAccID.Location = New System.Drawing.Point(8, 54)
        Me.lblJAccID.Name = "lblJAccID"
        Me.lblJAccID.Size = New System.Drawing.Size(250, 18)
        Me.lblJAccID.TabIndex = 10
        Me.lblJAccID.Text = "固定资产："
        '
        'lblJMoveInStockID
        '
        Me.lblJMoveInStockID.Location = New System.Drawing.Point(512, 36)
        Me.lblJMoveInStockID.Name = "lblJMoveInStockID"
        Me.lblJMoveInStockID.Size = New System.Drawing.Size(250, 18)
        Me.lblJMoveInStockID.TabIndex = 11
        Me.lblJMoveInStockID.Text = "调入仓库："
        '
        'lblJInputrID
        '
        Me.lblJInputrID.Location = New System.Drawing.Point(8, 72)
        Me.lblJInputrID.Name = "lblJInputrID"
        Me.lblJInputrID.Size = New System.Drawing.Size(250, 18)
        Me.lblJInputrID.TabIndex = 12
        Me.lblJInputrID.Text = "制 单 人："
        '
        'lblJSaleTypeName
        '
        Me.lblJSaleTypeName.Location = New System.Drawing.Point(273, 11)
        Me.lblJSaleTypeName.Name = "lblJSaleTypeName"
        Me.lblJSaleTypeName.Size = New System.Drawing.Size(250, 18)
        Me.lblJSaleTypeName.TabIndex = 13
        Me.lblJSaleTypeName.Text = "营业种类："
        Me.lblJSaleTypeName.Visible = false
        '
        'lblJSaleAmt
        '
        Me.lblJSaleAmt.Location = New System.Drawing.Point(281, 19)
        Me.lblJSaleAmt.Name = "lblJSaleAmt"
        Me.lblJSaleAmt.Size = New System.Drawing.Size(250, 18)
        Me.lblJSaleAmt.TabIndex = 14
        Me.lblJSaleAmt.Text = "营业额："
        Me.lblJSaleAmt.Visible = false
        '
        'lblJDeptID
        '
        Me.lblJDeptID.Location = New System.Drawing.Point(8, 36)
        Me.lblJDeptID.Name = "lblJDeptID"
        Me.lblJDeptID.Size = New System.Drawing.Size(250, 18)
        Me.lblJDeptID.TabIndex = 6
        Me.lblJDeptID.Text = "机    构："
        '
        'lblReportTitle
        '
        Me.lblReportTitle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblReportTitle.AutoSize = true
        Me.lblReportTitle.BackColor = System.Drawing.Color.Transparent
        Me.lblReportTitle.Font = New System.Drawing.Font("宋体", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblReportTitle.Location = New System.Drawing.Point(345, 8)
        Me.lblReportTitle.Name = "lblReportTitle"
        Me.lblReportTitle.Size = New System.Drawing.Size(94, 21)
        Me.lblReportTitle.TabIndex = 1
        Me.lblReportTitle.Text = "报表标题"
        '
        'pnlAmt
        '
        Me.pnlAmt.Controls.Add(Me.txtPAL)
        Me.pnlAmt.Controls.Add(Me.lblPAL)
        Me.pnlAmt.Controls.Add(Me.txtPayment)
        Me.pnlAmt.Controls.Add(Me.lblPayment)
        Me.pnlAmt.Controls.Add(Me.txtBalance)
        Me.pnlAmt.Controls.Add(Me.lblBalance)
        Me.pnlAmt.Controls.Add(Me.txtGathering)
        Me.pnlAmt.Controls.Add(Me.lblGathering)
        Me.pnlAmt.Location = New System.Drawing.Point(557, 38)
        Me.pnlAmt.Name = "pnlAmt"
        Me.pnlAmt.Size = New System.Drawing.Size(649, 21)
        Me.pnlAmt.TabIndex = 16
        Me.pnlAmt.Visible = false
        '
        'txtPAL
        '
        Me.txtPAL.AutoSize = true
        Me.txtPAL.Location = New System.Drawing.Point(581, 1)
        Me.txtPAL.Name = "txtPAL"
        Me.txtPAL.Size = New System.Drawing.Size(11, 12)
        Me.txtPAL.TabIndex = 7
        Me.txtPAL.Text = "0"
        '
        'lblPAL
        '
        Me.lblPAL.AutoSize = true
        Me.lblPAL.Location = New System.Drawing.Point(486, 2)
        Me.lblPAL.Name = "lblPAL"
        Me.lblPAL.Size = New System.Drawing.Size(101, 12)
        Me.lblPAL.TabIndex = 6
        Me.lblPAL.Text = "至本日累计损益："
        '
        'txtPayment
        '
        Me.txtPayment.AutoSize = true
        Me.txtPayment.Location = New System.Drawing.Point(421, 1)
        Me.txtPayment.Name = "txtPayment"
        Me.txtPayment.Size = New System.Drawing.Size(11, 12)
        Me.txtPayment.TabIndex = 5
        Me.txtPayment.Text = "0"
        '
        'lblPayment
        '
        Me.lblPayment.AutoSize = true
        Me.lblPayment.Location = New System.Drawing.Point(336, 0)
        Me.lblPayment.Name = "lblPayment"
        Me.lblPayment.Size = New System.Drawing.Size(89, 12)
        Me.lblPayment.TabIndex = 4
        Me.lblPayment.Text = "至本日应付款："
        '
        'txtBalance
        '
        Me.txtBalance.AutoSize = true
        Me.txtBalance.Location = New System.Drawing.Point(255, 2)
        Me.txtBalance.Name = "txtBalance"
        Me.txtBalance.Size = New System.Drawing.Size(11, 12)
        Me.txtBalance.TabIndex = 3
        Me.txtBalance.Text = "0"
        '
        'lblBalance
        '
        Me.lblBalance.AutoSize = true
        Me.lblBalance.Location = New System.Drawing.Point(160, 2)
        Me.lblBalance.Name = "lblBalance"
        Me.lblBalance.Size = New System.Drawing.Size(101, 12)
        Me.lblBalance.TabIndex = 2
        Me.lblBalance.Text = "至本日货币资金："
        '
        'txtGathering
        '
        Me.txtGathering.AutoSize = true
        Me.txtGathering.Location = New System.Drawing.Point(94, 3)
        Me.txtGathering.Name = "txtGathering"
        Me.txtGathering.Size = New System.Drawing.Size(11, 12)
        Me.txtGathering.TabIndex = 1
        Me.txtGathering.Text = "0"
        '
        'lblGathering
        '
        Me.lblGathering.AutoSize = true
        Me.lblGathering.Location = New System.Drawing.Point(9, 3)
        Me.lblGathering.Name = "lblGathering"
        Me.lblGathering.Size = New System.Drawing.Size(89, 12)
        Me.lblGathering.TabIndex = 0
        Me.lblGathering.Text = "至本日应收款："
        '
        'lblReportDate
        '
        Me.lblReportDate.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblReportDate.AutoSize = true
        Me.lblReportDate.BackColor = System.Drawing.Color.Transparent
        Me.lblReportDate.Font = New System.Drawing.Font("宋体", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblReportDate.Location = New System.Drawing.Point(360, 40)
        Me.lblReportDate.Name = "lblReportDate"
        Me.lblReportDate.Size = New System.Drawing.Size(75, 13)
        Me.lblReportDate.TabIndex = 2
        Me.lblReportDate.Text = "xxxx年xx月"
        '
        'grdList
        '
        Me.grdList.AllowEditing = false
        Me.grdList.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.Both
        Me.grdList.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.MultiColumn
        Me.grdList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grdList.BackColor = System.Drawing.Color.Transparent
        Me.grdList.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Light3D
        Me.grdList.ColumnInfo = "10,1,0,0,0,75,Columns:1{AllowEditing:False;}" & Global.Microsoft.VisualBasic.ChrW(9) & "2{AllowEditing:False;}" & Global.Microsoft.VisualBasic.ChrW(9) & ""
        Me.grdList.ContextMenu = Me.cmClipboard
        Me.grdList.ForeColor = System.Drawing.SystemColors.WindowText
        Me.grdList.HighLight = C1.Win.C1FlexGrid.HighLightEnum.WithFocus
        Me.grdList.Location = New System.Drawing.Point(2, 136)
        Me.grdList.Name = "grdList"
        Me.grdList.ScrollTrack = false
        Me.grdList.ShowCursor = true
        Me.grdList.Size = New System.Drawing.Size(786, 426)
        Me.grdList.Styles = New C1.Win.C1FlexGrid.CellStyleCollection(resources.GetString("grdList.Styles"))
        Me.grdList.SubtotalPosition = C1.Win.C1FlexGrid.SubtotalPositionEnum.BelowData
        Me.grdList.TabIndex = 3
        '
        'cmClipboard
        '
        Me.cmClipboard.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.cmiCopyReport, Me.MenuItem2, Me.cmiCopyRow, Me.cmiCopyCell})
        '
        'cmiCopyReport
        '
        Me.cmiCopyReport.Index = 0
        Me.cmiCopyReport.Shortcut = System.Windows.Forms.Shortcut.CtrlW
        Me.cmiCopyReport.Text = "复制当前报表(&(T)"
        Me.cmiCopyReport.Visible = false
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 1
        Me.MenuItem2.Text = "-"
        Me.MenuItem2.Visible = false
        '
        'cmiCopyRow
        '
        Me.cmiCopyRow.Index = 2
        Me.cmiCopyRow.Shortcut = System.Windows.Forms.Shortcut.CtrlShiftC
        Me.cmiCopyRow.Text = "复制当前行(&R)"
        Me.cmiCopyRow.Visible = false
        '
        'cmiCopyCell
        '
        Me.cmiCopyCell.Index = 3
        Me.cmiCopyCell.Shortcut = System.Windows.Forms.Shortcut.CtrlC
        Me.cmiCopyCell.Text = "复制当前单元格(&C)"
        '
        'cmnReport
        '
        Me.cmnReport.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuColSetup, Me.mnuPageSetup, Me.mnuFresszing})
        '
        'mnuColSetup
        '
        Me.mnuColSetup.Index = 0
        Me.mnuColSetup.Text = "表体设置"
        '
        'mnuPageSetup
        '
        Me.mnuPageSetup.Index = 1
        Me.mnuPageSetup.Text = "页面设置"
        '
        'mnuFresszing
        '
        Me.mnuFresszing.Index = 2
        Me.mnuFresszing.Text = "冻结窗格"
        '
        'TSReportOutputForm
        '
        Me.ClientSize = New System.Drawing.Size(790, 565)
        Me.Controls.Add(Me.pnlTitleAndGrid)
        Me.Name = "TSReportOutputForm"
        Me.ShowInTaskbar = false
        Me.Text = "Form3"
        Me.Controls.SetChildIndex(Me.pnlUIBrowse, 0)
        Me.Controls.SetChildIndex(Me.pnlTitleAndGrid, 0)
        Me.Controls.SetChildIndex(Me.tlbUISupport, 0)
        Me.pnlTitleAndGrid.ResumeLayout(false)
        CType(Me.flgDetail, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlReportTitle.ResumeLayout(false)
        Me.pnlReportTitle.PerformLayout
        Me.pnlItemID.ResumeLayout(false)
        Me.pnlItemID.PerformLayout
        Me.pnlReportFormatID.ResumeLayout(false)
        Me.pnlReportFormatID.PerformLayout
        Me.pnlJInExID.ResumeLayout(false)
        Me.pnlJInExID.PerformLayout
        Me.pnlJInnerSupClient.ResumeLayout(false)
        Me.pnlJInnerSupClient.PerformLayout
        Me.pnlSupClientID.ResumeLayout(false)
        Me.pnlSupClientID.PerformLayout
        Me.pnlDeptID.ResumeLayout(false)
        Me.pnlDeptID.PerformLayout
        Me.pnlPersonID.ResumeLayout(false)
        Me.pnlPersonID.PerformLayout
        Me.pnlAccID.ResumeLayout(false)
        Me.pnlAccID.PerformLayout
        Me.pnlLittleItem.ResumeLayout(false)
        Me.pnlAmt.ResumeLayout(false)
        Me.pnlAmt.PerformLayout
        CType(Me.grdList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(false)
        Me.PerformLayout

    End Sub
End Class
