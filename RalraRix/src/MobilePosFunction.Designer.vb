<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MobilePosFunction
    Inherits UISer

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MobilePosFunction))
        Me.grbPOSPower = New System.Windows.Forms.GroupBox
        Me.pnlJStockQty = New System.Windows.Forms.Panel
        Me.chkJStockQty = New System.Windows.Forms.CheckBox
        Me.pnlJTaxWholesalePrice = New System.Windows.Forms.Panel
        Me.chkJTaxWholesalePrice = New System.Windows.Forms.CheckBox
        Me.pnlJTaxPointSalePrice = New System.Windows.Forms.Panel
        Me.chkJTaxPointSalePrice = New System.Windows.Forms.CheckBox
        Me.pnlJRetailDiscRate = New System.Windows.Forms.Panel
        Me.chkJRetailDiscRate = New System.Windows.Forms.CheckBox
        Me.pnlJTaxRate = New System.Windows.Forms.Panel
        Me.chkJTaxRate = New System.Windows.Forms.CheckBox
        Me.pnlJClrPrice = New System.Windows.Forms.Panel
        Me.chkJClrPrice = New System.Windows.Forms.CheckBox
        Me.pnlJPosIntegral = New System.Windows.Forms.Panel
        Me.chkJPosIntegral = New System.Windows.Forms.CheckBox
        Me.pnlJPlace = New System.Windows.Forms.Panel
        Me.chkJPlace = New System.Windows.Forms.CheckBox
        Me.pnlJMaxInPrice = New System.Windows.Forms.Panel
        Me.chkJMaxInPrice = New System.Windows.Forms.CheckBox
        Me.pnlJMinInPrice = New System.Windows.Forms.Panel
        Me.chkJMinInPrice = New System.Windows.Forms.CheckBox
        Me.pnlJRefCostPrice = New System.Windows.Forms.Panel
        Me.chkJRefCostPrice = New System.Windows.Forms.CheckBox
        Me.pnlJWholesalePrice = New System.Windows.Forms.Panel
        Me.chkJWholesalePrice = New System.Windows.Forms.CheckBox
        Me.pnlJSale3Price = New System.Windows.Forms.Panel
        Me.chkJSale3Price = New System.Windows.Forms.CheckBox
        Me.pnlJPointSalePrice = New System.Windows.Forms.Panel
        Me.chkJPointSalePrice = New System.Windows.Forms.CheckBox
        Me.pnlJBarCode = New System.Windows.Forms.Panel
        Me.chkJBarCode = New System.Windows.Forms.CheckBox
        Me.pnlJMemo = New System.Windows.Forms.Panel
        Me.chkJMemo = New System.Windows.Forms.CheckBox
        Me.pnlJUnit = New System.Windows.Forms.Panel
        Me.chkJUnit = New System.Windows.Forms.CheckBox
        Me.pnlJModel = New System.Windows.Forms.Panel
        Me.chkJModel = New System.Windows.Forms.CheckBox
        Me.pnlJGoodsCode = New System.Windows.Forms.Panel
        Me.chkJGoodsCode = New System.Windows.Forms.CheckBox
        Me.chkAllSel = New System.Windows.Forms.CheckBox
        Me.btnPCancel = New System.Windows.Forms.Button
        Me.btnPSure = New System.Windows.Forms.Button
        Me.pnlUIServer.SuspendLayout()
        Me.grbPOSPower.SuspendLayout()
        Me.pnlJStockQty.SuspendLayout()
        Me.pnlJTaxWholesalePrice.SuspendLayout()
        Me.pnlJTaxPointSalePrice.SuspendLayout()
        Me.pnlJRetailDiscRate.SuspendLayout()
        Me.pnlJTaxRate.SuspendLayout()
        Me.pnlJClrPrice.SuspendLayout()
        Me.pnlJPosIntegral.SuspendLayout()
        Me.pnlJPlace.SuspendLayout()
        Me.pnlJMaxInPrice.SuspendLayout()
        Me.pnlJMinInPrice.SuspendLayout()
        Me.pnlJRefCostPrice.SuspendLayout()
        Me.pnlJWholesalePrice.SuspendLayout()
        Me.pnlJSale3Price.SuspendLayout()
        Me.pnlJPointSalePrice.SuspendLayout()
        Me.pnlJBarCode.SuspendLayout()
        Me.pnlJMemo.SuspendLayout()
        Me.pnlJUnit.SuspendLayout()
        Me.pnlJModel.SuspendLayout()
        Me.pnlJGoodsCode.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlUIServer
        '
        Me.pnlUIServer.Controls.Add(Me.btnPCancel)
        Me.pnlUIServer.Controls.Add(Me.grbPOSPower)
        Me.pnlUIServer.Controls.Add(Me.btnPSure)
        Me.pnlUIServer.Controls.Add(Me.chkAllSel)
        Me.pnlUIServer.Size = New System.Drawing.Size(436, 361)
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
        'grbPOSPower
        '
        Me.grbPOSPower.Controls.Add(Me.pnlJStockQty)
        Me.grbPOSPower.Controls.Add(Me.pnlJTaxWholesalePrice)
        Me.grbPOSPower.Controls.Add(Me.pnlJTaxPointSalePrice)
        Me.grbPOSPower.Controls.Add(Me.pnlJRetailDiscRate)
        Me.grbPOSPower.Controls.Add(Me.pnlJTaxRate)
        Me.grbPOSPower.Controls.Add(Me.pnlJClrPrice)
        Me.grbPOSPower.Controls.Add(Me.pnlJPosIntegral)
        Me.grbPOSPower.Controls.Add(Me.pnlJPlace)
        Me.grbPOSPower.Controls.Add(Me.pnlJMaxInPrice)
        Me.grbPOSPower.Controls.Add(Me.pnlJMinInPrice)
        Me.grbPOSPower.Controls.Add(Me.pnlJRefCostPrice)
        Me.grbPOSPower.Controls.Add(Me.pnlJWholesalePrice)
        Me.grbPOSPower.Controls.Add(Me.pnlJSale3Price)
        Me.grbPOSPower.Controls.Add(Me.pnlJPointSalePrice)
        Me.grbPOSPower.Controls.Add(Me.pnlJBarCode)
        Me.grbPOSPower.Controls.Add(Me.pnlJMemo)
        Me.grbPOSPower.Controls.Add(Me.pnlJUnit)
        Me.grbPOSPower.Controls.Add(Me.pnlJModel)
        Me.grbPOSPower.Controls.Add(Me.pnlJGoodsCode)
        Me.grbPOSPower.Location = New System.Drawing.Point(24, 36)
        Me.grbPOSPower.Name = "grbPOSPower"
        Me.grbPOSPower.Size = New System.Drawing.Size(384, 272)
        Me.grbPOSPower.TabIndex = 0
        Me.grbPOSPower.TabStop = False
        Me.grbPOSPower.Text = "移动POS权限设置"
        '
        'pnlJStockQty
        '
        Me.pnlJStockQty.Controls.Add(Me.chkJStockQty)
        Me.pnlJStockQty.Location = New System.Drawing.Point(16, 48)
        Me.pnlJStockQty.Name = "pnlJStockQty"
        Me.pnlJStockQty.Size = New System.Drawing.Size(83, 24)
        Me.pnlJStockQty.TabIndex = 6
        '
        'chkJStockQty
        '
        Me.chkJStockQty.Location = New System.Drawing.Point(8, 4)
        Me.chkJStockQty.Name = "chkJStockQty"
        Me.chkJStockQty.Size = New System.Drawing.Size(57, 18)
        Me.chkJStockQty.TabIndex = 0
        Me.chkJStockQty.Text = "库存"
        '
        'pnlJTaxWholesalePrice
        '
        Me.pnlJTaxWholesalePrice.Controls.Add(Me.chkJTaxWholesalePrice)
        Me.pnlJTaxWholesalePrice.Location = New System.Drawing.Point(231, 80)
        Me.pnlJTaxWholesalePrice.Name = "pnlJTaxWholesalePrice"
        Me.pnlJTaxWholesalePrice.Size = New System.Drawing.Size(110, 24)
        Me.pnlJTaxWholesalePrice.TabIndex = 19
        '
        'chkJTaxWholesalePrice
        '
        Me.chkJTaxWholesalePrice.Location = New System.Drawing.Point(8, 4)
        Me.chkJTaxWholesalePrice.Name = "chkJTaxWholesalePrice"
        Me.chkJTaxWholesalePrice.Size = New System.Drawing.Size(99, 18)
        Me.chkJTaxWholesalePrice.TabIndex = 0
        Me.chkJTaxWholesalePrice.Text = "含税批发价"
        '
        'pnlJTaxPointSalePrice
        '
        Me.pnlJTaxPointSalePrice.Controls.Add(Me.chkJTaxPointSalePrice)
        Me.pnlJTaxPointSalePrice.Location = New System.Drawing.Point(231, 50)
        Me.pnlJTaxPointSalePrice.Name = "pnlJTaxPointSalePrice"
        Me.pnlJTaxPointSalePrice.Size = New System.Drawing.Size(110, 24)
        Me.pnlJTaxPointSalePrice.TabIndex = 18
        '
        'chkJTaxPointSalePrice
        '
        Me.chkJTaxPointSalePrice.Location = New System.Drawing.Point(8, 4)
        Me.chkJTaxPointSalePrice.Name = "chkJTaxPointSalePrice"
        Me.chkJTaxPointSalePrice.Size = New System.Drawing.Size(99, 18)
        Me.chkJTaxPointSalePrice.TabIndex = 0
        Me.chkJTaxPointSalePrice.Text = "含税零售价"
        '
        'pnlJRetailDiscRate
        '
        Me.pnlJRetailDiscRate.Controls.Add(Me.chkJRetailDiscRate)
        Me.pnlJRetailDiscRate.Location = New System.Drawing.Point(231, 20)
        Me.pnlJRetailDiscRate.Name = "pnlJRetailDiscRate"
        Me.pnlJRetailDiscRate.Size = New System.Drawing.Size(110, 24)
        Me.pnlJRetailDiscRate.TabIndex = 17
        '
        'chkJRetailDiscRate
        '
        Me.chkJRetailDiscRate.Location = New System.Drawing.Point(8, 2)
        Me.chkJRetailDiscRate.Name = "chkJRetailDiscRate"
        Me.chkJRetailDiscRate.Size = New System.Drawing.Size(99, 18)
        Me.chkJRetailDiscRate.TabIndex = 0
        Me.chkJRetailDiscRate.Text = "最低折扣率"
        '
        'pnlJTaxRate
        '
        Me.pnlJTaxRate.Controls.Add(Me.chkJTaxRate)
        Me.pnlJTaxRate.Location = New System.Drawing.Point(126, 172)
        Me.pnlJTaxRate.Name = "pnlJTaxRate"
        Me.pnlJTaxRate.Size = New System.Drawing.Size(83, 24)
        Me.pnlJTaxRate.TabIndex = 16
        '
        'chkJTaxRate
        '
        Me.chkJTaxRate.Location = New System.Drawing.Point(8, 4)
        Me.chkJTaxRate.Name = "chkJTaxRate"
        Me.chkJTaxRate.Size = New System.Drawing.Size(72, 18)
        Me.chkJTaxRate.TabIndex = 0
        Me.chkJTaxRate.Text = "税率"
        '
        'pnlJClrPrice
        '
        Me.pnlJClrPrice.Controls.Add(Me.chkJClrPrice)
        Me.pnlJClrPrice.Location = New System.Drawing.Point(126, 140)
        Me.pnlJClrPrice.Name = "pnlJClrPrice"
        Me.pnlJClrPrice.Size = New System.Drawing.Size(83, 24)
        Me.pnlJClrPrice.TabIndex = 15
        '
        'chkJClrPrice
        '
        Me.chkJClrPrice.Location = New System.Drawing.Point(8, 4)
        Me.chkJClrPrice.Name = "chkJClrPrice"
        Me.chkJClrPrice.Size = New System.Drawing.Size(72, 18)
        Me.chkJClrPrice.TabIndex = 0
        Me.chkJClrPrice.Text = "结算价"
        '
        'pnlJPosIntegral
        '
        Me.pnlJPosIntegral.Controls.Add(Me.chkJPosIntegral)
        Me.pnlJPosIntegral.Location = New System.Drawing.Point(16, 172)
        Me.pnlJPosIntegral.Name = "pnlJPosIntegral"
        Me.pnlJPosIntegral.Size = New System.Drawing.Size(83, 24)
        Me.pnlJPosIntegral.TabIndex = 14
        '
        'chkJPosIntegral
        '
        Me.chkJPosIntegral.Location = New System.Drawing.Point(8, 4)
        Me.chkJPosIntegral.Name = "chkJPosIntegral"
        Me.chkJPosIntegral.Size = New System.Drawing.Size(72, 18)
        Me.chkJPosIntegral.TabIndex = 0
        Me.chkJPosIntegral.Text = "单位积分"
        '
        'pnlJPlace
        '
        Me.pnlJPlace.Controls.Add(Me.chkJPlace)
        Me.pnlJPlace.Location = New System.Drawing.Point(16, 200)
        Me.pnlJPlace.Name = "pnlJPlace"
        Me.pnlJPlace.Size = New System.Drawing.Size(83, 24)
        Me.pnlJPlace.TabIndex = 13
        '
        'chkJPlace
        '
        Me.chkJPlace.Location = New System.Drawing.Point(8, 4)
        Me.chkJPlace.Name = "chkJPlace"
        Me.chkJPlace.Size = New System.Drawing.Size(72, 18)
        Me.chkJPlace.TabIndex = 0
        Me.chkJPlace.Text = "产地"
        '
        'pnlJMaxInPrice
        '
        Me.pnlJMaxInPrice.Controls.Add(Me.chkJMaxInPrice)
        Me.pnlJMaxInPrice.Location = New System.Drawing.Point(126, 228)
        Me.pnlJMaxInPrice.Name = "pnlJMaxInPrice"
        Me.pnlJMaxInPrice.Size = New System.Drawing.Size(97, 24)
        Me.pnlJMaxInPrice.TabIndex = 12
        '
        'chkJMaxInPrice
        '
        Me.chkJMaxInPrice.Location = New System.Drawing.Point(8, 4)
        Me.chkJMaxInPrice.Name = "chkJMaxInPrice"
        Me.chkJMaxInPrice.Size = New System.Drawing.Size(86, 18)
        Me.chkJMaxInPrice.TabIndex = 0
        Me.chkJMaxInPrice.Text = "最高进价"
        '
        'pnlJMinInPrice
        '
        Me.pnlJMinInPrice.Controls.Add(Me.chkJMinInPrice)
        Me.pnlJMinInPrice.Location = New System.Drawing.Point(126, 200)
        Me.pnlJMinInPrice.Name = "pnlJMinInPrice"
        Me.pnlJMinInPrice.Size = New System.Drawing.Size(97, 24)
        Me.pnlJMinInPrice.TabIndex = 11
        '
        'chkJMinInPrice
        '
        Me.chkJMinInPrice.Location = New System.Drawing.Point(8, 4)
        Me.chkJMinInPrice.Name = "chkJMinInPrice"
        Me.chkJMinInPrice.Size = New System.Drawing.Size(86, 18)
        Me.chkJMinInPrice.TabIndex = 0
        Me.chkJMinInPrice.Text = "最低售价"
        '
        'pnlJRefCostPrice
        '
        Me.pnlJRefCostPrice.Controls.Add(Me.chkJRefCostPrice)
        Me.pnlJRefCostPrice.Location = New System.Drawing.Point(126, 110)
        Me.pnlJRefCostPrice.Name = "pnlJRefCostPrice"
        Me.pnlJRefCostPrice.Size = New System.Drawing.Size(83, 24)
        Me.pnlJRefCostPrice.TabIndex = 10
        '
        'chkJRefCostPrice
        '
        Me.chkJRefCostPrice.Location = New System.Drawing.Point(8, 4)
        Me.chkJRefCostPrice.Name = "chkJRefCostPrice"
        Me.chkJRefCostPrice.Size = New System.Drawing.Size(72, 18)
        Me.chkJRefCostPrice.TabIndex = 0
        Me.chkJRefCostPrice.Text = "成本价"
        '
        'pnlJWholesalePrice
        '
        Me.pnlJWholesalePrice.Controls.Add(Me.chkJWholesalePrice)
        Me.pnlJWholesalePrice.Location = New System.Drawing.Point(126, 78)
        Me.pnlJWholesalePrice.Name = "pnlJWholesalePrice"
        Me.pnlJWholesalePrice.Size = New System.Drawing.Size(83, 24)
        Me.pnlJWholesalePrice.TabIndex = 9
        '
        'chkJWholesalePrice
        '
        Me.chkJWholesalePrice.Location = New System.Drawing.Point(8, 4)
        Me.chkJWholesalePrice.Name = "chkJWholesalePrice"
        Me.chkJWholesalePrice.Size = New System.Drawing.Size(72, 18)
        Me.chkJWholesalePrice.TabIndex = 0
        Me.chkJWholesalePrice.Text = "批发价"
        '
        'pnlJSale3Price
        '
        Me.pnlJSale3Price.Controls.Add(Me.chkJSale3Price)
        Me.pnlJSale3Price.Location = New System.Drawing.Point(126, 50)
        Me.pnlJSale3Price.Name = "pnlJSale3Price"
        Me.pnlJSale3Price.Size = New System.Drawing.Size(83, 24)
        Me.pnlJSale3Price.TabIndex = 8
        '
        'chkJSale3Price
        '
        Me.chkJSale3Price.Location = New System.Drawing.Point(8, 4)
        Me.chkJSale3Price.Name = "chkJSale3Price"
        Me.chkJSale3Price.Size = New System.Drawing.Size(72, 18)
        Me.chkJSale3Price.TabIndex = 0
        Me.chkJSale3Price.Text = "会员价"
        '
        'pnlJPointSalePrice
        '
        Me.pnlJPointSalePrice.Controls.Add(Me.chkJPointSalePrice)
        Me.pnlJPointSalePrice.Location = New System.Drawing.Point(126, 20)
        Me.pnlJPointSalePrice.Name = "pnlJPointSalePrice"
        Me.pnlJPointSalePrice.Size = New System.Drawing.Size(83, 24)
        Me.pnlJPointSalePrice.TabIndex = 7
        '
        'chkJPointSalePrice
        '
        Me.chkJPointSalePrice.Location = New System.Drawing.Point(8, 4)
        Me.chkJPointSalePrice.Name = "chkJPointSalePrice"
        Me.chkJPointSalePrice.Size = New System.Drawing.Size(72, 18)
        Me.chkJPointSalePrice.TabIndex = 0
        Me.chkJPointSalePrice.Text = "零售价"
        '
        'pnlJBarCode
        '
        Me.pnlJBarCode.Controls.Add(Me.chkJBarCode)
        Me.pnlJBarCode.Location = New System.Drawing.Point(16, 140)
        Me.pnlJBarCode.Name = "pnlJBarCode"
        Me.pnlJBarCode.Size = New System.Drawing.Size(83, 24)
        Me.pnlJBarCode.TabIndex = 6
        '
        'chkJBarCode
        '
        Me.chkJBarCode.Location = New System.Drawing.Point(8, 4)
        Me.chkJBarCode.Name = "chkJBarCode"
        Me.chkJBarCode.Size = New System.Drawing.Size(72, 18)
        Me.chkJBarCode.TabIndex = 0
        Me.chkJBarCode.Text = "条形码"
        '
        'pnlJMemo
        '
        Me.pnlJMemo.Controls.Add(Me.chkJMemo)
        Me.pnlJMemo.Location = New System.Drawing.Point(16, 228)
        Me.pnlJMemo.Name = "pnlJMemo"
        Me.pnlJMemo.Size = New System.Drawing.Size(83, 24)
        Me.pnlJMemo.TabIndex = 5
        '
        'chkJMemo
        '
        Me.chkJMemo.Location = New System.Drawing.Point(8, 4)
        Me.chkJMemo.Name = "chkJMemo"
        Me.chkJMemo.Size = New System.Drawing.Size(57, 18)
        Me.chkJMemo.TabIndex = 0
        Me.chkJMemo.Text = "备注"
        '
        'pnlJUnit
        '
        Me.pnlJUnit.Controls.Add(Me.chkJUnit)
        Me.pnlJUnit.Location = New System.Drawing.Point(16, 110)
        Me.pnlJUnit.Name = "pnlJUnit"
        Me.pnlJUnit.Size = New System.Drawing.Size(83, 24)
        Me.pnlJUnit.TabIndex = 4
        '
        'chkJUnit
        '
        Me.chkJUnit.Location = New System.Drawing.Point(8, 4)
        Me.chkJUnit.Name = "chkJUnit"
        Me.chkJUnit.Size = New System.Drawing.Size(57, 18)
        Me.chkJUnit.TabIndex = 0
        Me.chkJUnit.Text = "单位"
        '
        'pnlJModel
        '
        Me.pnlJModel.Controls.Add(Me.chkJModel)
        Me.pnlJModel.Location = New System.Drawing.Point(16, 78)
        Me.pnlJModel.Name = "pnlJModel"
        Me.pnlJModel.Size = New System.Drawing.Size(83, 24)
        Me.pnlJModel.TabIndex = 3
        '
        'chkJModel
        '
        Me.chkJModel.Location = New System.Drawing.Point(8, 4)
        Me.chkJModel.Name = "chkJModel"
        Me.chkJModel.Size = New System.Drawing.Size(57, 18)
        Me.chkJModel.TabIndex = 0
        Me.chkJModel.Text = "规格"
        '
        'pnlJGoodsCode
        '
        Me.pnlJGoodsCode.Controls.Add(Me.chkJGoodsCode)
        Me.pnlJGoodsCode.Location = New System.Drawing.Point(16, 20)
        Me.pnlJGoodsCode.Name = "pnlJGoodsCode"
        Me.pnlJGoodsCode.Size = New System.Drawing.Size(83, 24)
        Me.pnlJGoodsCode.TabIndex = 1
        '
        'chkJGoodsCode
        '
        Me.chkJGoodsCode.Location = New System.Drawing.Point(8, 4)
        Me.chkJGoodsCode.Name = "chkJGoodsCode"
        Me.chkJGoodsCode.Size = New System.Drawing.Size(57, 18)
        Me.chkJGoodsCode.TabIndex = 0
        Me.chkJGoodsCode.Text = "编号"
        '
        'chkAllSel
        '
        Me.chkAllSel.Location = New System.Drawing.Point(354, 12)
        Me.chkAllSel.Name = "chkAllSel"
        Me.chkAllSel.Size = New System.Drawing.Size(48, 24)
        Me.chkAllSel.TabIndex = 10
        Me.chkAllSel.Text = "全选"
        '
        'btnPCancel
        '
        Me.btnPCancel.BackColor = System.Drawing.SystemColors.Control
        Me.btnPCancel.Location = New System.Drawing.Point(221, 314)
        Me.btnPCancel.Name = "btnPCancel"
        Me.btnPCancel.Size = New System.Drawing.Size(80, 23)
        Me.btnPCancel.TabIndex = 12
        Me.btnPCancel.Text = "取消"
        Me.btnPCancel.UseVisualStyleBackColor = True
        '
        'btnPSure
        '
        Me.btnPSure.BackColor = System.Drawing.SystemColors.Control
        Me.btnPSure.Location = New System.Drawing.Point(116, 314)
        Me.btnPSure.Name = "btnPSure"
        Me.btnPSure.Size = New System.Drawing.Size(80, 23)
        Me.btnPSure.TabIndex = 11
        Me.btnPSure.Text = "确认"
        Me.btnPSure.UseVisualStyleBackColor = True
        '
        'MobilePosFunction
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(436, 361)
        Me.Name = "MobilePosFunction"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "移动POS货品权限设置"
        Me.pnlUIServer.ResumeLayout(False)
        Me.grbPOSPower.ResumeLayout(False)
        Me.pnlJStockQty.ResumeLayout(False)
        Me.pnlJTaxWholesalePrice.ResumeLayout(False)
        Me.pnlJTaxPointSalePrice.ResumeLayout(False)
        Me.pnlJRetailDiscRate.ResumeLayout(False)
        Me.pnlJTaxRate.ResumeLayout(False)
        Me.pnlJClrPrice.ResumeLayout(False)
        Me.pnlJPosIntegral.ResumeLayout(False)
        Me.pnlJPlace.ResumeLayout(False)
        Me.pnlJMaxInPrice.ResumeLayout(False)
        Me.pnlJMinInPrice.ResumeLayout(False)
        Me.pnlJRefCostPrice.ResumeLayout(False)
        Me.pnlJWholesalePrice.ResumeLayout(False)
        Me.pnlJSale3Price.ResumeLayout(False)
        Me.pnlJPointSalePrice.ResumeLayout(False)
        Me.pnlJBarCode.ResumeLayout(False)
        Me.pnlJMemo.ResumeLayout(False)
        Me.pnlJUnit.ResumeLayout(False)
        Me.pnlJModel.ResumeLayout(False)
        Me.pnlJGoodsCode.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grbPOSPower As System.Windows.Forms.GroupBox
    Friend WithEvents chkAllSel As System.Windows.Forms.CheckBox
    Friend WithEvents btnPCancel As System.Windows.Forms.Button
    Friend WithEvents btnPSure As System.Windows.Forms.Button
    Protected WithEvents pnlJModel As System.Windows.Forms.Panel
    Friend WithEvents chkJModel As System.Windows.Forms.CheckBox
    Protected WithEvents pnlJGoodsCode As System.Windows.Forms.Panel
    Friend WithEvents chkJGoodsCode As System.Windows.Forms.CheckBox
    Protected WithEvents pnlJBarCode As System.Windows.Forms.Panel
    Friend WithEvents chkJBarCode As System.Windows.Forms.CheckBox
    Protected WithEvents pnlJMemo As System.Windows.Forms.Panel
    Friend WithEvents chkJMemo As System.Windows.Forms.CheckBox
    Protected WithEvents pnlJUnit As System.Windows.Forms.Panel
    Friend WithEvents chkJUnit As System.Windows.Forms.CheckBox
    Protected WithEvents pnlJPosIntegral As System.Windows.Forms.Panel
    Friend WithEvents chkJPosIntegral As System.Windows.Forms.CheckBox
    Protected WithEvents pnlJPlace As System.Windows.Forms.Panel
    Friend WithEvents chkJPlace As System.Windows.Forms.CheckBox
    Protected WithEvents pnlJMaxInPrice As System.Windows.Forms.Panel
    Friend WithEvents chkJMaxInPrice As System.Windows.Forms.CheckBox
    Protected WithEvents pnlJMinInPrice As System.Windows.Forms.Panel
    Friend WithEvents chkJMinInPrice As System.Windows.Forms.CheckBox
    Protected WithEvents pnlJRefCostPrice As System.Windows.Forms.Panel
    Friend WithEvents chkJRefCostPrice As System.Windows.Forms.CheckBox
    Protected WithEvents pnlJWholesalePrice As System.Windows.Forms.Panel
    Friend WithEvents chkJWholesalePrice As System.Windows.Forms.CheckBox
    Protected WithEvents pnlJSale3Price As System.Windows.Forms.Panel
    Friend WithEvents chkJSale3Price As System.Windows.Forms.CheckBox
    Protected WithEvents pnlJPointSalePrice As System.Windows.Forms.Panel
    Friend WithEvents chkJPointSalePrice As System.Windows.Forms.CheckBox
    Protected WithEvents pnlJTaxWholesalePrice As System.Windows.Forms.Panel
    Friend WithEvents chkJTaxWholesalePrice As System.Windows.Forms.CheckBox
    Protected WithEvents pnlJTaxPointSalePrice As System.Windows.Forms.Panel
    Friend WithEvents chkJTaxPointSalePrice As System.Windows.Forms.CheckBox
    Protected WithEvents pnlJRetailDiscRate As System.Windows.Forms.Panel
    Friend WithEvents chkJRetailDiscRate As System.Windows.Forms.CheckBox
    Protected WithEvents pnlJTaxRate As System.Windows.Forms.Panel
    Friend WithEvents chkJTaxRate As System.Windows.Forms.CheckBox
    Protected WithEvents pnlJClrPrice As System.Windows.Forms.Panel
    Friend WithEvents chkJClrPrice As System.Windows.Forms.CheckBox
    Protected WithEvents pnlJStockQty As System.Windows.Forms.Panel
    Friend WithEvents chkJStockQty As System.Windows.Forms.CheckBox
End Class
