Partial Class CreateAccountForm
    Inherits UISer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CreateAccountForm))
        Me.lblAccountCode = New System.Windows.Forms.Label
        Me.lblAccountName = New System.Windows.Forms.Label
        Me.lblDataName = New System.Windows.Forms.Label
        Me.txtAccountCode = New System.Windows.Forms.TextBox
        Me.txtAccountName = New System.Windows.Forms.TextBox
        Me.txtDataName = New System.Windows.Forms.TextBox
        Me.chkModityBillCode = New System.Windows.Forms.CheckBox
        Me.chkNetAdvise = New System.Windows.Forms.CheckBox
        Me.lblNetAdvise = New System.Windows.Forms.Label
        Me.lblModityBillCode = New System.Windows.Forms.Label
        Me.lblSameGoodsToSameBill = New System.Windows.Forms.Label
        Me.btnPCacel = New System.Windows.Forms.Button
        Me.btnPSure = New System.Windows.Forms.Button
        Me.lblUnitName = New System.Windows.Forms.Label
        Me.lblUnitTel = New System.Windows.Forms.Label
        Me.txtUnitName = New System.Windows.Forms.TextBox
        Me.txtUnitTel = New System.Windows.Forms.TextBox
        Me.TbcAcc = New System.Windows.Forms.TabControl
        Me.tbpBasic = New System.Windows.Forms.TabPage
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.lblVer = New System.Windows.Forms.Label
        Me.cmbVer = New System.Windows.Forms.ComboBox
        Me.pnlYM = New System.Windows.Forms.Panel
        Me.nudPriceDecimalBit = New System.Windows.Forms.NumericUpDown
        Me.nudUseYear = New System.Windows.Forms.NumericUpDown
        Me.lblUseYM = New System.Windows.Forms.Label
        Me.lblPriceDecimalBit = New System.Windows.Forms.Label
        Me.nudUseMonth = New System.Windows.Forms.NumericUpDown
        Me.nudQtyDecimalBit = New System.Windows.Forms.NumericUpDown
        Me.lblQtyDecimalBit = New System.Windows.Forms.Label
        Me.lblUseYMText = New System.Windows.Forms.Label
        Me.pnlCostMethod = New System.Windows.Forms.Panel
        Me.cmbCostMethod = New System.Windows.Forms.ComboBox
        Me.lblCostMethod = New System.Windows.Forms.Label
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.pnlElect = New System.Windows.Forms.Panel
        Me.chkRepProduct = New System.Windows.Forms.CheckBox
        Me.lblRepProduct = New System.Windows.Forms.Label
        Me.chkUseProduct = New System.Windows.Forms.CheckBox
        Me.lblUseProduct = New System.Windows.Forms.Label
        Me.pnlClothing = New System.Windows.Forms.Panel
        Me.lblCutBarCodeBit = New System.Windows.Forms.Label
        Me.nudCutBarCodeBit = New System.Windows.Forms.NumericUpDown
        Me.cmbCutBarCode = New System.Windows.Forms.ComboBox
        Me.lblCutBarCode = New System.Windows.Forms.Label
        Me.cmbBarCodeMethod = New System.Windows.Forms.ComboBox
        Me.lblBarCodeMethod = New System.Windows.Forms.Label
        Me.lblSizeCodeBit = New System.Windows.Forms.Label
        Me.nudSizeCodeBit = New System.Windows.Forms.NumericUpDown
        Me.lblColorCodeBit = New System.Windows.Forms.Label
        Me.nudColorCodeBit = New System.Windows.Forms.NumericUpDown
        Me.tbpPara1 = New System.Windows.Forms.TabPage
        Me.FlowLayoutPanel3 = New System.Windows.Forms.FlowLayoutPanel
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.lblNotModifyBill = New System.Windows.Forms.Label
        Me.chkDeptGoods = New System.Windows.Forms.CheckBox
        Me.pnlFaintly = New System.Windows.Forms.Panel
        Me.chkFaintly = New System.Windows.Forms.CheckBox
        Me.lblFaintly = New System.Windows.Forms.Label
        Me.chkSameGoodsToSameBill = New System.Windows.Forms.CheckBox
        Me.chkNotModifyBill = New System.Windows.Forms.CheckBox
        Me.lblGoodsClientFuzzySeek = New System.Windows.Forms.Label
        Me.chkGoodsClientFuzzySeek = New System.Windows.Forms.CheckBox
        Me.chkUsePYCode = New System.Windows.Forms.CheckBox
        Me.pnlUsePresent = New System.Windows.Forms.Panel
        Me.chkUsePresent = New System.Windows.Forms.CheckBox
        Me.lblUsePresent = New System.Windows.Forms.Label
        Me.pnlUseSort = New System.Windows.Forms.Panel
        Me.chkUseSort = New System.Windows.Forms.CheckBox
        Me.lblUseSort = New System.Windows.Forms.Label
        Me.pnlUseQC = New System.Windows.Forms.Panel
        Me.chkUseQC = New System.Windows.Forms.CheckBox
        Me.lblUseQC = New System.Windows.Forms.Label
        Me.pnlUseFun = New System.Windows.Forms.Panel
        Me.lblGoodsLowerestPriceManage = New System.Windows.Forms.Label
        Me.cmbGoodsLowerestPriceManage = New System.Windows.Forms.ComboBox
        Me.Panel5 = New System.Windows.Forms.Panel
        Me.chkShortStock = New System.Windows.Forms.CheckBox
        Me.cmbAllowShortStock = New System.Windows.Forms.ComboBox
        Me.lblAllowShortStock = New System.Windows.Forms.Label
        Me.pnlUseAccClrBill = New System.Windows.Forms.Panel
        Me.cmbUseAccClrBill = New System.Windows.Forms.ComboBox
        Me.lblUseAccClrBill = New System.Windows.Forms.Label
        Me.Panel6 = New System.Windows.Forms.Panel
        Me.lblCardType = New System.Windows.Forms.Label
        Me.cmbCardType = New System.Windows.Forms.ComboBox
        Me.Panel7 = New System.Windows.Forms.Panel
        Me.pnlCardCom = New System.Windows.Forms.Panel
        Me.cmbCardCom = New System.Windows.Forms.ComboBox
        Me.lblCardCom = New System.Windows.Forms.Label
        Me.pnlCardPwd = New System.Windows.Forms.Panel
        Me.lblCardPwd = New System.Windows.Forms.Label
        Me.txtCardPwd = New System.Windows.Forms.TextBox
        Me.Panel8 = New System.Windows.Forms.Panel
        Me.chkUseAllotBill = New System.Windows.Forms.CheckBox
        Me.lblUseAllotBill = New System.Windows.Forms.Label
        Me.tbpPara2 = New System.Windows.Forms.TabPage
        Me.FlowLayoutPanel2 = New System.Windows.Forms.FlowLayoutPanel
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.lblUseGoodsClr = New System.Windows.Forms.Label
        Me.chkJBillType = New System.Windows.Forms.CheckBox
        Me.lblDispalySureForm = New System.Windows.Forms.Label
        Me.lblBillType = New System.Windows.Forms.Label
        Me.chkDispalySureForm = New System.Windows.Forms.CheckBox
        Me.chkConsignmentConfirm = New System.Windows.Forms.CheckBox
        Me.chkUseGoodsClr = New System.Windows.Forms.CheckBox
        Me.lblConsignmentConfirm = New System.Windows.Forms.Label
        Me.lblDisplayStockQty = New System.Windows.Forms.Label
        Me.chkDisplayStockQty = New System.Windows.Forms.CheckBox
        Me.chkReportMemo = New System.Windows.Forms.CheckBox
        Me.lblReportMemo = New System.Windows.Forms.Label
        Me.pnlCurreny = New System.Windows.Forms.Panel
        Me.chkCurreny = New System.Windows.Forms.CheckBox
        Me.lblCurreny = New System.Windows.Forms.Label
        Me.pnlExpensesBy1101 = New System.Windows.Forms.Panel
        Me.chkExpensesBy1101 = New System.Windows.Forms.CheckBox
        Me.lblExpensesBy1101 = New System.Windows.Forms.Label
        Me.pnlSendSupClient = New System.Windows.Forms.Panel
        Me.ChkSendClient = New System.Windows.Forms.CheckBox
        Me.lblSendSupClient = New System.Windows.Forms.Label
        Me.pnlLocation = New System.Windows.Forms.Panel
        Me.numCpsRecord = New System.Windows.Forms.NumericUpDown
        Me.lblCompressNum = New System.Windows.Forms.Label
        Me.gbppara4 = New System.Windows.Forms.TabPage
        Me.pnlServerSet = New System.Windows.Forms.Panel
        Me.cmbClientCreditManage = New System.Windows.Forms.ComboBox
        Me.lblClientCreditManage = New System.Windows.Forms.Label
        Me.chkTax = New System.Windows.Forms.CheckBox
        Me.lblTax = New System.Windows.Forms.Label
        Me.lblTaxRate = New System.Windows.Forms.Label
        Me.txtTaxRate = New System.Windows.Forms.TextBox
        Me.lblJWarningDate = New System.Windows.Forms.Label
        Me.lblday = New System.Windows.Forms.Label
        Me.nudJWarningDate = New System.Windows.Forms.NumericUpDown
        Me.tbpPara3 = New System.Windows.Forms.TabPage
        Me.lblExplain = New System.Windows.Forms.Label
        Me.lblVerExplain = New System.Windows.Forms.Label
        Me.chkUseProduct1 = New System.Windows.Forms.CheckBox
        Me.lblUseProduct1 = New System.Windows.Forms.Label
        Me.pnlUIServer.SuspendLayout()
        Me.TbcAcc.SuspendLayout()
        Me.tbpBasic.SuspendLayout()
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.pnlYM.SuspendLayout()
        CType(Me.nudPriceDecimalBit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudUseYear, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudUseMonth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudQtyDecimalBit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlCostMethod.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.pnlElect.SuspendLayout()
        Me.pnlClothing.SuspendLayout()
        CType(Me.nudCutBarCodeBit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudSizeCodeBit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudColorCodeBit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tbpPara1.SuspendLayout()
        Me.FlowLayoutPanel3.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.pnlFaintly.SuspendLayout()
        Me.pnlUsePresent.SuspendLayout()
        Me.pnlUseSort.SuspendLayout()
        Me.pnlUseQC.SuspendLayout()
        Me.pnlUseFun.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.pnlUseAccClrBill.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.pnlCardCom.SuspendLayout()
        Me.pnlCardPwd.SuspendLayout()
        Me.Panel8.SuspendLayout()
        Me.tbpPara2.SuspendLayout()
        Me.FlowLayoutPanel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.pnlCurreny.SuspendLayout()
        Me.pnlExpensesBy1101.SuspendLayout()
        Me.pnlSendSupClient.SuspendLayout()
        Me.pnlLocation.SuspendLayout()
        CType(Me.numCpsRecord, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbppara4.SuspendLayout()
        Me.pnlServerSet.SuspendLayout()
        CType(Me.nudJWarningDate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlUIServer
        '
        Me.pnlUIServer.Controls.Add(Me.lblVerExplain)
        Me.pnlUIServer.Controls.Add(Me.lblExplain)
        Me.pnlUIServer.Controls.Add(Me.TbcAcc)
        Me.pnlUIServer.Controls.Add(Me.btnPCacel)
        Me.pnlUIServer.Controls.Add(Me.btnPSure)
        Me.pnlUIServer.Size = New System.Drawing.Size(648, 438)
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
        'lblAccountCode
        '
        Me.lblAccountCode.Location = New System.Drawing.Point(3, 6)
        Me.lblAccountCode.Name = "lblAccountCode"
        Me.lblAccountCode.Size = New System.Drawing.Size(96, 17)
        Me.lblAccountCode.TabIndex = 0
        Me.lblAccountCode.Text = "账套编号："
        Me.lblAccountCode.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblAccountName
        '
        Me.lblAccountName.Location = New System.Drawing.Point(3, 60)
        Me.lblAccountName.Name = "lblAccountName"
        Me.lblAccountName.Size = New System.Drawing.Size(96, 17)
        Me.lblAccountName.TabIndex = 3
        Me.lblAccountName.Text = "账套名称："
        Me.lblAccountName.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblDataName
        '
        Me.lblDataName.Location = New System.Drawing.Point(3, 33)
        Me.lblDataName.Name = "lblDataName"
        Me.lblDataName.Size = New System.Drawing.Size(96, 17)
        Me.lblDataName.TabIndex = 5
        Me.lblDataName.Text = "数据库名称："
        Me.lblDataName.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtAccountCode
        '
        Me.txtAccountCode.BackColor = System.Drawing.SystemColors.Window
        Me.txtAccountCode.Location = New System.Drawing.Point(115, 2)
        Me.txtAccountCode.MaxLength = 5
        Me.txtAccountCode.Name = "txtAccountCode"
        Me.txtAccountCode.Size = New System.Drawing.Size(168, 21)
        Me.txtAccountCode.TabIndex = 1
        '
        'txtAccountName
        '
        Me.txtAccountName.Location = New System.Drawing.Point(115, 56)
        Me.txtAccountName.MaxLength = 50
        Me.txtAccountName.Name = "txtAccountName"
        Me.txtAccountName.Size = New System.Drawing.Size(168, 21)
        Me.txtAccountName.TabIndex = 4
        '
        'txtDataName
        '
        Me.txtDataName.BackColor = System.Drawing.SystemColors.Window
        Me.txtDataName.Enabled = False
        Me.txtDataName.Location = New System.Drawing.Point(115, 29)
        Me.txtDataName.MaxLength = 50
        Me.txtDataName.Name = "txtDataName"
        Me.txtDataName.Size = New System.Drawing.Size(168, 21)
        Me.txtDataName.TabIndex = 2
        '
        'chkModityBillCode
        '
        Me.chkModityBillCode.Checked = True
        Me.chkModityBillCode.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkModityBillCode.Enabled = False
        Me.chkModityBillCode.Location = New System.Drawing.Point(433, 55)
        Me.chkModityBillCode.Name = "chkModityBillCode"
        Me.chkModityBillCode.Size = New System.Drawing.Size(16, 16)
        Me.chkModityBillCode.TabIndex = 21
        Me.chkModityBillCode.Visible = False
        '
        'chkNetAdvise
        '
        Me.chkNetAdvise.Location = New System.Drawing.Point(240, 55)
        Me.chkNetAdvise.Name = "chkNetAdvise"
        Me.chkNetAdvise.Size = New System.Drawing.Size(16, 18)
        Me.chkNetAdvise.TabIndex = 20
        Me.tipServer.SetToolTip(Me.chkNetAdvise, "选中此项，将在不同客户机进行信息通知(包括业务通知和聊天)，每隔30秒刷新一次")
        '
        'lblNetAdvise
        '
        Me.lblNetAdvise.Location = New System.Drawing.Point(17, 56)
        Me.lblNetAdvise.Name = "lblNetAdvise"
        Me.lblNetAdvise.Size = New System.Drawing.Size(200, 17)
        Me.lblNetAdvise.TabIndex = 16
        Me.lblNetAdvise.Text = "启用网上即时业务通知："
        Me.lblNetAdvise.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.tipServer.SetToolTip(Me.lblNetAdvise, "选中此项，将在不同客户机进行信息通知(包括业务通知和聊天)，每隔30秒刷新一次")
        '
        'lblModityBillCode
        '
        Me.lblModityBillCode.AutoSize = True
        Me.lblModityBillCode.Location = New System.Drawing.Point(302, 57)
        Me.lblModityBillCode.Name = "lblModityBillCode"
        Me.lblModityBillCode.Size = New System.Drawing.Size(125, 12)
        Me.lblModityBillCode.TabIndex = 14
        Me.lblModityBillCode.Text = "单据号使用系统编号："
        Me.lblModityBillCode.Visible = False
        '
        'lblSameGoodsToSameBill
        '
        Me.lblSameGoodsToSameBill.Location = New System.Drawing.Point(294, 80)
        Me.lblSameGoodsToSameBill.Name = "lblSameGoodsToSameBill"
        Me.lblSameGoodsToSameBill.Size = New System.Drawing.Size(155, 17)
        Me.lblSameGoodsToSameBill.TabIndex = 23
        Me.lblSameGoodsToSameBill.Text = "同一单据可重复同一货品："
        Me.lblSameGoodsToSameBill.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.tipServer.SetToolTip(Me.lblSameGoodsToSameBill, "不适用于IT电子行业、手机通讯行业、服装鞋帽行")
        Me.lblSameGoodsToSameBill.Visible = False
        '
        'btnPCacel
        '
        Me.btnPCacel.BackColor = System.Drawing.SystemColors.Control
        Me.btnPCacel.Location = New System.Drawing.Point(335, 409)
        Me.btnPCacel.Name = "btnPCacel"
        Me.btnPCacel.Size = New System.Drawing.Size(88, 23)
        Me.btnPCacel.TabIndex = 54
        Me.btnPCacel.Text = "取消(&X)"
        Me.btnPCacel.UseVisualStyleBackColor = True
        '
        'btnPSure
        '
        Me.btnPSure.BackColor = System.Drawing.SystemColors.Control
        Me.btnPSure.Location = New System.Drawing.Point(207, 409)
        Me.btnPSure.Name = "btnPSure"
        Me.btnPSure.Size = New System.Drawing.Size(88, 23)
        Me.btnPSure.TabIndex = 53
        Me.btnPSure.Text = "确定(&O)"
        Me.btnPSure.UseVisualStyleBackColor = True
        '
        'lblUnitName
        '
        Me.lblUnitName.Location = New System.Drawing.Point(3, 9)
        Me.lblUnitName.Name = "lblUnitName"
        Me.lblUnitName.Size = New System.Drawing.Size(96, 17)
        Me.lblUnitName.TabIndex = 7
        Me.lblUnitName.Text = "公司名称："
        Me.lblUnitName.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblUnitTel
        '
        Me.lblUnitTel.Location = New System.Drawing.Point(3, 36)
        Me.lblUnitTel.Name = "lblUnitTel"
        Me.lblUnitTel.Size = New System.Drawing.Size(96, 17)
        Me.lblUnitTel.TabIndex = 9
        Me.lblUnitTel.Text = "电    话："
        Me.lblUnitTel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtUnitName
        '
        Me.txtUnitName.Location = New System.Drawing.Point(115, 5)
        Me.txtUnitName.MaxLength = 100
        Me.txtUnitName.Name = "txtUnitName"
        Me.txtUnitName.Size = New System.Drawing.Size(272, 21)
        Me.txtUnitName.TabIndex = 6
        '
        'txtUnitTel
        '
        Me.txtUnitTel.Location = New System.Drawing.Point(115, 32)
        Me.txtUnitTel.MaxLength = 20
        Me.txtUnitTel.Name = "txtUnitTel"
        Me.txtUnitTel.Size = New System.Drawing.Size(272, 21)
        Me.txtUnitTel.TabIndex = 7
        '
        'TbcAcc
        '
        Me.TbcAcc.Controls.Add(Me.tbpBasic)
        Me.TbcAcc.Controls.Add(Me.tbpPara1)
        Me.TbcAcc.Controls.Add(Me.tbpPara2)
        Me.TbcAcc.Controls.Add(Me.gbppara4)
        Me.TbcAcc.Controls.Add(Me.tbpPara3)
        Me.TbcAcc.Location = New System.Drawing.Point(12, 26)
        Me.TbcAcc.Multiline = True
        Me.TbcAcc.Name = "TbcAcc"
        Me.TbcAcc.SelectedIndex = 0
        Me.TbcAcc.Size = New System.Drawing.Size(624, 356)
        Me.TbcAcc.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        Me.TbcAcc.TabIndex = 55
        '
        'tbpBasic
        '
        Me.tbpBasic.BackColor = System.Drawing.Color.Transparent
        Me.tbpBasic.Controls.Add(Me.FlowLayoutPanel1)
        Me.tbpBasic.Location = New System.Drawing.Point(4, 21)
        Me.tbpBasic.Name = "tbpBasic"
        Me.tbpBasic.Size = New System.Drawing.Size(616, 331)
        Me.tbpBasic.TabIndex = 3
        Me.tbpBasic.Text = "基本参数"
        Me.tbpBasic.UseVisualStyleBackColor = True
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.Controls.Add(Me.Panel1)
        Me.FlowLayoutPanel1.Controls.Add(Me.pnlYM)
        Me.FlowLayoutPanel1.Controls.Add(Me.pnlCostMethod)
        Me.FlowLayoutPanel1.Controls.Add(Me.Panel2)
        Me.FlowLayoutPanel1.Controls.Add(Me.pnlElect)
        Me.FlowLayoutPanel1.Controls.Add(Me.pnlClothing)
        Me.FlowLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.FlowLayoutPanel1.Margin = New System.Windows.Forms.Padding(0)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(616, 331)
        Me.FlowLayoutPanel1.TabIndex = 80
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.lblDataName)
        Me.Panel1.Controls.Add(Me.txtAccountCode)
        Me.Panel1.Controls.Add(Me.txtAccountName)
        Me.Panel1.Controls.Add(Me.lblAccountCode)
        Me.Panel1.Controls.Add(Me.lblVer)
        Me.Panel1.Controls.Add(Me.lblAccountName)
        Me.Panel1.Controls.Add(Me.cmbVer)
        Me.Panel1.Controls.Add(Me.txtDataName)
        Me.Panel1.Location = New System.Drawing.Point(4, 1)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(1, 1, 1, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(292, 110)
        Me.Panel1.TabIndex = 0
        '
        'lblVer
        '
        Me.lblVer.Location = New System.Drawing.Point(3, 86)
        Me.lblVer.Name = "lblVer"
        Me.lblVer.Size = New System.Drawing.Size(96, 17)
        Me.lblVer.TabIndex = 61
        Me.lblVer.Text = "所属行业："
        Me.lblVer.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cmbVer
        '
        Me.cmbVer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbVer.Items.AddRange(New Object() {"通用行业", "IT电子行业", "手机通讯行业", "服装鞋帽行业", "食品及化妆品行业", "饰品及工艺品行业", "超市便利店行业", "门锁行业", "美容行业", "餐饮行业"})
        Me.cmbVer.Location = New System.Drawing.Point(115, 83)
        Me.cmbVer.Name = "cmbVer"
        Me.cmbVer.Size = New System.Drawing.Size(168, 20)
        Me.cmbVer.TabIndex = 3
        '
        'pnlYM
        '
        Me.pnlYM.Controls.Add(Me.nudPriceDecimalBit)
        Me.pnlYM.Controls.Add(Me.nudUseYear)
        Me.pnlYM.Controls.Add(Me.lblUseYM)
        Me.pnlYM.Controls.Add(Me.lblPriceDecimalBit)
        Me.pnlYM.Controls.Add(Me.nudUseMonth)
        Me.pnlYM.Controls.Add(Me.nudQtyDecimalBit)
        Me.pnlYM.Controls.Add(Me.lblQtyDecimalBit)
        Me.pnlYM.Controls.Add(Me.lblUseYMText)
        Me.pnlYM.Location = New System.Drawing.Point(298, 1)
        Me.pnlYM.Margin = New System.Windows.Forms.Padding(1)
        Me.pnlYM.Name = "pnlYM"
        Me.pnlYM.Size = New System.Drawing.Size(277, 104)
        Me.pnlYM.TabIndex = 79
        '
        'nudPriceDecimalBit
        '
        Me.nudPriceDecimalBit.BackColor = System.Drawing.SystemColors.Window
        Me.nudPriceDecimalBit.Location = New System.Drawing.Point(115, 43)
        Me.nudPriceDecimalBit.Maximum = New Decimal(New Integer() {6, 0, 0, 0})
        Me.nudPriceDecimalBit.Name = "nudPriceDecimalBit"
        Me.nudPriceDecimalBit.Size = New System.Drawing.Size(48, 21)
        Me.nudPriceDecimalBit.TabIndex = 14
        Me.nudPriceDecimalBit.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.nudPriceDecimalBit.Value = New Decimal(New Integer() {2, 0, 0, 0})
        '
        'nudUseYear
        '
        Me.nudUseYear.BackColor = System.Drawing.SystemColors.Window
        Me.nudUseYear.Location = New System.Drawing.Point(115, 16)
        Me.nudUseYear.Maximum = New Decimal(New Integer() {2099, 0, 0, 0})
        Me.nudUseYear.Minimum = New Decimal(New Integer() {1990, 0, 0, 0})
        Me.nudUseYear.Name = "nudUseYear"
        Me.nudUseYear.Size = New System.Drawing.Size(48, 21)
        Me.nudUseYear.TabIndex = 12
        Me.nudUseYear.Value = New Decimal(New Integer() {2008, 0, 0, 0})
        '
        'lblUseYM
        '
        Me.lblUseYM.Location = New System.Drawing.Point(3, 19)
        Me.lblUseYM.Name = "lblUseYM"
        Me.lblUseYM.Size = New System.Drawing.Size(106, 19)
        Me.lblUseYM.TabIndex = 66
        Me.lblUseYM.Text = "*启用年月："
        Me.lblUseYM.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblPriceDecimalBit
        '
        Me.lblPriceDecimalBit.Location = New System.Drawing.Point(2, 46)
        Me.lblPriceDecimalBit.Name = "lblPriceDecimalBit"
        Me.lblPriceDecimalBit.Size = New System.Drawing.Size(107, 17)
        Me.lblPriceDecimalBit.TabIndex = 63
        Me.lblPriceDecimalBit.Text = "*单价小数位："
        Me.lblPriceDecimalBit.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'nudUseMonth
        '
        Me.nudUseMonth.BackColor = System.Drawing.SystemColors.Window
        Me.nudUseMonth.Location = New System.Drawing.Point(192, 16)
        Me.nudUseMonth.Maximum = New Decimal(New Integer() {12, 0, 0, 0})
        Me.nudUseMonth.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudUseMonth.Name = "nudUseMonth"
        Me.nudUseMonth.Size = New System.Drawing.Size(48, 21)
        Me.nudUseMonth.TabIndex = 13
        Me.nudUseMonth.Value = New Decimal(New Integer() {8, 0, 0, 0})
        '
        'nudQtyDecimalBit
        '
        Me.nudQtyDecimalBit.BackColor = System.Drawing.SystemColors.Window
        Me.nudQtyDecimalBit.Location = New System.Drawing.Point(115, 70)
        Me.nudQtyDecimalBit.Maximum = New Decimal(New Integer() {6, 0, 0, 0})
        Me.nudQtyDecimalBit.Name = "nudQtyDecimalBit"
        Me.nudQtyDecimalBit.Size = New System.Drawing.Size(48, 21)
        Me.nudQtyDecimalBit.TabIndex = 15
        Me.nudQtyDecimalBit.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.nudQtyDecimalBit.Value = New Decimal(New Integer() {2, 0, 0, 0})
        '
        'lblQtyDecimalBit
        '
        Me.lblQtyDecimalBit.Location = New System.Drawing.Point(4, 72)
        Me.lblQtyDecimalBit.Name = "lblQtyDecimalBit"
        Me.lblQtyDecimalBit.Size = New System.Drawing.Size(105, 17)
        Me.lblQtyDecimalBit.TabIndex = 69
        Me.lblQtyDecimalBit.Text = "*数量小数位："
        Me.lblQtyDecimalBit.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblUseYMText
        '
        Me.lblUseYMText.Location = New System.Drawing.Point(113, 18)
        Me.lblUseYMText.Name = "lblUseYMText"
        Me.lblUseYMText.Size = New System.Drawing.Size(160, 16)
        Me.lblUseYMText.TabIndex = 67
        Me.lblUseYMText.Text = "         年 　 　  　　月"
        Me.lblUseYMText.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlCostMethod
        '
        Me.pnlCostMethod.Controls.Add(Me.cmbCostMethod)
        Me.pnlCostMethod.Controls.Add(Me.lblCostMethod)
        Me.pnlCostMethod.Location = New System.Drawing.Point(4, 111)
        Me.pnlCostMethod.Margin = New System.Windows.Forms.Padding(1, 0, 1, 0)
        Me.pnlCostMethod.Name = "pnlCostMethod"
        Me.pnlCostMethod.Size = New System.Drawing.Size(282, 29)
        Me.pnlCostMethod.TabIndex = 5
        '
        'cmbCostMethod
        '
        Me.cmbCostMethod.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCostMethod.Enabled = False
        Me.cmbCostMethod.Items.AddRange(New Object() {"全月平均法", "先进先出法"})
        Me.cmbCostMethod.Location = New System.Drawing.Point(115, 3)
        Me.cmbCostMethod.Name = "cmbCostMethod"
        Me.cmbCostMethod.Size = New System.Drawing.Size(128, 20)
        Me.cmbCostMethod.TabIndex = 5
        '
        'lblCostMethod
        '
        Me.lblCostMethod.Location = New System.Drawing.Point(-141, 7)
        Me.lblCostMethod.Name = "lblCostMethod"
        Me.lblCostMethod.Size = New System.Drawing.Size(240, 17)
        Me.lblCostMethod.TabIndex = 5
        Me.lblCostMethod.Text = "*成本计价方法："
        Me.lblCostMethod.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.lblUnitName)
        Me.Panel2.Controls.Add(Me.txtUnitName)
        Me.Panel2.Controls.Add(Me.lblUnitTel)
        Me.Panel2.Controls.Add(Me.txtUnitTel)
        Me.Panel2.Location = New System.Drawing.Point(4, 140)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(1, 0, 1, 1)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(395, 57)
        Me.Panel2.TabIndex = 81
        '
        'pnlElect
        '
        Me.pnlElect.Controls.Add(Me.chkRepProduct)
        Me.pnlElect.Controls.Add(Me.lblRepProduct)
        Me.pnlElect.Controls.Add(Me.chkUseProduct)
        Me.pnlElect.Controls.Add(Me.lblUseProduct)
        Me.pnlElect.Location = New System.Drawing.Point(4, 199)
        Me.pnlElect.Margin = New System.Windows.Forms.Padding(1)
        Me.pnlElect.Name = "pnlElect"
        Me.pnlElect.Size = New System.Drawing.Size(360, 52)
        Me.pnlElect.TabIndex = 78
        '
        'chkRepProduct
        '
        Me.chkRepProduct.Location = New System.Drawing.Point(221, 29)
        Me.chkRepProduct.Name = "chkRepProduct"
        Me.chkRepProduct.Size = New System.Drawing.Size(16, 16)
        Me.chkRepProduct.TabIndex = 60
        Me.tipServer.SetToolTip(Me.chkRepProduct, "选中此项，已录入过的序列号(包含不同商品)不能重复录入，否则为可以。")
        '
        'lblRepProduct
        '
        Me.lblRepProduct.AutoSize = True
        Me.lblRepProduct.Location = New System.Drawing.Point(3, 30)
        Me.lblRepProduct.Name = "lblRepProduct"
        Me.lblRepProduct.Size = New System.Drawing.Size(161, 12)
        Me.lblRepProduct.TabIndex = 61
        Me.lblRepProduct.Text = "不同商品序列号不允许重复："
        '
        'chkUseProduct
        '
        Me.chkUseProduct.Location = New System.Drawing.Point(221, 5)
        Me.chkUseProduct.Name = "chkUseProduct"
        Me.chkUseProduct.Size = New System.Drawing.Size(16, 16)
        Me.chkUseProduct.TabIndex = 8
        Me.tipServer.SetToolTip(Me.chkUseProduct, "选中此项，序列号只在出库时输入，入库时不输入；否则，入库需要输入序列号，出库时如该仓库没有库存的序列号将不能保存")
        '
        'lblUseProduct
        '
        Me.lblUseProduct.AutoSize = True
        Me.lblUseProduct.Location = New System.Drawing.Point(8, 6)
        Me.lblUseProduct.Name = "lblUseProduct"
        Me.lblUseProduct.Size = New System.Drawing.Size(155, 12)
        Me.lblUseProduct.TabIndex = 59
        Me.lblUseProduct.Text = "序列号只管出库,不管入库："
        '
        'pnlClothing
        '
        Me.pnlClothing.Controls.Add(Me.lblCutBarCodeBit)
        Me.pnlClothing.Controls.Add(Me.nudCutBarCodeBit)
        Me.pnlClothing.Controls.Add(Me.cmbCutBarCode)
        Me.pnlClothing.Controls.Add(Me.lblCutBarCode)
        Me.pnlClothing.Controls.Add(Me.cmbBarCodeMethod)
        Me.pnlClothing.Controls.Add(Me.lblBarCodeMethod)
        Me.pnlClothing.Controls.Add(Me.lblSizeCodeBit)
        Me.pnlClothing.Controls.Add(Me.nudSizeCodeBit)
        Me.pnlClothing.Controls.Add(Me.lblColorCodeBit)
        Me.pnlClothing.Controls.Add(Me.nudColorCodeBit)
        Me.pnlClothing.Location = New System.Drawing.Point(4, 253)
        Me.pnlClothing.Margin = New System.Windows.Forms.Padding(1)
        Me.pnlClothing.Name = "pnlClothing"
        Me.pnlClothing.Size = New System.Drawing.Size(587, 83)
        Me.pnlClothing.TabIndex = 77
        '
        'lblCutBarCodeBit
        '
        Me.lblCutBarCodeBit.AutoSize = True
        Me.lblCutBarCodeBit.Location = New System.Drawing.Point(254, 33)
        Me.lblCutBarCodeBit.Name = "lblCutBarCodeBit"
        Me.lblCutBarCodeBit.Size = New System.Drawing.Size(53, 12)
        Me.lblCutBarCodeBit.TabIndex = 67
        Me.lblCutBarCodeBit.Text = "截去位数"
        Me.lblCutBarCodeBit.Visible = False
        '
        'nudCutBarCodeBit
        '
        Me.nudCutBarCodeBit.BackColor = System.Drawing.SystemColors.Window
        Me.nudCutBarCodeBit.Location = New System.Drawing.Point(322, 28)
        Me.nudCutBarCodeBit.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nudCutBarCodeBit.Name = "nudCutBarCodeBit"
        Me.nudCutBarCodeBit.Size = New System.Drawing.Size(38, 21)
        Me.nudCutBarCodeBit.TabIndex = 66
        Me.nudCutBarCodeBit.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.nudCutBarCodeBit.Value = New Decimal(New Integer() {3, 0, 0, 0})
        Me.nudCutBarCodeBit.Visible = False
        '
        'cmbCutBarCode
        '
        Me.cmbCutBarCode.BackColor = System.Drawing.SystemColors.Window
        Me.cmbCutBarCode.DropDownHeight = 120
        Me.cmbCutBarCode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCutBarCode.DropDownWidth = 150
        Me.cmbCutBarCode.IntegralHeight = False
        Me.cmbCutBarCode.ItemHeight = 12
        Me.cmbCutBarCode.Items.AddRange(New Object() {"不使用", "截去条码前面部分", "截去条码后面部分"})
        Me.cmbCutBarCode.Location = New System.Drawing.Point(390, 3)
        Me.cmbCutBarCode.Name = "cmbCutBarCode"
        Me.cmbCutBarCode.Size = New System.Drawing.Size(164, 20)
        Me.cmbCutBarCode.TabIndex = 65
        '
        'lblCutBarCode
        '
        Me.lblCutBarCode.AutoSize = True
        Me.lblCutBarCode.Location = New System.Drawing.Point(253, 6)
        Me.lblCutBarCode.Name = "lblCutBarCode"
        Me.lblCutBarCode.Size = New System.Drawing.Size(131, 12)
        Me.lblCutBarCode.TabIndex = 64
        Me.lblCutBarCode.Text = "截去POS录入条码位数："
        Me.lblCutBarCode.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cmbBarCodeMethod
        '
        Me.cmbBarCodeMethod.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBarCodeMethod.Items.AddRange(New Object() {"系统生成", "手工生成"})
        Me.cmbBarCodeMethod.Location = New System.Drawing.Point(114, 3)
        Me.cmbBarCodeMethod.Name = "cmbBarCodeMethod"
        Me.cmbBarCodeMethod.Size = New System.Drawing.Size(100, 20)
        Me.cmbBarCodeMethod.TabIndex = 9
        Me.tipServer.SetToolTip(Me.cmbBarCodeMethod, "系统生成：条码＝货品编码+颜色编码+尺码编码    手工生成：由用户自定义输入或自动生成")
        '
        'lblBarCodeMethod
        '
        Me.lblBarCodeMethod.Location = New System.Drawing.Point(-44, 6)
        Me.lblBarCodeMethod.Name = "lblBarCodeMethod"
        Me.lblBarCodeMethod.Size = New System.Drawing.Size(152, 17)
        Me.lblBarCodeMethod.TabIndex = 63
        Me.lblBarCodeMethod.Text = "条码生成方案："
        Me.lblBarCodeMethod.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.tipServer.SetToolTip(Me.lblBarCodeMethod, "系统生成：条码＝货品编码+颜色编码+尺码编码    手工生成：由用户自定义输入或自动生成")
        '
        'lblSizeCodeBit
        '
        Me.lblSizeCodeBit.Location = New System.Drawing.Point(-43, 59)
        Me.lblSizeCodeBit.Name = "lblSizeCodeBit"
        Me.lblSizeCodeBit.Size = New System.Drawing.Size(152, 17)
        Me.lblSizeCodeBit.TabIndex = 61
        Me.lblSizeCodeBit.Text = "*尺码编码位数："
        Me.lblSizeCodeBit.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'nudSizeCodeBit
        '
        Me.nudSizeCodeBit.BackColor = System.Drawing.SystemColors.Window
        Me.nudSizeCodeBit.Location = New System.Drawing.Point(157, 55)
        Me.nudSizeCodeBit.Name = "nudSizeCodeBit"
        Me.nudSizeCodeBit.Size = New System.Drawing.Size(57, 21)
        Me.nudSizeCodeBit.TabIndex = 11
        Me.nudSizeCodeBit.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblColorCodeBit
        '
        Me.lblColorCodeBit.Location = New System.Drawing.Point(-44, 33)
        Me.lblColorCodeBit.Name = "lblColorCodeBit"
        Me.lblColorCodeBit.Size = New System.Drawing.Size(152, 17)
        Me.lblColorCodeBit.TabIndex = 59
        Me.lblColorCodeBit.Text = "*颜色编码位数："
        Me.lblColorCodeBit.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'nudColorCodeBit
        '
        Me.nudColorCodeBit.BackColor = System.Drawing.SystemColors.Window
        Me.nudColorCodeBit.Location = New System.Drawing.Point(157, 28)
        Me.nudColorCodeBit.Name = "nudColorCodeBit"
        Me.nudColorCodeBit.Size = New System.Drawing.Size(57, 21)
        Me.nudColorCodeBit.TabIndex = 10
        Me.nudColorCodeBit.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tbpPara1
        '
        Me.tbpPara1.BackColor = System.Drawing.Color.Transparent
        Me.tbpPara1.Controls.Add(Me.FlowLayoutPanel3)
        Me.tbpPara1.Location = New System.Drawing.Point(4, 21)
        Me.tbpPara1.Name = "tbpPara1"
        Me.tbpPara1.Size = New System.Drawing.Size(616, 331)
        Me.tbpPara1.TabIndex = 0
        Me.tbpPara1.Text = "功能选项"
        Me.tbpPara1.UseVisualStyleBackColor = True
        '
        'FlowLayoutPanel3
        '
        Me.FlowLayoutPanel3.Controls.Add(Me.Panel4)
        Me.FlowLayoutPanel3.Controls.Add(Me.pnlUsePresent)
        Me.FlowLayoutPanel3.Controls.Add(Me.pnlUseSort)
        Me.FlowLayoutPanel3.Controls.Add(Me.pnlUseQC)
        Me.FlowLayoutPanel3.Controls.Add(Me.pnlUseFun)
        Me.FlowLayoutPanel3.Controls.Add(Me.Panel5)
        Me.FlowLayoutPanel3.Controls.Add(Me.pnlUseAccClrBill)
        Me.FlowLayoutPanel3.Controls.Add(Me.Panel6)
        Me.FlowLayoutPanel3.Controls.Add(Me.Panel7)
        Me.FlowLayoutPanel3.Controls.Add(Me.Panel8)
        Me.FlowLayoutPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FlowLayoutPanel3.Location = New System.Drawing.Point(0, 0)
        Me.FlowLayoutPanel3.Name = "FlowLayoutPanel3"
        Me.FlowLayoutPanel3.Size = New System.Drawing.Size(616, 331)
        Me.FlowLayoutPanel3.TabIndex = 109
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.lblNotModifyBill)
        Me.Panel4.Controls.Add(Me.lblSameGoodsToSameBill)
        Me.Panel4.Controls.Add(Me.chkNetAdvise)
        Me.Panel4.Controls.Add(Me.chkDeptGoods)
        Me.Panel4.Controls.Add(Me.chkModityBillCode)
        Me.Panel4.Controls.Add(Me.pnlFaintly)
        Me.Panel4.Controls.Add(Me.lblModityBillCode)
        Me.Panel4.Controls.Add(Me.lblNetAdvise)
        Me.Panel4.Controls.Add(Me.chkSameGoodsToSameBill)
        Me.Panel4.Controls.Add(Me.chkNotModifyBill)
        Me.Panel4.Controls.Add(Me.lblGoodsClientFuzzySeek)
        Me.Panel4.Controls.Add(Me.chkGoodsClientFuzzySeek)
        Me.Panel4.Controls.Add(Me.chkUsePYCode)
        Me.Panel4.Location = New System.Drawing.Point(0, 0)
        Me.Panel4.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(551, 100)
        Me.Panel4.TabIndex = 108
        '
        'lblNotModifyBill
        '
        Me.lblNotModifyBill.Location = New System.Drawing.Point(17, 11)
        Me.lblNotModifyBill.Name = "lblNotModifyBill"
        Me.lblNotModifyBill.Size = New System.Drawing.Size(200, 17)
        Me.lblNotModifyBill.TabIndex = 63
        Me.lblNotModifyBill.Text = "允许修改单据："
        Me.lblNotModifyBill.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'chkDeptGoods
        '
        Me.chkDeptGoods.Location = New System.Drawing.Point(304, 11)
        Me.chkDeptGoods.Name = "chkDeptGoods"
        Me.chkDeptGoods.Size = New System.Drawing.Size(165, 20)
        Me.chkDeptGoods.TabIndex = 103
        Me.chkDeptGoods.Text = "货品指定机构使用"
        Me.tipServer.SetToolTip(Me.chkDeptGoods, "将货品指定给一个或者多个机构使用，没有被指定的机构将不能使用该货品．")
        '
        'pnlFaintly
        '
        Me.pnlFaintly.Controls.Add(Me.chkFaintly)
        Me.pnlFaintly.Controls.Add(Me.lblFaintly)
        Me.pnlFaintly.Location = New System.Drawing.Point(82, 76)
        Me.pnlFaintly.Name = "pnlFaintly"
        Me.pnlFaintly.Size = New System.Drawing.Size(176, 21)
        Me.pnlFaintly.TabIndex = 102
        Me.tipServer.SetToolTip(Me.pnlFaintly, "使用拼音码、货品名称全模糊查找")
        Me.pnlFaintly.Visible = False
        '
        'chkFaintly
        '
        Me.chkFaintly.AutoSize = True
        Me.chkFaintly.Location = New System.Drawing.Point(157, 3)
        Me.chkFaintly.Name = "chkFaintly"
        Me.chkFaintly.Size = New System.Drawing.Size(15, 14)
        Me.chkFaintly.TabIndex = 1
        Me.tipServer.SetToolTip(Me.chkFaintly, "使用拼音码、货品名称全模糊查找")
        Me.chkFaintly.UseVisualStyleBackColor = True
        '
        'lblFaintly
        '
        Me.lblFaintly.AutoSize = True
        Me.lblFaintly.Location = New System.Drawing.Point(3, 5)
        Me.lblFaintly.Name = "lblFaintly"
        Me.lblFaintly.Size = New System.Drawing.Size(131, 12)
        Me.lblFaintly.TabIndex = 0
        Me.lblFaintly.Text = "POS货品使用模糊查找："
        Me.tipServer.SetToolTip(Me.lblFaintly, "使用拼音码、货品名称全模糊查找")
        '
        'chkSameGoodsToSameBill
        '
        Me.chkSameGoodsToSameBill.Checked = True
        Me.chkSameGoodsToSameBill.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSameGoodsToSameBill.Location = New System.Drawing.Point(451, 78)
        Me.chkSameGoodsToSameBill.Name = "chkSameGoodsToSameBill"
        Me.chkSameGoodsToSameBill.Size = New System.Drawing.Size(16, 18)
        Me.chkSameGoodsToSameBill.TabIndex = 22
        Me.tipServer.SetToolTip(Me.chkSameGoodsToSameBill, "不适用于IT电子行业、手机通讯行业、服装鞋帽行")
        Me.chkSameGoodsToSameBill.Visible = False
        '
        'chkNotModifyBill
        '
        Me.chkNotModifyBill.Location = New System.Drawing.Point(240, 11)
        Me.chkNotModifyBill.Name = "chkNotModifyBill"
        Me.chkNotModifyBill.Size = New System.Drawing.Size(16, 18)
        Me.chkNotModifyBill.TabIndex = 16
        '
        'lblGoodsClientFuzzySeek
        '
        Me.lblGoodsClientFuzzySeek.Location = New System.Drawing.Point(17, 33)
        Me.lblGoodsClientFuzzySeek.Name = "lblGoodsClientFuzzySeek"
        Me.lblGoodsClientFuzzySeek.Size = New System.Drawing.Size(200, 17)
        Me.lblGoodsClientFuzzySeek.TabIndex = 65
        Me.lblGoodsClientFuzzySeek.Text = "货品、客户使用模糊查找："
        Me.lblGoodsClientFuzzySeek.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.tipServer.SetToolTip(Me.lblGoodsClientFuzzySeek, "表示输入货品或客户时可模糊查找，包括编码、名称、条形码")
        '
        'chkGoodsClientFuzzySeek
        '
        Me.chkGoodsClientFuzzySeek.Location = New System.Drawing.Point(240, 34)
        Me.chkGoodsClientFuzzySeek.Name = "chkGoodsClientFuzzySeek"
        Me.chkGoodsClientFuzzySeek.Size = New System.Drawing.Size(16, 16)
        Me.chkGoodsClientFuzzySeek.TabIndex = 18
        Me.tipServer.SetToolTip(Me.chkGoodsClientFuzzySeek, "表示输入货品或客户时可模糊查找，包括编码、名称、条形码")
        '
        'chkUsePYCode
        '
        Me.chkUsePYCode.Location = New System.Drawing.Point(304, 30)
        Me.chkUsePYCode.Name = "chkUsePYCode"
        Me.chkUsePYCode.Size = New System.Drawing.Size(165, 24)
        Me.chkUsePYCode.TabIndex = 19
        Me.chkUsePYCode.Text = "同时使用拼音查找"
        Me.chkUsePYCode.Visible = False
        '
        'pnlUsePresent
        '
        Me.pnlUsePresent.Controls.Add(Me.chkUsePresent)
        Me.pnlUsePresent.Controls.Add(Me.lblUsePresent)
        Me.pnlUsePresent.Location = New System.Drawing.Point(0, 100)
        Me.pnlUsePresent.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlUsePresent.Name = "pnlUsePresent"
        Me.pnlUsePresent.Size = New System.Drawing.Size(432, 24)
        Me.pnlUsePresent.TabIndex = 99
        '
        'chkUsePresent
        '
        Me.chkUsePresent.Location = New System.Drawing.Point(240, 3)
        Me.chkUsePresent.Name = "chkUsePresent"
        Me.chkUsePresent.Size = New System.Drawing.Size(16, 16)
        Me.chkUsePresent.TabIndex = 34
        '
        'lblUsePresent
        '
        Me.lblUsePresent.Location = New System.Drawing.Point(57, 5)
        Me.lblUsePresent.Name = "lblUsePresent"
        Me.lblUsePresent.Size = New System.Drawing.Size(160, 17)
        Me.lblUsePresent.TabIndex = 87
        Me.lblUsePresent.Text = "使用后台买一送一："
        Me.lblUsePresent.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'pnlUseSort
        '
        Me.pnlUseSort.Controls.Add(Me.chkUseSort)
        Me.pnlUseSort.Controls.Add(Me.lblUseSort)
        Me.pnlUseSort.Location = New System.Drawing.Point(0, 124)
        Me.pnlUseSort.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlUseSort.Name = "pnlUseSort"
        Me.pnlUseSort.Size = New System.Drawing.Size(432, 24)
        Me.pnlUseSort.TabIndex = 100
        '
        'chkUseSort
        '
        Me.chkUseSort.Location = New System.Drawing.Point(240, 3)
        Me.chkUseSort.Name = "chkUseSort"
        Me.chkUseSort.Size = New System.Drawing.Size(16, 16)
        Me.chkUseSort.TabIndex = 35
        '
        'lblUseSort
        '
        Me.lblUseSort.Location = New System.Drawing.Point(-7, 5)
        Me.lblUseSort.Name = "lblUseSort"
        Me.lblUseSort.Size = New System.Drawing.Size(224, 17)
        Me.lblUseSort.TabIndex = 87
        Me.lblUseSort.Text = "单据浏览/打印以货品编码升序排列："
        Me.lblUseSort.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'pnlUseQC
        '
        Me.pnlUseQC.Controls.Add(Me.chkUseQC)
        Me.pnlUseQC.Controls.Add(Me.lblUseQC)
        Me.pnlUseQC.Location = New System.Drawing.Point(0, 148)
        Me.pnlUseQC.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlUseQC.Name = "pnlUseQC"
        Me.pnlUseQC.Size = New System.Drawing.Size(432, 24)
        Me.pnlUseQC.TabIndex = 101
        Me.pnlUseQC.Visible = False
        '
        'chkUseQC
        '
        Me.chkUseQC.Location = New System.Drawing.Point(240, 3)
        Me.chkUseQC.Name = "chkUseQC"
        Me.chkUseQC.Size = New System.Drawing.Size(16, 16)
        Me.chkUseQC.TabIndex = 38
        Me.tipServer.SetToolTip(Me.chkUseQC, "选中此项，入库单将以质检单作为选单对象")
        '
        'lblUseQC
        '
        Me.lblUseQC.Location = New System.Drawing.Point(57, 5)
        Me.lblUseQC.Name = "lblUseQC"
        Me.lblUseQC.Size = New System.Drawing.Size(160, 17)
        Me.lblUseQC.TabIndex = 87
        Me.lblUseQC.Text = "入库单使用质检单："
        Me.lblUseQC.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.tipServer.SetToolTip(Me.lblUseQC, "选中此项，入库单将以质检单作为选单对象")
        '
        'pnlUseFun
        '
        Me.pnlUseFun.Controls.Add(Me.lblGoodsLowerestPriceManage)
        Me.pnlUseFun.Controls.Add(Me.cmbGoodsLowerestPriceManage)
        Me.pnlUseFun.Location = New System.Drawing.Point(0, 172)
        Me.pnlUseFun.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlUseFun.Name = "pnlUseFun"
        Me.pnlUseFun.Size = New System.Drawing.Size(411, 32)
        Me.pnlUseFun.TabIndex = 87
        '
        'lblGoodsLowerestPriceManage
        '
        Me.lblGoodsLowerestPriceManage.Location = New System.Drawing.Point(-15, 10)
        Me.lblGoodsLowerestPriceManage.Name = "lblGoodsLowerestPriceManage"
        Me.lblGoodsLowerestPriceManage.Size = New System.Drawing.Size(232, 17)
        Me.lblGoodsLowerestPriceManage.TabIndex = 69
        Me.lblGoodsLowerestPriceManage.Text = "后台货品最低售价管理："
        Me.lblGoodsLowerestPriceManage.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'cmbGoodsLowerestPriceManage
        '
        Me.cmbGoodsLowerestPriceManage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbGoodsLowerestPriceManage.Items.AddRange(New Object() {"不使用", "使用"})
        Me.cmbGoodsLowerestPriceManage.Location = New System.Drawing.Point(240, 7)
        Me.cmbGoodsLowerestPriceManage.Name = "cmbGoodsLowerestPriceManage"
        Me.cmbGoodsLowerestPriceManage.Size = New System.Drawing.Size(128, 20)
        Me.cmbGoodsLowerestPriceManage.TabIndex = 24
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.chkShortStock)
        Me.Panel5.Controls.Add(Me.cmbAllowShortStock)
        Me.Panel5.Controls.Add(Me.lblAllowShortStock)
        Me.Panel5.Location = New System.Drawing.Point(0, 204)
        Me.Panel5.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(606, 24)
        Me.Panel5.TabIndex = 110
        '
        'chkShortStock
        '
        Me.chkShortStock.Location = New System.Drawing.Point(375, 3)
        Me.chkShortStock.Name = "chkShortStock"
        Me.chkShortStock.Size = New System.Drawing.Size(228, 20)
        Me.chkShortStock.TabIndex = 105
        Me.chkShortStock.Text = "单张单据审核时检查"
        Me.tipServer.SetToolTip(Me.chkShortStock, "选中此项时，平时保存单据不检查是否够库存出库，只在审核单据时检查。(批量审核不检查)")
        '
        'cmbAllowShortStock
        '
        Me.cmbAllowShortStock.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAllowShortStock.FormattingEnabled = True
        Me.cmbAllowShortStock.Items.AddRange(New Object() {"不允许", "允许并且不提示", "允许并且提示"})
        Me.cmbAllowShortStock.Location = New System.Drawing.Point(240, 2)
        Me.cmbAllowShortStock.Name = "cmbAllowShortStock"
        Me.cmbAllowShortStock.Size = New System.Drawing.Size(128, 20)
        Me.cmbAllowShortStock.TabIndex = 104
        '
        'lblAllowShortStock
        '
        Me.lblAllowShortStock.Location = New System.Drawing.Point(17, 2)
        Me.lblAllowShortStock.Name = "lblAllowShortStock"
        Me.lblAllowShortStock.Size = New System.Drawing.Size(200, 17)
        Me.lblAllowShortStock.TabIndex = 66
        Me.lblAllowShortStock.Text = "负库存处理方式："
        Me.lblAllowShortStock.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'pnlUseAccClrBill
        '
        Me.pnlUseAccClrBill.Controls.Add(Me.cmbUseAccClrBill)
        Me.pnlUseAccClrBill.Controls.Add(Me.lblUseAccClrBill)
        Me.pnlUseAccClrBill.Location = New System.Drawing.Point(0, 228)
        Me.pnlUseAccClrBill.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlUseAccClrBill.Name = "pnlUseAccClrBill"
        Me.pnlUseAccClrBill.Size = New System.Drawing.Size(446, 30)
        Me.pnlUseAccClrBill.TabIndex = 88
        '
        'cmbUseAccClrBill
        '
        Me.cmbUseAccClrBill.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbUseAccClrBill.Items.AddRange(New Object() {"否", "是"})
        Me.cmbUseAccClrBill.Location = New System.Drawing.Point(241, 4)
        Me.cmbUseAccClrBill.Name = "cmbUseAccClrBill"
        Me.cmbUseAccClrBill.Size = New System.Drawing.Size(128, 20)
        Me.cmbUseAccClrBill.TabIndex = 25
        '
        'lblUseAccClrBill
        '
        Me.lblUseAccClrBill.Location = New System.Drawing.Point(-22, 7)
        Me.lblUseAccClrBill.Name = "lblUseAccClrBill"
        Me.lblUseAccClrBill.Size = New System.Drawing.Size(240, 17)
        Me.lblUseAccClrBill.TabIndex = 74
        Me.lblUseAccClrBill.Text = "收付款单使用多账户结算："
        Me.lblUseAccClrBill.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.lblCardType)
        Me.Panel6.Controls.Add(Me.cmbCardType)
        Me.Panel6.Location = New System.Drawing.Point(0, 258)
        Me.Panel6.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(372, 24)
        Me.Panel6.TabIndex = 110
        '
        'lblCardType
        '
        Me.lblCardType.Location = New System.Drawing.Point(65, 5)
        Me.lblCardType.Name = "lblCardType"
        Me.lblCardType.Size = New System.Drawing.Size(152, 18)
        Me.lblCardType.TabIndex = 98
        Me.lblCardType.Text = "IC读卡机类型："
        Me.lblCardType.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cmbCardType
        '
        Me.cmbCardType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCardType.Items.AddRange(New Object() {"不使用", "清华茂物M1", "明华RD-EB", "宇川YC-M2", "明华KRF-35"})
        Me.cmbCardType.Location = New System.Drawing.Point(240, 3)
        Me.cmbCardType.Name = "cmbCardType"
        Me.cmbCardType.Size = New System.Drawing.Size(128, 20)
        Me.cmbCardType.TabIndex = 97
        '
        'Panel7
        '
        Me.Panel7.Controls.Add(Me.pnlCardCom)
        Me.Panel7.Controls.Add(Me.pnlCardPwd)
        Me.Panel7.Location = New System.Drawing.Point(372, 258)
        Me.Panel7.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(195, 24)
        Me.Panel7.TabIndex = 111
        '
        'pnlCardCom
        '
        Me.pnlCardCom.Controls.Add(Me.cmbCardCom)
        Me.pnlCardCom.Controls.Add(Me.lblCardCom)
        Me.pnlCardCom.Location = New System.Drawing.Point(4, 0)
        Me.pnlCardCom.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlCardCom.Name = "pnlCardCom"
        Me.pnlCardCom.Size = New System.Drawing.Size(179, 21)
        Me.pnlCardCom.TabIndex = 107
        '
        'cmbCardCom
        '
        Me.cmbCardCom.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCardCom.FormattingEnabled = True
        Me.cmbCardCom.Items.AddRange(New Object() {"COM1", "COM2", "COM3", "COM4"})
        Me.cmbCardCom.Location = New System.Drawing.Point(76, 0)
        Me.cmbCardCom.Name = "cmbCardCom"
        Me.cmbCardCom.Size = New System.Drawing.Size(99, 20)
        Me.cmbCardCom.TabIndex = 1
        '
        'lblCardCom
        '
        Me.lblCardCom.Location = New System.Drawing.Point(7, 2)
        Me.lblCardCom.Name = "lblCardCom"
        Me.lblCardCom.Size = New System.Drawing.Size(64, 20)
        Me.lblCardCom.TabIndex = 0
        Me.lblCardCom.Text = "COM："
        Me.lblCardCom.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pnlCardPwd
        '
        Me.pnlCardPwd.Controls.Add(Me.lblCardPwd)
        Me.pnlCardPwd.Controls.Add(Me.txtCardPwd)
        Me.pnlCardPwd.Location = New System.Drawing.Point(3, 0)
        Me.pnlCardPwd.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlCardPwd.Name = "pnlCardPwd"
        Me.pnlCardPwd.Size = New System.Drawing.Size(179, 22)
        Me.pnlCardPwd.TabIndex = 106
        Me.tipServer.SetToolTip(Me.pnlCardPwd, "该密码由用户自定义，在读卡时以此密码检验是否本单位的卡。")
        '
        'lblCardPwd
        '
        Me.lblCardPwd.Location = New System.Drawing.Point(3, 1)
        Me.lblCardPwd.Name = "lblCardPwd"
        Me.lblCardPwd.Size = New System.Drawing.Size(68, 18)
        Me.lblCardPwd.TabIndex = 106
        Me.lblCardPwd.Text = "写卡密码："
        Me.lblCardPwd.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.tipServer.SetToolTip(Me.lblCardPwd, "该密码由用户自定义，在读卡时以此密码检验是否本单位的卡。")
        '
        'txtCardPwd
        '
        Me.txtCardPwd.Location = New System.Drawing.Point(76, 1)
        Me.txtCardPwd.Name = "txtCardPwd"
        Me.txtCardPwd.Size = New System.Drawing.Size(100, 21)
        Me.txtCardPwd.TabIndex = 105
        Me.tipServer.SetToolTip(Me.txtCardPwd, "该密码由用户自定义，在读卡时以此密码检验是否本单位的卡。")
        '
        'Panel8
        '
        Me.Panel8.Controls.Add(Me.chkUseAllotBill)
        Me.Panel8.Controls.Add(Me.lblUseAllotBill)
        Me.Panel8.Location = New System.Drawing.Point(0, 282)
        Me.Panel8.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(432, 24)
        Me.Panel8.TabIndex = 112
        Me.Panel8.Visible = False
        '
        'chkUseAllotBill
        '
        Me.chkUseAllotBill.Location = New System.Drawing.Point(241, 4)
        Me.chkUseAllotBill.Name = "chkUseAllotBill"
        Me.chkUseAllotBill.Size = New System.Drawing.Size(16, 18)
        Me.chkUseAllotBill.TabIndex = 23
        Me.tipServer.SetToolTip(Me.chkUseAllotBill, "选中此项，调拨送货单、内部销售单等单据将以配送准备单作为选单对象")
        Me.chkUseAllotBill.Visible = False
        '
        'lblUseAllotBill
        '
        Me.lblUseAllotBill.Location = New System.Drawing.Point(-22, 4)
        Me.lblUseAllotBill.Name = "lblUseAllotBill"
        Me.lblUseAllotBill.Size = New System.Drawing.Size(240, 17)
        Me.lblUseAllotBill.TabIndex = 78
        Me.lblUseAllotBill.Text = "使用配送准备单出库："
        Me.lblUseAllotBill.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.tipServer.SetToolTip(Me.lblUseAllotBill, "选中此项，调拨送货单、内部销售单等单据将以配送准备单作为选单对象")
        Me.lblUseAllotBill.Visible = False
        '
        'tbpPara2
        '
        Me.tbpPara2.BackColor = System.Drawing.Color.Transparent
        Me.tbpPara2.Controls.Add(Me.FlowLayoutPanel2)
        Me.tbpPara2.Location = New System.Drawing.Point(4, 21)
        Me.tbpPara2.Name = "tbpPara2"
        Me.tbpPara2.Size = New System.Drawing.Size(616, 331)
        Me.tbpPara2.TabIndex = 1
        Me.tbpPara2.Text = "个性设置"
        Me.tbpPara2.UseVisualStyleBackColor = True
        Me.tbpPara2.Visible = False
        '
        'FlowLayoutPanel2
        '
        Me.FlowLayoutPanel2.Controls.Add(Me.Panel3)
        Me.FlowLayoutPanel2.Controls.Add(Me.pnlCurreny)
        Me.FlowLayoutPanel2.Controls.Add(Me.pnlExpensesBy1101)
        Me.FlowLayoutPanel2.Controls.Add(Me.pnlSendSupClient)
        Me.FlowLayoutPanel2.Controls.Add(Me.pnlLocation)
        Me.FlowLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FlowLayoutPanel2.Location = New System.Drawing.Point(0, 0)
        Me.FlowLayoutPanel2.Name = "FlowLayoutPanel2"
        Me.FlowLayoutPanel2.Size = New System.Drawing.Size(616, 331)
        Me.FlowLayoutPanel2.TabIndex = 91
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.lblUseGoodsClr)
        Me.Panel3.Controls.Add(Me.chkJBillType)
        Me.Panel3.Controls.Add(Me.lblDispalySureForm)
        Me.Panel3.Controls.Add(Me.lblBillType)
        Me.Panel3.Controls.Add(Me.chkDispalySureForm)
        Me.Panel3.Controls.Add(Me.chkConsignmentConfirm)
        Me.Panel3.Controls.Add(Me.chkUseGoodsClr)
        Me.Panel3.Controls.Add(Me.lblConsignmentConfirm)
        Me.Panel3.Controls.Add(Me.lblDisplayStockQty)
        Me.Panel3.Controls.Add(Me.chkDisplayStockQty)
        Me.Panel3.Controls.Add(Me.chkReportMemo)
        Me.Panel3.Controls.Add(Me.lblReportMemo)
        Me.Panel3.Location = New System.Drawing.Point(3, 3)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(449, 140)
        Me.Panel3.TabIndex = 90
        '
        'lblUseGoodsClr
        '
        Me.lblUseGoodsClr.Location = New System.Drawing.Point(20, 75)
        Me.lblUseGoodsClr.Name = "lblUseGoodsClr"
        Me.lblUseGoodsClr.Size = New System.Drawing.Size(240, 17)
        Me.lblUseGoodsClr.TabIndex = 66
        Me.lblUseGoodsClr.Text = "收款单使用货品结算："
        Me.lblUseGoodsClr.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'chkJBillType
        '
        Me.chkJBillType.Location = New System.Drawing.Point(282, 121)
        Me.chkJBillType.Name = "chkJBillType"
        Me.chkJBillType.Size = New System.Drawing.Size(16, 16)
        Me.chkJBillType.TabIndex = 87
        '
        'lblDispalySureForm
        '
        Me.lblDispalySureForm.Location = New System.Drawing.Point(20, 50)
        Me.lblDispalySureForm.Name = "lblDispalySureForm"
        Me.lblDispalySureForm.Size = New System.Drawing.Size(240, 17)
        Me.lblDispalySureForm.TabIndex = 64
        Me.lblDispalySureForm.Text = "销售开票保存前需要确认："
        Me.lblDispalySureForm.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.tipServer.SetToolTip(Me.lblDispalySureForm, "在销售开票保存前将弹出窗口，待用户再次确认内容是否正确")
        '
        'lblBillType
        '
        Me.lblBillType.Location = New System.Drawing.Point(20, 122)
        Me.lblBillType.Name = "lblBillType"
        Me.lblBillType.Size = New System.Drawing.Size(240, 17)
        Me.lblBillType.TabIndex = 88
        Me.lblBillType.Text = "采购(销售)开票只能开一般采购(销售)："
        Me.lblBillType.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'chkDispalySureForm
        '
        Me.chkDispalySureForm.Location = New System.Drawing.Point(282, 49)
        Me.chkDispalySureForm.Name = "chkDispalySureForm"
        Me.chkDispalySureForm.Size = New System.Drawing.Size(16, 16)
        Me.chkDispalySureForm.TabIndex = 27
        Me.tipServer.SetToolTip(Me.chkDispalySureForm, "在销售开票保存前将弹出窗口，待用户再次确认内容是否正确")
        '
        'chkConsignmentConfirm
        '
        Me.chkConsignmentConfirm.Location = New System.Drawing.Point(282, 2)
        Me.chkConsignmentConfirm.Name = "chkConsignmentConfirm"
        Me.chkConsignmentConfirm.Size = New System.Drawing.Size(16, 16)
        Me.chkConsignmentConfirm.TabIndex = 85
        Me.tipServer.SetToolTip(Me.chkConsignmentConfirm, "表示必须经物流部确认补货单已发货后，该补货单才可被选单。")
        '
        'chkUseGoodsClr
        '
        Me.chkUseGoodsClr.Location = New System.Drawing.Point(282, 74)
        Me.chkUseGoodsClr.Name = "chkUseGoodsClr"
        Me.chkUseGoodsClr.Size = New System.Drawing.Size(16, 16)
        Me.chkUseGoodsClr.TabIndex = 28
        '
        'lblConsignmentConfirm
        '
        Me.lblConsignmentConfirm.Location = New System.Drawing.Point(20, 3)
        Me.lblConsignmentConfirm.Name = "lblConsignmentConfirm"
        Me.lblConsignmentConfirm.Size = New System.Drawing.Size(240, 17)
        Me.lblConsignmentConfirm.TabIndex = 86
        Me.lblConsignmentConfirm.Text = "使用物流发货确认："
        Me.lblConsignmentConfirm.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.tipServer.SetToolTip(Me.lblConsignmentConfirm, "表示必须经物流部确认补货单已发货后，该补货单才可被选单。")
        '
        'lblDisplayStockQty
        '
        Me.lblDisplayStockQty.Location = New System.Drawing.Point(20, 25)
        Me.lblDisplayStockQty.Name = "lblDisplayStockQty"
        Me.lblDisplayStockQty.Size = New System.Drawing.Size(240, 17)
        Me.lblDisplayStockQty.TabIndex = 76
        Me.lblDisplayStockQty.Text = "单据显示库存量和可发货量："
        Me.lblDisplayStockQty.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.tipServer.SetToolTip(Me.lblDisplayStockQty, "选中此项，在客户机开单时按F5将在单据状态栏当前行货品的现存量和可发货量。(注：会减慢开单速度)")
        '
        'chkDisplayStockQty
        '
        Me.chkDisplayStockQty.Location = New System.Drawing.Point(282, 24)
        Me.chkDisplayStockQty.Name = "chkDisplayStockQty"
        Me.chkDisplayStockQty.Size = New System.Drawing.Size(16, 16)
        Me.chkDisplayStockQty.TabIndex = 26
        Me.tipServer.SetToolTip(Me.chkDisplayStockQty, "选中此项，在客户机开单时按F5将在单据状态栏当前行货品的现存量和可发货量。(注：会减慢开单速度)")
        '
        'chkReportMemo
        '
        Me.chkReportMemo.Checked = True
        Me.chkReportMemo.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkReportMemo.Location = New System.Drawing.Point(282, 97)
        Me.chkReportMemo.Name = "chkReportMemo"
        Me.chkReportMemo.Size = New System.Drawing.Size(16, 18)
        Me.chkReportMemo.TabIndex = 29
        '
        'lblReportMemo
        '
        Me.lblReportMemo.Location = New System.Drawing.Point(21, 100)
        Me.lblReportMemo.Name = "lblReportMemo"
        Me.lblReportMemo.Size = New System.Drawing.Size(240, 17)
        Me.lblReportMemo.TabIndex = 80
        Me.lblReportMemo.Text = "报表自动显示摘要："
        Me.lblReportMemo.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'pnlCurreny
        '
        Me.pnlCurreny.Controls.Add(Me.chkCurreny)
        Me.pnlCurreny.Controls.Add(Me.lblCurreny)
        Me.pnlCurreny.Location = New System.Drawing.Point(3, 149)
        Me.pnlCurreny.Name = "pnlCurreny"
        Me.pnlCurreny.Size = New System.Drawing.Size(432, 24)
        Me.pnlCurreny.TabIndex = 84
        '
        'chkCurreny
        '
        Me.chkCurreny.Location = New System.Drawing.Point(282, 5)
        Me.chkCurreny.Name = "chkCurreny"
        Me.chkCurreny.Size = New System.Drawing.Size(16, 18)
        Me.chkCurreny.TabIndex = 30
        Me.tipServer.SetToolTip(Me.chkCurreny, "选中此项，采购开票、采购退货、销售开票、销售退货可选外币及汇率。在报表统计时折算为本位币。")
        '
        'lblCurreny
        '
        Me.lblCurreny.Location = New System.Drawing.Point(20, 6)
        Me.lblCurreny.Name = "lblCurreny"
        Me.lblCurreny.Size = New System.Drawing.Size(240, 17)
        Me.lblCurreny.TabIndex = 82
        Me.lblCurreny.Text = "使用外币核算："
        Me.lblCurreny.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.tipServer.SetToolTip(Me.lblCurreny, "选中此项，采购开票、采购退货、销售开票、销售退货可选外币及汇率。在报表统计时折算为本位币。")
        '
        'pnlExpensesBy1101
        '
        Me.pnlExpensesBy1101.Controls.Add(Me.chkExpensesBy1101)
        Me.pnlExpensesBy1101.Controls.Add(Me.lblExpensesBy1101)
        Me.pnlExpensesBy1101.Location = New System.Drawing.Point(3, 179)
        Me.pnlExpensesBy1101.Name = "pnlExpensesBy1101"
        Me.pnlExpensesBy1101.Size = New System.Drawing.Size(432, 24)
        Me.pnlExpensesBy1101.TabIndex = 61
        '
        'chkExpensesBy1101
        '
        Me.chkExpensesBy1101.Checked = True
        Me.chkExpensesBy1101.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkExpensesBy1101.Location = New System.Drawing.Point(282, 6)
        Me.chkExpensesBy1101.Name = "chkExpensesBy1101"
        Me.chkExpensesBy1101.Size = New System.Drawing.Size(16, 18)
        Me.chkExpensesBy1101.TabIndex = 30
        '
        'lblExpensesBy1101
        '
        Me.lblExpensesBy1101.AutoSize = True
        Me.lblExpensesBy1101.Location = New System.Drawing.Point(3, 8)
        Me.lblExpensesBy1101.Name = "lblExpensesBy1101"
        Me.lblExpensesBy1101.Size = New System.Drawing.Size(257, 12)
        Me.lblExpensesBy1101.TabIndex = 0
        Me.lblExpensesBy1101.Text = "采购开票进货费用是否以数量平分到每个货品："
        '
        'pnlSendSupClient
        '
        Me.pnlSendSupClient.Controls.Add(Me.ChkSendClient)
        Me.pnlSendSupClient.Controls.Add(Me.lblSendSupClient)
        Me.pnlSendSupClient.Location = New System.Drawing.Point(3, 209)
        Me.pnlSendSupClient.Name = "pnlSendSupClient"
        Me.pnlSendSupClient.Size = New System.Drawing.Size(432, 24)
        Me.pnlSendSupClient.TabIndex = 89
        '
        'ChkSendClient
        '
        Me.ChkSendClient.Location = New System.Drawing.Point(282, 4)
        Me.ChkSendClient.Name = "ChkSendClient"
        Me.ChkSendClient.Size = New System.Drawing.Size(16, 18)
        Me.ChkSendClient.TabIndex = 30
        '
        'lblSendSupClient
        '
        Me.lblSendSupClient.AutoSize = True
        Me.lblSendSupClient.Location = New System.Drawing.Point(87, 6)
        Me.lblSendSupClient.Name = "lblSendSupClient"
        Me.lblSendSupClient.Size = New System.Drawing.Size(173, 12)
        Me.lblSendSupClient.TabIndex = 0
        Me.lblSendSupClient.Text = "销售业务单使用短信通知客户："
        '
        'pnlLocation
        '
        Me.pnlLocation.Controls.Add(Me.numCpsRecord)
        Me.pnlLocation.Controls.Add(Me.lblCompressNum)
        Me.pnlLocation.Location = New System.Drawing.Point(3, 239)
        Me.pnlLocation.Name = "pnlLocation"
        Me.pnlLocation.Size = New System.Drawing.Size(432, 24)
        Me.pnlLocation.TabIndex = 61
        '
        'numCpsRecord
        '
        Me.numCpsRecord.Location = New System.Drawing.Point(282, 4)
        Me.numCpsRecord.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.numCpsRecord.Minimum = New Decimal(New Integer() {200, 0, 0, 0})
        Me.numCpsRecord.Name = "numCpsRecord"
        Me.numCpsRecord.Size = New System.Drawing.Size(51, 21)
        Me.numCpsRecord.TabIndex = 2
        Me.numCpsRecord.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.tipServer.SetToolTip(Me.numCpsRecord, "当查询的记录数量超过规定数量时进行数据压缩处理, 可根据实际网络带宽订制(默认为1500)")
        Me.numCpsRecord.Value = New Decimal(New Integer() {1500, 0, 0, 0})
        '
        'lblCompressNum
        '
        Me.lblCompressNum.AutoSize = True
        Me.lblCompressNum.Location = New System.Drawing.Point(75, 6)
        Me.lblCompressNum.Name = "lblCompressNum"
        Me.lblCompressNum.Size = New System.Drawing.Size(185, 12)
        Me.lblCompressNum.TabIndex = 0
        Me.lblCompressNum.Text = "查询时启用压缩的最低记录数量："
        '
        'gbppara4
        '
        Me.gbppara4.Controls.Add(Me.pnlServerSet)
        Me.gbppara4.Location = New System.Drawing.Point(4, 21)
        Me.gbppara4.Name = "gbppara4"
        Me.gbppara4.Size = New System.Drawing.Size(616, 331)
        Me.gbppara4.TabIndex = 4
        Me.gbppara4.Text = "修改设置"
        Me.gbppara4.UseVisualStyleBackColor = True
        '
        'pnlServerSet
        '
        Me.pnlServerSet.Controls.Add(Me.cmbClientCreditManage)
        Me.pnlServerSet.Controls.Add(Me.lblClientCreditManage)
        Me.pnlServerSet.Controls.Add(Me.chkTax)
        Me.pnlServerSet.Controls.Add(Me.lblTax)
        Me.pnlServerSet.Controls.Add(Me.lblTaxRate)
        Me.pnlServerSet.Controls.Add(Me.txtTaxRate)
        Me.pnlServerSet.Controls.Add(Me.lblJWarningDate)
        Me.pnlServerSet.Controls.Add(Me.lblday)
        Me.pnlServerSet.Controls.Add(Me.nudJWarningDate)
        Me.pnlServerSet.Location = New System.Drawing.Point(0, 20)
        Me.pnlServerSet.Name = "pnlServerSet"
        Me.pnlServerSet.Size = New System.Drawing.Size(480, 126)
        Me.pnlServerSet.TabIndex = 61
        '
        'cmbClientCreditManage
        '
        Me.cmbClientCreditManage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbClientCreditManage.Items.AddRange(New Object() {"不使用", "使用"})
        Me.cmbClientCreditManage.Location = New System.Drawing.Point(268, 92)
        Me.cmbClientCreditManage.Name = "cmbClientCreditManage"
        Me.cmbClientCreditManage.Size = New System.Drawing.Size(128, 20)
        Me.cmbClientCreditManage.TabIndex = 37
        '
        'lblClientCreditManage
        '
        Me.lblClientCreditManage.Location = New System.Drawing.Point(81, 95)
        Me.lblClientCreditManage.Name = "lblClientCreditManage"
        Me.lblClientCreditManage.Size = New System.Drawing.Size(168, 17)
        Me.lblClientCreditManage.TabIndex = 85
        Me.lblClientCreditManage.Text = "客户信用额度管理："
        Me.lblClientCreditManage.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'chkTax
        '
        Me.chkTax.Location = New System.Drawing.Point(268, 62)
        Me.chkTax.Name = "chkTax"
        Me.chkTax.Size = New System.Drawing.Size(32, 24)
        Me.chkTax.TabIndex = 36
        Me.tipServer.SetToolTip(Me.chkTax, "选中此项，票据类型为普通票或增值税票时，取货品的含税单价；收据取不含税单价；不选此项，则全部选货品的不含税价")
        '
        'lblTax
        '
        Me.lblTax.Location = New System.Drawing.Point(17, 66)
        Me.lblTax.Name = "lblTax"
        Me.lblTax.Size = New System.Drawing.Size(240, 23)
        Me.lblTax.TabIndex = 97
        Me.lblTax.Text = "票据类型为发票时单价取货品资料含税价："
        Me.tipServer.SetToolTip(Me.lblTax, "选中此项，票据类型为普通票或增值税票时，取货品的含税单价；收据取不含税单价；不选此项，则全部选货品的不含税价")
        '
        'lblTaxRate
        '
        Me.lblTaxRate.Location = New System.Drawing.Point(81, 39)
        Me.lblTaxRate.Name = "lblTaxRate"
        Me.lblTaxRate.Size = New System.Drawing.Size(168, 17)
        Me.lblTaxRate.TabIndex = 93
        Me.lblTaxRate.Text = "税率："
        Me.lblTaxRate.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtTaxRate
        '
        Me.txtTaxRate.Location = New System.Drawing.Point(266, 35)
        Me.txtTaxRate.Name = "txtTaxRate"
        Me.txtTaxRate.Size = New System.Drawing.Size(80, 21)
        Me.txtTaxRate.TabIndex = 33
        Me.txtTaxRate.Text = "0"
        Me.txtTaxRate.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblJWarningDate
        '
        Me.lblJWarningDate.Location = New System.Drawing.Point(81, 12)
        Me.lblJWarningDate.Name = "lblJWarningDate"
        Me.lblJWarningDate.Size = New System.Drawing.Size(168, 17)
        Me.lblJWarningDate.TabIndex = 90
        Me.lblJWarningDate.Text = "发票有效期："
        Me.lblJWarningDate.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblday
        '
        Me.lblday.AutoSize = True
        Me.lblday.Location = New System.Drawing.Point(336, 12)
        Me.lblday.Name = "lblday"
        Me.lblday.Size = New System.Drawing.Size(17, 12)
        Me.lblday.TabIndex = 92
        Me.lblday.Text = "天"
        Me.lblday.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'nudJWarningDate
        '
        Me.nudJWarningDate.Location = New System.Drawing.Point(267, 5)
        Me.nudJWarningDate.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.nudJWarningDate.Name = "nudJWarningDate"
        Me.nudJWarningDate.Size = New System.Drawing.Size(56, 21)
        Me.nudJWarningDate.TabIndex = 32
        Me.nudJWarningDate.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tbpPara3
        '
        Me.tbpPara3.BackColor = System.Drawing.Color.Transparent
        Me.tbpPara3.Location = New System.Drawing.Point(4, 21)
        Me.tbpPara3.Name = "tbpPara3"
        Me.tbpPara3.Size = New System.Drawing.Size(616, 331)
        Me.tbpPara3.TabIndex = 2
        Me.tbpPara3.Text = "行业特性"
        Me.tbpPara3.UseVisualStyleBackColor = True
        '
        'lblExplain
        '
        Me.lblExplain.AutoSize = True
        Me.lblExplain.Location = New System.Drawing.Point(32, 364)
        Me.lblExplain.Name = "lblExplain"
        Me.lblExplain.Size = New System.Drawing.Size(239, 12)
        Me.lblExplain.TabIndex = 59
        Me.lblExplain.Text = "注：带有*号的项在输入单据后将不能修改。"
        '
        'lblVerExplain
        '
        Me.lblVerExplain.AutoSize = True
        Me.lblVerExplain.Location = New System.Drawing.Point(32, 385)
        Me.lblVerExplain.Name = "lblVerExplain"
        Me.lblVerExplain.Size = New System.Drawing.Size(299, 12)
        Me.lblVerExplain.TabIndex = 60
        Me.lblVerExplain.Text = "食品行业适用于需批号管理的行业,如食品、化妆品等。"
        Me.lblVerExplain.Visible = False
        '
        'chkUseProduct1
        '
        Me.chkUseProduct1.Location = New System.Drawing.Point(0, 0)
        Me.chkUseProduct1.Name = "chkUseProduct1"
        Me.chkUseProduct1.Size = New System.Drawing.Size(104, 24)
        Me.chkUseProduct1.TabIndex = 0
        '
        'lblUseProduct1
        '
        Me.lblUseProduct1.Location = New System.Drawing.Point(0, 0)
        Me.lblUseProduct1.Name = "lblUseProduct1"
        Me.lblUseProduct1.Size = New System.Drawing.Size(100, 23)
        Me.lblUseProduct1.TabIndex = 0
        '
        'CreateAccountForm
        '
        Me.ClientSize = New System.Drawing.Size(648, 438)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CreateAccountForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.pnlUIServer.ResumeLayout(False)
        Me.pnlUIServer.PerformLayout()
        Me.TbcAcc.ResumeLayout(False)
        Me.tbpBasic.ResumeLayout(False)
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.pnlYM.ResumeLayout(False)
        CType(Me.nudPriceDecimalBit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudUseYear, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudUseMonth, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudQtyDecimalBit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlCostMethod.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.pnlElect.ResumeLayout(False)
        Me.pnlElect.PerformLayout()
        Me.pnlClothing.ResumeLayout(False)
        Me.pnlClothing.PerformLayout()
        CType(Me.nudCutBarCodeBit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudSizeCodeBit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudColorCodeBit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tbpPara1.ResumeLayout(False)
        Me.FlowLayoutPanel3.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.pnlFaintly.ResumeLayout(False)
        Me.pnlFaintly.PerformLayout()
        Me.pnlUsePresent.ResumeLayout(False)
        Me.pnlUseSort.ResumeLayout(False)
        Me.pnlUseQC.ResumeLayout(False)
        Me.pnlUseFun.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.pnlUseAccClrBill.ResumeLayout(False)
        Me.Panel6.ResumeLayout(False)
        Me.Panel7.ResumeLayout(False)
        Me.pnlCardCom.ResumeLayout(False)
        Me.pnlCardPwd.ResumeLayout(False)
        Me.pnlCardPwd.PerformLayout()
        Me.Panel8.ResumeLayout(False)
        Me.tbpPara2.ResumeLayout(False)
        Me.FlowLayoutPanel2.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.pnlCurreny.ResumeLayout(False)
        Me.pnlExpensesBy1101.ResumeLayout(False)
        Me.pnlExpensesBy1101.PerformLayout()
        Me.pnlSendSupClient.ResumeLayout(False)
        Me.pnlSendSupClient.PerformLayout()
        Me.pnlLocation.ResumeLayout(False)
        Me.pnlLocation.PerformLayout()
        CType(Me.numCpsRecord, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbppara4.ResumeLayout(False)
        Me.pnlServerSet.ResumeLayout(False)
        Me.pnlServerSet.PerformLayout()
        CType(Me.nudJWarningDate, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
