Imports BillUserCollection
Imports MShotMsg
Imports System.Data
''' <summary>
''' Every member is Public Shared, so there is one copy per process that any code can read or write,
''' with no locking, and creating an instance adds no state. The class assigns nothing beyond its
''' initializers, so each field without one starts at its type default (0, False or Nothing) until a
''' caller sets it.
''' </summary>
Public Class ClientPara
    ''' <summary>
    ''' Declared as a single Integer, so it holds one ID at a time; a new assignment replaces the
    ''' old value.
    ''' </summary>
    Public Shared iAccID As Integer  '存放所有的账套ID,用于DolastAcc
    Public Shared sAccName As String '11-4-22
    '--------存放登录用户信息-------
    Public Shared iUserID As Integer
    Public Shared sUserName As String
    Public Shared sUserCode As String
    Public Shared iDeptID As Integer  '11-4-27调拨单选单使用.
    Public Shared sDeptName As String '11-4-27调拨单选单时使用.
    Public Shared iParentGroupID As Integer
    '11-12-13 存放系统参数
    '-----存放用户隶属组,上级组一并被判断,>上级组的功能----
    Public Shared bAmtPower As Boolean '金额权限
    Public Shared bQueryCost As Boolean '成本价格是否需要计算 2007-08-22
    Public Shared iSendInformID As Integer '发信人网用户ID  2007-08-23
    ''' <summary>
    ''' The explicit Nothing equals the String default, so the field reads the same before any
    ''' assignment either way.
    ''' </summary>
    Public Shared sPrintOrSave As String = Nothing '注册类型 2007-09-17
    ''' <summary>
    ''' Only this string and the counts and labels below get initial values, so they have usable
    ''' text or numbers before any parameters are loaded.
    ''' </summary>
    Public Shared sStatus As String = "就绪"
    Public Shared sScreenTxt As String '当前所选文字列表
    Public Shared sProcessName As String '当前所选加工类型
    Public Shared bQueryGoodsCost As Boolean '进货价格是否可修改2007-09-18
    Public Shared bLimitSupClient As Boolean '供应商只能看到自己的单据 2008-01-17
    Public Shared iRole As Integer  '角色
    Public Shared bLimitGoods As Boolean '控制只能看到自己供应的货品  2009-01-14
    ''' <summary>
    ''' Starting at 1 rather than 0 means a print issued before parameters are loaded still asks for
    ''' one copy.
    ''' </summary>
    Public Shared iPrintCount As Integer = 1  '打印张数，在组件使用
    Public Shared iCurYear As Integer '当前年
    Public Shared iCurMonth As Integer '当前月
    ''' <summary>
    ''' The default 0 is the first state in the listed range 0 to 2; nothing here rejects values
    ''' outside that range.
    ''' </summary>
    Public Shared iStartStep As Integer = 0 '中间件可以进行的步骤（0起用时间过期或未起用，1已安装时间点，2正常起用）
    Public Shared iCurrYearMonth As Integer '当前年月
    '2009-03-03
    Public Shared sPriceDecBit As String '价格小数点
    Public Shared sQtyDecBit As String '数量小数点
    Public Shared sAmtDecbit As String '金额小数点
    Public Shared bUseProduct As Boolean '使用加工模块
    Public Shared bModityBillCode As Boolean '允许修改单据编号
    Public Shared bNetAdvise As Boolean '启用网上传递  2008-09-25
    Public Shared bSameGoodsToBill As Boolean '相同货品是否合并到单据  2009-02-20
    Public Shared bModifyBill As Boolean '允许修改单据
    Public Shared bOutProduct As Boolean '产品出库时自动扣原材料 '2009-02-23
    Public Shared bGoodsClientFuzzySeek As Boolean ' 货品模糊检索 2009-03-20
    ''' <summary>
    ''' Defaults to 0, the first of the three listed modes; the class does not limit the value to 0,
    ''' 1 or 2.
    ''' </summary>
    Public Shared iAllowShortStock As Integer '    '允许负库存单据: 0:不检查，1:生成表格提示，2:生成表格拒绝保存 2009-08-07
    Public Shared bDisplayStockQty As Boolean '选货品时显示库存数 
    Public Shared bDisplaySureBill As Boolean '是否必须确定后才能用其他功能(2008-11-05)
    Public Shared iColorBitID As Integer  '颜色属性ID
    Public Shared iSizeBitID As Integer  '尺码属性ID
    Public Shared sColorBit As String '颜色位名称
    Public Shared sSizeBit As String '尺码位名称
    ''' <summary>
    ''' The display labels sColor and sSize start with fixed text, while the attribute names
    ''' sColorBit and sSizeBit above start as Nothing; the two pairs are separate fields, and
    ''' setting one pair does not change the other.
    ''' </summary>
    Public Shared sColor As String = "颜色"
    Public Shared sSize As String = "尺码"
    Public Shared bUseGoodsClr As Boolean '启用颜色与尺码
    Public Shared iUseClientCredID As Integer '库存不足单据处理法
    Public Shared iLowestPriceID As Integer '允许最低价销售
    Public Shared iMoveOutBillSeleID As Integer '允许修改出入库单据
    Public Shared iCostMethodID As Integer '出库核算出库成本
    Public Shared iUseAccClrBillID As Integer '使用颜色尺寸单据
    Public Shared iUsePYCodeID As Integer '使用拼音码,拼音是生成助记码的首字母 汉字取第一个字符,数字不转换,其它符号参与运算
    Public Shared bAutoAuxCode As Boolean '自动生成辅助码 2010-01-04
    Public Shared bReportAutoMemo As Boolean '报表摘要是否显示单据编号 2010-01-04
    Public Shared bUseQC As Boolean '质检包括在在库中
    '---2010-02-22
    Public Shared iOutInBillMustChk As Integer    '出入库单据必须先审核才能核算
    Public Shared bUsePresent As Boolean '使用赠送品
    Public Shared bUseSort As Boolean '使用分类
    Public Shared iCardType As Integer '银行卡型 0:中行2先收，3后收现金  1：建行交行直连  255：银通中间件
    ''' <summary>
    ''' Uses Short rather than Integer, unlike the other port numbers in this class such as iComID
    ''' and iPwdPadCOM.
    ''' </summary>
    Public Shared iCardCom As Short '银行卡串口
    Public Shared sCardPwd As String '银行卡支付密码
    Public Shared iCurrency As Integer '收款币种
    Public Shared iFaintly As Integer '渐弱
    Public Shared iCutBarCode As Integer  '产生条码是否去掉属性  '0：表示不去掉  1：表示去掉货号  2：表示去掉属性  
    Public Shared iCutBarCodeBit As Integer  '产生条码是否去掉属性的位数（置顶第几位）
    Public Shared iDeptGoods As Integer '用户是否只能查看部门货品
    Public Shared bExpenses As Boolean  '费用项目
    Public Shared bUseGoodsConfirm As Boolean  '货品是否需要确认
    Public Shared bGenericBillType As Boolean '是否启用单据类型标记 '0:不启用，1：启用
    Public Shared bSendSupClient As Boolean '是否发送信息到供应商 2008-08-22
    Public Shared bchkShortStock As Boolean '按部门检查负库存
    ''' <summary>
    ''' A Decimal with default 0, so any tax worked out from it is zero until a caller sets a rate.
    ''' </summary>
    Public Shared dTaxRate As Decimal '销项税率
    Public Shared bUseSaveCard As Boolean '使用电子钱包
    Public Shared bTaxVisible As Boolean '商业发票税金是否可见
    Public Shared bMustInputOP As Boolean '销售单是否必须输入操作员
    '单据打印参数
    Public Shared bSaveBeforePrinting As Boolean '是否打印前自动保存
    Public Shared bPrintAfterSaveing As Boolean '是否保存后自动打印
    Public Shared bSaleBillPriceLowCostPrice As Boolean '商品销售单录入售价低于成本价时 提示
    Public Shared iPrintNumber As Integer '单据打印份数
    Public Shared bPrivacyBill As Boolean '单据是否保密 
    '----单据序列号中--------
    Public Shared bNextStart As Boolean '2007-09-18
    Public Shared bSameUnChk As Boolean '2007-09-18
    Public Shared iInPriceID As Integer '进货方0:售价 1：成本价  2007-09-18
    Public Shared iInterInPriceID As Integer '内部进货 2007-09-30
    Public Shared iInterInSalePriceID As Integer '内部进货销售价 2008-11-19
    Public Shared iOutPriceID As Integer '销售方  2007-09-18
    Public Shared bStockManage As Boolean '产品分库管理2007-09-18
    Public Shared bSameToChk As Boolean '产品入库与审核同单2007-09-18
    Public Shared bStockToBill As Boolean '2010-1-13
    Public Shared iDirectPurche As Integer
    Public Shared iDirectSale As Integer
    Public Shared bMoveOutInBillBySele As Boolean
    Public Shared iSaleCollectDays As Integer
    Public Shared iInnerCollectSeleBill As Integer
    Public Shared iInnerPaySeleBill As Integer
    Public Shared iInnerPurchBillSeleBill As Integer
    Public Shared iJoinSaleerSupplyPriceLimit As Integer
    Public Shared iInnerSaleBillSeleBill As Integer
    Public Shared iJoinSalerUseAllGoods As Integer
    Public Shared iSaleBillSeleBill As Integer
    ''' <summary>
    ''' Despite the b prefix this is an Integer, so it holds a number, not True or False.
    ''' </summary>
    Public Shared bCollectAfrerSale As Integer
    Public Shared iPurchBillSeleBill As Integer
    Public Shared iOrderBillRelaContract As Integer
    Public Shared iOrderExDay As Integer
    Public Shared iPurchSaleBillType As Integer
    Public Shared iOrderBillMustChk As Integer '订购单需要审核后生成其它单据 2007-10-09
    Public Shared bMovebySele As Boolean
    Public Shared sUnitName As String '货品参数使用
    ''' <summary>
    ''' A Decimal that starts at 1 rather than 0, unlike the other numeric rates here, which start
    ''' at 0 when they have no initializer.
    ''' </summary>
    Public Shared dClientDisc As Decimal = 1
    ''2008-01-02 实付金额与控件结合
    Public Shared iUseOrderID As Integer = 1 '使用订购 2008-01-04
    '----2008-11-12  进货销售价
    Public Shared dMemberDiscRate As Double '会员折扣

    '===============POS终端参数=============================================================================================
    Public Shared sComText As String '多语
    Public Shared iMachineID As Integer '机台
    Public Shared iJStateID As Integer '交接状态
    Public Shared iStockID As Integer '仓库
    Public Shared iPOSCashID As Integer '收银员
    Public Shared iPOSCutomDispID As Integer '交易码指示
    Public Shared iComID As Integer '商业中间件串口
    Public Shared iPOSPrnID As Integer '打印
    Public Shared iBillFormatID As Integer '单头格式
    Public Shared iPOSBillPracticeID As Integer '打印程序
    Public Shared sWindowsCaption As String '窗口标题
    Public Shared iCutPaper As Integer '切纸  
    Public Shared sCaption1 As String '仅用于热敏打印机    
    Public Shared sCaption2 As String '仅用于热敏打印机
    Public Shared iBillCrlZero As Integer
    Public Shared sMemo1 As String '备注1
    Public Shared sMemo2 As String '备注2
    Public Shared sMemo3 As String '备注3
    Public Shared sCashName As String '收款名称
    Public Shared iPOSClrCashID As Integer '现金控制
    ''' <summary>
    ''' Although prefixed d, the type is Integer, so a fractional limit cannot be stored and only
    ''' whole numbers are kept.
    ''' </summary>
    Public Shared dPOSClrCashRestrict As Integer '2009-02-24 集中控现金的 下限
    Public Shared iDownStockID As Integer '失败状态是否下载库存
    Public Shared sSendText As String
    Public Shared bIsAutoAddBillNum As Boolean '是否自动补充单据编号
    Public Shared iDiscMethod As Integer  '15优惠方式
    Public Shared iSeleMulitGoods As Integer
    Public Shared iUseSpecialPriceID As Integer  '16特价用法
    Public Shared iPrnMethod As Integer '17打印方式
    Public Shared iUseECBalance As Integer '是否分析电子秤
    ''' <summary>
    ''' The barcode settings from here through iECAmtBit are independent Integers. Nothing in the
    ''' class checks that each start is at most its end, or that the code, weight and amount ranges
    ''' do not overlap.
    ''' </summary>
    Public Shared sEcBarCodeMark As String '电子秤前缀标识				18	
    Public Shared iECGoodsCodeStart As Integer '电子秤货品编号起始			19		
    Public Shared iECGoodsCodeEnd As Integer '电子秤货品编号结束			20	
    Public Shared iECWeightStart As Integer '电子秤重量起始			21	
    Public Shared iECWeightEnd As Integer '电子秤重量结束			22	
    Public Shared iECWeightBit As Integer '电子秤重量小数点			23	
    Public Shared iECAmtStart As Integer '电子秤金额起始			24	
    Public Shared iECAmtEnd As Integer '电子秤金额结束			25	
    Public Shared iECAmtBit As Integer  '电子秤金额小数点			26
    Public Shared iAutoDeleZero As Integer '，自动整理零库存商品POS这边不需要第二周期同步			27	
    Public Shared sCustomPrnTxt1 As String '自定义打印内容1			28	
    Public Shared sCustomPrnTxt2 As String '自定义打印内容2			29	
    ''' <summary>
    ''' The two widths here and iCustomPrnTxtLen3 are Strings despite the i prefix, so callers must
    ''' convert them before using them as numbers. Each is Nothing until assigned.
    ''' </summary>
    Public Shared iCustomPrnTxtLen1 As String '自定义打印内容_宽度1				30
    Public Shared iCustomPrnTxtLen2 As String '自定义打印内容_宽度2				31
    Public Shared iPwdPadID As Integer '密码键盘			32	
    Public Shared iPwdPadCOM As Integer '密码键盘COM口			33	
    Public Shared bMemberAllow As Boolean '是否允许会员卡充值			34	
    Public Shared bSaleStock As Boolean 'x销售出零库存商品			35	
    Public Shared iCustomPrnTxtLen3 As String '自定义打印内容_宽度3			37
    Public Shared sCustomPrnTxt3 As String '自定义打印内容3			36	
    Public Shared bNoDisc As Boolean 'x是否允许不打折商品让利			38	
    Public Shared bPOSQtySum As Boolean '是否多货品一行打印	39     
    Public Shared dTeamRate As Decimal '导购员提成比率 40
    Public Shared iUseDeptPrice As Integer
    Public Shared iDiscLowerLimit As Integer
    Public Shared iUseShift As Integer
    Public Shared iUseClientPrice As Integer
    Public Shared iLowestPriceLimit As Integer
    Public Shared bModifyAndPrint As Boolean
    ''' <summary>
    ''' Declared Boolean although prefixed i, so it holds only True or False.
    ''' </summary>
    Public Shared iBuyerDisplay As Boolean
    Public Shared bTakeMethod As Boolean
    Public Shared bAllowSeleStock As Boolean
    '用户当日所有账号数据
    Public Shared oPosDataDS As DataSet

    Public Shared oAllInUseUserDS As DataSet

    Public Shared iCurBillDeptID As Integer
    Public Shared iSaleBillPrnMethodID As Integer
    '用法ID
    Public Shared iBillUseID As Integer
    ''' <summary>
    ''' This field and oAllSchDS are single shared DataSets, separate from the array below; each is
    ''' Nothing until assigned.
    ''' </summary>
    Public Shared oDSTimeLimit As DataSet
    ''' <summary>
    ''' An array of DataSet whose length is not fixed here. The field itself is Nothing until an
    ''' array is assigned or ReDim is used, so indexing it before then fails.
    ''' </summary>
    Public Shared oAllNewDS() As DataSet
    Public Shared oAllSchDS As DataSet '2008-10-09

End Class
