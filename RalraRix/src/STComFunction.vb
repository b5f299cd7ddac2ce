Imports SystemShare

Namespace Global.tsui
    ''' <summary>
    ''' 账套参数公用定义：EM_AccPara 为账套参数序号，减去 CST_C_ADD 即 TSystemPara.JID(41000+序号)；
    ''' EM_VER 为行业版本号(SystemPara.iVerID，十位为行业，餐饮为 110)。
    ''' </summary>
    Public Module STComFunction
        Public Const CST_C_ADD As Integer = -41000
        Public clsPublicFun As New MsgShow

        Public Enum EM_AccPara
            EM_PriceDecimalBit = 1
            EM_QtyDecimalBit = 2
            EM_ModityBillCode = 4
            EM_NetAdvise = 5
            EM_UseYears = 6
            EM_UseMonthes = 7
            EM_UnitName = 8
            EM_UnitTel = 9
            EM_RelateFuzzySeek = 10
            EM_SameGoodsToSameBill = 11
            EM_NotModifyBill = 12
            EM_UseProduct = 13
            EM_GoodsClientFuzzySeek = 14
            EM_AllowShortOfStock = 15
            EM_DisplayStockQty = 16
            EM_DispalySureForm = 17
            EM_VerID = 18
            EM_ColorCodeBit = 19
            EM_SizeCodeBit = 20
            EM_UseGoodsClr = 21
            EM_ClientCreditManage = 22
            EM_GoodsLowerestPriceManage = 23
            EM_UseAllotBill = 24
            EM_CostMode = 25
            EM_UseAccClrBill = 26
            EM_OpenPYCode = 27
            EM_OpenMUCode = 28
            EM_OpenIMenoCode = 29
            EM_OpenOtherCode1 = 30
            EM_BarCodeMethod = 31
            EM_ReportMemo = 32
            EM_UseQC = 33
            EM_JWarningDate = 34
            EM_UsePresent = 35
            EM_UseSort = 36
            EM_TaxRate = 37
            EM_CardType = 38
            EM_ITax = 39
            EM_ICurreny = 40
            EM_ShopOpeningParaFaintly = 41
            EM_CutBarCodeNumBitCode = 42
            EM_DeptGoods = 43
            EM_CpsRecord = 44
            EM_ExpensesBy1101 = 45
            EM_ConsignmentConfirm = 46
            EM_JBillType = 47
            EM_SendClient = 48
            EM_RepProduct = 51
            EM_ShortStock = 52
            EM_TYyAccount = 54
        End Enum

        Public Enum EM_VER
            EM_SmallGeneralVer = 10
            EM_GeneralVer = 20
            EM_ITEleVer = 30
            EM_JewelryVer = 40
            EM_FoodChemicaVer = 50
            EM_ClothingVer = 60
            EM_Supermaraket = 70
            EM_Lock = 80
            EM_PhoneComVer = 90
            EM_Dept = 100
        End Enum
    End Module
End Namespace
