' Maps a numeric function ID to the handler that serves it, within the MDIForm3 partial class. The
' ID first passes through PShowHider, which can end the call before any dispatch. A single Select
' Case then sends the ID to one handler, which usually receives the ID itself and sometimes
' receives fixed codes instead. After the Select, PWindowFormMax runs with the same ID. No state
' is kept between calls: the ID is the only data that moves through the Sub.
Imports SystemShare
Imports ClientShare
Imports ClientDataManage
Imports UserManage

Partial Public Class MDIForm3
    Inherits SystemShare.ImeForm

#Region "事件接口部分"
    ''' <summary>
    ''' Takes the function ID as its only input and returns nothing, so a caller cannot tell whether
    ''' any branch matched. An ID that no Case lists drops through the Select without effect but
    ''' still reaches PWindowFormMax.
    ''' </summary>
    Public Sub PEventInterface(ByVal iFuncID As Int32)
        ' PShowHider is checked before any dispatch. When it returns True, the Sub leaves at once,
        ' so neither a handler nor PWindowFormMax runs for that ID.
        If PShowHider(iFuncID) Then Exit Sub
        ' Select Case tests the branches from top to bottom and runs only the first match, so an
        ' ID placed in two lists is handled only by the earlier one. Check the lists above before
        ' adding an ID.
        Select Case iFuncID
            ' These five-digit IDs share one handler, which receives the ID itself to tell them
            ' apart. Most are in the 61xxx range, with a few others such as 60185, 62000, 62001
            ' and 62301.
            Case 61103, 61507, 61601, 61506, 61501, 61503, 61505, 61801, 61206, 61204, 61517, 61602, 61516, 61205, 61509, 61502, 61504, 61515, 61805, 61803, 62000, 61902, 61903, 61904, 61901, 61704, 61703, 61702, 61701, 61705, 61706, 61707, 61104, 61208, 61207, 61905, 61906, 61907, 61401, 61402, 61403, 61404, 61990, 61518, 61519, 61211, 61105, 61607, 61508, 61510, 61802, 61806, 61807, 61813, 61815, 61814, 61816, 61809, 61811, 61810, 61812, 61908, 61818, 61817, 61304, 61305, 61306, 61851, 61521, 61520, 61210, 61209, 61215, 61214, 61213, 61212, 61216, 61301, 61303, 61307, 61309, 61308, 61819, 61910, 61911, 61991, 61523, 61522, 61912, 61512, 61511, 61302, 61913, 61217, 61708, 61914, 61915, 61916, 61310, 61311, 61219, 61220, 61221, 61609, 61312, 61222, 61821, 61822, 61223, 61224, 61313, 61524, 61804, 61225, 61226, 61917, 61227, 61228, 61229, 61823, 61230, 61918, 61314, 61315, 61318, 61323, 61324, 61325, 61825, 61826, 61919, 61203, 61982, 62301, 61326, 61327, 61920, 61921, 61525, 61406, 62001, 61827, 61407, 61833, 61834, 61835, 61836, 61837, 61839, 61530, 61844, 61845, 61922, 61923, 61924, 61925, 60185, 61930, 61931, 61415, 61416, 61782, 61783, 61926, 61927, 61909
                PUseReportOutputForm(iFuncID)
                '子菜单
            Case 130199, 130299, 130399, 110199, 129999, 120199, 119999, 140499, 140299, 140199, 110399, 120399, 120599, 110299, 120299, 110499, 120499, 140399, 140799, 110699, 120699, 110899, 110999, 140599, 120899, 120999, 140699, 130499, 111099, 121099, 190199, 130799, 130999, 131099, 131199, 195099, 195199, 190399, 140999, 121699, 131299, 1218, 1219, 121799, 121899, 121999, 131399, 141299, 141099, 141199, 190699, 141599, 141399 '出库、入库、调拨
                ' Most IDs here are a four-digit code with 99 appended, for example 1301 becomes
                ' 130199. 1218 and 1219 appear without the suffix. The ID is passed through
                ' unchanged.
                POpenBillBrowseForm(iFuncID)
            Case 30631
                PClearCardfrm()

            ' The first argument is the fixed code 1114 whichever of the three IDs matched, and
            ' the matched ID goes second. The bare ID 1114 itself is sent to PShowInvoiceRegForm
            ' further down.
            Case 111499, 30095, 30096
                POpenInvoiceBillBrowseForm(1114, iFuncID)
            ' Same pattern with the fixed code 1214. The bare ID 1214 is sent separately to
            ' PShowInvoiceRegForm.
            Case 121499, 30097, 30098
                POpenInvoiceBillBrowseForm(1214, iFuncID)
            ' 30100 and 80057 reach the same call, both passing 30100 as the first argument. Only
            ' the second argument differs: 1 here and 2 for 80057.
            Case 30100
                POpenBasicFormByDept(30100, 1)
            Case 80057
                POpenBasicFormByDept(30100, 2)
            Case 30200, 30130, 30135, 30300, 30600, 30400, 30500, 30620, 30650, 30610, 30160, 30170, 30180, 30182, 30184, 30622, 30195, 30185, 30187 '基本表单类
                POpenBasicForm(iFuncID)
            Case 30903
                POpenShopForm(iFuncID)
            Case 30011, 30031 '需要按部门区分的辅助类单据
                POpenTAuxClassForm(iFuncID)
            Case 31200 '分店
                PEmployeeBrowseForm(iFuncID)
            ' POpenSettlementForm is also reached from the daily-business branch further down, so
            ' its IDs are spread over two Case lines.
            Case 31010, 30301
                POpenSettlementForm(iFuncID)
            Case 1410, 1411, 1412 ''促销类
                PSalePromotion(iFuncID)
            Case 31301
                PAutoSellBill(iFuncID)
            Case 31201
                PMemberCard(iFuncID) '会员卡
            Case 30760, 30761
                PUseSaveCardBrowForm(iFuncID)

            Case 85045
                PUseEleTiecketBrowForm(iFuncID)
            Case 31100, 31110, 30630, 30640, 30660 '日常业务
                POpenSettlementForm(iFuncID)
            Case 30900, 30901
                PGoodsListBrowseForm(iFuncID)
                ''供应链
            Case 30700, 30750, 30800, 30701 '供应链设置
                PUseSupplyClientForm(iFuncID)
                '工程相关信息
            Case 31220, 30909
                PConstructionRelatetion(iFuncID)
            Case 30050, 30060, 30150 '促销引导
                POpenSetIntegralRuleForm(iFuncID)
            Case 30052
                ' Called without arguments. PAccountSetStart, PShowGoodsRealize, PAboutSoft,
                ' PMsgInfrom, PBarCodePrint, PDeleteNowMonth and PBackUpDataBaseByOnLine below are
                ' likewise not given the ID.
                PMemberGradeSystem()
            Case 80105
                PUserMana(iFuncID)
            Case 33300, 33200, 33201 '资金管理"
                PPayCollectAcc(iFuncID)
            Case 33100, 33601, 33501, 33400
                POpenIniForm(iFuncID)
            Case 1301, 1302, 1303, 1304, 1310, 1314
                POpenOrderForm(iFuncID)
            Case 1313
                POpenProductOrderBillForm(iFuncID)
            ' Each pair here shares a base code. 1101 and 80058 both pass 1101, with 4001 or 4002
            ' as the second argument. 1201 and 80059 both pass 1201, with 5001 or 5002.
            Case 1101
                POpenPurchSaleFormByMethod(1101, 4001)
            Case 80058
                POpenPurchSaleFormByMethod(1101, 4002)
            Case 1201
                POpenPurchSaleFormByMethod(1201, 5001)
            Case 80059
                POpenPurchSaleFormByMethod(1201, 5002)
            Case 1199, 1299, 1106, 1206, 1109, 1209 '日常销售的下游订单
                POpenPurchSaleForm(iFuncID)
            Case 1404, 1402, 1405, 1406
                POpenAdjbillForm(iFuncID)
            Case 1413
                POpenShareBillForm(iFuncID)
            Case 1401 '成本调值单
                PCostAdjbillForm(iFuncID)
            Case 1103, 1203, 1205, 1216
                POpenMoveBill(iFuncID)
            Case 1202, 1102, 1108, 1208
                POpenInOutBill(iFuncID)
            Case 1104
                PLongBill(iFuncID) '借出单
            Case 1204
                PShortBill(iFuncID) '借入单
            Case 1110, 1210
                POpenConstructionBill(iFuncID) '工程单据
            Case 1403
                PInventTable(iFuncID) '盘点单
            Case 1408
                PInventTableCompare(iFuncID) '盘点单对比
            Case 20017 '采购收货确认
                PSurePurchOrderBillQty(iFuncID)
            Case 20018, 20046
                PChkFillUpBill(iFuncID)
            Case 20043, 20045
                POpenOrderForm1(iFuncID)
            Case 150199, 150299, 150799, 150899, 151399, 151499, 151599
                POpenPaycollectBillBrow(iFuncID)
            Case 1501, 1502, 1507, 1508
                POpenPayCollectBill(iFuncID)
            Case 30094
                PAutoPurchOrderByTime(iFuncID)
            Case 1308, 1309, 1311, 1312
                POpenContractBill(iFuncID)
            Case 1307
                POpenQuotationBill(iFuncID)
            Case 20021
                PSupClientGoodsPrice(iFuncID)
            Case 80004
                PToNextMonth(iFuncID)
            Case 80006
                PToLastMonth(iFuncID)
            Case 80010
                PDailyBook(iFuncID)
            Case 80007
                PAccountSetStart()
            Case 20001
                PSetPosPara(iFuncID)
            Case 20048
                PReSetCostPrice(iFuncID)
            Case 20015
                PPosDayClear(iFuncID)
            Case 31203
                PMemCardIntegralManage(iFuncID)
            Case 30625
                PShowGoodsRealize()
            Case 31202, 31206
                PSalePromotionPlan(iFuncID)
            Case 1503, 1504
                OpenIncomeExpensesBill(iFuncID)
            Case 150499
                PIncomeBillBrow(iFuncID)
            Case 150399
                PExpenseBillBrow(iFuncID)
            Case 85046
                PAboutSoft()

            Case 80106
                PMsgInfrom()

            Case 64001, 64002, 64003, 64004
                PQueryProductCode(iFuncID)
            Case 80114
                PSendSMMessage(iFuncID)
            Case 80113 '短消息王
                PMessageAccount(iFuncID)
            Case 1505
                PBankBill(iFuncID)
            Case 150599
                PBankBillBrow(iFuncID)
            Case 30710
                PBank(iFuncID)
            ' These five IDs share one handler, which receives the ID, so the handler alone
            ' decides how 1000 and 1001 differ from the 200xx codes.
            Case 1000, 20016, 20019, 20042, 1001 '收银台相关
                PUseChkBillBrowseForm(iFuncID)
            Case 20004
                PSetDeptPrice(iFuncID)
            Case 30720 '固定资产
                PFixedAssets(iFuncID)
            Case 30730 '待摊费用
                PWaitExpenses(iFuncID)
            Case 1601 '快速开单
                POpenInOneForm(iFuncID)
            Case 160199 '快速开单单据查询
                PSampleBillBrow(iFuncID)
            Case 80011
                PSetInformTxt(iFuncID)
            Case 80012
                PCloseServer(iFuncID)
            Case 31210, 31215
                POpenPurchPlanBrowFrom(iFuncID)
            Case 80107 '发送邮件
                PSendMail(iFuncID)
            Case 31204, 31207
                PPerSalePerPresent(iFuncID)
            Case 1506
                PBankTransBill(iFuncID)
            Case 150699
                PBankTransBillBrow(iFuncID)
            Case 30070
                PDeptAllotOrder(iFuncID)
            Case 30080
                PPurcherPeriod(iFuncID)
            Case 30090
                PAllotPara(iFuncID)
            Case 30091
                PAutoRepairGoods(iFuncID)
            Case 30092
                PAutoAllotGoods(iFuncID)
            Case 30093
                PAutoBuildOrdGoods(iFuncID)
            Case 1407
                POpenInputInventTableForm(iFuncID)
            Case 20020
                mnuCheckProdCode(iFuncID)
            Case 30670
                mnuSaveCardIni(iFuncID)
            Case 30672
                mnuMemberCardIni(iFuncID)
            ' 30680, 30690 and 30333 all end in the same call, split over two branches.
            Case 30680
                POpenSaveCardPutOutForm(iFuncID)
            Case 30690, 30333
                POpenSaveCardPutOutForm(iFuncID)
            Case 1901
                mnuSaveCardFillValue(iFuncID)
            Case 1902
                mnuMemCardInOut(iFuncID)
            ' 190299 and, further down, 150999 go to the same POpenBillBrowseForm as the long list
            ' near the top, through their own branches. The ID is passed unchanged in each case.
            Case 190299
                POpenBillBrowseForm(iFuncID)
            Case 80112
                mnuWarningInform(iFuncID)
            Case 30061
                mnuGoodsSortDisc(iFuncID)
            Case 20040
                PBarCodePrint()
            Case 1509
                PShowClrShiftForm(iFuncID)
            Case 150999
                POpenBillBrowseForm(iFuncID)
            Case 1950
                PShowMarketRecordForm(iFuncID)
            Case 1951
                PShowVerifyBillForm(iFuncID)
            Case 1214, 1114
                PShowInvoiceRegForm(iFuncID)
            ' 1513, 1514 and the next branch's 1515 all reach PShowSettlementBill with their own
            ' ID.
            Case 1513, 1514
                PShowSettlementBill(iFuncID)
            Case 1515
                PShowSettlementBill(iFuncID)
            Case 20044
                PDeleteNowMonth()
            Case 1903
                PMemberCardReplace(iFuncID)
            Case 30186
                PCustomFieldsName(iFuncID)
            Case 80014
                PBackUpDataBaseByOnLine()
            ' 30020 here and 30628 further down both call PSettlement, which receives the matched
            ' ID.
            Case 30020
                PSettlement(iFuncID)
            Case 30188
                PBasicSortForm(iFuncID)
            Case 30120
                PBasicSort(iFuncID)
            Case 1409
                POpenPosAdjBillForm(iFuncID)
            Case 1215
                PCodeReplace(iFuncID)
            Case 121599
                PCodeReplaceBrowse(iFuncID)
            Case 30628
                PSettlement(iFuncID)
            Case 80109
                PSetExcelBill(iFuncID)
            ' From here on, several calls pass a literal equal to the matched ID. For example,
            ' 80110 passes 80110, the same value as iFuncID, so switching to iFuncID would not
            ' change what the handler receives.
            Case 80110
                PSetIncomeExcelBill(80110)
            Case 80131
                PSetExcelReport(80131)
            Case 30908
                PSetExcelRecord(30908)
            ' 1217 does not pass its own ID: the handler always receives 35010 and 1.
            Case 1217
                PShowRepairBill(35010, 1)
            Case 30601
                PShowGoodsInfo(iFuncID)
            Case 1231
                PShowPDACollect(iFuncID)
            Case 30902
                PSetGoodsSuitList(30902)
            Case 80134
                PSMFormat(80134)
            Case 30602
                PRlEect(iFuncID)
            Case 30603
                PSetMemberAuto(iFuncID)
            Case 1906
                PShowMemberIntegral(iFuncID)
            Case 1415
                PSetBusCommission(iFuncID)
            Case 30633
                PShowReCalPosIntegral(iFuncID)
        End Select
        ' Runs after every branch and also for IDs that no Case matches, as long as PShowHider did
        ' not end the Sub earlier. It receives the same ID that was dispatched.
        PWindowFormMax(iFuncID)
    End Sub
#End Region
   
End Class
