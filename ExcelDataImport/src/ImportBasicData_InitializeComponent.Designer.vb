Partial Class ImportBasicData
    Inherits System.Windows.Forms.Form

    ''' <summary> 
    ''' Required method for Designer support - do not modify 
    ''' the contents of this method with the code editor.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ImportBasicData))
        Me.ofdExcel = New System.Windows.Forms.OpenFileDialog()
        Me.pnlBasic = New System.Windows.Forms.Panel()
        Me.pnlMatch = New System.Windows.Forms.Panel()
        Me.JBrandID = New System.Windows.Forms.ComboBox()
        Me.lblBrand = New System.Windows.Forms.Label()
        Me.JSex = New System.Windows.Forms.ComboBox()
        Me.lblJSex = New System.Windows.Forms.Label()
        Me.JAuxClassCode2 = New System.Windows.Forms.ComboBox()
        Me.lblJAuxClassCode2 = New System.Windows.Forms.Label()
        Me.JAuxClassCode1 = New System.Windows.Forms.ComboBox()
        Me.lblJAuxClassCode1 = New System.Windows.Forms.Label()
        Me.JSupClientCode1 = New System.Windows.Forms.ComboBox()
        Me.lblJSupClientID = New System.Windows.Forms.Label()
        Me.JClassCode1 = New System.Windows.Forms.ComboBox()
        Me.lblJClassID = New System.Windows.Forms.Label()
        Me.JPlace = New System.Windows.Forms.ComboBox()
        Me.lblJPlace = New System.Windows.Forms.Label()
        Me.JRefCostPrice = New System.Windows.Forms.ComboBox()
        Me.lblJRefCostPrice = New System.Windows.Forms.Label()
        Me.JSale3Price = New System.Windows.Forms.ComboBox()
        Me.lblJSale3Price = New System.Windows.Forms.Label()
        Me.JPointSalePrice = New System.Windows.Forms.ComboBox()
        Me.lblJPointSaelPrice = New System.Windows.Forms.Label()
        Me.JWholeSalePrice = New System.Windows.Forms.ComboBox()
        Me.lblJWholeSalePrice = New System.Windows.Forms.Label()
        Me.JBarCode = New System.Windows.Forms.ComboBox()
        Me.lblJBarCode = New System.Windows.Forms.Label()
        Me.JUnit = New System.Windows.Forms.ComboBox()
        Me.lblJUnit = New System.Windows.Forms.Label()
        Me.JModel = New System.Windows.Forms.ComboBox()
        Me.lblJModel = New System.Windows.Forms.Label()
        Me.JGoodsCode = New System.Windows.Forms.ComboBox()
        Me.lblJGoodsCode = New System.Windows.Forms.Label()
        Me.JGoodsName = New System.Windows.Forms.ComboBox()
        Me.lblJGoodsName = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.btnPrevious = New System.Windows.Forms.Button()
        Me.btnTest = New System.Windows.Forms.Button()
        Me.btnGetAccount = New System.Windows.Forms.Button()
        Me.pnlSeleAccUnit = New System.Windows.Forms.Panel()
        Me.cmbLanguage = New System.Windows.Forms.ComboBox()
        Me.lblLanguage = New System.Windows.Forms.Label()
        Me.cmbSeleAccUnit = New System.Windows.Forms.ComboBox()
        Me.lblJSeleAccUnit = New System.Windows.Forms.Label()
        Me.pnlHeader = New System.Windows.Forms.Panel()
        Me.ptbLogo = New System.Windows.Forms.PictureBox()
        Me.lblMsg = New System.Windows.Forms.Label()
        Me.pnlRelation = New System.Windows.Forms.Panel()
        Me.cmbBarCode = New System.Windows.Forms.ComboBox()
        Me.lblBarCode = New System.Windows.Forms.Label()
        Me.cmbGroupCode = New System.Windows.Forms.ComboBox()
        Me.lblGrupCode = New System.Windows.Forms.Label()
        Me.cmbCode = New System.Windows.Forms.ComboBox()
        Me.cmbGoodsCode = New System.Windows.Forms.ComboBox()
        Me.lblGoodsCode = New System.Windows.Forms.Label()
        Me.lblCode = New System.Windows.Forms.Label()
        Me.PnlGoodsType = New System.Windows.Forms.Panel()
        Me.JGroupCode = New System.Windows.Forms.ComboBox()
        Me.lblJGroupCode = New System.Windows.Forms.Label()
        Me.JClassCode = New System.Windows.Forms.ComboBox()
        Me.JClassName = New System.Windows.Forms.ComboBox()
        Me.lblJClassName = New System.Windows.Forms.Label()
        Me.lblJClassCode = New System.Windows.Forms.Label()
        Me.pnlEmp = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblAbateDate = New System.Windows.Forms.Label()
        Me.dtpJEndDate = New System.Windows.Forms.DateTimePicker()
        Me.lblMakeDate = New System.Windows.Forms.Label()
        Me.dtpJBuildDate = New System.Windows.Forms.DateTimePicker()
        Me.lblBeginDate = New System.Windows.Forms.Label()
        Me.dtpJBeginDate = New System.Windows.Forms.DateTimePicker()
        Me.chkJFillID = New System.Windows.Forms.CheckBox()
        Me.JPassWord = New System.Windows.Forms.ComboBox()
        Me.lblPassWord = New System.Windows.Forms.Label()
        Me.JOpenQty = New System.Windows.Forms.ComboBox()
        Me.lblBeginMoney = New System.Windows.Forms.Label()
        Me.JOpenFillAmt = New System.Windows.Forms.ComboBox()
        Me.lblBeginIntegral = New System.Windows.Forms.Label()
        Me.JClassCode2 = New System.Windows.Forms.ComboBox()
        Me.lblJClassCode2 = New System.Windows.Forms.Label()
        Me.JEMail2 = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.JCustomAddress = New System.Windows.Forms.ComboBox()
        Me.lblJCustomAddress = New System.Windows.Forms.Label()
        Me.JTele2 = New System.Windows.Forms.ComboBox()
        Me.lblJTele2 = New System.Windows.Forms.Label()
        Me.JMobileNumber2 = New System.Windows.Forms.ComboBox()
        Me.lblJMobileNumber = New System.Windows.Forms.Label()
        Me.JIdentityCode = New System.Windows.Forms.ComboBox()
        Me.lblJIdentityCode = New System.Windows.Forms.Label()
        Me.JBirthDay = New System.Windows.Forms.ComboBox()
        Me.lblJBirthDay = New System.Windows.Forms.Label()
        Me.JEmpCode = New System.Windows.Forms.ComboBox()
        Me.lblJEmpCode = New System.Windows.Forms.Label()
        Me.JEmpName = New System.Windows.Forms.ComboBox()
        Me.lblJEmpName = New System.Windows.Forms.Label()
        Me.pnlSup = New System.Windows.Forms.Panel()
        Me.JAddress = New System.Windows.Forms.ComboBox()
        Me.lblJAddress = New System.Windows.Forms.Label()
        Me.JPostCode = New System.Windows.Forms.ComboBox()
        Me.lblJPostCode = New System.Windows.Forms.Label()
        Me.JFax = New System.Windows.Forms.ComboBox()
        Me.lblJFax = New System.Windows.Forms.Label()
        Me.JArtPerson = New System.Windows.Forms.ComboBox()
        Me.lblJArtPerson = New System.Windows.Forms.Label()
        Me.JWebSite = New System.Windows.Forms.ComboBox()
        Me.lblJWebSite = New System.Windows.Forms.Label()
        Me.JMobileNumber = New System.Windows.Forms.ComboBox()
        Me.lblMobileNumber = New System.Windows.Forms.Label()
        Me.JTele = New System.Windows.Forms.ComboBox()
        Me.lblJTele = New System.Windows.Forms.Label()
        Me.JContact = New System.Windows.Forms.ComboBox()
        Me.lblJContact = New System.Windows.Forms.Label()
        Me.JEmail = New System.Windows.Forms.ComboBox()
        Me.lblJEmail = New System.Windows.Forms.Label()
        Me.JBank = New System.Windows.Forms.ComboBox()
        Me.lblJBank = New System.Windows.Forms.Label()
        Me.JTaxCode = New System.Windows.Forms.ComboBox()
        Me.lblJTaxCode = New System.Windows.Forms.Label()
        Me.JBankAccount = New System.Windows.Forms.ComboBox()
        Me.lblJBankAccount = New System.Windows.Forms.Label()
        Me.JSupClientCode = New System.Windows.Forms.ComboBox()
        Me.JSupClientName = New System.Windows.Forms.ComboBox()
        Me.lblJSupClietnName = New System.Windows.Forms.Label()
        Me.lblJSupClientCode = New System.Windows.Forms.Label()
        Me.pnlExcelPara = New System.Windows.Forms.Panel()
        Me.lblMsg1 = New System.Windows.Forms.Label()
        Me.lblSheetName = New System.Windows.Forms.Label()
        Me.lblStartToEnd = New System.Windows.Forms.Label()
        Me.txtStartToEnd = New System.Windows.Forms.TextBox()
        Me.cmbSheetName = New System.Windows.Forms.ComboBox()
        Me.lblMsg2 = New System.Windows.Forms.Label()
        Me.pnlExcelFile = New System.Windows.Forms.Panel()
        Me.lblTips = New System.Windows.Forms.Label()
        Me.lblSeleStock = New System.Windows.Forms.Label()
        Me.cmbSeleStock = New System.Windows.Forms.ComboBox()
        Me.btnBrowse = New System.Windows.Forms.Button()
        Me.txtExcelPathAndName = New System.Windows.Forms.TextBox()
        Me.lblExcelPath = New System.Windows.Forms.Label()
        Me.pnlTrade = New System.Windows.Forms.Panel()
        Me.pnlBuildType = New System.Windows.Forms.Panel()
        Me.rdbHand = New System.Windows.Forms.RadioButton()
        Me.lblBuildType = New System.Windows.Forms.Label()
        Me.rbdSystem = New System.Windows.Forms.RadioButton()
        Me.cmbTrade = New System.Windows.Forms.ComboBox()
        Me.lblTrade = New System.Windows.Forms.Label()
        Me.pnl = New System.Windows.Forms.Panel()
        Me.cmbJMemo = New System.Windows.Forms.ComboBox()
        Me.lblJMemo = New System.Windows.Forms.Label()
        Me.cmbJTaxRate = New System.Windows.Forms.ComboBox()
        Me.lblJTaxRate = New System.Windows.Forms.Label()
        Me.pnlBasic.SuspendLayout()
        Me.pnlMatch.SuspendLayout()
        Me.pnlSeleAccUnit.SuspendLayout()
        Me.pnlHeader.SuspendLayout()
        CType(Me.ptbLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlRelation.SuspendLayout()
        Me.PnlGoodsType.SuspendLayout()
        Me.pnlEmp.SuspendLayout()
        Me.pnlSup.SuspendLayout()
        Me.pnlExcelPara.SuspendLayout()
        Me.pnlExcelFile.SuspendLayout()
        Me.pnlTrade.SuspendLayout()
        Me.pnlBuildType.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlBasic
        '
        Me.pnlBasic.BackColor = System.Drawing.Color.Transparent
        Me.pnlBasic.Controls.Add(Me.GroupBox1)
        Me.pnlBasic.Controls.Add(Me.btnClose)
        Me.pnlBasic.Controls.Add(Me.btnNext)
        Me.pnlBasic.Controls.Add(Me.btnPrevious)
        Me.pnlBasic.Controls.Add(Me.btnTest)
        Me.pnlBasic.Controls.Add(Me.btnGetAccount)
        Me.pnlBasic.Controls.Add(Me.pnlHeader)
        Me.pnlBasic.Controls.Add(Me.pnlSeleAccUnit)
        Me.pnlBasic.Controls.Add(Me.pnlRelation)
        Me.pnlBasic.Controls.Add(Me.PnlGoodsType)
        Me.pnlBasic.Controls.Add(Me.pnlEmp)
        Me.pnlBasic.Controls.Add(Me.pnlSup)
        Me.pnlBasic.Controls.Add(Me.pnlExcelPara)
        Me.pnlBasic.Controls.Add(Me.pnlExcelFile)
        Me.pnlBasic.Controls.Add(Me.pnlTrade)
        Me.pnlBasic.Controls.Add(Me.pnlMatch)
        Me.pnlBasic.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlBasic.Location = New System.Drawing.Point(0, 0)
        Me.pnlBasic.Name = "pnlBasic"
        Me.pnlBasic.Size = New System.Drawing.Size(514, 411)
        Me.pnlBasic.TabIndex = 0
        '
        'pnlMatch
        '
        Me.pnlMatch.BackColor = System.Drawing.Color.Transparent
        Me.pnlMatch.Controls.Add(Me.cmbJMemo)
        Me.pnlMatch.Controls.Add(Me.lblJMemo)
        Me.pnlMatch.Controls.Add(Me.cmbJTaxRate)
        Me.pnlMatch.Controls.Add(Me.lblJTaxRate)
        Me.pnlMatch.Controls.Add(Me.JBrandID)
        Me.pnlMatch.Controls.Add(Me.lblBrand)
        Me.pnlMatch.Controls.Add(Me.JSex)
        Me.pnlMatch.Controls.Add(Me.lblJSex)
        Me.pnlMatch.Controls.Add(Me.JAuxClassCode2)
        Me.pnlMatch.Controls.Add(Me.lblJAuxClassCode2)
        Me.pnlMatch.Controls.Add(Me.JAuxClassCode1)
        Me.pnlMatch.Controls.Add(Me.lblJAuxClassCode1)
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
        Me.pnlMatch.Size = New System.Drawing.Size(504, 312)
        Me.pnlMatch.TabIndex = 56
        '
        'JBrandID
        '
        Me.JBrandID.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.JBrandID.ItemHeight = 12
        Me.JBrandID.Location = New System.Drawing.Point(373, 259)
        Me.JBrandID.Name = "JBrandID"
        Me.JBrandID.Size = New System.Drawing.Size(120, 20)
        Me.JBrandID.TabIndex = 48
        '
        'lblBrand
        '
        Me.lblBrand.BackColor = System.Drawing.Color.Transparent
        Me.lblBrand.Location = New System.Drawing.Point(253, 259)
        Me.lblBrand.Name = "lblBrand"
        Me.lblBrand.Size = New System.Drawing.Size(112, 23)
        Me.lblBrand.TabIndex = 47
        Me.lblBrand.Text = "品牌编码："
        Me.lblBrand.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'JSex
        '
        Me.JSex.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.JSex.ItemHeight = 12
        Me.JSex.Location = New System.Drawing.Point(128, 259)
        Me.JSex.Name = "JSex"
        Me.JSex.Size = New System.Drawing.Size(120, 20)
        Me.JSex.TabIndex = 46
        '
        'lblJSex
        '
        Me.lblJSex.BackColor = System.Drawing.Color.Transparent
        Me.lblJSex.Location = New System.Drawing.Point(8, 259)
        Me.lblJSex.Name = "lblJSex"
        Me.lblJSex.Size = New System.Drawing.Size(112, 23)
        Me.lblJSex.TabIndex = 45
        Me.lblJSex.Text = "性别："
        Me.lblJSex.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'JAuxClassCode2
        '
        Me.JAuxClassCode2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.JAuxClassCode2.ItemHeight = 12
        Me.JAuxClassCode2.Location = New System.Drawing.Point(373, 229)
        Me.JAuxClassCode2.Name = "JAuxClassCode2"
        Me.JAuxClassCode2.Size = New System.Drawing.Size(120, 20)
        Me.JAuxClassCode2.TabIndex = 44
        '
        'lblJAuxClassCode2
        '
        Me.lblJAuxClassCode2.BackColor = System.Drawing.Color.Transparent
        Me.lblJAuxClassCode2.Location = New System.Drawing.Point(253, 230)
        Me.lblJAuxClassCode2.Name = "lblJAuxClassCode2"
        Me.lblJAuxClassCode2.Size = New System.Drawing.Size(112, 23)
        Me.lblJAuxClassCode2.TabIndex = 43
        Me.lblJAuxClassCode2.Text = "尺码组编码："
        Me.lblJAuxClassCode2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'JAuxClassCode1
        '
        Me.JAuxClassCode1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.JAuxClassCode1.ItemHeight = 12
        Me.JAuxClassCode1.Location = New System.Drawing.Point(128, 229)
        Me.JAuxClassCode1.Name = "JAuxClassCode1"
        Me.JAuxClassCode1.Size = New System.Drawing.Size(120, 20)
        Me.JAuxClassCode1.TabIndex = 42
        '
        'lblJAuxClassCode1
        '
        Me.lblJAuxClassCode1.BackColor = System.Drawing.Color.Transparent
        Me.lblJAuxClassCode1.Location = New System.Drawing.Point(8, 230)
        Me.lblJAuxClassCode1.Name = "lblJAuxClassCode1"
        Me.lblJAuxClassCode1.Size = New System.Drawing.Size(112, 23)
        Me.lblJAuxClassCode1.TabIndex = 41
        Me.lblJAuxClassCode1.Text = "颜色组编码："
        Me.lblJAuxClassCode1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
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
        Me.lblJSupClientID.BackColor = System.Drawing.Color.Transparent
        Me.lblJSupClientID.Location = New System.Drawing.Point(253, 192)
        Me.lblJSupClientID.Name = "lblJSupClientID"
        Me.lblJSupClientID.Size = New System.Drawing.Size(112, 23)
        Me.lblJSupClientID.TabIndex = 39
        Me.lblJSupClientID.Text = "供应商编码："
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
        Me.lblJClassID.BackColor = System.Drawing.Color.Transparent
        Me.lblJClassID.Location = New System.Drawing.Point(8, 192)
        Me.lblJClassID.Name = "lblJClassID"
        Me.lblJClassID.Size = New System.Drawing.Size(112, 23)
        Me.lblJClassID.TabIndex = 37
        Me.lblJClassID.Text = "商品分类编码："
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
        Me.lblJPlace.BackColor = System.Drawing.Color.Transparent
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
        Me.lblJRefCostPrice.BackColor = System.Drawing.Color.Transparent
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
        Me.lblJSale3Price.BackColor = System.Drawing.Color.Transparent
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
        Me.lblJPointSaelPrice.BackColor = System.Drawing.Color.Transparent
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
        Me.lblJWholeSalePrice.BackColor = System.Drawing.Color.Transparent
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
        Me.lblJBarCode.BackColor = System.Drawing.Color.Transparent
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
        Me.lblJUnit.BackColor = System.Drawing.Color.Transparent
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
        Me.lblJModel.BackColor = System.Drawing.Color.Transparent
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
        Me.lblJGoodsCode.BackColor = System.Drawing.Color.Transparent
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
        Me.lblJGoodsName.BackColor = System.Drawing.Color.Transparent
        Me.lblJGoodsName.Location = New System.Drawing.Point(8, 52)
        Me.lblJGoodsName.Name = "lblJGoodsName"
        Me.lblJGoodsName.Size = New System.Drawing.Size(112, 23)
        Me.lblJGoodsName.TabIndex = 16
        Me.lblJGoodsName.Text = "名称："
        Me.lblJGoodsName.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox1.Location = New System.Drawing.Point(0, 64)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(514, 2)
        Me.GroupBox1.TabIndex = 68
        Me.GroupBox1.TabStop = False
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(408, 380)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 64
        Me.btnClose.Text = "关闭"
        '
        'btnNext
        '
        Me.btnNext.Location = New System.Drawing.Point(296, 380)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(75, 23)
        Me.btnNext.TabIndex = 58
        Me.btnNext.Text = "下一步"
        '
        'btnPrevious
        '
        Me.btnPrevious.Location = New System.Drawing.Point(208, 380)
        Me.btnPrevious.Name = "btnPrevious"
        Me.btnPrevious.Size = New System.Drawing.Size(75, 23)
        Me.btnPrevious.TabIndex = 57
        Me.btnPrevious.Text = "上一步"
        '
        'btnTest
        '
        Me.btnTest.Location = New System.Drawing.Point(24, 380)
        Me.btnTest.Name = "btnTest"
        Me.btnTest.Size = New System.Drawing.Size(75, 23)
        Me.btnTest.TabIndex = 2
        Me.btnTest.Text = "SQL测试"
        '
        'btnGetAccount
        '
        Me.btnGetAccount.Location = New System.Drawing.Point(112, 380)
        Me.btnGetAccount.Name = "btnGetAccount"
        Me.btnGetAccount.Size = New System.Drawing.Size(75, 23)
        Me.btnGetAccount.TabIndex = 2
        Me.btnGetAccount.Text = "获取账套"
        '
        'pnlSeleAccUnit
        '
        Me.pnlSeleAccUnit.Controls.Add(Me.cmbLanguage)
        Me.pnlSeleAccUnit.Controls.Add(Me.lblLanguage)
        Me.pnlSeleAccUnit.Controls.Add(Me.cmbSeleAccUnit)
        Me.pnlSeleAccUnit.Controls.Add(Me.lblJSeleAccUnit)
        Me.pnlSeleAccUnit.Location = New System.Drawing.Point(0, 64)
        Me.pnlSeleAccUnit.Name = "pnlSeleAccUnit"
        Me.pnlSeleAccUnit.Size = New System.Drawing.Size(512, 256)
        Me.pnlSeleAccUnit.TabIndex = 65
        '
        'cmbLanguage
        '
        Me.cmbLanguage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLanguage.FormattingEnabled = True
        Me.cmbLanguage.Items.AddRange(New Object() {"简体中文", "繁体中文", "English"})
        Me.cmbLanguage.Location = New System.Drawing.Point(83, 62)
        Me.cmbLanguage.Name = "cmbLanguage"
        Me.cmbLanguage.Size = New System.Drawing.Size(184, 20)
        Me.cmbLanguage.TabIndex = 5
        '
        'lblLanguage
        '
        Me.lblLanguage.AutoSize = True
        Me.lblLanguage.Location = New System.Drawing.Point(81, 36)
        Me.lblLanguage.Name = "lblLanguage"
        Me.lblLanguage.Size = New System.Drawing.Size(161, 12)
        Me.lblLanguage.TabIndex = 4
        Me.lblLanguage.Text = "(语言选择)Select Language:"
        '
        'cmbSeleAccUnit
        '
        Me.cmbSeleAccUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSeleAccUnit.Location = New System.Drawing.Point(83, 134)
        Me.cmbSeleAccUnit.Name = "cmbSeleAccUnit"
        Me.cmbSeleAccUnit.Size = New System.Drawing.Size(184, 20)
        Me.cmbSeleAccUnit.TabIndex = 1
        '
        'lblJSeleAccUnit
        '
        Me.lblJSeleAccUnit.AutoSize = True
        Me.lblJSeleAccUnit.Location = New System.Drawing.Point(83, 110)
        Me.lblJSeleAccUnit.Name = "lblJSeleAccUnit"
        Me.lblJSeleAccUnit.Size = New System.Drawing.Size(77, 12)
        Me.lblJSeleAccUnit.TabIndex = 0
        Me.lblJSeleAccUnit.Text = "请选择账套："
        '
        'pnlHeader
        '
        Me.pnlHeader.BackColor = System.Drawing.SystemColors.Window
        Me.pnlHeader.Controls.Add(Me.ptbLogo)
        Me.pnlHeader.Controls.Add(Me.lblMsg)
        Me.pnlHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlHeader.Location = New System.Drawing.Point(0, 0)
        Me.pnlHeader.Name = "pnlHeader"
        Me.pnlHeader.Size = New System.Drawing.Size(514, 64)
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
        'pnlRelation
        '
        Me.pnlRelation.BackColor = System.Drawing.Color.Transparent
        Me.pnlRelation.Controls.Add(Me.cmbBarCode)
        Me.pnlRelation.Controls.Add(Me.lblBarCode)
        Me.pnlRelation.Controls.Add(Me.cmbGroupCode)
        Me.pnlRelation.Controls.Add(Me.lblGrupCode)
        Me.pnlRelation.Controls.Add(Me.cmbCode)
        Me.pnlRelation.Controls.Add(Me.cmbGoodsCode)
        Me.pnlRelation.Controls.Add(Me.lblGoodsCode)
        Me.pnlRelation.Controls.Add(Me.lblCode)
        Me.pnlRelation.Location = New System.Drawing.Point(0, 63)
        Me.pnlRelation.Name = "pnlRelation"
        Me.pnlRelation.Size = New System.Drawing.Size(512, 264)
        Me.pnlRelation.TabIndex = 67
        Me.pnlRelation.Visible = False
        '
        'cmbBarCode
        '
        Me.cmbBarCode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBarCode.ItemHeight = 12
        Me.cmbBarCode.Location = New System.Drawing.Point(128, 113)
        Me.cmbBarCode.Name = "cmbBarCode"
        Me.cmbBarCode.Size = New System.Drawing.Size(120, 20)
        Me.cmbBarCode.TabIndex = 24
        Me.cmbBarCode.Visible = False
        '
        'lblBarCode
        '
        Me.lblBarCode.BackColor = System.Drawing.Color.Transparent
        Me.lblBarCode.Location = New System.Drawing.Point(8, 113)
        Me.lblBarCode.Name = "lblBarCode"
        Me.lblBarCode.Size = New System.Drawing.Size(112, 23)
        Me.lblBarCode.TabIndex = 23
        Me.lblBarCode.Text = "条码："
        Me.lblBarCode.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblBarCode.Visible = False
        '
        'cmbGroupCode
        '
        Me.cmbGroupCode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbGroupCode.ItemHeight = 12
        Me.cmbGroupCode.Location = New System.Drawing.Point(128, 10)
        Me.cmbGroupCode.Name = "cmbGroupCode"
        Me.cmbGroupCode.Size = New System.Drawing.Size(120, 20)
        Me.cmbGroupCode.TabIndex = 22
        '
        'lblGrupCode
        '
        Me.lblGrupCode.BackColor = System.Drawing.Color.Transparent
        Me.lblGrupCode.Location = New System.Drawing.Point(8, 10)
        Me.lblGrupCode.Name = "lblGrupCode"
        Me.lblGrupCode.Size = New System.Drawing.Size(112, 23)
        Me.lblGrupCode.TabIndex = 21
        Me.lblGrupCode.Text = "组编码："
        Me.lblGrupCode.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cmbCode
        '
        Me.cmbCode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCode.ItemHeight = 12
        Me.cmbCode.Location = New System.Drawing.Point(128, 46)
        Me.cmbCode.Name = "cmbCode"
        Me.cmbCode.Size = New System.Drawing.Size(120, 20)
        Me.cmbCode.TabIndex = 20
        '
        'cmbGoodsCode
        '
        Me.cmbGoodsCode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbGoodsCode.ItemHeight = 12
        Me.cmbGoodsCode.Location = New System.Drawing.Point(128, 78)
        Me.cmbGoodsCode.Name = "cmbGoodsCode"
        Me.cmbGoodsCode.Size = New System.Drawing.Size(120, 20)
        Me.cmbGoodsCode.TabIndex = 18
        Me.cmbGoodsCode.Visible = False
        '
        'lblGoodsCode
        '
        Me.lblGoodsCode.BackColor = System.Drawing.Color.Transparent
        Me.lblGoodsCode.Location = New System.Drawing.Point(8, 78)
        Me.lblGoodsCode.Name = "lblGoodsCode"
        Me.lblGoodsCode.Size = New System.Drawing.Size(112, 23)
        Me.lblGoodsCode.TabIndex = 16
        Me.lblGoodsCode.Text = "货品编码："
        Me.lblGoodsCode.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblGoodsCode.Visible = False
        '
        'lblCode
        '
        Me.lblCode.BackColor = System.Drawing.Color.Transparent
        Me.lblCode.Location = New System.Drawing.Point(8, 46)
        Me.lblCode.Name = "lblCode"
        Me.lblCode.Size = New System.Drawing.Size(112, 23)
        Me.lblCode.TabIndex = 19
        Me.lblCode.Text = "编码："
        Me.lblCode.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PnlGoodsType
        '
        Me.PnlGoodsType.BackColor = System.Drawing.Color.Transparent
        Me.PnlGoodsType.Controls.Add(Me.JGroupCode)
        Me.PnlGoodsType.Controls.Add(Me.lblJGroupCode)
        Me.PnlGoodsType.Controls.Add(Me.JClassCode)
        Me.PnlGoodsType.Controls.Add(Me.JClassName)
        Me.PnlGoodsType.Controls.Add(Me.lblJClassName)
        Me.PnlGoodsType.Controls.Add(Me.lblJClassCode)
        Me.PnlGoodsType.Location = New System.Drawing.Point(0, 64)
        Me.PnlGoodsType.Name = "PnlGoodsType"
        Me.PnlGoodsType.Size = New System.Drawing.Size(512, 264)
        Me.PnlGoodsType.TabIndex = 66
        '
        'JGroupCode
        '
        Me.JGroupCode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.JGroupCode.ItemHeight = 12
        Me.JGroupCode.Location = New System.Drawing.Point(128, 72)
        Me.JGroupCode.Name = "JGroupCode"
        Me.JGroupCode.Size = New System.Drawing.Size(120, 20)
        Me.JGroupCode.TabIndex = 22
        Me.JGroupCode.Visible = False
        '
        'lblJGroupCode
        '
        Me.lblJGroupCode.BackColor = System.Drawing.Color.Transparent
        Me.lblJGroupCode.Location = New System.Drawing.Point(8, 72)
        Me.lblJGroupCode.Name = "lblJGroupCode"
        Me.lblJGroupCode.Size = New System.Drawing.Size(112, 23)
        Me.lblJGroupCode.TabIndex = 21
        Me.lblJGroupCode.Text = "组编码："
        Me.lblJGroupCode.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblJGroupCode.Visible = False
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
        Me.lblJClassName.BackColor = System.Drawing.Color.Transparent
        Me.lblJClassName.Location = New System.Drawing.Point(8, 40)
        Me.lblJClassName.Name = "lblJClassName"
        Me.lblJClassName.Size = New System.Drawing.Size(112, 23)
        Me.lblJClassName.TabIndex = 16
        Me.lblJClassName.Text = "名称："
        Me.lblJClassName.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblJClassCode
        '
        Me.lblJClassCode.BackColor = System.Drawing.Color.Transparent
        Me.lblJClassCode.Location = New System.Drawing.Point(8, 8)
        Me.lblJClassCode.Name = "lblJClassCode"
        Me.lblJClassCode.Size = New System.Drawing.Size(112, 23)
        Me.lblJClassCode.TabIndex = 19
        Me.lblJClassCode.Text = "编码："
        Me.lblJClassCode.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pnlEmp
        '
        Me.pnlEmp.BackColor = System.Drawing.Color.Transparent
        Me.pnlEmp.Controls.Add(Me.Label2)
        Me.pnlEmp.Controls.Add(Me.lblAbateDate)
        Me.pnlEmp.Controls.Add(Me.dtpJEndDate)
        Me.pnlEmp.Controls.Add(Me.lblMakeDate)
        Me.pnlEmp.Controls.Add(Me.dtpJBuildDate)
        Me.pnlEmp.Controls.Add(Me.lblBeginDate)
        Me.pnlEmp.Controls.Add(Me.dtpJBeginDate)
        Me.pnlEmp.Controls.Add(Me.chkJFillID)
        Me.pnlEmp.Controls.Add(Me.JPassWord)
        Me.pnlEmp.Controls.Add(Me.lblPassWord)
        Me.pnlEmp.Controls.Add(Me.JOpenQty)
        Me.pnlEmp.Controls.Add(Me.lblBeginMoney)
        Me.pnlEmp.Controls.Add(Me.JOpenFillAmt)
        Me.pnlEmp.Controls.Add(Me.lblBeginIntegral)
        Me.pnlEmp.Controls.Add(Me.JClassCode2)
        Me.pnlEmp.Controls.Add(Me.lblJClassCode2)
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
        Me.pnlEmp.Size = New System.Drawing.Size(512, 264)
        Me.pnlEmp.TabIndex = 63
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(258, 201)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(112, 23)
        Me.Label2.TabIndex = 80
        Me.Label2.Text = "冲值标志："
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblAbateDate
        '
        Me.lblAbateDate.BackColor = System.Drawing.Color.Transparent
        Me.lblAbateDate.Location = New System.Drawing.Point(8, 197)
        Me.lblAbateDate.Name = "lblAbateDate"
        Me.lblAbateDate.Size = New System.Drawing.Size(112, 23)
        Me.lblAbateDate.TabIndex = 79
        Me.lblAbateDate.Text = "失效日期："
        Me.lblAbateDate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'dtpJEndDate
        '
        Me.dtpJEndDate.Location = New System.Drawing.Point(128, 198)
        Me.dtpJEndDate.Name = "dtpJEndDate"
        Me.dtpJEndDate.Size = New System.Drawing.Size(120, 21)
        Me.dtpJEndDate.TabIndex = 78
        Me.dtpJEndDate.Value = New Date(2100, 1, 1, 0, 0, 0, 0)
        '
        'lblMakeDate
        '
        Me.lblMakeDate.BackColor = System.Drawing.Color.Transparent
        Me.lblMakeDate.Location = New System.Drawing.Point(258, 169)
        Me.lblMakeDate.Name = "lblMakeDate"
        Me.lblMakeDate.Size = New System.Drawing.Size(112, 23)
        Me.lblMakeDate.TabIndex = 77
        Me.lblMakeDate.Text = "制作日期："
        Me.lblMakeDate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'dtpJBuildDate
        '
        Me.dtpJBuildDate.Location = New System.Drawing.Point(376, 170)
        Me.dtpJBuildDate.Name = "dtpJBuildDate"
        Me.dtpJBuildDate.Size = New System.Drawing.Size(120, 21)
        Me.dtpJBuildDate.TabIndex = 76
        '
        'lblBeginDate
        '
        Me.lblBeginDate.BackColor = System.Drawing.Color.Transparent
        Me.lblBeginDate.Location = New System.Drawing.Point(8, 169)
        Me.lblBeginDate.Name = "lblBeginDate"
        Me.lblBeginDate.Size = New System.Drawing.Size(112, 23)
        Me.lblBeginDate.TabIndex = 75
        Me.lblBeginDate.Text = "开始日期："
        Me.lblBeginDate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'dtpJBeginDate
        '
        Me.dtpJBeginDate.Location = New System.Drawing.Point(128, 170)
        Me.dtpJBeginDate.Name = "dtpJBeginDate"
        Me.dtpJBeginDate.Size = New System.Drawing.Size(120, 21)
        Me.dtpJBeginDate.TabIndex = 74
        '
        'chkJFillID
        '
        Me.chkJFillID.Location = New System.Drawing.Point(376, 198)
        Me.chkJFillID.Name = "chkJFillID"
        Me.chkJFillID.Size = New System.Drawing.Size(24, 24)
        Me.chkJFillID.TabIndex = 73
        '
        'JPassWord
        '
        Me.JPassWord.ItemHeight = 12
        Me.JPassWord.Location = New System.Drawing.Point(376, 116)
        Me.JPassWord.Name = "JPassWord"
        Me.JPassWord.Size = New System.Drawing.Size(120, 20)
        Me.JPassWord.TabIndex = 72
        '
        'lblPassWord
        '
        Me.lblPassWord.BackColor = System.Drawing.Color.Transparent
        Me.lblPassWord.Location = New System.Drawing.Point(256, 116)
        Me.lblPassWord.Name = "lblPassWord"
        Me.lblPassWord.Size = New System.Drawing.Size(112, 23)
        Me.lblPassWord.TabIndex = 71
        Me.lblPassWord.Text = "密码："
        Me.lblPassWord.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'JOpenQty
        '
        Me.JOpenQty.ItemHeight = 12
        Me.JOpenQty.Location = New System.Drawing.Point(376, 143)
        Me.JOpenQty.Name = "JOpenQty"
        Me.JOpenQty.Size = New System.Drawing.Size(120, 20)
        Me.JOpenQty.TabIndex = 70
        '
        'lblBeginMoney
        '
        Me.lblBeginMoney.BackColor = System.Drawing.Color.Transparent
        Me.lblBeginMoney.Location = New System.Drawing.Point(8, 142)
        Me.lblBeginMoney.Name = "lblBeginMoney"
        Me.lblBeginMoney.Size = New System.Drawing.Size(112, 23)
        Me.lblBeginMoney.TabIndex = 69
        Me.lblBeginMoney.Text = "初始金额："
        Me.lblBeginMoney.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'JOpenFillAmt
        '
        Me.JOpenFillAmt.ItemHeight = 12
        Me.JOpenFillAmt.Location = New System.Drawing.Point(128, 143)
        Me.JOpenFillAmt.Name = "JOpenFillAmt"
        Me.JOpenFillAmt.Size = New System.Drawing.Size(120, 20)
        Me.JOpenFillAmt.TabIndex = 68
        '
        'lblBeginIntegral
        '
        Me.lblBeginIntegral.BackColor = System.Drawing.Color.Transparent
        Me.lblBeginIntegral.Location = New System.Drawing.Point(258, 142)
        Me.lblBeginIntegral.Name = "lblBeginIntegral"
        Me.lblBeginIntegral.Size = New System.Drawing.Size(112, 23)
        Me.lblBeginIntegral.TabIndex = 67
        Me.lblBeginIntegral.Text = "初始积分："
        Me.lblBeginIntegral.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'JClassCode2
        '
        Me.JClassCode2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.JClassCode2.ItemHeight = 12
        Me.JClassCode2.Location = New System.Drawing.Point(128, 116)
        Me.JClassCode2.Name = "JClassCode2"
        Me.JClassCode2.Size = New System.Drawing.Size(120, 20)
        Me.JClassCode2.TabIndex = 36
        '
        'lblJClassCode2
        '
        Me.lblJClassCode2.BackColor = System.Drawing.Color.Transparent
        Me.lblJClassCode2.Location = New System.Drawing.Point(8, 115)
        Me.lblJClassCode2.Name = "lblJClassCode2"
        Me.lblJClassCode2.Size = New System.Drawing.Size(112, 23)
        Me.lblJClassCode2.TabIndex = 35
        Me.lblJClassCode2.Text = "卡分类编码："
        Me.lblJClassCode2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'JEMail2
        '
        Me.JEMail2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.JEMail2.ItemHeight = 12
        Me.JEMail2.Location = New System.Drawing.Point(376, 89)
        Me.JEMail2.Name = "JEMail2"
        Me.JEMail2.Size = New System.Drawing.Size(120, 20)
        Me.JEMail2.TabIndex = 34
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(256, 90)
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
        Me.JCustomAddress.Location = New System.Drawing.Point(376, 62)
        Me.JCustomAddress.Name = "JCustomAddress"
        Me.JCustomAddress.Size = New System.Drawing.Size(120, 20)
        Me.JCustomAddress.TabIndex = 32
        '
        'lblJCustomAddress
        '
        Me.lblJCustomAddress.BackColor = System.Drawing.Color.Transparent
        Me.lblJCustomAddress.Location = New System.Drawing.Point(256, 63)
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
        Me.JTele2.Location = New System.Drawing.Point(376, 8)
        Me.JTele2.Name = "JTele2"
        Me.JTele2.Size = New System.Drawing.Size(120, 20)
        Me.JTele2.TabIndex = 30
        '
        'lblJTele2
        '
        Me.lblJTele2.BackColor = System.Drawing.Color.Transparent
        Me.lblJTele2.Location = New System.Drawing.Point(256, 8)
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
        Me.JMobileNumber2.Location = New System.Drawing.Point(376, 35)
        Me.JMobileNumber2.Name = "JMobileNumber2"
        Me.JMobileNumber2.Size = New System.Drawing.Size(120, 20)
        Me.JMobileNumber2.TabIndex = 28
        '
        'lblJMobileNumber
        '
        Me.lblJMobileNumber.BackColor = System.Drawing.Color.Transparent
        Me.lblJMobileNumber.Location = New System.Drawing.Point(256, 37)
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
        Me.JIdentityCode.Location = New System.Drawing.Point(128, 89)
        Me.JIdentityCode.Name = "JIdentityCode"
        Me.JIdentityCode.Size = New System.Drawing.Size(120, 20)
        Me.JIdentityCode.TabIndex = 24
        '
        'lblJIdentityCode
        '
        Me.lblJIdentityCode.BackColor = System.Drawing.Color.Transparent
        Me.lblJIdentityCode.Location = New System.Drawing.Point(8, 90)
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
        Me.JBirthDay.Location = New System.Drawing.Point(128, 62)
        Me.JBirthDay.Name = "JBirthDay"
        Me.JBirthDay.Size = New System.Drawing.Size(120, 20)
        Me.JBirthDay.TabIndex = 22
        '
        'lblJBirthDay
        '
        Me.lblJBirthDay.BackColor = System.Drawing.Color.Transparent
        Me.lblJBirthDay.Location = New System.Drawing.Point(8, 63)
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
        Me.JEmpCode.Location = New System.Drawing.Point(128, 8)
        Me.JEmpCode.Name = "JEmpCode"
        Me.JEmpCode.Size = New System.Drawing.Size(120, 20)
        Me.JEmpCode.TabIndex = 20
        '
        'lblJEmpCode
        '
        Me.lblJEmpCode.BackColor = System.Drawing.Color.Transparent
        Me.lblJEmpCode.Location = New System.Drawing.Point(8, 8)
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
        Me.JEmpName.Location = New System.Drawing.Point(128, 35)
        Me.JEmpName.Name = "JEmpName"
        Me.JEmpName.Size = New System.Drawing.Size(120, 20)
        Me.JEmpName.TabIndex = 18
        '
        'lblJEmpName
        '
        Me.lblJEmpName.BackColor = System.Drawing.Color.Transparent
        Me.lblJEmpName.Location = New System.Drawing.Point(8, 37)
        Me.lblJEmpName.Name = "lblJEmpName"
        Me.lblJEmpName.Size = New System.Drawing.Size(112, 23)
        Me.lblJEmpName.TabIndex = 16
        Me.lblJEmpName.Text = "姓名："
        Me.lblJEmpName.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pnlSup
        '
        Me.pnlSup.BackColor = System.Drawing.Color.Transparent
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
        Me.pnlSup.Size = New System.Drawing.Size(512, 279)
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
        Me.lblJAddress.BackColor = System.Drawing.Color.Transparent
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
        Me.lblJPostCode.BackColor = System.Drawing.Color.Transparent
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
        Me.lblJFax.BackColor = System.Drawing.Color.Transparent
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
        Me.lblJArtPerson.BackColor = System.Drawing.Color.Transparent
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
        Me.lblJWebSite.BackColor = System.Drawing.Color.Transparent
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
        Me.lblMobileNumber.BackColor = System.Drawing.Color.Transparent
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
        Me.lblJTele.BackColor = System.Drawing.Color.Transparent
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
        Me.lblJContact.BackColor = System.Drawing.Color.Transparent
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
        Me.lblJEmail.BackColor = System.Drawing.Color.Transparent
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
        Me.lblJBank.BackColor = System.Drawing.Color.Transparent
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
        Me.lblJTaxCode.BackColor = System.Drawing.Color.Transparent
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
        Me.lblJBankAccount.BackColor = System.Drawing.Color.Transparent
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
        Me.lblJSupClietnName.BackColor = System.Drawing.Color.Transparent
        Me.lblJSupClietnName.Location = New System.Drawing.Point(8, 40)
        Me.lblJSupClietnName.Name = "lblJSupClietnName"
        Me.lblJSupClietnName.Size = New System.Drawing.Size(112, 23)
        Me.lblJSupClietnName.TabIndex = 16
        Me.lblJSupClietnName.Text = "名称："
        Me.lblJSupClietnName.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblJSupClientCode
        '
        Me.lblJSupClientCode.BackColor = System.Drawing.Color.Transparent
        Me.lblJSupClientCode.Location = New System.Drawing.Point(8, 8)
        Me.lblJSupClientCode.Name = "lblJSupClientCode"
        Me.lblJSupClientCode.Size = New System.Drawing.Size(112, 23)
        Me.lblJSupClientCode.TabIndex = 19
        Me.lblJSupClientCode.Text = "编码："
        Me.lblJSupClientCode.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pnlExcelPara
        '
        Me.pnlExcelPara.Controls.Add(Me.lblMsg1)
        Me.pnlExcelPara.Controls.Add(Me.lblSheetName)
        Me.pnlExcelPara.Controls.Add(Me.lblStartToEnd)
        Me.pnlExcelPara.Controls.Add(Me.txtStartToEnd)
        Me.pnlExcelPara.Controls.Add(Me.cmbSheetName)
        Me.pnlExcelPara.Controls.Add(Me.lblMsg2)
        Me.pnlExcelPara.Location = New System.Drawing.Point(0, 64)
        Me.pnlExcelPara.Name = "pnlExcelPara"
        Me.pnlExcelPara.Size = New System.Drawing.Size(504, 264)
        Me.pnlExcelPara.TabIndex = 61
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
        Me.lblStartToEnd.BackColor = System.Drawing.Color.Transparent
        Me.lblStartToEnd.Location = New System.Drawing.Point(4, 112)
        Me.lblStartToEnd.Name = "lblStartToEnd"
        Me.lblStartToEnd.Size = New System.Drawing.Size(173, 23)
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
        'lblMsg2
        '
        Me.lblMsg2.Location = New System.Drawing.Point(81, 168)
        Me.lblMsg2.Name = "lblMsg2"
        Me.lblMsg2.Size = New System.Drawing.Size(328, 23)
        Me.lblMsg2.TabIndex = 29
        Me.lblMsg2.Text = "注：工作表名不能有前导空格"
        Me.lblMsg2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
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
        Me.pnlExcelFile.Size = New System.Drawing.Size(512, 290)
        Me.pnlExcelFile.TabIndex = 55
        '
        'lblTips
        '
        Me.lblTips.Font = New System.Drawing.Font("宋体", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblTips.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTips.Location = New System.Drawing.Point(56, 198)
        Me.lblTips.Name = "lblTips"
        Me.lblTips.Size = New System.Drawing.Size(392, 56)
        Me.lblTips.TabIndex = 18
        Me.lblTips.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblSeleStock
        '
        Me.lblSeleStock.Location = New System.Drawing.Point(59, 37)
        Me.lblSeleStock.Name = "lblSeleStock"
        Me.lblSeleStock.Size = New System.Drawing.Size(176, 16)
        Me.lblSeleStock.TabIndex = 17
        Me.lblSeleStock.Text = "选择导入内容："
        Me.lblSeleStock.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbSeleStock
        '
        Me.cmbSeleStock.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSeleStock.Items.AddRange(New Object() {"货品分类", "供应商资料", "客户资料", "货品资料", "会员卡分类", "会员资料", "颜色组", "颜色资料", "尺码组", "尺码资料", "颜色组颜色关联", "尺码组尺码关联", "手工条码", "品牌资料"})
        Me.cmbSeleStock.Location = New System.Drawing.Point(59, 58)
        Me.cmbSeleStock.Name = "cmbSeleStock"
        Me.cmbSeleStock.Size = New System.Drawing.Size(171, 20)
        Me.cmbSeleStock.TabIndex = 16
        '
        'btnBrowse
        '
        Me.btnBrowse.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnBrowse.Image = CType(resources.GetObject("btnBrowse.Image"), System.Drawing.Image)
        Me.btnBrowse.Location = New System.Drawing.Point(361, 145)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(21, 21)
        Me.btnBrowse.TabIndex = 4
        '
        'txtExcelPathAndName
        '
        Me.txtExcelPathAndName.Location = New System.Drawing.Point(59, 145)
        Me.txtExcelPathAndName.Name = "txtExcelPathAndName"
        Me.txtExcelPathAndName.Size = New System.Drawing.Size(323, 21)
        Me.txtExcelPathAndName.TabIndex = 3
        '
        'lblExcelPath
        '
        Me.lblExcelPath.Location = New System.Drawing.Point(59, 122)
        Me.lblExcelPath.Name = "lblExcelPath"
        Me.lblExcelPath.Size = New System.Drawing.Size(112, 16)
        Me.lblExcelPath.TabIndex = 5
        Me.lblExcelPath.Text = "文件路径："
        Me.lblExcelPath.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlTrade
        '
        Me.pnlTrade.BackColor = System.Drawing.Color.Transparent
        Me.pnlTrade.Controls.Add(Me.pnlBuildType)
        Me.pnlTrade.Controls.Add(Me.cmbTrade)
        Me.pnlTrade.Controls.Add(Me.lblTrade)
        Me.pnlTrade.Location = New System.Drawing.Point(1, 63)
        Me.pnlTrade.Name = "pnlTrade"
        Me.pnlTrade.Size = New System.Drawing.Size(512, 264)
        Me.pnlTrade.TabIndex = 67
        Me.pnlTrade.Visible = False
        '
        'pnlBuildType
        '
        Me.pnlBuildType.Controls.Add(Me.rdbHand)
        Me.pnlBuildType.Controls.Add(Me.lblBuildType)
        Me.pnlBuildType.Controls.Add(Me.rbdSystem)
        Me.pnlBuildType.Location = New System.Drawing.Point(59, 115)
        Me.pnlBuildType.Name = "pnlBuildType"
        Me.pnlBuildType.Size = New System.Drawing.Size(396, 51)
        Me.pnlBuildType.TabIndex = 23
        Me.pnlBuildType.Visible = False
        '
        'rdbHand
        '
        Me.rdbHand.AutoSize = True
        Me.rdbHand.Location = New System.Drawing.Point(31, 26)
        Me.rdbHand.Name = "rdbHand"
        Me.rdbHand.Size = New System.Drawing.Size(71, 16)
        Me.rdbHand.TabIndex = 19
        Me.rdbHand.Text = "手工生成"
        Me.rdbHand.UseVisualStyleBackColor = True
        '
        'lblBuildType
        '
        Me.lblBuildType.AutoSize = True
        Me.lblBuildType.Location = New System.Drawing.Point(22, 5)
        Me.lblBuildType.Name = "lblBuildType"
        Me.lblBuildType.Size = New System.Drawing.Size(89, 12)
        Me.lblBuildType.TabIndex = 21
        Me.lblBuildType.Text = "条码生成方式："
        '
        'rbdSystem
        '
        Me.rbdSystem.AutoSize = True
        Me.rbdSystem.Checked = True
        Me.rbdSystem.Location = New System.Drawing.Point(119, 27)
        Me.rbdSystem.Name = "rbdSystem"
        Me.rbdSystem.Size = New System.Drawing.Size(71, 16)
        Me.rbdSystem.TabIndex = 20
        Me.rbdSystem.TabStop = True
        Me.rbdSystem.Text = "系统生成"
        Me.rbdSystem.UseVisualStyleBackColor = True
        '
        'cmbTrade
        '
        Me.cmbTrade.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTrade.ItemHeight = 12
        Me.cmbTrade.Items.AddRange(New Object() {"其它行业", "服装行业"})
        Me.cmbTrade.Location = New System.Drawing.Point(129, 75)
        Me.cmbTrade.Name = "cmbTrade"
        Me.cmbTrade.Size = New System.Drawing.Size(120, 20)
        Me.cmbTrade.TabIndex = 20
        '
        'lblTrade
        '
        Me.lblTrade.BackColor = System.Drawing.Color.Transparent
        Me.lblTrade.Location = New System.Drawing.Point(9, 75)
        Me.lblTrade.Name = "lblTrade"
        Me.lblTrade.Size = New System.Drawing.Size(112, 23)
        Me.lblTrade.TabIndex = 19
        Me.lblTrade.Text = "行业："
        Me.lblTrade.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pnl
        '
        Me.pnl.BackColor = System.Drawing.SystemColors.Menu
        Me.pnl.Location = New System.Drawing.Point(8, 8)
        Me.pnl.Name = "pnl"
        Me.pnl.Size = New System.Drawing.Size(512, 232)
        Me.pnl.TabIndex = 67
        '
        'cmbJMemo
        '
        Me.cmbJMemo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbJMemo.ItemHeight = 12
        Me.cmbJMemo.Location = New System.Drawing.Point(375, 287)
        Me.cmbJMemo.Name = "cmbJMemo"
        Me.cmbJMemo.Size = New System.Drawing.Size(120, 20)
        Me.cmbJMemo.TabIndex = 52
        '
        'lblJMemo
        '
        Me.lblJMemo.BackColor = System.Drawing.Color.Transparent
        Me.lblJMemo.Location = New System.Drawing.Point(255, 286)
        Me.lblJMemo.Name = "lblJMemo"
        Me.lblJMemo.Size = New System.Drawing.Size(112, 23)
        Me.lblJMemo.TabIndex = 51
        Me.lblJMemo.Text = "备注："
        Me.lblJMemo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cmbJTaxRate
        '
        Me.cmbJTaxRate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbJTaxRate.ItemHeight = 12
        Me.cmbJTaxRate.Location = New System.Drawing.Point(130, 287)
        Me.cmbJTaxRate.Name = "cmbJTaxRate"
        Me.cmbJTaxRate.Size = New System.Drawing.Size(120, 20)
        Me.cmbJTaxRate.TabIndex = 50
        '
        'lblJTaxRate
        '
        Me.lblJTaxRate.BackColor = System.Drawing.Color.Transparent
        Me.lblJTaxRate.Location = New System.Drawing.Point(11, 285)
        Me.lblJTaxRate.Name = "lblJTaxRate"
        Me.lblJTaxRate.Size = New System.Drawing.Size(112, 23)
        Me.lblJTaxRate.TabIndex = 49
        Me.lblJTaxRate.Text = "税率："
        Me.lblJTaxRate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ImportBasicData
        '
        Me.ClientSize = New System.Drawing.Size(514, 411)
        Me.Controls.Add(Me.pnlBasic)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ImportBasicData"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "导入Excel数据(V20080429)"
        Me.pnlBasic.ResumeLayout(False)
        Me.pnlMatch.ResumeLayout(False)
        Me.pnlSeleAccUnit.ResumeLayout(False)
        Me.pnlSeleAccUnit.PerformLayout()
        Me.pnlHeader.ResumeLayout(False)
        Me.pnlHeader.PerformLayout()
        CType(Me.ptbLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlRelation.ResumeLayout(False)
        Me.PnlGoodsType.ResumeLayout(False)
        Me.pnlEmp.ResumeLayout(False)
        Me.pnlSup.ResumeLayout(False)
        Me.pnlExcelPara.ResumeLayout(False)
        Me.pnlExcelPara.PerformLayout()
        Me.pnlExcelFile.ResumeLayout(False)
        Me.pnlExcelFile.PerformLayout()
        Me.pnlTrade.ResumeLayout(False)
        Me.pnlBuildType.ResumeLayout(False)
        Me.pnlBuildType.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
