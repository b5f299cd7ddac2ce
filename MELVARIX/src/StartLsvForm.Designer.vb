Partial Class StartLsvForm
    Inherits SystemShare.ImeForm

    'Form 重写 Dispose，以清理组件列表。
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

    Public WithEvents pnlTop As System.Windows.Forms.Panel
    Public WithEvents lblSetTopDesk As System.Windows.Forms.Label
    Public WithEvents pnlDistribution As System.Windows.Forms.Panel
    Public WithEvents pnlLsv As System.Windows.Forms.Panel
    Public WithEvents pnlMemFacture As System.Windows.Forms.Panel
    Public WithEvents lblGoodsOrder As System.Windows.Forms.Label
    Public WithEvents lblOrderSearch As System.Windows.Forms.Label
    Public WithEvents lblCheckOrder As System.Windows.Forms.Label
    Public WithEvents lblGether As System.Windows.Forms.Label
    Public WithEvents lblSellOrder As System.Windows.Forms.Label
    Public WithEvents lblClientSell As System.Windows.Forms.Label
    Public WithEvents lblClientPurchase As System.Windows.Forms.Label
    Public WithEvents lblClientPay As System.Windows.Forms.Label
    Public WithEvents lblClientGet As System.Windows.Forms.Label
    Public WithEvents lblGoodsSend As System.Windows.Forms.Label
    Public WithEvents lblReceiveSituation As System.Windows.Forms.Label
    Public WithEvents lblMemCard As System.Windows.Forms.Label
    Public WithEvents lblCardPutOut As System.Windows.Forms.Label
    Public WithEvents lblFillValue As System.Windows.Forms.Label
    Public WithEvents lblMemConsume As System.Windows.Forms.Label
    Public WithEvents lblIntegralRule As System.Windows.Forms.Label
    Public WithEvents lblIntegralPrize As System.Windows.Forms.Label
    Public WithEvents lblCardReplace As System.Windows.Forms.Label
    Public WithEvents lblCardInOut As System.Windows.Forms.Label
    Public WithEvents picGether As System.Windows.Forms.PictureBox
    Public WithEvents picSellOrder As System.Windows.Forms.PictureBox
    Public WithEvents picClientPay As System.Windows.Forms.PictureBox
    Public WithEvents picClientGet As System.Windows.Forms.PictureBox
    Public WithEvents PictureBox7 As System.Windows.Forms.PictureBox

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.pnlTop = New System.Windows.Forms.Panel
        Me.pnlDistribution = New System.Windows.Forms.Panel
        Me.pnlLsv = New System.Windows.Forms.Panel
        Me.pnlMemFacture = New System.Windows.Forms.Panel
        Me.lblSetTopDesk = New System.Windows.Forms.Label
        Me.lblGoodsOrder = New System.Windows.Forms.Label
        Me.lblOrderSearch = New System.Windows.Forms.Label
        Me.lblCheckOrder = New System.Windows.Forms.Label
        Me.lblGether = New System.Windows.Forms.Label
        Me.lblSellOrder = New System.Windows.Forms.Label
        Me.lblClientSell = New System.Windows.Forms.Label
        Me.lblClientPurchase = New System.Windows.Forms.Label
        Me.lblClientPay = New System.Windows.Forms.Label
        Me.lblClientGet = New System.Windows.Forms.Label
        Me.lblGoodsSend = New System.Windows.Forms.Label
        Me.lblReceiveSituation = New System.Windows.Forms.Label
        Me.lblMemCard = New System.Windows.Forms.Label
        Me.lblCardPutOut = New System.Windows.Forms.Label
        Me.lblFillValue = New System.Windows.Forms.Label
        Me.lblMemConsume = New System.Windows.Forms.Label
        Me.lblIntegralRule = New System.Windows.Forms.Label
        Me.lblIntegralPrize = New System.Windows.Forms.Label
        Me.lblCardReplace = New System.Windows.Forms.Label
        Me.lblCardInOut = New System.Windows.Forms.Label
        Me.picGether = New System.Windows.Forms.PictureBox
        Me.picSellOrder = New System.Windows.Forms.PictureBox
        Me.picClientPay = New System.Windows.Forms.PictureBox
        Me.picClientGet = New System.Windows.Forms.PictureBox
        Me.PictureBox7 = New System.Windows.Forms.PictureBox
        Me.SuspendLayout()
        '
        'pnlTop
        '
        Me.pnlTop.Controls.Add(Me.lblSetTopDesk)
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.Size = New System.Drawing.Size(930, 25)
        Me.pnlTop.Name = "pnlTop"
        Me.lblSetTopDesk.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblSetTopDesk.Dock = System.Windows.Forms.DockStyle.Right
        Me.lblSetTopDesk.Name = "lblSetTopDesk"
        Me.lblSetTopDesk.Text = "自定义"
        Me.lblSetTopDesk.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblSetTopDesk.Visible = False
        '
        'pnlDistribution
        '
        Me.pnlDistribution.Controls.Add(Me.lblGoodsOrder)
        Me.pnlDistribution.Controls.Add(Me.lblOrderSearch)
        Me.pnlDistribution.Controls.Add(Me.lblCheckOrder)
        Me.pnlDistribution.Controls.Add(Me.lblGether)
        Me.pnlDistribution.Controls.Add(Me.lblSellOrder)
        Me.pnlDistribution.Controls.Add(Me.lblClientSell)
        Me.pnlDistribution.Controls.Add(Me.lblClientPurchase)
        Me.pnlDistribution.Controls.Add(Me.lblClientPay)
        Me.pnlDistribution.Controls.Add(Me.lblClientGet)
        Me.pnlDistribution.Controls.Add(Me.lblGoodsSend)
        Me.pnlDistribution.Controls.Add(Me.lblReceiveSituation)
        Me.pnlDistribution.Controls.Add(Me.picGether)
        Me.pnlDistribution.Controls.Add(Me.picSellOrder)
        Me.pnlDistribution.Controls.Add(Me.picClientPay)
        Me.pnlDistribution.Controls.Add(Me.picClientGet)
        Me.pnlDistribution.Controls.Add(Me.PictureBox7)
        Me.pnlDistribution.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlDistribution.Size = New System.Drawing.Size(930, 170)
        Me.pnlDistribution.Name = "pnlDistribution"
        Me.pnlDistribution.Visible = False
        '
        'pnlLsv
        '
        Me.pnlLsv.Controls.Add(Me.pnlMemFacture)
        Me.pnlLsv.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlLsv.Name = "pnlLsv"
        '
        'pnlMemFacture
        '
        Me.pnlMemFacture.Controls.Add(Me.lblMemCard)
        Me.pnlMemFacture.Controls.Add(Me.lblCardPutOut)
        Me.pnlMemFacture.Controls.Add(Me.lblFillValue)
        Me.pnlMemFacture.Controls.Add(Me.lblMemConsume)
        Me.pnlMemFacture.Controls.Add(Me.lblIntegralRule)
        Me.pnlMemFacture.Controls.Add(Me.lblIntegralPrize)
        Me.pnlMemFacture.Controls.Add(Me.lblCardReplace)
        Me.pnlMemFacture.Controls.Add(Me.lblCardInOut)
        Me.pnlMemFacture.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMemFacture.Name = "pnlMemFacture"
        Me.pnlMemFacture.Visible = False
        '
        'lblGoodsOrder
        '
        Me.lblGoodsOrder.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblGoodsOrder.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblGoodsOrder.Location = New System.Drawing.Point(20, 20)
        Me.lblGoodsOrder.Name = "lblGoodsOrder"
        Me.lblGoodsOrder.Size = New System.Drawing.Size(100, 54)
        Me.lblGoodsOrder.Tag = "1303"
        Me.lblGoodsOrder.Text = "补货单"
        Me.lblGoodsOrder.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lblOrderSearch
        '
        Me.lblOrderSearch.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblOrderSearch.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblOrderSearch.Location = New System.Drawing.Point(20, 100)
        Me.lblOrderSearch.Name = "lblOrderSearch"
        Me.lblOrderSearch.Size = New System.Drawing.Size(100, 54)
        Me.lblOrderSearch.Tag = "130399"
        Me.lblOrderSearch.Text = "补货单查询"
        Me.lblOrderSearch.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lblCheckOrder
        '
        Me.lblCheckOrder.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblCheckOrder.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblCheckOrder.Location = New System.Drawing.Point(150, 20)
        Me.lblCheckOrder.Name = "lblCheckOrder"
        Me.lblCheckOrder.Size = New System.Drawing.Size(100, 54)
        Me.lblCheckOrder.Tag = "20018"
        Me.lblCheckOrder.Text = "审核补货单"
        Me.lblCheckOrder.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lblGether
        '
        Me.lblGether.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblGether.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblGether.Location = New System.Drawing.Point(280, 20)
        Me.lblGether.Name = "lblGether"
        Me.lblGether.Size = New System.Drawing.Size(100, 54)
        Me.lblGether.Tag = "20016"
        Me.lblGether.Text = "汇总生成▼"
        Me.lblGether.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lblSellOrder
        '
        Me.lblSellOrder.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblSellOrder.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblSellOrder.Location = New System.Drawing.Point(410, 20)
        Me.lblSellOrder.Name = "lblSellOrder"
        Me.lblSellOrder.Size = New System.Drawing.Size(100, 54)
        Me.lblSellOrder.Tag = "1302"
        Me.lblSellOrder.Text = "销售订单"
        Me.lblSellOrder.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lblClientSell
        '
        Me.lblClientSell.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblClientSell.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblClientSell.Location = New System.Drawing.Point(540, 20)
        Me.lblClientSell.Name = "lblClientSell"
        Me.lblClientSell.Size = New System.Drawing.Size(100, 54)
        Me.lblClientSell.Tag = "1206"
        Me.lblClientSell.Text = "内部销售单"
        Me.lblClientSell.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lblClientPurchase
        '
        Me.lblClientPurchase.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblClientPurchase.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblClientPurchase.Location = New System.Drawing.Point(670, 20)
        Me.lblClientPurchase.Name = "lblClientPurchase"
        Me.lblClientPurchase.Size = New System.Drawing.Size(100, 54)
        Me.lblClientPurchase.Tag = "1106"
        Me.lblClientPurchase.Text = "内部采购单"
        Me.lblClientPurchase.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lblClientPay
        '
        Me.lblClientPay.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblClientPay.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblClientPay.Location = New System.Drawing.Point(540, 100)
        Me.lblClientPay.Name = "lblClientPay"
        Me.lblClientPay.Size = New System.Drawing.Size(100, 54)
        Me.lblClientPay.Tag = "1501"
        Me.lblClientPay.Text = "付款单"
        Me.lblClientPay.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lblClientGet
        '
        Me.lblClientGet.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblClientGet.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblClientGet.Location = New System.Drawing.Point(670, 100)
        Me.lblClientGet.Name = "lblClientGet"
        Me.lblClientGet.Size = New System.Drawing.Size(100, 54)
        Me.lblClientGet.Tag = "1502"
        Me.lblClientGet.Text = "收款单"
        Me.lblClientGet.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lblGoodsSend
        '
        Me.lblGoodsSend.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblGoodsSend.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblGoodsSend.Location = New System.Drawing.Point(800, 20)
        Me.lblGoodsSend.Name = "lblGoodsSend"
        Me.lblGoodsSend.Size = New System.Drawing.Size(100, 54)
        Me.lblGoodsSend.Tag = "20017"
        Me.lblGoodsSend.Text = "收货确认"
        Me.lblGoodsSend.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lblReceiveSituation
        '
        Me.lblReceiveSituation.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblReceiveSituation.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblReceiveSituation.Location = New System.Drawing.Point(800, 100)
        Me.lblReceiveSituation.Name = "lblReceiveSituation"
        Me.lblReceiveSituation.Size = New System.Drawing.Size(100, 54)
        Me.lblReceiveSituation.Tag = "61311"
        Me.lblReceiveSituation.Text = "收货情况"
        Me.lblReceiveSituation.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lblMemCard
        '
        Me.lblMemCard.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblMemCard.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblMemCard.Location = New System.Drawing.Point(20, 20)
        Me.lblMemCard.Name = "lblMemCard"
        Me.lblMemCard.Size = New System.Drawing.Size(100, 54)
        Me.lblMemCard.Tag = "31201"
        Me.lblMemCard.Text = "会员卡资料"
        Me.lblMemCard.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lblCardPutOut
        '
        Me.lblCardPutOut.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblCardPutOut.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblCardPutOut.Location = New System.Drawing.Point(150, 20)
        Me.lblCardPutOut.Name = "lblCardPutOut"
        Me.lblCardPutOut.Size = New System.Drawing.Size(100, 54)
        Me.lblCardPutOut.Tag = "30680"
        Me.lblCardPutOut.Text = "发卡"
        Me.lblCardPutOut.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lblFillValue
        '
        Me.lblFillValue.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblFillValue.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblFillValue.Location = New System.Drawing.Point(280, 20)
        Me.lblFillValue.Name = "lblFillValue"
        Me.lblFillValue.Size = New System.Drawing.Size(100, 54)
        Me.lblFillValue.Tag = "1901"
        Me.lblFillValue.Text = "储值卡充值"
        Me.lblFillValue.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lblMemConsume
        '
        Me.lblMemConsume.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblMemConsume.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblMemConsume.Location = New System.Drawing.Point(410, 20)
        Me.lblMemConsume.Name = "lblMemConsume"
        Me.lblMemConsume.Size = New System.Drawing.Size(100, 54)
        Me.lblMemConsume.Tag = "30627"
        Me.lblMemConsume.Text = "会员消费"
        Me.lblMemConsume.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lblIntegralRule
        '
        Me.lblIntegralRule.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblIntegralRule.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblIntegralRule.Location = New System.Drawing.Point(20, 100)
        Me.lblIntegralRule.Name = "lblIntegralRule"
        Me.lblIntegralRule.Size = New System.Drawing.Size(100, 54)
        Me.lblIntegralRule.Tag = "30050"
        Me.lblIntegralRule.Text = "积分规则"
        Me.lblIntegralRule.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lblIntegralPrize
        '
        Me.lblIntegralPrize.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblIntegralPrize.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblIntegralPrize.Location = New System.Drawing.Point(150, 100)
        Me.lblIntegralPrize.Name = "lblIntegralPrize"
        Me.lblIntegralPrize.Size = New System.Drawing.Size(100, 54)
        Me.lblIntegralPrize.Tag = "31203"
        Me.lblIntegralPrize.Text = "积分兑奖"
        Me.lblIntegralPrize.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lblCardReplace
        '
        Me.lblCardReplace.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblCardReplace.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblCardReplace.Location = New System.Drawing.Point(280, 100)
        Me.lblCardReplace.Name = "lblCardReplace"
        Me.lblCardReplace.Size = New System.Drawing.Size(100, 54)
        Me.lblCardReplace.Tag = "1903"
        Me.lblCardReplace.Text = "换卡"
        Me.lblCardReplace.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lblCardInOut
        '
        Me.lblCardInOut.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblCardInOut.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblCardInOut.Location = New System.Drawing.Point(410, 100)
        Me.lblCardInOut.Name = "lblCardInOut"
        Me.lblCardInOut.Size = New System.Drawing.Size(100, 54)
        Me.lblCardInOut.Tag = "1902"
        Me.lblCardInOut.Text = "会员卡进出"
        Me.lblCardInOut.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'picGether
        '
        Me.picGether.Location = New System.Drawing.Point(230, 35)
        Me.picGether.Name = "picGether"
        Me.picGether.Size = New System.Drawing.Size(40, 24)
        Me.picGether.TabStop = False
        '
        'picSellOrder
        '
        Me.picSellOrder.Location = New System.Drawing.Point(360, 35)
        Me.picSellOrder.Name = "picSellOrder"
        Me.picSellOrder.Size = New System.Drawing.Size(40, 24)
        Me.picSellOrder.TabStop = False
        '
        'picClientPay
        '
        Me.picClientPay.Location = New System.Drawing.Point(590, 75)
        Me.picClientPay.Name = "picClientPay"
        Me.picClientPay.Size = New System.Drawing.Size(40, 24)
        Me.picClientPay.TabStop = False
        '
        'picClientGet
        '
        Me.picClientGet.Location = New System.Drawing.Point(720, 75)
        Me.picClientGet.Name = "picClientGet"
        Me.picClientGet.Size = New System.Drawing.Size(40, 24)
        Me.picClientGet.TabStop = False
        '
        'PictureBox7
        '
        Me.PictureBox7.Location = New System.Drawing.Point(750, 35)
        Me.PictureBox7.Name = "PictureBox7"
        Me.PictureBox7.Size = New System.Drawing.Size(40, 24)
        Me.PictureBox7.TabStop = False
        '
        'StartLsvForm
        '
        Me.ClientSize = New System.Drawing.Size(930, 560)
        Me.Controls.Add(Me.pnlLsv)
        Me.Controls.Add(Me.pnlDistribution)
        Me.Controls.Add(Me.pnlTop)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        ' 主窗体按名字找已打开的功能窗体（MDIForm4.PShowHider 与功能号比较），起始页面的名字也是一个数（不是功能号）
        Me.Name = "0"
        Me.Text = "起始页面"
        Me.ResumeLayout(False)

    End Sub

End Class
