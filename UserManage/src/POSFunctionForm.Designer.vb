<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class POSFunctionForm
    Inherits UserManage.UIUser

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(POSFunctionForm))
        Me.pnlReturnRecord = New System.Windows.Forms.Panel
        Me.chkReturnRecord = New System.Windows.Forms.CheckBox
        Me.grbPOSPower = New System.Windows.Forms.GroupBox
        Me.pnlNewMemberCard = New System.Windows.Forms.Panel
        Me.chkNewMemberCard = New System.Windows.Forms.CheckBox
        Me.pnlOriginalIntegral = New System.Windows.Forms.Panel
        Me.chkOriginalIntegral = New System.Windows.Forms.CheckBox
        Me.pnlModifyAmt = New System.Windows.Forms.Panel
        Me.pnlMinimumDisc = New System.Windows.Forms.Panel
        Me.txtMinimumDisc = New System.Windows.Forms.TextBox
        Me.lblMinimumDisc = New System.Windows.Forms.Label
        Me.chkModifyAmt = New System.Windows.Forms.CheckBox
        Me.pnlCollectCount = New System.Windows.Forms.Panel
        Me.chkCollectCount = New System.Windows.Forms.CheckBox
        Me.pnlUploadbill = New System.Windows.Forms.Panel
        Me.chkUploadbill = New System.Windows.Forms.CheckBox
        Me.Panel7 = New System.Windows.Forms.Panel
        Me.chkModifyQty = New System.Windows.Forms.CheckBox
        Me.pnlSale = New System.Windows.Forms.Panel
        Me.chkSale = New System.Windows.Forms.CheckBox
        Me.pnlCashierPw = New System.Windows.Forms.Panel
        Me.chkCashierPw = New System.Windows.Forms.CheckBox
        Me.pnlGoodsRealize = New System.Windows.Forms.Panel
        Me.chkGoodsRealize = New System.Windows.Forms.CheckBox
        Me.pnlModifyPw = New System.Windows.Forms.Panel
        Me.chkModifyPw = New System.Windows.Forms.CheckBox
        Me.pnlReplaceCard = New System.Windows.Forms.Panel
        Me.chkReplaceCard = New System.Windows.Forms.CheckBox
        Me.pnlJDiscRate = New System.Windows.Forms.Panel
        Me.txtInPutCardValue = New System.Windows.Forms.TextBox
        Me.lblInPutCardValue = New System.Windows.Forms.Label
        Me.txtJDiscRate = New System.Windows.Forms.TextBox
        Me.lblJDiscRate = New System.Windows.Forms.Label
        Me.pnlCardFullQuery = New System.Windows.Forms.Panel
        Me.chkCardFullQuery = New System.Windows.Forms.CheckBox
        Me.pnlCardMaintenance = New System.Windows.Forms.Panel
        Me.chkCardMaintenance = New System.Windows.Forms.CheckBox
        Me.pnlToAcc = New System.Windows.Forms.Panel
        Me.chkToAcc = New System.Windows.Forms.CheckBox
        Me.Panel5 = New System.Windows.Forms.Panel
        Me.chkPresent = New System.Windows.Forms.CheckBox
        Me.pnlSalerReport = New System.Windows.Forms.Panel
        Me.chkSalerReport = New System.Windows.Forms.CheckBox
        Me.pnlCashierReport = New System.Windows.Forms.Panel
        Me.chkCashierReport = New System.Windows.Forms.CheckBox
        Me.pnlSingleGoodsDisc = New System.Windows.Forms.Panel
        Me.pnlSingleLowest = New System.Windows.Forms.Panel
        Me.txtSingleGoodsDisc = New System.Windows.Forms.TextBox
        Me.lblSingleLowest = New System.Windows.Forms.Label
        Me.cmbSingleGoodsDisc = New System.Windows.Forms.ComboBox
        Me.lblSingleGoodsDisc = New System.Windows.Forms.Label
        Me.pnlWholeBillDisc = New System.Windows.Forms.Panel
        Me.pnlWholeLowest = New System.Windows.Forms.Panel
        Me.txtWholeBillDisc = New System.Windows.Forms.TextBox
        Me.lblWholeLowest = New System.Windows.Forms.Label
        Me.cmbWholeBillDisc = New System.Windows.Forms.ComboBox
        Me.lblWholeBillDisc = New System.Windows.Forms.Label
        Me.pnlUploadless = New System.Windows.Forms.Panel
        Me.chkUploadless = New System.Windows.Forms.CheckBox
        Me.pnlRetailReport = New System.Windows.Forms.Panel
        Me.chkRetailReport = New System.Windows.Forms.CheckBox
        Me.pnlRetailListBrowse = New System.Windows.Forms.Panel
        Me.chkRetailListBrowse = New System.Windows.Forms.CheckBox
        Me.pnlExchange = New System.Windows.Forms.Panel
        Me.chkExchange = New System.Windows.Forms.CheckBox
        Me.pnlDownLoadEC = New System.Windows.Forms.Panel
        Me.chkDownLoadEC = New System.Windows.Forms.CheckBox
        Me.Panel6 = New System.Windows.Forms.Panel
        Me.chkFillBill = New System.Windows.Forms.CheckBox
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.chkInsert = New System.Windows.Forms.CheckBox
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.chkReprint = New System.Windows.Forms.CheckBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.chkUseSpecialPrice = New System.Windows.Forms.CheckBox
        Me.pnlOpenCashBox = New System.Windows.Forms.Panel
        Me.chkOpenCashBox = New System.Windows.Forms.CheckBox
        Me.pnlModifyPrice = New System.Windows.Forms.Panel
        Me.cmbModifyPrice = New System.Windows.Forms.ComboBox
        Me.lblModifyPrice = New System.Windows.Forms.Label
        Me.pnlOutPutQuery = New System.Windows.Forms.Panel
        Me.chkOutPutQuery = New System.Windows.Forms.CheckBox
        Me.pnlCardFull = New System.Windows.Forms.Panel
        Me.chkCardFull = New System.Windows.Forms.CheckBox
        Me.pnlCardOutPut = New System.Windows.Forms.Panel
        Me.chkCardOutPut = New System.Windows.Forms.CheckBox
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.chkMinusQty = New System.Windows.Forms.CheckBox
        Me.pnlQueryStock = New System.Windows.Forms.Panel
        Me.chkQueryStock = New System.Windows.Forms.CheckBox
        Me.pnlTimeLimite = New System.Windows.Forms.Panel
        Me.chkTimeLimite = New System.Windows.Forms.CheckBox
        Me.btnPSure = New System.Windows.Forms.Button
        Me.lblUserName = New System.Windows.Forms.Label
        Me.lblUserNamTxt = New System.Windows.Forms.Label
        Me.chkAllSel = New System.Windows.Forms.CheckBox
        Me.btnPCancel = New System.Windows.Forms.Button
        Me.pnlDispatcher = New System.Windows.Forms.Panel
        Me.chkDispatcher = New System.Windows.Forms.CheckBox
        Me.pnlUIUser.SuspendLayout()
        Me.pnlReturnRecord.SuspendLayout()
        Me.grbPOSPower.SuspendLayout()
        Me.pnlNewMemberCard.SuspendLayout()
        Me.pnlOriginalIntegral.SuspendLayout()
        Me.pnlModifyAmt.SuspendLayout()
        Me.pnlMinimumDisc.SuspendLayout()
        Me.pnlCollectCount.SuspendLayout()
        Me.pnlUploadbill.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.pnlSale.SuspendLayout()
        Me.pnlCashierPw.SuspendLayout()
        Me.pnlGoodsRealize.SuspendLayout()
        Me.pnlModifyPw.SuspendLayout()
        Me.pnlReplaceCard.SuspendLayout()
        Me.pnlJDiscRate.SuspendLayout()
        Me.pnlCardFullQuery.SuspendLayout()
        Me.pnlCardMaintenance.SuspendLayout()
        Me.pnlToAcc.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.pnlSalerReport.SuspendLayout()
        Me.pnlCashierReport.SuspendLayout()
        Me.pnlSingleGoodsDisc.SuspendLayout()
        Me.pnlSingleLowest.SuspendLayout()
        Me.pnlWholeBillDisc.SuspendLayout()
        Me.pnlWholeLowest.SuspendLayout()
        Me.pnlUploadless.SuspendLayout()
        Me.pnlRetailReport.SuspendLayout()
        Me.pnlRetailListBrowse.SuspendLayout()
        Me.pnlExchange.SuspendLayout()
        Me.pnlDownLoadEC.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.pnlOpenCashBox.SuspendLayout()
        Me.pnlModifyPrice.SuspendLayout()
        Me.pnlOutPutQuery.SuspendLayout()
        Me.pnlCardFull.SuspendLayout()
        Me.pnlCardOutPut.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.pnlQueryStock.SuspendLayout()
        Me.pnlTimeLimite.SuspendLayout()
        Me.pnlDispatcher.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlUIUser
        '
        Me.pnlUIUser.Controls.Add(Me.btnPCancel)
        Me.pnlUIUser.Controls.Add(Me.chkAllSel)
        Me.pnlUIUser.Controls.Add(Me.lblUserNamTxt)
        Me.pnlUIUser.Controls.Add(Me.lblUserName)
        Me.pnlUIUser.Controls.Add(Me.btnPSure)
        Me.pnlUIUser.Controls.Add(Me.grbPOSPower)
        Me.pnlUIUser.Size = New System.Drawing.Size(556, 541)
        '
        'imgUIUser
        '
        Me.imgUIUser.ImageStream = CType(resources.GetObject("imgUIUser.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgUIUser.Images.SetKeyName(0, "")
        Me.imgUIUser.Images.SetKeyName(1, "")
        Me.imgUIUser.Images.SetKeyName(2, "")
        Me.imgUIUser.Images.SetKeyName(3, "")
        '
        'pnlReturnRecord
        '
        Me.pnlReturnRecord.Controls.Add(Me.chkReturnRecord)
        Me.pnlReturnRecord.Location = New System.Drawing.Point(15, 17)
        Me.pnlReturnRecord.Name = "pnlReturnRecord"
        Me.pnlReturnRecord.Size = New System.Drawing.Size(102, 24)
        Me.pnlReturnRecord.TabIndex = 0
        '
        'chkReturnRecord
        '
        Me.chkReturnRecord.Location = New System.Drawing.Point(8, 4)
        Me.chkReturnRecord.Name = "chkReturnRecord"
        Me.chkReturnRecord.Size = New System.Drawing.Size(80, 18)
        Me.chkReturnRecord.TabIndex = 0
        Me.chkReturnRecord.Text = "冲货"
        '
        'grbPOSPower
        '
        Me.grbPOSPower.Controls.Add(Me.pnlDispatcher)
        Me.grbPOSPower.Controls.Add(Me.pnlNewMemberCard)
        Me.grbPOSPower.Controls.Add(Me.pnlOriginalIntegral)
        Me.grbPOSPower.Controls.Add(Me.pnlModifyAmt)
        Me.grbPOSPower.Controls.Add(Me.pnlCollectCount)
        Me.grbPOSPower.Controls.Add(Me.pnlUploadbill)
        Me.grbPOSPower.Controls.Add(Me.Panel7)
        Me.grbPOSPower.Controls.Add(Me.pnlSale)
        Me.grbPOSPower.Controls.Add(Me.pnlCashierPw)
        Me.grbPOSPower.Controls.Add(Me.pnlGoodsRealize)
        Me.grbPOSPower.Controls.Add(Me.pnlModifyPw)
        Me.grbPOSPower.Controls.Add(Me.pnlReplaceCard)
        Me.grbPOSPower.Controls.Add(Me.pnlJDiscRate)
        Me.grbPOSPower.Controls.Add(Me.pnlCardFullQuery)
        Me.grbPOSPower.Controls.Add(Me.pnlCardMaintenance)
        Me.grbPOSPower.Controls.Add(Me.pnlToAcc)
        Me.grbPOSPower.Controls.Add(Me.Panel5)
        Me.grbPOSPower.Controls.Add(Me.pnlSalerReport)
        Me.grbPOSPower.Controls.Add(Me.pnlCashierReport)
        Me.grbPOSPower.Controls.Add(Me.pnlSingleGoodsDisc)
        Me.grbPOSPower.Controls.Add(Me.pnlWholeBillDisc)
        Me.grbPOSPower.Controls.Add(Me.pnlUploadless)
        Me.grbPOSPower.Controls.Add(Me.pnlRetailReport)
        Me.grbPOSPower.Controls.Add(Me.pnlRetailListBrowse)
        Me.grbPOSPower.Controls.Add(Me.pnlExchange)
        Me.grbPOSPower.Controls.Add(Me.pnlDownLoadEC)
        Me.grbPOSPower.Controls.Add(Me.Panel6)
        Me.grbPOSPower.Controls.Add(Me.Panel4)
        Me.grbPOSPower.Controls.Add(Me.Panel3)
        Me.grbPOSPower.Controls.Add(Me.Panel1)
        Me.grbPOSPower.Controls.Add(Me.pnlOpenCashBox)
        Me.grbPOSPower.Controls.Add(Me.pnlModifyPrice)
        Me.grbPOSPower.Controls.Add(Me.pnlReturnRecord)
        Me.grbPOSPower.Controls.Add(Me.pnlOutPutQuery)
        Me.grbPOSPower.Controls.Add(Me.pnlCardFull)
        Me.grbPOSPower.Controls.Add(Me.pnlCardOutPut)
        Me.grbPOSPower.Controls.Add(Me.Panel2)
        Me.grbPOSPower.Controls.Add(Me.pnlQueryStock)
        Me.grbPOSPower.Controls.Add(Me.pnlTimeLimite)
        Me.grbPOSPower.Location = New System.Drawing.Point(31, 36)
        Me.grbPOSPower.Name = "grbPOSPower"
        Me.grbPOSPower.Size = New System.Drawing.Size(496, 468)
        Me.grbPOSPower.TabIndex = 3
        Me.grbPOSPower.TabStop = False
        Me.grbPOSPower.Text = "POS权限设置"
        '
        'pnlNewMemberCard
        '
        Me.pnlNewMemberCard.Controls.Add(Me.chkNewMemberCard)
        Me.pnlNewMemberCard.Location = New System.Drawing.Point(14, 285)
        Me.pnlNewMemberCard.Name = "pnlNewMemberCard"
        Me.pnlNewMemberCard.Size = New System.Drawing.Size(146, 24)
        Me.pnlNewMemberCard.TabIndex = 39
        '
        'chkNewMemberCard
        '
        Me.chkNewMemberCard.Location = New System.Drawing.Point(8, 4)
        Me.chkNewMemberCard.Name = "chkNewMemberCard"
        Me.chkNewMemberCard.Size = New System.Drawing.Size(122, 18)
        Me.chkNewMemberCard.TabIndex = 29
        Me.chkNewMemberCard.Text = "新增会员/储值卡"
        '
        'pnlOriginalIntegral
        '
        Me.pnlOriginalIntegral.Controls.Add(Me.chkOriginalIntegral)
        Me.pnlOriginalIntegral.Location = New System.Drawing.Point(166, 287)
        Me.pnlOriginalIntegral.Name = "pnlOriginalIntegral"
        Me.pnlOriginalIntegral.Size = New System.Drawing.Size(109, 24)
        Me.pnlOriginalIntegral.TabIndex = 38
        '
        'chkOriginalIntegral
        '
        Me.chkOriginalIntegral.Location = New System.Drawing.Point(8, 4)
        Me.chkOriginalIntegral.Name = "chkOriginalIntegral"
        Me.chkOriginalIntegral.Size = New System.Drawing.Size(88, 18)
        Me.chkOriginalIntegral.TabIndex = 29
        Me.chkOriginalIntegral.Text = "初始积分"
        '
        'pnlModifyAmt
        '
        Me.pnlModifyAmt.Controls.Add(Me.pnlMinimumDisc)
        Me.pnlModifyAmt.Controls.Add(Me.chkModifyAmt)
        Me.pnlModifyAmt.Location = New System.Drawing.Point(15, 313)
        Me.pnlModifyAmt.Name = "pnlModifyAmt"
        Me.pnlModifyAmt.Size = New System.Drawing.Size(260, 24)
        Me.pnlModifyAmt.TabIndex = 37
        '
        'pnlMinimumDisc
        '
        Me.pnlMinimumDisc.Controls.Add(Me.txtMinimumDisc)
        Me.pnlMinimumDisc.Controls.Add(Me.lblMinimumDisc)
        Me.pnlMinimumDisc.Location = New System.Drawing.Point(79, 0)
        Me.pnlMinimumDisc.Name = "pnlMinimumDisc"
        Me.pnlMinimumDisc.Size = New System.Drawing.Size(168, 24)
        Me.pnlMinimumDisc.TabIndex = 1
        '
        'txtMinimumDisc
        '
        Me.txtMinimumDisc.BackColor = System.Drawing.SystemColors.Window
        Me.txtMinimumDisc.Location = New System.Drawing.Point(72, 3)
        Me.txtMinimumDisc.MaxLength = 3
        Me.txtMinimumDisc.Name = "txtMinimumDisc"
        Me.txtMinimumDisc.Size = New System.Drawing.Size(56, 21)
        Me.txtMinimumDisc.TabIndex = 5
        Me.txtMinimumDisc.Text = "100"
        Me.txtMinimumDisc.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblMinimumDisc
        '
        Me.lblMinimumDisc.Location = New System.Drawing.Point(9, 2)
        Me.lblMinimumDisc.Name = "lblMinimumDisc"
        Me.lblMinimumDisc.Size = New System.Drawing.Size(151, 23)
        Me.lblMinimumDisc.TabIndex = 1
        Me.lblMinimumDisc.Text = "最低折扣：           %"
        Me.lblMinimumDisc.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkModifyAmt
        '
        Me.chkModifyAmt.Location = New System.Drawing.Point(8, 4)
        Me.chkModifyAmt.Name = "chkModifyAmt"
        Me.chkModifyAmt.Size = New System.Drawing.Size(80, 18)
        Me.chkModifyAmt.TabIndex = 0
        Me.chkModifyAmt.Text = "修改总额"
        '
        'pnlCollectCount
        '
        Me.pnlCollectCount.Controls.Add(Me.chkCollectCount)
        Me.pnlCollectCount.Location = New System.Drawing.Point(166, 259)
        Me.pnlCollectCount.Name = "pnlCollectCount"
        Me.pnlCollectCount.Size = New System.Drawing.Size(109, 24)
        Me.pnlCollectCount.TabIndex = 36
        '
        'chkCollectCount
        '
        Me.chkCollectCount.Location = New System.Drawing.Point(8, 4)
        Me.chkCollectCount.Name = "chkCollectCount"
        Me.chkCollectCount.Size = New System.Drawing.Size(88, 18)
        Me.chkCollectCount.TabIndex = 29
        Me.chkCollectCount.Text = "交班清款"
        '
        'pnlUploadbill
        '
        Me.pnlUploadbill.Controls.Add(Me.chkUploadbill)
        Me.pnlUploadbill.Location = New System.Drawing.Point(326, 308)
        Me.pnlUploadbill.Name = "pnlUploadbill"
        Me.pnlUploadbill.Size = New System.Drawing.Size(140, 24)
        Me.pnlUploadbill.TabIndex = 35
        '
        'chkUploadbill
        '
        Me.chkUploadbill.Location = New System.Drawing.Point(8, 4)
        Me.chkUploadbill.Name = "chkUploadbill"
        Me.chkUploadbill.Size = New System.Drawing.Size(128, 18)
        Me.chkUploadbill.TabIndex = 29
        Me.chkUploadbill.Text = "调用商城订单"
        '
        'Panel7
        '
        Me.Panel7.Controls.Add(Me.chkModifyQty)
        Me.Panel7.Location = New System.Drawing.Point(14, 257)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(123, 24)
        Me.Panel7.TabIndex = 35
        '
        'chkModifyQty
        '
        Me.chkModifyQty.Location = New System.Drawing.Point(8, 4)
        Me.chkModifyQty.Name = "chkModifyQty"
        Me.chkModifyQty.Size = New System.Drawing.Size(112, 18)
        Me.chkModifyQty.TabIndex = 0
        Me.chkModifyQty.Text = "修改数量"
        '
        'pnlSale
        '
        Me.pnlSale.Controls.Add(Me.chkSale)
        Me.pnlSale.Location = New System.Drawing.Point(326, 280)
        Me.pnlSale.Name = "pnlSale"
        Me.pnlSale.Size = New System.Drawing.Size(140, 24)
        Me.pnlSale.TabIndex = 34
        '
        'chkSale
        '
        Me.chkSale.Location = New System.Drawing.Point(8, 4)
        Me.chkSale.Name = "chkSale"
        Me.chkSale.Size = New System.Drawing.Size(88, 18)
        Me.chkSale.TabIndex = 29
        Me.chkSale.Text = "零售统计表"
        '
        'pnlCashierPw
        '
        Me.pnlCashierPw.Controls.Add(Me.chkCashierPw)
        Me.pnlCashierPw.Location = New System.Drawing.Point(14, 229)
        Me.pnlCashierPw.Name = "pnlCashierPw"
        Me.pnlCashierPw.Size = New System.Drawing.Size(123, 24)
        Me.pnlCashierPw.TabIndex = 33
        '
        'chkCashierPw
        '
        Me.chkCashierPw.Location = New System.Drawing.Point(8, 4)
        Me.chkCashierPw.Name = "chkCashierPw"
        Me.chkCashierPw.Size = New System.Drawing.Size(112, 18)
        Me.chkCashierPw.TabIndex = 0
        Me.chkCashierPw.Text = "操作员密码修改"
        '
        'pnlGoodsRealize
        '
        Me.pnlGoodsRealize.Controls.Add(Me.chkGoodsRealize)
        Me.pnlGoodsRealize.Location = New System.Drawing.Point(166, 230)
        Me.pnlGoodsRealize.Name = "pnlGoodsRealize"
        Me.pnlGoodsRealize.Size = New System.Drawing.Size(109, 24)
        Me.pnlGoodsRealize.TabIndex = 14
        '
        'chkGoodsRealize
        '
        Me.chkGoodsRealize.Location = New System.Drawing.Point(8, 4)
        Me.chkGoodsRealize.Name = "chkGoodsRealize"
        Me.chkGoodsRealize.Size = New System.Drawing.Size(80, 18)
        Me.chkGoodsRealize.TabIndex = 0
        Me.chkGoodsRealize.Text = "货品兑奖"
        '
        'pnlModifyPw
        '
        Me.pnlModifyPw.Controls.Add(Me.chkModifyPw)
        Me.pnlModifyPw.Location = New System.Drawing.Point(166, 172)
        Me.pnlModifyPw.Name = "pnlModifyPw"
        Me.pnlModifyPw.Size = New System.Drawing.Size(123, 24)
        Me.pnlModifyPw.TabIndex = 32
        '
        'chkModifyPw
        '
        Me.chkModifyPw.Location = New System.Drawing.Point(8, 4)
        Me.chkModifyPw.Name = "chkModifyPw"
        Me.chkModifyPw.Size = New System.Drawing.Size(112, 18)
        Me.chkModifyPw.TabIndex = 0
        Me.chkModifyPw.Text = "充值卡密码修改"
        '
        'pnlReplaceCard
        '
        Me.pnlReplaceCard.Controls.Add(Me.chkReplaceCard)
        Me.pnlReplaceCard.Location = New System.Drawing.Point(166, 147)
        Me.pnlReplaceCard.Name = "pnlReplaceCard"
        Me.pnlReplaceCard.Size = New System.Drawing.Size(109, 24)
        Me.pnlReplaceCard.TabIndex = 31
        '
        'chkReplaceCard
        '
        Me.chkReplaceCard.Location = New System.Drawing.Point(8, 4)
        Me.chkReplaceCard.Name = "chkReplaceCard"
        Me.chkReplaceCard.Size = New System.Drawing.Size(88, 18)
        Me.chkReplaceCard.TabIndex = 29
        Me.chkReplaceCard.Text = "充值卡换卡"
        '
        'pnlJDiscRate
        '
        Me.pnlJDiscRate.Controls.Add(Me.txtInPutCardValue)
        Me.pnlJDiscRate.Controls.Add(Me.lblInPutCardValue)
        Me.pnlJDiscRate.Controls.Add(Me.txtJDiscRate)
        Me.pnlJDiscRate.Controls.Add(Me.lblJDiscRate)
        Me.pnlJDiscRate.Location = New System.Drawing.Point(6, 429)
        Me.pnlJDiscRate.Name = "pnlJDiscRate"
        Me.pnlJDiscRate.Size = New System.Drawing.Size(368, 32)
        Me.pnlJDiscRate.TabIndex = 30
        '
        'txtInPutCardValue
        '
        Me.txtInPutCardValue.BackColor = System.Drawing.SystemColors.Window
        Me.txtInPutCardValue.Location = New System.Drawing.Point(284, 5)
        Me.txtInPutCardValue.MaxLength = 3
        Me.txtInPutCardValue.Name = "txtInPutCardValue"
        Me.txtInPutCardValue.Size = New System.Drawing.Size(40, 21)
        Me.txtInPutCardValue.TabIndex = 6
        Me.txtInPutCardValue.Text = "100"
        Me.txtInPutCardValue.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblInPutCardValue
        '
        Me.lblInPutCardValue.Location = New System.Drawing.Point(198, 4)
        Me.lblInPutCardValue.Name = "lblInPutCardValue"
        Me.lblInPutCardValue.Size = New System.Drawing.Size(160, 23)
        Me.lblInPutCardValue.TabIndex = 5
        Me.lblInPutCardValue.Text = "充值最低折扣：         %"
        Me.lblInPutCardValue.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtJDiscRate
        '
        Me.txtJDiscRate.BackColor = System.Drawing.SystemColors.Window
        Me.txtJDiscRate.Location = New System.Drawing.Point(101, 5)
        Me.txtJDiscRate.MaxLength = 3
        Me.txtJDiscRate.Name = "txtJDiscRate"
        Me.txtJDiscRate.Size = New System.Drawing.Size(40, 21)
        Me.txtJDiscRate.TabIndex = 4
        Me.txtJDiscRate.Text = "100"
        Me.txtJDiscRate.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblJDiscRate
        '
        Me.lblJDiscRate.Location = New System.Drawing.Point(17, 4)
        Me.lblJDiscRate.Name = "lblJDiscRate"
        Me.lblJDiscRate.Size = New System.Drawing.Size(160, 23)
        Me.lblJDiscRate.TabIndex = 0
        Me.lblJDiscRate.Text = "售卡最低折扣：         %"
        Me.lblJDiscRate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlCardFullQuery
        '
        Me.pnlCardFullQuery.Controls.Add(Me.chkCardFullQuery)
        Me.pnlCardFullQuery.Location = New System.Drawing.Point(326, 43)
        Me.pnlCardFullQuery.Name = "pnlCardFullQuery"
        Me.pnlCardFullQuery.Size = New System.Drawing.Size(140, 24)
        Me.pnlCardFullQuery.TabIndex = 28
        '
        'chkCardFullQuery
        '
        Me.chkCardFullQuery.Location = New System.Drawing.Point(8, 4)
        Me.chkCardFullQuery.Name = "chkCardFullQuery"
        Me.chkCardFullQuery.Size = New System.Drawing.Size(88, 18)
        Me.chkCardFullQuery.TabIndex = 29
        Me.chkCardFullQuery.Text = "充值查询"
        '
        'pnlCardMaintenance
        '
        Me.pnlCardMaintenance.Controls.Add(Me.chkCardMaintenance)
        Me.pnlCardMaintenance.Location = New System.Drawing.Point(166, 122)
        Me.pnlCardMaintenance.Name = "pnlCardMaintenance"
        Me.pnlCardMaintenance.Size = New System.Drawing.Size(109, 24)
        Me.pnlCardMaintenance.TabIndex = 26
        '
        'chkCardMaintenance
        '
        Me.chkCardMaintenance.Location = New System.Drawing.Point(8, 4)
        Me.chkCardMaintenance.Name = "chkCardMaintenance"
        Me.chkCardMaintenance.Size = New System.Drawing.Size(88, 18)
        Me.chkCardMaintenance.TabIndex = 29
        Me.chkCardMaintenance.Text = "充值卡维护"
        '
        'pnlToAcc
        '
        Me.pnlToAcc.Controls.Add(Me.chkToAcc)
        Me.pnlToAcc.Location = New System.Drawing.Point(15, 199)
        Me.pnlToAcc.Name = "pnlToAcc"
        Me.pnlToAcc.Size = New System.Drawing.Size(104, 24)
        Me.pnlToAcc.TabIndex = 24
        '
        'chkToAcc
        '
        Me.chkToAcc.Location = New System.Drawing.Point(8, 4)
        Me.chkToAcc.Name = "chkToAcc"
        Me.chkToAcc.Size = New System.Drawing.Size(72, 18)
        Me.chkToAcc.TabIndex = 0
        Me.chkToAcc.Text = "挂账"
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.chkPresent)
        Me.Panel5.Location = New System.Drawing.Point(166, 17)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(109, 24)
        Me.Panel5.TabIndex = 23
        '
        'chkPresent
        '
        Me.chkPresent.Location = New System.Drawing.Point(8, 4)
        Me.chkPresent.Name = "chkPresent"
        Me.chkPresent.Size = New System.Drawing.Size(80, 18)
        Me.chkPresent.TabIndex = 0
        Me.chkPresent.Text = "赠送"
        '
        'pnlSalerReport
        '
        Me.pnlSalerReport.Controls.Add(Me.chkSalerReport)
        Me.pnlSalerReport.Location = New System.Drawing.Point(326, 147)
        Me.pnlSalerReport.Name = "pnlSalerReport"
        Me.pnlSalerReport.Size = New System.Drawing.Size(142, 24)
        Me.pnlSalerReport.TabIndex = 22
        '
        'chkSalerReport
        '
        Me.chkSalerReport.Location = New System.Drawing.Point(8, 4)
        Me.chkSalerReport.Name = "chkSalerReport"
        Me.chkSalerReport.Size = New System.Drawing.Size(104, 18)
        Me.chkSalerReport.TabIndex = 0
        Me.chkSalerReport.Text = "营业员日报表"
        '
        'pnlCashierReport
        '
        Me.pnlCashierReport.Controls.Add(Me.chkCashierReport)
        Me.pnlCashierReport.Location = New System.Drawing.Point(326, 96)
        Me.pnlCashierReport.Name = "pnlCashierReport"
        Me.pnlCashierReport.Size = New System.Drawing.Size(142, 24)
        Me.pnlCashierReport.TabIndex = 21
        '
        'chkCashierReport
        '
        Me.chkCashierReport.Location = New System.Drawing.Point(8, 4)
        Me.chkCashierReport.Name = "chkCashierReport"
        Me.chkCashierReport.Size = New System.Drawing.Size(104, 18)
        Me.chkCashierReport.TabIndex = 0
        Me.chkCashierReport.Text = "收款员日报表"
        '
        'pnlSingleGoodsDisc
        '
        Me.pnlSingleGoodsDisc.Controls.Add(Me.pnlSingleLowest)
        Me.pnlSingleGoodsDisc.Controls.Add(Me.cmbSingleGoodsDisc)
        Me.pnlSingleGoodsDisc.Controls.Add(Me.lblSingleGoodsDisc)
        Me.pnlSingleGoodsDisc.Location = New System.Drawing.Point(14, 400)
        Me.pnlSingleGoodsDisc.Name = "pnlSingleGoodsDisc"
        Me.pnlSingleGoodsDisc.Size = New System.Drawing.Size(368, 24)
        Me.pnlSingleGoodsDisc.TabIndex = 20
        '
        'pnlSingleLowest
        '
        Me.pnlSingleLowest.Controls.Add(Me.txtSingleGoodsDisc)
        Me.pnlSingleLowest.Controls.Add(Me.lblSingleLowest)
        Me.pnlSingleLowest.Location = New System.Drawing.Point(235, 1)
        Me.pnlSingleLowest.Name = "pnlSingleLowest"
        Me.pnlSingleLowest.Size = New System.Drawing.Size(133, 23)
        Me.pnlSingleLowest.TabIndex = 7
        '
        'txtSingleGoodsDisc
        '
        Me.txtSingleGoodsDisc.BackColor = System.Drawing.SystemColors.Window
        Me.txtSingleGoodsDisc.Location = New System.Drawing.Point(40, 1)
        Me.txtSingleGoodsDisc.MaxLength = 3
        Me.txtSingleGoodsDisc.Name = "txtSingleGoodsDisc"
        Me.txtSingleGoodsDisc.Size = New System.Drawing.Size(40, 21)
        Me.txtSingleGoodsDisc.TabIndex = 4
        '
        'lblSingleLowest
        '
        Me.lblSingleLowest.Location = New System.Drawing.Point(0, 0)
        Me.lblSingleLowest.Name = "lblSingleLowest"
        Me.lblSingleLowest.Size = New System.Drawing.Size(100, 22)
        Me.lblSingleLowest.TabIndex = 3
        Me.lblSingleLowest.Text = "最低          %"
        Me.lblSingleLowest.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbSingleGoodsDisc
        '
        Me.cmbSingleGoodsDisc.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSingleGoodsDisc.DropDownWidth = 120
        Me.cmbSingleGoodsDisc.Items.AddRange(New Object() {"不允许", "所有货品同一折扣", "按货品分类折扣"})
        Me.cmbSingleGoodsDisc.Location = New System.Drawing.Point(90, 2)
        Me.cmbSingleGoodsDisc.Name = "cmbSingleGoodsDisc"
        Me.cmbSingleGoodsDisc.Size = New System.Drawing.Size(120, 20)
        Me.cmbSingleGoodsDisc.TabIndex = 6
        '
        'lblSingleGoodsDisc
        '
        Me.lblSingleGoodsDisc.Location = New System.Drawing.Point(9, 0)
        Me.lblSingleGoodsDisc.Name = "lblSingleGoodsDisc"
        Me.lblSingleGoodsDisc.Size = New System.Drawing.Size(80, 23)
        Me.lblSingleGoodsDisc.TabIndex = 5
        Me.lblSingleGoodsDisc.Text = "单品打折："
        Me.lblSingleGoodsDisc.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlWholeBillDisc
        '
        Me.pnlWholeBillDisc.Controls.Add(Me.pnlWholeLowest)
        Me.pnlWholeBillDisc.Controls.Add(Me.cmbWholeBillDisc)
        Me.pnlWholeBillDisc.Controls.Add(Me.lblWholeBillDisc)
        Me.pnlWholeBillDisc.Location = New System.Drawing.Point(15, 372)
        Me.pnlWholeBillDisc.Name = "pnlWholeBillDisc"
        Me.pnlWholeBillDisc.Size = New System.Drawing.Size(368, 24)
        Me.pnlWholeBillDisc.TabIndex = 19
        '
        'pnlWholeLowest
        '
        Me.pnlWholeLowest.Controls.Add(Me.txtWholeBillDisc)
        Me.pnlWholeLowest.Controls.Add(Me.lblWholeLowest)
        Me.pnlWholeLowest.Location = New System.Drawing.Point(235, 1)
        Me.pnlWholeLowest.Name = "pnlWholeLowest"
        Me.pnlWholeLowest.Size = New System.Drawing.Size(133, 23)
        Me.pnlWholeLowest.TabIndex = 4
        '
        'txtWholeBillDisc
        '
        Me.txtWholeBillDisc.BackColor = System.Drawing.SystemColors.Window
        Me.txtWholeBillDisc.Location = New System.Drawing.Point(39, 1)
        Me.txtWholeBillDisc.MaxLength = 3
        Me.txtWholeBillDisc.Name = "txtWholeBillDisc"
        Me.txtWholeBillDisc.Size = New System.Drawing.Size(40, 21)
        Me.txtWholeBillDisc.TabIndex = 2
        '
        'lblWholeLowest
        '
        Me.lblWholeLowest.Location = New System.Drawing.Point(0, 0)
        Me.lblWholeLowest.Name = "lblWholeLowest"
        Me.lblWholeLowest.Size = New System.Drawing.Size(104, 21)
        Me.lblWholeLowest.TabIndex = 3
        Me.lblWholeLowest.Text = "最低          %"
        Me.lblWholeLowest.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbWholeBillDisc
        '
        Me.cmbWholeBillDisc.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbWholeBillDisc.DropDownWidth = 120
        Me.cmbWholeBillDisc.Items.AddRange(New Object() {"不允许", "所有货品同一折扣", "按货品分类折扣"})
        Me.cmbWholeBillDisc.Location = New System.Drawing.Point(89, 2)
        Me.cmbWholeBillDisc.Name = "cmbWholeBillDisc"
        Me.cmbWholeBillDisc.Size = New System.Drawing.Size(120, 20)
        Me.cmbWholeBillDisc.TabIndex = 3
        '
        'lblWholeBillDisc
        '
        Me.lblWholeBillDisc.Location = New System.Drawing.Point(8, 0)
        Me.lblWholeBillDisc.Name = "lblWholeBillDisc"
        Me.lblWholeBillDisc.Size = New System.Drawing.Size(80, 23)
        Me.lblWholeBillDisc.TabIndex = 2
        Me.lblWholeBillDisc.Text = "整单打折："
        Me.lblWholeBillDisc.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlUploadless
        '
        Me.pnlUploadless.Controls.Add(Me.chkUploadless)
        Me.pnlUploadless.Location = New System.Drawing.Point(326, 253)
        Me.pnlUploadless.Name = "pnlUploadless"
        Me.pnlUploadless.Size = New System.Drawing.Size(152, 24)
        Me.pnlUploadless.TabIndex = 18
        '
        'chkUploadless
        '
        Me.chkUploadless.Location = New System.Drawing.Point(8, 4)
        Me.chkUploadless.Name = "chkUploadless"
        Me.chkUploadless.Size = New System.Drawing.Size(136, 18)
        Me.chkUploadless.TabIndex = 0
        Me.chkUploadless.Text = "未上传单据收款查询"
        '
        'pnlRetailReport
        '
        Me.pnlRetailReport.Controls.Add(Me.chkRetailReport)
        Me.pnlRetailReport.Location = New System.Drawing.Point(326, 199)
        Me.pnlRetailReport.Name = "pnlRetailReport"
        Me.pnlRetailReport.Size = New System.Drawing.Size(142, 24)
        Me.pnlRetailReport.TabIndex = 17
        '
        'chkRetailReport
        '
        Me.chkRetailReport.Location = New System.Drawing.Point(8, 4)
        Me.chkRetailReport.Name = "chkRetailReport"
        Me.chkRetailReport.Size = New System.Drawing.Size(128, 18)
        Me.chkRetailReport.TabIndex = 0
        Me.chkRetailReport.Text = "零售日收款汇总表"
        '
        'pnlRetailListBrowse
        '
        Me.pnlRetailListBrowse.Controls.Add(Me.chkRetailListBrowse)
        Me.pnlRetailListBrowse.Location = New System.Drawing.Point(326, 172)
        Me.pnlRetailListBrowse.Name = "pnlRetailListBrowse"
        Me.pnlRetailListBrowse.Size = New System.Drawing.Size(142, 24)
        Me.pnlRetailListBrowse.TabIndex = 14
        '
        'chkRetailListBrowse
        '
        Me.chkRetailListBrowse.Location = New System.Drawing.Point(8, 4)
        Me.chkRetailListBrowse.Name = "chkRetailListBrowse"
        Me.chkRetailListBrowse.Size = New System.Drawing.Size(104, 18)
        Me.chkRetailListBrowse.TabIndex = 0
        Me.chkRetailListBrowse.Text = "零售单据浏览"
        '
        'pnlExchange
        '
        Me.pnlExchange.Controls.Add(Me.chkExchange)
        Me.pnlExchange.Location = New System.Drawing.Point(166, 199)
        Me.pnlExchange.Name = "pnlExchange"
        Me.pnlExchange.Size = New System.Drawing.Size(109, 24)
        Me.pnlExchange.TabIndex = 13
        '
        'chkExchange
        '
        Me.chkExchange.Location = New System.Drawing.Point(8, 4)
        Me.chkExchange.Name = "chkExchange"
        Me.chkExchange.Size = New System.Drawing.Size(80, 18)
        Me.chkExchange.TabIndex = 0
        Me.chkExchange.Text = "积分兑奖"
        '
        'pnlDownLoadEC
        '
        Me.pnlDownLoadEC.Controls.Add(Me.chkDownLoadEC)
        Me.pnlDownLoadEC.Location = New System.Drawing.Point(326, 17)
        Me.pnlDownLoadEC.Name = "pnlDownLoadEC"
        Me.pnlDownLoadEC.Size = New System.Drawing.Size(142, 24)
        Me.pnlDownLoadEC.TabIndex = 12
        '
        'chkDownLoadEC
        '
        Me.chkDownLoadEC.Location = New System.Drawing.Point(8, 4)
        Me.chkDownLoadEC.Name = "chkDownLoadEC"
        Me.chkDownLoadEC.Size = New System.Drawing.Size(112, 18)
        Me.chkDownLoadEC.TabIndex = 0
        Me.chkDownLoadEC.Text = "下载电子秤数据"
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.chkFillBill)
        Me.Panel6.Location = New System.Drawing.Point(15, 172)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(104, 24)
        Me.Panel6.TabIndex = 10
        '
        'chkFillBill
        '
        Me.chkFillBill.Location = New System.Drawing.Point(8, 4)
        Me.chkFillBill.Name = "chkFillBill"
        Me.chkFillBill.Size = New System.Drawing.Size(80, 18)
        Me.chkFillBill.TabIndex = 0
        Me.chkFillBill.Text = "补录"
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.chkInsert)
        Me.Panel4.Location = New System.Drawing.Point(15, 147)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(104, 24)
        Me.Panel4.TabIndex = 10
        '
        'chkInsert
        '
        Me.chkInsert.Location = New System.Drawing.Point(8, 4)
        Me.chkInsert.Name = "chkInsert"
        Me.chkInsert.Size = New System.Drawing.Size(80, 18)
        Me.chkInsert.TabIndex = 0
        Me.chkInsert.Text = "开新单"
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.chkReprint)
        Me.Panel3.Location = New System.Drawing.Point(166, 43)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(109, 24)
        Me.Panel3.TabIndex = 9
        '
        'chkReprint
        '
        Me.chkReprint.Location = New System.Drawing.Point(8, 4)
        Me.chkReprint.Name = "chkReprint"
        Me.chkReprint.Size = New System.Drawing.Size(80, 18)
        Me.chkReprint.TabIndex = 0
        Me.chkReprint.Text = "补打"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.chkUseSpecialPrice)
        Me.Panel1.Location = New System.Drawing.Point(15, 96)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(104, 24)
        Me.Panel1.TabIndex = 7
        '
        'chkUseSpecialPrice
        '
        Me.chkUseSpecialPrice.Location = New System.Drawing.Point(8, 4)
        Me.chkUseSpecialPrice.Name = "chkUseSpecialPrice"
        Me.chkUseSpecialPrice.Size = New System.Drawing.Size(102, 18)
        Me.chkUseSpecialPrice.TabIndex = 0
        Me.chkUseSpecialPrice.Text = "使用特殊价"
        '
        'pnlOpenCashBox
        '
        Me.pnlOpenCashBox.Controls.Add(Me.chkOpenCashBox)
        Me.pnlOpenCashBox.Location = New System.Drawing.Point(15, 43)
        Me.pnlOpenCashBox.Name = "pnlOpenCashBox"
        Me.pnlOpenCashBox.Size = New System.Drawing.Size(104, 24)
        Me.pnlOpenCashBox.TabIndex = 2
        '
        'chkOpenCashBox
        '
        Me.chkOpenCashBox.Location = New System.Drawing.Point(8, 4)
        Me.chkOpenCashBox.Name = "chkOpenCashBox"
        Me.chkOpenCashBox.Size = New System.Drawing.Size(80, 18)
        Me.chkOpenCashBox.TabIndex = 0
        Me.chkOpenCashBox.Text = "弹钱箱"
        '
        'pnlModifyPrice
        '
        Me.pnlModifyPrice.Controls.Add(Me.cmbModifyPrice)
        Me.pnlModifyPrice.Controls.Add(Me.lblModifyPrice)
        Me.pnlModifyPrice.Location = New System.Drawing.Point(15, 343)
        Me.pnlModifyPrice.Name = "pnlModifyPrice"
        Me.pnlModifyPrice.Size = New System.Drawing.Size(224, 24)
        Me.pnlModifyPrice.TabIndex = 1
        '
        'cmbModifyPrice
        '
        Me.cmbModifyPrice.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbModifyPrice.DropDownWidth = 120
        Me.cmbModifyPrice.Items.AddRange(New Object() {"不允许", "可改全部货品", "可改部分货品"})
        Me.cmbModifyPrice.Location = New System.Drawing.Point(89, 1)
        Me.cmbModifyPrice.Name = "cmbModifyPrice"
        Me.cmbModifyPrice.Size = New System.Drawing.Size(120, 20)
        Me.cmbModifyPrice.TabIndex = 1
        '
        'lblModifyPrice
        '
        Me.lblModifyPrice.Location = New System.Drawing.Point(20, 2)
        Me.lblModifyPrice.Name = "lblModifyPrice"
        Me.lblModifyPrice.Size = New System.Drawing.Size(56, 23)
        Me.lblModifyPrice.TabIndex = 0
        Me.lblModifyPrice.Text = "改单价："
        Me.lblModifyPrice.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlOutPutQuery
        '
        Me.pnlOutPutQuery.Controls.Add(Me.chkOutPutQuery)
        Me.pnlOutPutQuery.Location = New System.Drawing.Point(326, 122)
        Me.pnlOutPutQuery.Name = "pnlOutPutQuery"
        Me.pnlOutPutQuery.Size = New System.Drawing.Size(109, 24)
        Me.pnlOutPutQuery.TabIndex = 29
        '
        'chkOutPutQuery
        '
        Me.chkOutPutQuery.Location = New System.Drawing.Point(8, 4)
        Me.chkOutPutQuery.Name = "chkOutPutQuery"
        Me.chkOutPutQuery.Size = New System.Drawing.Size(88, 18)
        Me.chkOutPutQuery.TabIndex = 30
        Me.chkOutPutQuery.Text = "发放查询"
        '
        'pnlCardFull
        '
        Me.pnlCardFull.Controls.Add(Me.chkCardFull)
        Me.pnlCardFull.Location = New System.Drawing.Point(166, 96)
        Me.pnlCardFull.Name = "pnlCardFull"
        Me.pnlCardFull.Size = New System.Drawing.Size(109, 24)
        Me.pnlCardFull.TabIndex = 27
        '
        'chkCardFull
        '
        Me.chkCardFull.Location = New System.Drawing.Point(8, 4)
        Me.chkCardFull.Name = "chkCardFull"
        Me.chkCardFull.Size = New System.Drawing.Size(88, 18)
        Me.chkCardFull.TabIndex = 29
        Me.chkCardFull.Text = "充值卡充值"
        '
        'pnlCardOutPut
        '
        Me.pnlCardOutPut.Controls.Add(Me.chkCardOutPut)
        Me.pnlCardOutPut.Location = New System.Drawing.Point(166, 69)
        Me.pnlCardOutPut.Name = "pnlCardOutPut"
        Me.pnlCardOutPut.Size = New System.Drawing.Size(109, 24)
        Me.pnlCardOutPut.TabIndex = 25
        '
        'chkCardOutPut
        '
        Me.chkCardOutPut.Location = New System.Drawing.Point(8, 4)
        Me.chkCardOutPut.Name = "chkCardOutPut"
        Me.chkCardOutPut.Size = New System.Drawing.Size(88, 18)
        Me.chkCardOutPut.TabIndex = 0
        Me.chkCardOutPut.Text = "充值卡发放"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.chkMinusQty)
        Me.Panel2.Location = New System.Drawing.Point(15, 122)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(104, 24)
        Me.Panel2.TabIndex = 8
        '
        'chkMinusQty
        '
        Me.chkMinusQty.Location = New System.Drawing.Point(8, 4)
        Me.chkMinusQty.Name = "chkMinusQty"
        Me.chkMinusQty.Size = New System.Drawing.Size(88, 18)
        Me.chkMinusQty.TabIndex = 0
        Me.chkMinusQty.Text = "退货"
        '
        'pnlQueryStock
        '
        Me.pnlQueryStock.Controls.Add(Me.chkQueryStock)
        Me.pnlQueryStock.Location = New System.Drawing.Point(326, 69)
        Me.pnlQueryStock.Name = "pnlQueryStock"
        Me.pnlQueryStock.Size = New System.Drawing.Size(104, 24)
        Me.pnlQueryStock.TabIndex = 6
        '
        'chkQueryStock
        '
        Me.chkQueryStock.Location = New System.Drawing.Point(8, 4)
        Me.chkQueryStock.Name = "chkQueryStock"
        Me.chkQueryStock.Size = New System.Drawing.Size(80, 18)
        Me.chkQueryStock.TabIndex = 0
        Me.chkQueryStock.Text = "库存查询"
        '
        'pnlTimeLimite
        '
        Me.pnlTimeLimite.Controls.Add(Me.chkTimeLimite)
        Me.pnlTimeLimite.Location = New System.Drawing.Point(15, 69)
        Me.pnlTimeLimite.Name = "pnlTimeLimite"
        Me.pnlTimeLimite.Size = New System.Drawing.Size(104, 24)
        Me.pnlTimeLimite.TabIndex = 4
        '
        'chkTimeLimite
        '
        Me.chkTimeLimite.Location = New System.Drawing.Point(8, 4)
        Me.chkTimeLimite.Name = "chkTimeLimite"
        Me.chkTimeLimite.Size = New System.Drawing.Size(72, 18)
        Me.chkTimeLimite.TabIndex = 0
        Me.chkTimeLimite.Text = "设置"
        '
        'btnPSure
        '
        Me.btnPSure.BackColor = System.Drawing.SystemColors.Control
        Me.btnPSure.Location = New System.Drawing.Point(159, 510)
        Me.btnPSure.Name = "btnPSure"
        Me.btnPSure.Size = New System.Drawing.Size(80, 23)
        Me.btnPSure.TabIndex = 8
        Me.btnPSure.Text = "确认"
        Me.btnPSure.UseVisualStyleBackColor = True
        '
        'lblUserName
        '
        Me.lblUserName.AutoSize = True
        Me.lblUserName.Location = New System.Drawing.Point(24, 12)
        Me.lblUserName.Name = "lblUserName"
        Me.lblUserName.Size = New System.Drawing.Size(53, 12)
        Me.lblUserName.TabIndex = 6
        Me.lblUserName.Text = "操作员："
        '
        'lblUserNamTxt
        '
        Me.lblUserNamTxt.AutoSize = True
        Me.lblUserNamTxt.Location = New System.Drawing.Point(109, 12)
        Me.lblUserNamTxt.Name = "lblUserNamTxt"
        Me.lblUserNamTxt.Size = New System.Drawing.Size(0, 12)
        Me.lblUserNamTxt.TabIndex = 7
        '
        'chkAllSel
        '
        Me.chkAllSel.Location = New System.Drawing.Point(405, 12)
        Me.chkAllSel.Name = "chkAllSel"
        Me.chkAllSel.Size = New System.Drawing.Size(48, 24)
        Me.chkAllSel.TabIndex = 9
        Me.chkAllSel.Text = "全选"
        '
        'btnPCancel
        '
        Me.btnPCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btnPCancel.Location = New System.Drawing.Point(302, 510)
        Me.btnPCancel.Name = "btnPCancel"
        Me.btnPCancel.Size = New System.Drawing.Size(80, 23)
        Me.btnPCancel.TabIndex = 10
        Me.btnPCancel.Text = "取消"
        Me.btnPCancel.UseVisualStyleBackColor = True
        '
        'pnlDispatcher
        '
        Me.pnlDispatcher.Controls.Add(Me.chkDispatcher)
        Me.pnlDispatcher.Location = New System.Drawing.Point(326, 226)
        Me.pnlDispatcher.Name = "pnlDispatcher"
        Me.pnlDispatcher.Size = New System.Drawing.Size(140, 24)
        Me.pnlDispatcher.TabIndex = 36
        '
        'chkDispatcher
        '
        Me.chkDispatcher.Location = New System.Drawing.Point(8, 4)
        Me.chkDispatcher.Name = "chkDispatcher"
        Me.chkDispatcher.Size = New System.Drawing.Size(128, 18)
        Me.chkDispatcher.TabIndex = 29
        Me.chkDispatcher.Text = "日收发存汇总表"
        '
        'POSFunctionForm
        '
        Me.ClientSize = New System.Drawing.Size(556, 541)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "POSFunctionForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "POS权限设置"
        Me.pnlUIUser.ResumeLayout(False)
        Me.pnlUIUser.PerformLayout()
        Me.pnlReturnRecord.ResumeLayout(False)
        Me.grbPOSPower.ResumeLayout(False)
        Me.pnlNewMemberCard.ResumeLayout(False)
        Me.pnlOriginalIntegral.ResumeLayout(False)
        Me.pnlModifyAmt.ResumeLayout(False)
        Me.pnlMinimumDisc.ResumeLayout(False)
        Me.pnlMinimumDisc.PerformLayout()
        Me.pnlCollectCount.ResumeLayout(False)
        Me.pnlUploadbill.ResumeLayout(False)
        Me.Panel7.ResumeLayout(False)
        Me.pnlSale.ResumeLayout(False)
        Me.pnlCashierPw.ResumeLayout(False)
        Me.pnlGoodsRealize.ResumeLayout(False)
        Me.pnlModifyPw.ResumeLayout(False)
        Me.pnlReplaceCard.ResumeLayout(False)
        Me.pnlJDiscRate.ResumeLayout(False)
        Me.pnlJDiscRate.PerformLayout()
        Me.pnlCardFullQuery.ResumeLayout(False)
        Me.pnlCardMaintenance.ResumeLayout(False)
        Me.pnlToAcc.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.pnlSalerReport.ResumeLayout(False)
        Me.pnlCashierReport.ResumeLayout(False)
        Me.pnlSingleGoodsDisc.ResumeLayout(False)
        Me.pnlSingleLowest.ResumeLayout(False)
        Me.pnlSingleLowest.PerformLayout()
        Me.pnlWholeBillDisc.ResumeLayout(False)
        Me.pnlWholeLowest.ResumeLayout(False)
        Me.pnlWholeLowest.PerformLayout()
        Me.pnlUploadless.ResumeLayout(False)
        Me.pnlRetailReport.ResumeLayout(False)
        Me.pnlRetailListBrowse.ResumeLayout(False)
        Me.pnlExchange.ResumeLayout(False)
        Me.pnlDownLoadEC.ResumeLayout(False)
        Me.Panel6.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.pnlOpenCashBox.ResumeLayout(False)
        Me.pnlModifyPrice.ResumeLayout(False)
        Me.pnlOutPutQuery.ResumeLayout(False)
        Me.pnlCardFull.ResumeLayout(False)
        Me.pnlCardOutPut.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.pnlQueryStock.ResumeLayout(False)
        Me.pnlTimeLimite.ResumeLayout(False)
        Me.pnlDispatcher.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents chkReturnRecord As System.Windows.Forms.CheckBox
    Friend WithEvents chkOpenCashBox As System.Windows.Forms.CheckBox
    Friend WithEvents chkTimeLimite As System.Windows.Forms.CheckBox
    Friend WithEvents btnPSure As System.Windows.Forms.Button
    Protected WithEvents pnlReturnRecord As System.Windows.Forms.Panel
    Protected WithEvents pnlTimeLimite As System.Windows.Forms.Panel
    Protected WithEvents pnlOpenCashBox As System.Windows.Forms.Panel
    Protected WithEvents pnlModifyPrice As System.Windows.Forms.Panel
    Friend WithEvents grbPOSPower As System.Windows.Forms.GroupBox
    Friend WithEvents lblUserName As System.Windows.Forms.Label
    Friend WithEvents lblUserNamTxt As System.Windows.Forms.Label
    Protected WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents chkUseSpecialPrice As System.Windows.Forms.CheckBox
    Protected WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents chkMinusQty As System.Windows.Forms.CheckBox
    Protected WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents chkReprint As System.Windows.Forms.CheckBox
    Protected WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents chkInsert As System.Windows.Forms.CheckBox
    Protected WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents chkFillBill As System.Windows.Forms.CheckBox
    Protected WithEvents pnlDownLoadEC As System.Windows.Forms.Panel
    Friend WithEvents chkDownLoadEC As System.Windows.Forms.CheckBox
    Friend WithEvents lblModifyPrice As System.Windows.Forms.Label
    Friend WithEvents cmbModifyPrice As System.Windows.Forms.ComboBox
    Friend WithEvents chkUploadless As System.Windows.Forms.CheckBox
    Friend WithEvents chkRetailReport As System.Windows.Forms.CheckBox
    Friend WithEvents chkRetailListBrowse As System.Windows.Forms.CheckBox
    Protected WithEvents pnlExchange As System.Windows.Forms.Panel
    Friend WithEvents chkExchange As System.Windows.Forms.CheckBox
    Protected WithEvents pnlUploadless As System.Windows.Forms.Panel
    Protected WithEvents pnlRetailReport As System.Windows.Forms.Panel
    Protected WithEvents pnlRetailListBrowse As System.Windows.Forms.Panel
    Protected WithEvents pnlWholeBillDisc As System.Windows.Forms.Panel
    Protected WithEvents pnlSingleGoodsDisc As System.Windows.Forms.Panel
    Protected WithEvents pnlSalerReport As System.Windows.Forms.Panel
    Friend WithEvents chkSalerReport As System.Windows.Forms.CheckBox
    Protected WithEvents pnlCashierReport As System.Windows.Forms.Panel
    Friend WithEvents chkCashierReport As System.Windows.Forms.CheckBox
    Friend WithEvents txtWholeBillDisc As System.Windows.Forms.TextBox
    Friend WithEvents pnlSingleLowest As System.Windows.Forms.Panel
    Friend WithEvents lblSingleLowest As System.Windows.Forms.Label
    Friend WithEvents cmbSingleGoodsDisc As System.Windows.Forms.ComboBox
    Friend WithEvents lblSingleGoodsDisc As System.Windows.Forms.Label
    Friend WithEvents pnlWholeLowest As System.Windows.Forms.Panel
    Friend WithEvents lblWholeLowest As System.Windows.Forms.Label
    Friend WithEvents cmbWholeBillDisc As System.Windows.Forms.ComboBox
    Friend WithEvents lblWholeBillDisc As System.Windows.Forms.Label
    Friend WithEvents txtSingleGoodsDisc As System.Windows.Forms.TextBox
    Protected WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents chkPresent As System.Windows.Forms.CheckBox
    Protected WithEvents pnlToAcc As System.Windows.Forms.Panel
    Friend WithEvents chkToAcc As System.Windows.Forms.CheckBox
    Friend WithEvents pnlCardOutPut As System.Windows.Forms.Panel
    Friend WithEvents chkCardOutPut As System.Windows.Forms.CheckBox
    Friend WithEvents pnlCardMaintenance As System.Windows.Forms.Panel
    Friend WithEvents pnlCardFull As System.Windows.Forms.Panel
    Friend WithEvents chkCardMaintenance As System.Windows.Forms.CheckBox
    Friend WithEvents chkCardFull As System.Windows.Forms.CheckBox
    Friend WithEvents pnlCardFullQuery As System.Windows.Forms.Panel
    Friend WithEvents chkCardFullQuery As System.Windows.Forms.CheckBox
    Friend WithEvents pnlOutPutQuery As System.Windows.Forms.Panel
    Friend WithEvents chkOutPutQuery As System.Windows.Forms.CheckBox
    Protected WithEvents pnlJDiscRate As System.Windows.Forms.Panel
    Friend WithEvents lblJDiscRate As System.Windows.Forms.Label
    Friend WithEvents txtJDiscRate As System.Windows.Forms.TextBox
    Friend WithEvents chkAllSel As System.Windows.Forms.CheckBox
    Friend WithEvents txtInPutCardValue As System.Windows.Forms.TextBox
    Friend WithEvents lblInPutCardValue As System.Windows.Forms.Label
    Friend WithEvents pnlReplaceCard As System.Windows.Forms.Panel
    Protected WithEvents pnlModifyPw As System.Windows.Forms.Panel
    Friend WithEvents chkModifyPw As System.Windows.Forms.CheckBox
    Protected WithEvents pnlQueryStock As System.Windows.Forms.Panel
    Friend WithEvents chkQueryStock As System.Windows.Forms.CheckBox
    Friend WithEvents btnPCancel As System.Windows.Forms.Button
    Protected WithEvents pnlGoodsRealize As System.Windows.Forms.Panel
    Friend WithEvents chkGoodsRealize As System.Windows.Forms.CheckBox
    Protected WithEvents pnlCashierPw As System.Windows.Forms.Panel
    Friend WithEvents chkCashierPw As System.Windows.Forms.CheckBox
    Friend WithEvents pnlSale As System.Windows.Forms.Panel
    Friend WithEvents chkSale As System.Windows.Forms.CheckBox
    Protected WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents chkModifyQty As System.Windows.Forms.CheckBox
    Friend WithEvents pnlUploadbill As System.Windows.Forms.Panel
    Friend WithEvents chkUploadbill As System.Windows.Forms.CheckBox
    Friend WithEvents pnlCollectCount As System.Windows.Forms.Panel
    Friend WithEvents chkCollectCount As System.Windows.Forms.CheckBox
    Protected WithEvents pnlModifyAmt As System.Windows.Forms.Panel
    Friend WithEvents chkModifyAmt As System.Windows.Forms.CheckBox
    Friend WithEvents pnlMinimumDisc As System.Windows.Forms.Panel
    Friend WithEvents txtMinimumDisc As System.Windows.Forms.TextBox
    Friend WithEvents lblMinimumDisc As System.Windows.Forms.Label
    Friend WithEvents pnlOriginalIntegral As System.Windows.Forms.Panel
    Friend WithEvents chkOriginalIntegral As System.Windows.Forms.CheckBox
    Friend WithEvents pnlNewMemberCard As System.Windows.Forms.Panel
    Friend WithEvents chkNewMemberCard As System.Windows.Forms.CheckBox
    Friend WithEvents pnlDispatcher As System.Windows.Forms.Panel
    Friend WithEvents chkDispatcher As System.Windows.Forms.CheckBox
    Friend WithEvents chkReplaceCard As System.Windows.Forms.CheckBox
End Class
