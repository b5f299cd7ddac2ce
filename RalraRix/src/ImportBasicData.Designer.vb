<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImportBasicData
    Inherits SystemShare.ImeForm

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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ImportBasicData))
        Me.ofdExcel = New System.Windows.Forms.OpenFileDialog
        Me.pnlBasic = New System.Windows.Forms.Panel
        Me.btnClose = New System.Windows.Forms.Button
        Me.btnNext = New System.Windows.Forms.Button
        Me.btnPrevious = New System.Windows.Forms.Button
        Me.pnlSeleAccUnit = New System.Windows.Forms.Panel
        Me.cmbSeleAccUnit = New System.Windows.Forms.ComboBox
        Me.lblJSeleAccUnit = New System.Windows.Forms.Label
        Me.pnlMatch = New System.Windows.Forms.Panel
        Me.JSupClientCode1 = New System.Windows.Forms.ComboBox
        Me.lblJSupClientID = New System.Windows.Forms.Label
        Me.JClassCode1 = New System.Windows.Forms.ComboBox
        Me.lblJClassID = New System.Windows.Forms.Label
        Me.JPlace = New System.Windows.Forms.ComboBox
        Me.lblJPlace = New System.Windows.Forms.Label
        Me.JRefCostPrice = New System.Windows.Forms.ComboBox
        Me.lblJRefCostPrice = New System.Windows.Forms.Label
        Me.JSale3Price = New System.Windows.Forms.ComboBox
        Me.lblJSale3Price = New System.Windows.Forms.Label
        Me.JPointSalePrice = New System.Windows.Forms.ComboBox
        Me.lblJPointSaelPrice = New System.Windows.Forms.Label
        Me.JWholeSalePrice = New System.Windows.Forms.ComboBox
        Me.lblJWholeSalePrice = New System.Windows.Forms.Label
        Me.JBarCode = New System.Windows.Forms.ComboBox
        Me.lblJBarCode = New System.Windows.Forms.Label
        Me.JUnit = New System.Windows.Forms.ComboBox
        Me.lblJUnit = New System.Windows.Forms.Label
        Me.JModel = New System.Windows.Forms.ComboBox
        Me.lblJModel = New System.Windows.Forms.Label
        Me.JGoodsCode = New System.Windows.Forms.ComboBox
        Me.lblJGoodsCode = New System.Windows.Forms.Label
        Me.JGoodsName = New System.Windows.Forms.ComboBox
        Me.lblJGoodsName = New System.Windows.Forms.Label
        Me.pnlExcelFile = New System.Windows.Forms.Panel
        Me.lblTips = New System.Windows.Forms.Label
        Me.lblSeleStock = New System.Windows.Forms.Label
        Me.cmbSeleStock = New System.Windows.Forms.ComboBox
        Me.btnBrowse = New System.Windows.Forms.Button
        Me.txtExcelPathAndName = New System.Windows.Forms.TextBox
        Me.lblExcelPath = New System.Windows.Forms.Label
        Me.pnlExcelPara = New System.Windows.Forms.Panel
        Me.lblMsg2 = New System.Windows.Forms.Label
        Me.lblMsg1 = New System.Windows.Forms.Label
        Me.lblSheetName = New System.Windows.Forms.Label
        Me.lblStartToEnd = New System.Windows.Forms.Label
        Me.txtStartToEnd = New System.Windows.Forms.TextBox
        Me.cmbSheetName = New System.Windows.Forms.ComboBox
        Me.pnlEmp = New System.Windows.Forms.Panel
        Me.JEMail2 = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.JCustomAddress = New System.Windows.Forms.ComboBox
        Me.lblJCustomAddress = New System.Windows.Forms.Label
        Me.JTele2 = New System.Windows.Forms.ComboBox
        Me.lblJTele2 = New System.Windows.Forms.Label
        Me.JMobileNumber2 = New System.Windows.Forms.ComboBox
        Me.lblJMobileNumber = New System.Windows.Forms.Label
        Me.JIdentityCode = New System.Windows.Forms.ComboBox
        Me.lblJIdentityCode = New System.Windows.Forms.Label
        Me.JBirthDay = New System.Windows.Forms.ComboBox
        Me.lblJBirthDay = New System.Windows.Forms.Label
        Me.JEmpCode = New System.Windows.Forms.ComboBox
        Me.lblJEmpCode = New System.Windows.Forms.Label
        Me.JEmpName = New System.Windows.Forms.ComboBox
        Me.lblJEmpName = New System.Windows.Forms.Label
        Me.PnlGoodsType = New System.Windows.Forms.Panel
        Me.JClassCode = New System.Windows.Forms.ComboBox
        Me.JClassName = New System.Windows.Forms.ComboBox
        Me.lblJClassName = New System.Windows.Forms.Label
        Me.lblJClassCode = New System.Windows.Forms.Label
        Me.pnlHeader = New System.Windows.Forms.Panel
        Me.ptbLogo = New System.Windows.Forms.PictureBox
        Me.lblMsg = New System.Windows.Forms.Label
        Me.pnlSup = New System.Windows.Forms.Panel
        Me.JAddress = New System.Windows.Forms.ComboBox
        Me.lblJAddress = New System.Windows.Forms.Label
        Me.JPostCode = New System.Windows.Forms.ComboBox
        Me.lblJPostCode = New System.Windows.Forms.Label
        Me.JFax = New System.Windows.Forms.ComboBox
        Me.lblJFax = New System.Windows.Forms.Label
        Me.JArtPerson = New System.Windows.Forms.ComboBox
        Me.lblJArtPerson = New System.Windows.Forms.Label
        Me.JWebSite = New System.Windows.Forms.ComboBox
        Me.lblJWebSite = New System.Windows.Forms.Label
        Me.JMobileNumber = New System.Windows.Forms.ComboBox
        Me.lblMobileNumber = New System.Windows.Forms.Label
        Me.JTele = New System.Windows.Forms.ComboBox
        Me.lblJTele = New System.Windows.Forms.Label
        Me.JContact = New System.Windows.Forms.ComboBox
        Me.lblJContact = New System.Windows.Forms.Label
        Me.JEmail = New System.Windows.Forms.ComboBox
        Me.lblJEmail = New System.Windows.Forms.Label
        Me.JBank = New System.Windows.Forms.ComboBox
        Me.lblJBank = New System.Windows.Forms.Label
        Me.JTaxCode = New System.Windows.Forms.ComboBox
        Me.lblJTaxCode = New System.Windows.Forms.Label
        Me.JBankAccount = New System.Windows.Forms.ComboBox
        Me.lblJBankAccount = New System.Windows.Forms.Label
        Me.JSupClientCode = New System.Windows.Forms.ComboBox
        Me.JSupClientName = New System.Windows.Forms.ComboBox
        Me.lblJSupClietnName = New System.Windows.Forms.Label
        Me.lblJSupClientCode = New System.Windows.Forms.Label
        Me.pnlBasic.SuspendLayout()
        Me.pnlSeleAccUnit.SuspendLayout()
        Me.pnlMatch.SuspendLayout()
        Me.pnlExcelFile.SuspendLayout()
        Me.pnlExcelPara.SuspendLayout()
        Me.pnlEmp.SuspendLayout()
        Me.PnlGoodsType.SuspendLayout()
        Me.pnlHeader.SuspendLayout()
        CType(Me.ptbLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlSup.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlBasic
        '
        Me.pnlBasic.BackColor = System.Drawing.Color.Transparent
        Me.pnlBasic.Controls.Add(Me.btnClose)
        Me.pnlBasic.Controls.Add(Me.btnNext)
        Me.pnlBasic.Controls.Add(Me.btnPrevious)
        Me.pnlBasic.Controls.Add(Me.pnlHeader)
        Me.pnlBasic.Controls.Add(Me.pnlSeleAccUnit)
        Me.pnlBasic.Controls.Add(Me.pnlMatch)
        Me.pnlBasic.Controls.Add(Me.pnlExcelFile)
        Me.pnlBasic.Controls.Add(Me.pnlExcelPara)
        Me.pnlBasic.Controls.Add(Me.pnlEmp)
        Me.pnlBasic.Controls.Add(Me.PnlGoodsType)
        Me.pnlBasic.Controls.Add(Me.pnlSup)
        Me.pnlBasic.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlBasic.Location = New System.Drawing.Point(0, 0)
        Me.pnlBasic.Name = "pnlBasic"
        Me.pnlBasic.Size = New System.Drawing.Size(514, 359)
        Me.pnlBasic.TabIndex = 0
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(410, 315)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 64
        Me.btnClose.Text = "关闭"
        '
        'btnNext
        '
        Me.btnNext.Location = New System.Drawing.Point(298, 315)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(75, 23)
        Me.btnNext.TabIndex = 58
        Me.btnNext.Text = "下一步"
        '
        'btnPrevious
        '
        Me.btnPrevious.Location = New System.Drawing.Point(208, 315)
        Me.btnPrevious.Name = "btnPrevious"
        Me.btnPrevious.Size = New System.Drawing.Size(75, 23)
        Me.btnPrevious.TabIndex = 57
        Me.btnPrevious.Text = "上一步"
        '
        'pnlSeleAccUnit
        '
        Me.pnlSeleAccUnit.BackColor = System.Drawing.Color.Transparent
        Me.pnlSeleAccUnit.Controls.Add(Me.cmbSeleAccUnit)
        Me.pnlSeleAccUnit.Controls.Add(Me.lblJSeleAccUnit)
        Me.pnlSeleAccUnit.Location = New System.Drawing.Point(0, 64)
        Me.pnlSeleAccUnit.Name = "pnlSeleAccUnit"
        Me.pnlSeleAccUnit.Size = New System.Drawing.Size(512, 232)
        Me.pnlSeleAccUnit.TabIndex = 65
        '
        'cmbSeleAccUnit
        '
        Me.cmbSeleAccUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSeleAccUnit.Location = New System.Drawing.Point(80, 88)
        Me.cmbSeleAccUnit.Name = "cmbSeleAccUnit"
        Me.cmbSeleAccUnit.Size = New System.Drawing.Size(184, 20)
        Me.cmbSeleAccUnit.TabIndex = 1
        '
        'lblJSeleAccUnit
        '
        Me.lblJSeleAccUnit.Location = New System.Drawing.Point(80, 64)
        Me.lblJSeleAccUnit.Name = "lblJSeleAccUnit"
        Me.lblJSeleAccUnit.Size = New System.Drawing.Size(100, 23)
        Me.lblJSeleAccUnit.TabIndex = 0
        Me.lblJSeleAccUnit.Text = "请选择账套："
        '
        'pnlMatch
        '
        Me.pnlMatch.Controls.Add(Me.JSupClientCode1)
        Me.pnlMatch.Controls.Add(Me.lblJSupClientID)
        Me.pnlMatch.Controls.Add(Me.JClassCode1)
        Me.pnlMatch.Controls.Add(Me.lblJClassID)
        Me.pnlMatch.Controls.Add(Me.JPlace)
        Me.pnlMatch.Controls.Add(Me.lblJPlace)
        Me.pnlMatch.Controls.Add(Me.JRefCostPrice)
        Me.pnlMatch.Controls.Add(Me.lblJRefCostPrice)
        Me.pnlMatch.Controls.Add(Me.JSale3Price)
        Me.pnlMatch.Controls.Add(Me.lblJSale3Price)
        Me.pnlMatch.Controls.Add(Me.JPointSalePrice)
        Me.pnlMatch.Controls.Add(Me.lblJPointSaelPrice)
        Me.pnlMatch.Controls.Add(Me.JWholeSalePrice)
        Me.pnlMatch.Controls.Add(Me.lblJWholeSalePrice)
        Me.pnlMatch.Controls.Add(Me.JBarCode)
        Me.pnlMatch.Controls.Add(Me.lblJBarCode)
        Me.pnlMatch.Controls.Add(Me.JUnit)
        Me.pnlMatch.Controls.Add(Me.lblJUnit)
        Me.pnlMatch.Controls.Add(Me.JModel)
        Me.pnlMatch.Controls.Add(Me.lblJModel)
        Me.pnlMatch.Controls.Add(Me.JGoodsCode)
        Me.pnlMatch.Controls.Add(Me.lblJGoodsCode)
        Me.pnlMatch.Controls.Add(Me.JGoodsName)
        Me.pnlMatch.Controls.Add(Me.lblJGoodsName)
        Me.pnlMatch.Location = New System.Drawing.Point(0, 64)
        Me.pnlMatch.Name = "pnlMatch"
        Me.pnlMatch.Size = New System.Drawing.Size(512, 232)
        Me.pnlMatch.TabIndex = 56
        '
        'JSupClientCode1
        '
        Me.JSupClientCode1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.JSupClientCode1.ItemHeight = 12
        Me.JSupClientCode1.Location = New System.Drawing.Point(373, 194)
        Me.JSupClientCode1.Name = "JSupClientCode1"
        Me.JSupClientCode1.Size = New System.Drawing.Size(120, 20)
        Me.JSupClientCode1.TabIndex = 40
        '
        'lblJSupClientID
        '
        Me.lblJSupClientID.Location = New System.Drawing.Point(253, 192)
        Me.lblJSupClientID.Name = "lblJSupClientID"
        Me.lblJSupClientID.Size = New System.Drawing.Size(112, 23)
        Me.lblJSupClientID.TabIndex = 39
        Me.lblJSupClientID.Text = "供应商："
        Me.lblJSupClientID.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'JClassCode1
        '
        Me.JClassCode1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.JClassCode1.ItemHeight = 12
        Me.JClassCode1.Location = New System.Drawing.Point(128, 194)
        Me.JClassCode1.Name = "JClassCode1"
        Me.JClassCode1.Size = New System.Drawing.Size(120, 20)
        Me.JClassCode1.TabIndex = 38
        '
        'lblJClassID
        '
        Me.lblJClassID.Location = New System.Drawing.Point(8, 192)
        Me.lblJClassID.Name = "lblJClassID"
        Me.lblJClassID.Size = New System.Drawing.Size(112, 23)
        Me.lblJClassID.TabIndex = 37
        Me.lblJClassID.Text = "商品分类："
        Me.lblJClassID.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'JPlace
        '
        Me.JPlace.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.JPlace.ItemHeight = 12
        Me.JPlace.Location = New System.Drawing.Point(373, 160)
        Me.JPlace.Name = "JPlace"
        Me.JPlace.Size = New System.Drawing.Size(120, 20)
        Me.JPlace.TabIndex = 36
        '
        'lblJPlace
        '
        Me.lblJPlace.Location = New System.Drawing.Point(253, 160)
        Me.lblJPlace.Name = "lblJPlace"
        Me.lblJPlace.Size = New System.Drawing.Size(112, 23)
        Me.lblJPlace.TabIndex = 35
        Me.lblJPlace.Text = "产地："
        Me.lblJPlace.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'JRefCostPrice
        '
        Me.JRefCostPrice.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.JRefCostPrice.ItemHeight = 12
        Me.JRefCostPrice.Location = New System.Drawing.Point(373, 124)
        Me.JRefCostPrice.Name = "JRefCostPrice"
        Me.JRefCostPrice.Size = New System.Drawing.Size(120, 20)
        Me.JRefCostPrice.TabIndex = 34
        '
        'lblJRefCostPrice
        '
        Me.lblJRefCostPrice.Location = New System.Drawing.Point(253, 124)
        Me.lblJRefCostPrice.Name = "lblJRefCostPrice"
        Me.lblJRefCostPrice.Size = New System.Drawing.Size(112, 23)
        Me.lblJRefCostPrice.TabIndex = 33
        Me.lblJRefCostPrice.Text = "参考成本："
        Me.lblJRefCostPrice.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'JSale3Price
        '
        Me.JSale3Price.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.JSale3Price.ItemHeight = 12
        Me.JSale3Price.Location = New System.Drawing.Point(373, 88)
        Me.JSale3Price.Name = "JSale3Price"
        Me.JSale3Price.Size = New System.Drawing.Size(120, 20)
        Me.JSale3Price.TabIndex = 32
        '
        'lblJSale3Price
        '
        Me.lblJSale3Price.Location = New System.Drawing.Point(253, 88)
        Me.lblJSale3Price.Name = "lblJSale3Price"
        Me.lblJSale3Price.Size = New System.Drawing.Size(112, 23)
        Me.lblJSale3Price.TabIndex = 31
        Me.lblJSale3Price.Text = "会员价："
        Me.lblJSale3Price.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'JPointSalePrice
        '
        Me.JPointSalePrice.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.JPointSalePrice.ItemHeight = 12
        Me.JPointSalePrice.Location = New System.Drawing.Point(373, 16)
        Me.JPointSalePrice.Name = "JPointSalePrice"
        Me.JPointSalePrice.Size = New System.Drawing.Size(120, 20)
        Me.JPointSalePrice.TabIndex = 30
        '
        'lblJPointSaelPrice
        '
        Me.lblJPointSaelPrice.Location = New System.Drawing.Point(253, 16)
        Me.lblJPointSaelPrice.Name = "lblJPointSaelPrice"
        Me.lblJPointSaelPrice.Size = New System.Drawing.Size(112, 23)
        Me.lblJPointSaelPrice.TabIndex = 29
        Me.lblJPointSaelPrice.Text = "零售价："
        Me.lblJPointSaelPrice.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'JWholeSalePrice
        '
        Me.JWholeSalePrice.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.JWholeSalePrice.ItemHeight = 12
        Me.JWholeSalePrice.Location = New System.Drawing.Point(373, 52)
        Me.JWholeSalePrice.Name = "JWholeSalePrice"
        Me.JWholeSalePrice.Size = New System.Drawing.Size(120, 20)
        Me.JWholeSalePrice.TabIndex = 28
        '
        'lblJWholeSalePrice
        '
        Me.lblJWholeSalePrice.Location = New System.Drawing.Point(253, 52)
        Me.lblJWholeSalePrice.Name = "lblJWholeSalePrice"
        Me.lblJWholeSalePrice.Size = New System.Drawing.Size(112, 23)
        Me.lblJWholeSalePrice.TabIndex = 27
        Me.lblJWholeSalePrice.Text = "批发价："
        Me.lblJWholeSalePrice.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'JBarCode
        '
        Me.JBarCode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.JBarCode.ItemHeight = 12
        Me.JBarCode.Location = New System.Drawing.Point(128, 160)
        Me.JBarCode.Name = "JBarCode"
        Me.JBarCode.Size = New System.Drawing.Size(120, 20)
        Me.JBarCode.TabIndex = 26
        '
        'lblJBarCode
        '
        Me.lblJBarCode.Location = New System.Drawing.Point(8, 160)
        Me.lblJBarCode.Name = "lblJBarCode"
        Me.lblJBarCode.Size = New System.Drawing.Size(112, 23)
        Me.lblJBarCode.TabIndex = 25
        Me.lblJBarCode.Text = "条形码："
        Me.lblJBarCode.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'JUnit
        '
        Me.JUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.JUnit.ItemHeight = 12
        Me.JUnit.Location = New System.Drawing.Point(128, 124)
        Me.JUnit.Name = "JUnit"
        Me.JUnit.Size = New System.Drawing.Size(120, 20)
        Me.JUnit.TabIndex = 24
        '
        'lblJUnit
        '
        Me.lblJUnit.Location = New System.Drawing.Point(8, 124)
        Me.lblJUnit.Name = "lblJUnit"
        Me.lblJUnit.Size = New System.Drawing.Size(112, 23)
        Me.lblJUnit.TabIndex = 23
        Me.lblJUnit.Text = "单位："
        Me.lblJUnit.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'JModel
        '
        Me.JModel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.JModel.ItemHeight = 12
        Me.JModel.Location = New System.Drawing.Point(128, 88)
        Me.JModel.Name = "JModel"
        Me.JModel.Size = New System.Drawing.Size(120, 20)
        Me.JModel.TabIndex = 22
        '
        'lblJModel
        '
        Me.lblJModel.Location = New System.Drawing.Point(8, 88)
        Me.lblJModel.Name = "lblJModel"
        Me.lblJModel.Size = New System.Drawing.Size(112, 23)
        Me.lblJModel.TabIndex = 21
        Me.lblJModel.Text = "规格："
        Me.lblJModel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'JGoodsCode
        '
        Me.JGoodsCode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.JGoodsCode.ItemHeight = 12
        Me.JGoodsCode.Location = New System.Drawing.Point(128, 16)
        Me.JGoodsCode.Name = "JGoodsCode"
        Me.JGoodsCode.Size = New System.Drawing.Size(120, 20)
        Me.JGoodsCode.TabIndex = 20
        '
        'lblJGoodsCode
        '
        Me.lblJGoodsCode.Location = New System.Drawing.Point(8, 16)
        Me.lblJGoodsCode.Name = "lblJGoodsCode"
        Me.lblJGoodsCode.Size = New System.Drawing.Size(112, 23)
        Me.lblJGoodsCode.TabIndex = 19
        Me.lblJGoodsCode.Text = "编码："
        Me.lblJGoodsCode.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'JGoodsName
        '
        Me.JGoodsName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.JGoodsName.ItemHeight = 12
        Me.JGoodsName.Location = New System.Drawing.Point(128, 52)
        Me.JGoodsName.Name = "JGoodsName"
        Me.JGoodsName.Size = New System.Drawing.Size(120, 20)
        Me.JGoodsName.TabIndex = 18
        '
        'lblJGoodsName
        '
        Me.lblJGoodsName.Location = New System.Drawing.Point(8, 52)
        Me.lblJGoodsName.Name = "lblJGoodsName"
        Me.lblJGoodsName.Size = New System.Drawing.Size(112, 23)
        Me.lblJGoodsName.TabIndex = 16
        Me.lblJGoodsName.Text = "名称："
        Me.lblJGoodsName.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pnlExcelFile
        '
        Me.pnlExcelFile.Controls.Add(Me.lblTips)
        Me.pnlExcelFile.Controls.Add(Me.lblSeleStock)
        Me.pnlExcelFile.Controls.Add(Me.cmbSeleStock)
        Me.pnlExcelFile.Controls.Add(Me.btnBrowse)
        Me.pnlExcelFile.Controls.Add(Me.txtExcelPathAndName)
        Me.pnlExcelFile.Controls.Add(Me.lblExcelPath)
        Me.pnlExcelFile.Location = New System.Drawing.Point(0, 64)
        Me.pnlExcelFile.Name = "pnlExcelFile"
        Me.pnlExcelFile.Size = New System.Drawing.Size(512, 232)
        Me.pnlExcelFile.TabIndex = 55
        '
        'lblTips
        '
        Me.lblTips.ForeColor = System.Drawing.Color.Red
        Me.lblTips.Location = New System.Drawing.Point(40, 184)
        Me.lblTips.Name = "lblTips"
        Me.lblTips.Size = New System.Drawing.Size(465, 23)
        Me.lblTips.TabIndex = 18
        Me.lblTips.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblSeleStock
        '
        Me.lblSeleStock.Location = New System.Drawing.Point(61, 43)
        Me.lblSeleStock.Name = "lblSeleStock"
        Me.lblSeleStock.Size = New System.Drawing.Size(176, 16)
        Me.lblSeleStock.TabIndex = 17
        Me.lblSeleStock.Text = "选择导入内容："
        Me.lblSeleStock.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbSeleStock
        '
        Me.cmbSeleStock.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSeleStock.Items.AddRange(New Object() {"货品分类", "供应商资料", "货品资料", "客户资料 ", "会员资料"})
        Me.cmbSeleStock.Location = New System.Drawing.Point(61, 64)
        Me.cmbSeleStock.Name = "cmbSeleStock"
        Me.cmbSeleStock.Size = New System.Drawing.Size(171, 20)
        Me.cmbSeleStock.TabIndex = 16
        '
        'btnBrowse
        '
        Me.btnBrowse.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnBrowse.Image = CType(resources.GetObject("btnBrowse.Image"), System.Drawing.Image)
        Me.btnBrowse.Location = New System.Drawing.Point(363, 144)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(21, 21)
        Me.btnBrowse.TabIndex = 4
        '
        'txtExcelPathAndName
        '
        Me.txtExcelPathAndName.Location = New System.Drawing.Point(61, 144)
        Me.txtExcelPathAndName.Name = "txtExcelPathAndName"
        Me.txtExcelPathAndName.Size = New System.Drawing.Size(323, 21)
        Me.txtExcelPathAndName.TabIndex = 3
        '
        'lblExcelPath
        '
        Me.lblExcelPath.Location = New System.Drawing.Point(61, 121)
        Me.lblExcelPath.Name = "lblExcelPath"
        Me.lblExcelPath.Size = New System.Drawing.Size(112, 16)
        Me.lblExcelPath.TabIndex = 5
        Me.lblExcelPath.Text = "文件路径："
        Me.lblExcelPath.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlExcelPara
        '
        Me.pnlExcelPara.Controls.Add(Me.lblMsg2)
        Me.pnlExcelPara.Controls.Add(Me.lblMsg1)
        Me.pnlExcelPara.Controls.Add(Me.lblSheetName)
        Me.pnlExcelPara.Controls.Add(Me.lblStartToEnd)
        Me.pnlExcelPara.Controls.Add(Me.txtStartToEnd)
        Me.pnlExcelPara.Controls.Add(Me.cmbSheetName)
        Me.pnlExcelPara.Location = New System.Drawing.Point(0, 64)
        Me.pnlExcelPara.Name = "pnlExcelPara"
        Me.pnlExcelPara.Size = New System.Drawing.Size(512, 232)
        Me.pnlExcelPara.TabIndex = 61
        '
        'lblMsg2
        '
        Me.lblMsg2.Location = New System.Drawing.Point(81, 168)
        Me.lblMsg2.Name = "lblMsg2"
        Me.lblMsg2.Size = New System.Drawing.Size(328, 23)
        Me.lblMsg2.TabIndex = 29
        Me.lblMsg2.Text = "注：工作表名不能有前导空格"
        Me.lblMsg2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblMsg1
        '
        Me.lblMsg1.Location = New System.Drawing.Point(377, 112)
        Me.lblMsg1.Name = "lblMsg1"
        Me.lblMsg1.Size = New System.Drawing.Size(100, 23)
        Me.lblMsg1.TabIndex = 23
        Me.lblMsg1.Text = "如B4:H8"
        Me.lblMsg1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblSheetName
        '
        Me.lblSheetName.Location = New System.Drawing.Point(65, 40)
        Me.lblSheetName.Name = "lblSheetName"
        Me.lblSheetName.Size = New System.Drawing.Size(112, 23)
        Me.lblSheetName.TabIndex = 12
        Me.lblSheetName.Text = "工作表名称："
        Me.lblSheetName.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblStartToEnd
        '
        Me.lblStartToEnd.Location = New System.Drawing.Point(65, 112)
        Me.lblStartToEnd.Name = "lblStartToEnd"
        Me.lblStartToEnd.Size = New System.Drawing.Size(112, 23)
        Me.lblStartToEnd.TabIndex = 14
        Me.lblStartToEnd.Text = "标题及数据区域："
        Me.lblStartToEnd.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtStartToEnd
        '
        Me.txtStartToEnd.Location = New System.Drawing.Point(185, 112)
        Me.txtStartToEnd.Name = "txtStartToEnd"
        Me.txtStartToEnd.Size = New System.Drawing.Size(176, 21)
        Me.txtStartToEnd.TabIndex = 15
        '
        'cmbSheetName
        '
        Me.cmbSheetName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSheetName.ItemHeight = 12
        Me.cmbSheetName.Location = New System.Drawing.Point(185, 40)
        Me.cmbSheetName.Name = "cmbSheetName"
        Me.cmbSheetName.Size = New System.Drawing.Size(176, 20)
        Me.cmbSheetName.TabIndex = 16
        '
        'pnlEmp
        '
        Me.pnlEmp.Controls.Add(Me.JEMail2)
        Me.pnlEmp.Controls.Add(Me.Label1)
        Me.pnlEmp.Controls.Add(Me.JCustomAddress)
        Me.pnlEmp.Controls.Add(Me.lblJCustomAddress)
        Me.pnlEmp.Controls.Add(Me.JTele2)
        Me.pnlEmp.Controls.Add(Me.lblJTele2)
        Me.pnlEmp.Controls.Add(Me.JMobileNumber2)
        Me.pnlEmp.Controls.Add(Me.lblJMobileNumber)
        Me.pnlEmp.Controls.Add(Me.JIdentityCode)
        Me.pnlEmp.Controls.Add(Me.lblJIdentityCode)
        Me.pnlEmp.Controls.Add(Me.JBirthDay)
        Me.pnlEmp.Controls.Add(Me.lblJBirthDay)
        Me.pnlEmp.Controls.Add(Me.JEmpCode)
        Me.pnlEmp.Controls.Add(Me.lblJEmpCode)
        Me.pnlEmp.Controls.Add(Me.JEmpName)
        Me.pnlEmp.Controls.Add(Me.lblJEmpName)
        Me.pnlEmp.Location = New System.Drawing.Point(0, 64)
        Me.pnlEmp.Name = "pnlEmp"
        Me.pnlEmp.Size = New System.Drawing.Size(512, 232)
        Me.pnlEmp.TabIndex = 63
        '
        'JEMail2
        '
        Me.JEMail2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.JEMail2.ItemHeight = 12
        Me.JEMail2.Location = New System.Drawing.Point(373, 142)
        Me.JEMail2.Name = "JEMail2"
        Me.JEMail2.Size = New System.Drawing.Size(120, 20)
        Me.JEMail2.TabIndex = 34
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(253, 142)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(112, 23)
        Me.Label1.TabIndex = 33
        Me.Label1.Text = "电子邮箱："
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'JCustomAddress
        '
        Me.JCustomAddress.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.JCustomAddress.ItemHeight = 12
        Me.JCustomAddress.Location = New System.Drawing.Point(373, 108)
        Me.JCustomAddress.Name = "JCustomAddress"
        Me.JCustomAddress.Size = New System.Drawing.Size(120, 20)
        Me.JCustomAddress.TabIndex = 32
        '
        'lblJCustomAddress
        '
        Me.lblJCustomAddress.Location = New System.Drawing.Point(253, 108)
        Me.lblJCustomAddress.Name = "lblJCustomAddress"
        Me.lblJCustomAddress.Size = New System.Drawing.Size(112, 23)
        Me.lblJCustomAddress.TabIndex = 31
        Me.lblJCustomAddress.Text = "地址："
        Me.lblJCustomAddress.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'JTele2
        '
        Me.JTele2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.JTele2.ItemHeight = 12
        Me.JTele2.Location = New System.Drawing.Point(373, 40)
        Me.JTele2.Name = "JTele2"
        Me.JTele2.Size = New System.Drawing.Size(120, 20)
        Me.JTele2.TabIndex = 30
        '
        'lblJTele2
        '
        Me.lblJTele2.Location = New System.Drawing.Point(253, 40)
        Me.lblJTele2.Name = "lblJTele2"
        Me.lblJTele2.Size = New System.Drawing.Size(112, 23)
        Me.lblJTele2.TabIndex = 29
        Me.lblJTele2.Text = "联系电话："
        Me.lblJTele2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'JMobileNumber2
        '
        Me.JMobileNumber2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.JMobileNumber2.ItemHeight = 12
        Me.JMobileNumber2.Location = New System.Drawing.Point(373, 74)
        Me.JMobileNumber2.Name = "JMobileNumber2"
        Me.JMobileNumber2.Size = New System.Drawing.Size(120, 20)
        Me.JMobileNumber2.TabIndex = 28
        '
        'lblJMobileNumber
        '
        Me.lblJMobileNumber.Location = New System.Drawing.Point(253, 74)
        Me.lblJMobileNumber.Name = "lblJMobileNumber"
        Me.lblJMobileNumber.Size = New System.Drawing.Size(112, 23)
        Me.lblJMobileNumber.TabIndex = 27
        Me.lblJMobileNumber.Text = "手机号码："
        Me.lblJMobileNumber.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'JIdentityCode
        '
        Me.JIdentityCode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.JIdentityCode.ItemHeight = 12
        Me.JIdentityCode.Location = New System.Drawing.Point(124, 142)
        Me.JIdentityCode.Name = "JIdentityCode"
        Me.JIdentityCode.Size = New System.Drawing.Size(120, 20)
        Me.JIdentityCode.TabIndex = 24
        '
        'lblJIdentityCode
        '
        Me.lblJIdentityCode.Location = New System.Drawing.Point(4, 142)
        Me.lblJIdentityCode.Name = "lblJIdentityCode"
        Me.lblJIdentityCode.Size = New System.Drawing.Size(112, 23)
        Me.lblJIdentityCode.TabIndex = 23
        Me.lblJIdentityCode.Text = "身份证号："
        Me.lblJIdentityCode.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'JBirthDay
        '
        Me.JBirthDay.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.JBirthDay.ItemHeight = 12
        Me.JBirthDay.Location = New System.Drawing.Point(124, 108)
        Me.JBirthDay.Name = "JBirthDay"
        Me.JBirthDay.Size = New System.Drawing.Size(120, 20)
        Me.JBirthDay.TabIndex = 22
        '
        'lblJBirthDay
        '
        Me.lblJBirthDay.Location = New System.Drawing.Point(4, 108)
        Me.lblJBirthDay.Name = "lblJBirthDay"
        Me.lblJBirthDay.Size = New System.Drawing.Size(112, 23)
        Me.lblJBirthDay.TabIndex = 21
        Me.lblJBirthDay.Text = "生日："
        Me.lblJBirthDay.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'JEmpCode
        '
        Me.JEmpCode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.JEmpCode.ItemHeight = 12
        Me.JEmpCode.Location = New System.Drawing.Point(124, 40)
        Me.JEmpCode.Name = "JEmpCode"
        Me.JEmpCode.Size = New System.Drawing.Size(120, 20)
        Me.JEmpCode.TabIndex = 20
        '
        'lblJEmpCode
        '
        Me.lblJEmpCode.Location = New System.Drawing.Point(4, 40)
        Me.lblJEmpCode.Name = "lblJEmpCode"
        Me.lblJEmpCode.Size = New System.Drawing.Size(112, 23)
        Me.lblJEmpCode.TabIndex = 19
        Me.lblJEmpCode.Text = "卡号："
        Me.lblJEmpCode.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'JEmpName
        '
        Me.JEmpName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.JEmpName.ItemHeight = 12
        Me.JEmpName.Location = New System.Drawing.Point(124, 74)
        Me.JEmpName.Name = "JEmpName"
        Me.JEmpName.Size = New System.Drawing.Size(120, 20)
        Me.JEmpName.TabIndex = 18
        '
        'lblJEmpName
        '
        Me.lblJEmpName.Location = New System.Drawing.Point(4, 74)
        Me.lblJEmpName.Name = "lblJEmpName"
        Me.lblJEmpName.Size = New System.Drawing.Size(112, 23)
        Me.lblJEmpName.TabIndex = 16
        Me.lblJEmpName.Text = "姓名："
        Me.lblJEmpName.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PnlGoodsType
        '
        Me.PnlGoodsType.Controls.Add(Me.JClassCode)
        Me.PnlGoodsType.Controls.Add(Me.JClassName)
        Me.PnlGoodsType.Controls.Add(Me.lblJClassName)
        Me.PnlGoodsType.Controls.Add(Me.lblJClassCode)
        Me.PnlGoodsType.Location = New System.Drawing.Point(0, 64)
        Me.PnlGoodsType.Name = "PnlGoodsType"
        Me.PnlGoodsType.Size = New System.Drawing.Size(512, 232)
        Me.PnlGoodsType.TabIndex = 66
        '
        'JClassCode
        '
        Me.JClassCode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.JClassCode.ItemHeight = 12
        Me.JClassCode.Location = New System.Drawing.Point(128, 8)
        Me.JClassCode.Name = "JClassCode"
        Me.JClassCode.Size = New System.Drawing.Size(120, 20)
        Me.JClassCode.TabIndex = 20
        '
        'JClassName
        '
        Me.JClassName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.JClassName.ItemHeight = 12
        Me.JClassName.Location = New System.Drawing.Point(128, 40)
        Me.JClassName.Name = "JClassName"
        Me.JClassName.Size = New System.Drawing.Size(120, 20)
        Me.JClassName.TabIndex = 18
        '
        'lblJClassName
        '
        Me.lblJClassName.Location = New System.Drawing.Point(8, 40)
        Me.lblJClassName.Name = "lblJClassName"
        Me.lblJClassName.Size = New System.Drawing.Size(112, 23)
        Me.lblJClassName.TabIndex = 16
        Me.lblJClassName.Text = "名称："
        Me.lblJClassName.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblJClassCode
        '
        Me.lblJClassCode.Location = New System.Drawing.Point(8, 8)
        Me.lblJClassCode.Name = "lblJClassCode"
        Me.lblJClassCode.Size = New System.Drawing.Size(112, 23)
        Me.lblJClassCode.TabIndex = 19
        Me.lblJClassCode.Text = "编码："
        Me.lblJClassCode.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pnlHeader
        '
        Me.pnlHeader.BackColor = System.Drawing.Color.White
        Me.pnlHeader.Controls.Add(Me.ptbLogo)
        Me.pnlHeader.Controls.Add(Me.lblMsg)
        Me.pnlHeader.Location = New System.Drawing.Point(0, 0)
        Me.pnlHeader.Name = "pnlHeader"
        Me.pnlHeader.Size = New System.Drawing.Size(512, 64)
        Me.pnlHeader.TabIndex = 60
        '
        'ptbLogo
        '
        Me.ptbLogo.Image = CType(resources.GetObject("ptbLogo.Image"), System.Drawing.Image)
        Me.ptbLogo.Location = New System.Drawing.Point(400, 8)
        Me.ptbLogo.Name = "ptbLogo"
        Me.ptbLogo.Size = New System.Drawing.Size(56, 48)
        Me.ptbLogo.TabIndex = 7
        Me.ptbLogo.TabStop = False
        '
        'lblMsg
        '
        Me.lblMsg.AutoSize = True
        Me.lblMsg.Font = New System.Drawing.Font("宋体", 12.0!)
        Me.lblMsg.Location = New System.Drawing.Point(72, 24)
        Me.lblMsg.Name = "lblMsg"
        Me.lblMsg.Size = New System.Drawing.Size(88, 16)
        Me.lblMsg.TabIndex = 6
        Me.lblMsg.Text = "请选择账套"
        Me.lblMsg.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlSup
        '
        Me.pnlSup.Controls.Add(Me.JAddress)
        Me.pnlSup.Controls.Add(Me.lblJAddress)
        Me.pnlSup.Controls.Add(Me.JPostCode)
        Me.pnlSup.Controls.Add(Me.lblJPostCode)
        Me.pnlSup.Controls.Add(Me.JFax)
        Me.pnlSup.Controls.Add(Me.lblJFax)
        Me.pnlSup.Controls.Add(Me.JArtPerson)
        Me.pnlSup.Controls.Add(Me.lblJArtPerson)
        Me.pnlSup.Controls.Add(Me.JWebSite)
        Me.pnlSup.Controls.Add(Me.lblJWebSite)
        Me.pnlSup.Controls.Add(Me.JMobileNumber)
        Me.pnlSup.Controls.Add(Me.lblMobileNumber)
        Me.pnlSup.Controls.Add(Me.JTele)
        Me.pnlSup.Controls.Add(Me.lblJTele)
        Me.pnlSup.Controls.Add(Me.JContact)
        Me.pnlSup.Controls.Add(Me.lblJContact)
        Me.pnlSup.Controls.Add(Me.JEmail)
        Me.pnlSup.Controls.Add(Me.lblJEmail)
        Me.pnlSup.Controls.Add(Me.JBank)
        Me.pnlSup.Controls.Add(Me.lblJBank)
        Me.pnlSup.Controls.Add(Me.JTaxCode)
        Me.pnlSup.Controls.Add(Me.lblJTaxCode)
        Me.pnlSup.Controls.Add(Me.JBankAccount)
        Me.pnlSup.Controls.Add(Me.lblJBankAccount)
        Me.pnlSup.Controls.Add(Me.JSupClientCode)
        Me.pnlSup.Controls.Add(Me.JSupClientName)
        Me.pnlSup.Controls.Add(Me.lblJSupClietnName)
        Me.pnlSup.Controls.Add(Me.lblJSupClientCode)
        Me.pnlSup.Location = New System.Drawing.Point(0, 64)
        Me.pnlSup.Name = "pnlSup"
        Me.pnlSup.Size = New System.Drawing.Size(512, 232)
        Me.pnlSup.TabIndex = 62
        '
        'JAddress
        '
        Me.JAddress.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.JAddress.ItemHeight = 12
        Me.JAddress.Location = New System.Drawing.Point(373, 200)
        Me.JAddress.Name = "JAddress"
        Me.JAddress.Size = New System.Drawing.Size(120, 20)
        Me.JAddress.TabIndex = 44
        '
        'lblJAddress
        '
        Me.lblJAddress.Location = New System.Drawing.Point(253, 200)
        Me.lblJAddress.Name = "lblJAddress"
        Me.lblJAddress.Size = New System.Drawing.Size(112, 23)
        Me.lblJAddress.TabIndex = 43
        Me.lblJAddress.Text = "公司地址："
        Me.lblJAddress.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'JPostCode
        '
        Me.JPostCode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.JPostCode.ItemHeight = 12
        Me.JPostCode.Location = New System.Drawing.Point(373, 168)
        Me.JPostCode.Name = "JPostCode"
        Me.JPostCode.Size = New System.Drawing.Size(120, 20)
        Me.JPostCode.TabIndex = 42
        '
        'lblJPostCode
        '
        Me.lblJPostCode.Location = New System.Drawing.Point(253, 168)
        Me.lblJPostCode.Name = "lblJPostCode"
        Me.lblJPostCode.Size = New System.Drawing.Size(112, 23)
        Me.lblJPostCode.TabIndex = 41
        Me.lblJPostCode.Text = "邮政编码："
        Me.lblJPostCode.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'JFax
        '
        Me.JFax.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.JFax.ItemHeight = 12
        Me.JFax.Location = New System.Drawing.Point(373, 136)
        Me.JFax.Name = "JFax"
        Me.JFax.Size = New System.Drawing.Size(120, 20)
        Me.JFax.TabIndex = 40
        '
        'lblJFax
        '
        Me.lblJFax.Location = New System.Drawing.Point(253, 136)
        Me.lblJFax.Name = "lblJFax"
        Me.lblJFax.Size = New System.Drawing.Size(112, 23)
        Me.lblJFax.TabIndex = 39
        Me.lblJFax.Text = "传真："
        Me.lblJFax.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'JArtPerson
        '
        Me.JArtPerson.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.JArtPerson.ItemHeight = 12
        Me.JArtPerson.Location = New System.Drawing.Point(128, 168)
        Me.JArtPerson.Name = "JArtPerson"
        Me.JArtPerson.Size = New System.Drawing.Size(120, 20)
        Me.JArtPerson.TabIndex = 38
        '
        'lblJArtPerson
        '
        Me.lblJArtPerson.Location = New System.Drawing.Point(8, 168)
        Me.lblJArtPerson.Name = "lblJArtPerson"
        Me.lblJArtPerson.Size = New System.Drawing.Size(112, 23)
        Me.lblJArtPerson.TabIndex = 37
        Me.lblJArtPerson.Text = "法人代表："
        Me.lblJArtPerson.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'JWebSite
        '
        Me.JWebSite.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.JWebSite.ItemHeight = 12
        Me.JWebSite.Location = New System.Drawing.Point(373, 104)
        Me.JWebSite.Name = "JWebSite"
        Me.JWebSite.Size = New System.Drawing.Size(120, 20)
        Me.JWebSite.TabIndex = 36
        '
        'lblJWebSite
        '
        Me.lblJWebSite.Location = New System.Drawing.Point(253, 104)
        Me.lblJWebSite.Name = "lblJWebSite"
        Me.lblJWebSite.Size = New System.Drawing.Size(112, 23)
        Me.lblJWebSite.TabIndex = 35
        Me.lblJWebSite.Text = " 网址："
        Me.lblJWebSite.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'JMobileNumber
        '
        Me.JMobileNumber.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.JMobileNumber.ItemHeight = 12
        Me.JMobileNumber.Location = New System.Drawing.Point(373, 72)
        Me.JMobileNumber.Name = "JMobileNumber"
        Me.JMobileNumber.Size = New System.Drawing.Size(120, 20)
        Me.JMobileNumber.TabIndex = 34
        '
        'lblMobileNumber
        '
        Me.lblMobileNumber.Location = New System.Drawing.Point(253, 72)
        Me.lblMobileNumber.Name = "lblMobileNumber"
        Me.lblMobileNumber.Size = New System.Drawing.Size(112, 23)
        Me.lblMobileNumber.TabIndex = 33
        Me.lblMobileNumber.Text = "手机号码："
        Me.lblMobileNumber.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'JTele
        '
        Me.JTele.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.JTele.ItemHeight = 12
        Me.JTele.Location = New System.Drawing.Point(373, 40)
        Me.JTele.Name = "JTele"
        Me.JTele.Size = New System.Drawing.Size(120, 20)
        Me.JTele.TabIndex = 32
        '
        'lblJTele
        '
        Me.lblJTele.Location = New System.Drawing.Point(253, 40)
        Me.lblJTele.Name = "lblJTele"
        Me.lblJTele.Size = New System.Drawing.Size(112, 23)
        Me.lblJTele.TabIndex = 31
        Me.lblJTele.Text = "电话："
        Me.lblJTele.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'JContact
        '
        Me.JContact.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.JContact.ItemHeight = 12
        Me.JContact.Location = New System.Drawing.Point(128, 200)
        Me.JContact.Name = "JContact"
        Me.JContact.Size = New System.Drawing.Size(120, 20)
        Me.JContact.TabIndex = 30
        '
        'lblJContact
        '
        Me.lblJContact.Location = New System.Drawing.Point(8, 200)
        Me.lblJContact.Name = "lblJContact"
        Me.lblJContact.Size = New System.Drawing.Size(112, 23)
        Me.lblJContact.TabIndex = 29
        Me.lblJContact.Text = "联系人："
        Me.lblJContact.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'JEmail
        '
        Me.JEmail.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.JEmail.ItemHeight = 12
        Me.JEmail.Location = New System.Drawing.Point(373, 8)
        Me.JEmail.Name = "JEmail"
        Me.JEmail.Size = New System.Drawing.Size(120, 20)
        Me.JEmail.TabIndex = 28
        '
        'lblJEmail
        '
        Me.lblJEmail.Location = New System.Drawing.Point(253, 8)
        Me.lblJEmail.Name = "lblJEmail"
        Me.lblJEmail.Size = New System.Drawing.Size(112, 23)
        Me.lblJEmail.TabIndex = 27
        Me.lblJEmail.Text = "电子邮箱："
        Me.lblJEmail.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'JBank
        '
        Me.JBank.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.JBank.ItemHeight = 12
        Me.JBank.Location = New System.Drawing.Point(128, 136)
        Me.JBank.Name = "JBank"
        Me.JBank.Size = New System.Drawing.Size(120, 20)
        Me.JBank.TabIndex = 26
        '
        'lblJBank
        '
        Me.lblJBank.Location = New System.Drawing.Point(8, 136)
        Me.lblJBank.Name = "lblJBank"
        Me.lblJBank.Size = New System.Drawing.Size(112, 23)
        Me.lblJBank.TabIndex = 25
        Me.lblJBank.Text = "开户行："
        Me.lblJBank.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'JTaxCode
        '
        Me.JTaxCode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.JTaxCode.ItemHeight = 12
        Me.JTaxCode.Location = New System.Drawing.Point(128, 104)
        Me.JTaxCode.Name = "JTaxCode"
        Me.JTaxCode.Size = New System.Drawing.Size(120, 20)
        Me.JTaxCode.TabIndex = 24
        '
        'lblJTaxCode
        '
        Me.lblJTaxCode.Location = New System.Drawing.Point(8, 104)
        Me.lblJTaxCode.Name = "lblJTaxCode"
        Me.lblJTaxCode.Size = New System.Drawing.Size(112, 23)
        Me.lblJTaxCode.TabIndex = 23
        Me.lblJTaxCode.Text = "税号："
        Me.lblJTaxCode.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'JBankAccount
        '
        Me.JBankAccount.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.JBankAccount.ItemHeight = 12
        Me.JBankAccount.Location = New System.Drawing.Point(128, 72)
        Me.JBankAccount.Name = "JBankAccount"
        Me.JBankAccount.Size = New System.Drawing.Size(120, 20)
        Me.JBankAccount.TabIndex = 22
        '
        'lblJBankAccount
        '
        Me.lblJBankAccount.Location = New System.Drawing.Point(8, 72)
        Me.lblJBankAccount.Name = "lblJBankAccount"
        Me.lblJBankAccount.Size = New System.Drawing.Size(112, 23)
        Me.lblJBankAccount.TabIndex = 21
        Me.lblJBankAccount.Text = "账号："
        Me.lblJBankAccount.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'JSupClientCode
        '
        Me.JSupClientCode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.JSupClientCode.ItemHeight = 12
        Me.JSupClientCode.Location = New System.Drawing.Point(128, 8)
        Me.JSupClientCode.Name = "JSupClientCode"
        Me.JSupClientCode.Size = New System.Drawing.Size(120, 20)
        Me.JSupClientCode.TabIndex = 20
        '
        'JSupClientName
        '
        Me.JSupClientName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.JSupClientName.ItemHeight = 12
        Me.JSupClientName.Location = New System.Drawing.Point(128, 40)
        Me.JSupClientName.Name = "JSupClientName"
        Me.JSupClientName.Size = New System.Drawing.Size(120, 20)
        Me.JSupClientName.TabIndex = 18
        '
        'lblJSupClietnName
        '
        Me.lblJSupClietnName.Location = New System.Drawing.Point(8, 40)
        Me.lblJSupClietnName.Name = "lblJSupClietnName"
        Me.lblJSupClietnName.Size = New System.Drawing.Size(112, 23)
        Me.lblJSupClietnName.TabIndex = 16
        Me.lblJSupClietnName.Text = "名称："
        Me.lblJSupClietnName.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblJSupClientCode
        '
        Me.lblJSupClientCode.Location = New System.Drawing.Point(8, 8)
        Me.lblJSupClientCode.Name = "lblJSupClientCode"
        Me.lblJSupClientCode.Size = New System.Drawing.Size(112, 23)
        Me.lblJSupClientCode.TabIndex = 19
        Me.lblJSupClientCode.Text = "编码："
        Me.lblJSupClientCode.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ImportBasicData
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(514, 359)
        Me.Controls.Add(Me.pnlBasic)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ImportBasicData"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "导入Excel"
        Me.pnlBasic.ResumeLayout(False)
        Me.pnlSeleAccUnit.ResumeLayout(False)
        Me.pnlMatch.ResumeLayout(False)
        Me.pnlExcelFile.ResumeLayout(False)
        Me.pnlExcelFile.PerformLayout()
        Me.pnlExcelPara.ResumeLayout(False)
        Me.pnlExcelPara.PerformLayout()
        Me.pnlEmp.ResumeLayout(False)
        Me.PnlGoodsType.ResumeLayout(False)
        Me.pnlHeader.ResumeLayout(False)
        Me.pnlHeader.PerformLayout()
        CType(Me.ptbLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlSup.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents btnPrevious As System.Windows.Forms.Button
    Friend WithEvents pnlExcelFile As System.Windows.Forms.Panel
    Friend WithEvents btnBrowse As System.Windows.Forms.Button
    Friend WithEvents lblExcelPath As System.Windows.Forms.Label
    Friend WithEvents txtStartToEnd As System.Windows.Forms.TextBox
    Friend WithEvents lblStartToEnd As System.Windows.Forms.Label
    Friend WithEvents lblSheetName As System.Windows.Forms.Label
    Friend WithEvents cmbSheetName As System.Windows.Forms.ComboBox
    Friend WithEvents ofdExcel As System.Windows.Forms.OpenFileDialog
    Friend WithEvents pnlHeader As System.Windows.Forms.Panel
    Friend WithEvents lblMsg As System.Windows.Forms.Label
    Friend WithEvents pnlExcelPara As System.Windows.Forms.Panel
    Friend WithEvents pnlBasic As System.Windows.Forms.Panel
    Friend WithEvents lblMsg1 As System.Windows.Forms.Label
    Friend WithEvents txtExcelPathAndName As System.Windows.Forms.TextBox
    Friend WithEvents ptbLogo As System.Windows.Forms.PictureBox
    Friend WithEvents lblMsg2 As System.Windows.Forms.Label
    Friend WithEvents pnlMatch As System.Windows.Forms.Panel
    Friend WithEvents lblSeleStock As System.Windows.Forms.Label
    Friend WithEvents cmbSeleStock As System.Windows.Forms.ComboBox
    Friend WithEvents lblJPlace As System.Windows.Forms.Label
    Friend WithEvents lblJRefCostPrice As System.Windows.Forms.Label
    Friend WithEvents lblJSale3Price As System.Windows.Forms.Label
    Friend WithEvents lblJPointSaelPrice As System.Windows.Forms.Label
    Friend WithEvents lblJWholeSalePrice As System.Windows.Forms.Label
    Friend WithEvents lblJBarCode As System.Windows.Forms.Label
    Friend WithEvents lblJUnit As System.Windows.Forms.Label
    Friend WithEvents lblJModel As System.Windows.Forms.Label
    Friend WithEvents lblJGoodsCode As System.Windows.Forms.Label
    Friend WithEvents lblJGoodsName As System.Windows.Forms.Label
    Friend WithEvents pnlSup As System.Windows.Forms.Panel
    Friend WithEvents lblJPostCode As System.Windows.Forms.Label
    Friend WithEvents lblJFax As System.Windows.Forms.Label
    Friend WithEvents lblJArtPerson As System.Windows.Forms.Label
    Friend WithEvents lblJWebSite As System.Windows.Forms.Label
    Friend WithEvents lblMobileNumber As System.Windows.Forms.Label
    Friend WithEvents lblJTele As System.Windows.Forms.Label
    Friend WithEvents lblJContact As System.Windows.Forms.Label
    Friend WithEvents lblJEmail As System.Windows.Forms.Label
    Friend WithEvents lblJBank As System.Windows.Forms.Label
    Friend WithEvents lblJTaxCode As System.Windows.Forms.Label
    Friend WithEvents lblJBankAccount As System.Windows.Forms.Label
    Friend WithEvents lblJSupClietnName As System.Windows.Forms.Label
    Friend WithEvents pnlEmp As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblJMobileNumber As System.Windows.Forms.Label
    Friend WithEvents lblJIdentityCode As System.Windows.Forms.Label
    Friend WithEvents lblJBirthDay As System.Windows.Forms.Label
    Friend WithEvents lblJEmpCode As System.Windows.Forms.Label
    Friend WithEvents lblJEmpName As System.Windows.Forms.Label
    Friend WithEvents JCustomAddress As System.Windows.Forms.ComboBox
    Friend WithEvents lblJCustomAddress As System.Windows.Forms.Label
    Friend WithEvents lblJTele2 As System.Windows.Forms.Label
    Friend WithEvents JIdentityCode As System.Windows.Forms.ComboBox
    Friend WithEvents JBirthDay As System.Windows.Forms.ComboBox
    Friend WithEvents JEmpCode As System.Windows.Forms.ComboBox
    Friend WithEvents JEmpName As System.Windows.Forms.ComboBox
    Friend WithEvents JEmail As System.Windows.Forms.ComboBox
    Friend WithEvents JEMail2 As System.Windows.Forms.ComboBox
    Friend WithEvents JTele2 As System.Windows.Forms.ComboBox
    Friend WithEvents JMobileNumber2 As System.Windows.Forms.ComboBox
    Friend WithEvents JFax As System.Windows.Forms.ComboBox
    Friend WithEvents JArtPerson As System.Windows.Forms.ComboBox
    Friend WithEvents JWebSite As System.Windows.Forms.ComboBox
    Friend WithEvents JMobileNumber As System.Windows.Forms.ComboBox
    Friend WithEvents JTele As System.Windows.Forms.ComboBox
    Friend WithEvents JContact As System.Windows.Forms.ComboBox
    Friend WithEvents JBank As System.Windows.Forms.ComboBox
    Friend WithEvents JTaxCode As System.Windows.Forms.ComboBox
    Friend WithEvents JBankAccount As System.Windows.Forms.ComboBox
    Friend WithEvents JSupClientCode As System.Windows.Forms.ComboBox
    Friend WithEvents JPlace As System.Windows.Forms.ComboBox
    Friend WithEvents JRefCostPrice As System.Windows.Forms.ComboBox
    Friend WithEvents JSale3Price As System.Windows.Forms.ComboBox
    Friend WithEvents JWholeSalePrice As System.Windows.Forms.ComboBox
    Friend WithEvents JBarCode As System.Windows.Forms.ComboBox
    Friend WithEvents JUnit As System.Windows.Forms.ComboBox
    Friend WithEvents JModel As System.Windows.Forms.ComboBox
    Friend WithEvents JGoodsName As System.Windows.Forms.ComboBox
    Friend WithEvents JGoodsCode As System.Windows.Forms.ComboBox
    Friend WithEvents JPostCode As System.Windows.Forms.ComboBox
    Friend WithEvents lblJAddress As System.Windows.Forms.Label
    Friend WithEvents JAddress As System.Windows.Forms.ComboBox
    Friend WithEvents lblJSupClientCode As System.Windows.Forms.Label
    Friend WithEvents JSupClientName As System.Windows.Forms.ComboBox
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents JPointSalePrice As System.Windows.Forms.ComboBox
    Friend WithEvents pnlSeleAccUnit As System.Windows.Forms.Panel
    Friend WithEvents lblJSeleAccUnit As System.Windows.Forms.Label
    Friend WithEvents cmbSeleAccUnit As System.Windows.Forms.ComboBox
    Friend WithEvents PnlGoodsType As System.Windows.Forms.Panel
    Friend WithEvents JClassCode As System.Windows.Forms.ComboBox
    Friend WithEvents lblJClassCode As System.Windows.Forms.Label
    Friend WithEvents JClassName As System.Windows.Forms.ComboBox
    Friend WithEvents lblJClassName As System.Windows.Forms.Label
    Friend WithEvents lblTips As System.Windows.Forms.Label
    Friend WithEvents lblJSupClientID As System.Windows.Forms.Label
    Friend WithEvents lblJClassID As System.Windows.Forms.Label
    Friend WithEvents JSupClientCode1 As System.Windows.Forms.ComboBox
    Friend WithEvents JClassCode1 As System.Windows.Forms.ComboBox
End Class
