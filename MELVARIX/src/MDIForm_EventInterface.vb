' Routes a numeric function ID to the MDIForm routine that opens the matching form or runs the
' matching action. PEventInterface first hands the ID to PShowHider and stops there if it returns
' True; otherwise one Select Case picks a single handler. Most handlers get the ID unchanged, so
' one handler serves several IDs and must tell them apart itself. A few get a fixed ID, an extra
' argument or nothing at all. IDs that no Case lists do nothing.
Imports SystemShare
Imports ClientShare
Imports ClientDataManage
Imports UserManage
Imports System.Byte
Imports DevExpress.XtraNavBar
Imports QueryClient.UseQueryForm
Imports BasicEdit.UseBasicForm
Imports BasicEdit.SortBasic
Imports ClientDataManage.PubCustomFieldsName
Partial Public Class MDIForm
    Inherits ImeForm

#Region " 事件分发 "
    ''' <summary>
    ''' Entry point for every function ID. When PShowHider returns True the ID counts as handled and
    ''' the Select Case is skipped, so an ID it claims never reaches a Case below even if it is
    ''' listed there.
    ''' </summary>
    Public Sub PEventInterface(ByVal iFuncID As Integer)
        '一体化、系统参数
        If PShowHider(iFuncID) = True Then Exit Sub
        ' Only the first Case whose list holds the ID runs, so the order of clauses decides where
        ' an ID goes. With no Case Else, an unknown ID falls through without error or message.
        Select Case iFuncID
            '首页、非一体化单据
            Case 61103, 61507, 61601, 61506, 61501, 61503, 61505, 61801, _
                 61206, 61204, 61517, 61602, 61516, 61205, _
                 61509, 61502, 61504, 61515, 61805, 61803, 62000, _
                 61902, 61903, 61904, 61901, 61704, 61703, 61702, 61701, 61705, 61706, 61707, _
                 61104, 61208, 61207, _
                 61905, 61906, 61907, 61401, 61402, 61403, 61404, 61990, 61518, 61519, 61211, _
                 61105, 61607, 61508, 61510, 61802, 61806, 61807, 61813, 61815, 61814, 61816, _
                 61809, 61811, 61810, 61812, 61908, 61818, 61817, 61304, 61305, 61306, 61851, _
                 61521, 61520, 61210, 61209, 61215, 61214, 61213, 61212, 61216, 61301, _
                 61303, 61307, 61309, 61308, 61819, 61910, 61911, 61991, 61523, 61522, _
                 61912, 61512, 61511, 61302, 61913, 61217, 61708, 61914, 61915, 61916, _
                 61310, 61311, 61219, 61220, 61221, 61609, 61312, 61222, 61821, 61822, _
                 61223, 61224, 61313, 61524, 61804, 61225, 61226, 61917, 61227, 61228, _
                 61229, 61823, 61230, 61918, 61314, 61315, 61318, 61323, 61324, 61325, _
                 61825, 61826, 61919, 61203, 61982, 62301, 61326, 61327, 61920, 61921, _
                 61525, 61406, 62001, 61827, 61407, 61833, 61834, 61835, 61836, 61837, _
                 61839, 61530, 61844, 61845, 61922, 61923, 61924, 61925, 60185, 61930, _
                 61931, 61415, 61416, 61782, 61783, 61926, 61927, 61909
                ' Every ID in this long list reaches the same report-output handler with its own
                ' value, so that handler must tell them apart. To move one ID elsewhere, remove it
                ' here as well as adding it to another clause.
                PUseReportOutputForm(iFuncID)
                '报表 
            Case 130199, 130299, 130399, 110199, 129999, 120199, 119999, 140499, 140299, _
                 140199, 110399, 120399, 120599, 110299, 120299, 110499, 120499, 140399, _
                 140799, 110699, 120699, 110899, 110999, 140599, 120899, 120999, 140699, _
                 130499, 111099, 121099, 190199, 130799, 130999, 131099, 131199, 195099, _
                 195199, 190399, 140999, 121699, 131299, 1218, 1219, 121799, 121899, 121999, _
                 190699, 141599, 141099, 141199, 190699, 141599, 141399
                ' Both the six-digit browse IDs and the short ones such as 1218 and 1219 open the
                ' bill browse form with the ID passed through unchanged.
                POpenBillBrowseForm(iFuncID)
            Case 30631
                ' 30631 is the only ID that opens the query-condition form first instead of going
                ' straight to a browse.
                POpenBillQueryConditionForm(iFuncID)
            Case 111499, 30095, 30096
                ' The first argument is fixed at 1114, so 111499, 30095 and 30096 share that bill
                ' type and differ only in the second argument. The branch below does the same with
                ' 1214.
                POpenInvoiceBillBrowseForm(1114, iFuncID)
            Case 121499, 30097, 30098
                POpenInvoiceBillBrowseForm(1214, iFuncID)
                '基础资料
            Case 30100
                ' 30100 and 80057 open the same basic form, both with 30100. Only the second
                ' argument tells them apart: 30100 passes 1 and 80057 passes 2.
                POpenBasicFormByDept(30100, 1)
            Case 80057
                POpenBasicFormByDept(30100, 2)
            Case 30200, 30130, 30135, 30300, 30600, 30400, 30500, 30620, 30650, 30610, 30160, 30170, 30180, 30182, 30184, 30622, 30195, 30185, 30187
                ' These IDs go straight to the generic basic form, which receives the ID
                ' unchanged.
                POpenBasicForm(iFuncID)
            Case 30011, 30031
                POpenTAuxClassForm(iFuncID)
            Case 31200
                PEmployeeBrowseForm(iFuncID)
            Case 31201
                PMemberCard(iFuncID)
            Case 30760, 30761
                PUseSaveCardBrowForm(iFuncID)
            Case 85045
                PUseEleTiecketBrowForm(iFuncID)
                '门市
            Case 31100, 31110, 30630, 30640, 30660, 30301, 31010
                POpenSettlementForm(iFuncID)
            Case 30900, 30901
                PGoodsListBrowseForm(iFuncID)
            Case 30700, 30750, 30800, 30701
                PUseSupplyClientForm(iFuncID)
            Case 31220
                PConstructionRelatetion(iFuncID)
            Case 30050, 30060, 30150
                POpenSetIntegralRuleForm(iFuncID)
            Case 30052
                PMemberGradeSystem()
            Case 80105
                PUserMana(iFuncID)
            Case 33300, 33200, 33201
                PPayCollectAcc(iFuncID)
                '资金业务
            Case 33100, 33601, 33501, 33400
                POpenIniForm(iFuncID)
            Case 31301
                PAutoSellBill(iFuncID)
                '单据
            Case 1301, 1302, 1303, 1304, 1310
                POpenOrderForm(iFuncID)
                '采购进货、采购退货
            Case 1101
                ' Each bill type has two entries. For example, 1101 opens the 1101 form with
                ' method 4001, while 80058 opens that same 1101 form with 4002. 1201 and 80059
                ' pair the same way with 5001 and 5002.
                POpenPurchSaleFormByMethod(1101, 4001)
            Case 80058
                POpenPurchSaleFormByMethod(1101, 4002)
            Case 1201
                POpenPurchSaleFormByMethod(1201, 5001)
            Case 80059
                POpenPurchSaleFormByMethod(1201, 5002)
            Case 1199, 1299, 1106, 1206, 1109, 1209
                ' These IDs reach the plain purchase and sale form without a method argument,
                ' unlike 1101 and 1201 above.
                POpenPurchSaleForm(iFuncID)
            Case 1404, 1402, 1405, 1406
                POpenAdjbillForm(iFuncID)
            Case 1413
                POpenShareBillForm(iFuncID)
            Case 1401
                PCostAdjbillForm(iFuncID)
            Case 1103, 1203, 1205, 1216
                POpenMoveBill(iFuncID)
            Case 1202, 1102, 1108, 1208
                POpenInOutBill(iFuncID)
            Case 1104
                PLongBill(iFuncID)
            Case 1204
                PShortBill(iFuncID)
            Case 1110, 1210
                POpenConstructionBill(iFuncID)
                '盘点
            Case 1403
                PInventTable(iFuncID)
            Case 1408
                PInventTableCompare(iFuncID)
            Case 20017
                PSurePurchOrderBillQty(iFuncID)
            Case 20018
                PChkFillUpBill(iFuncID)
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
                '进入下个月
            Case 80004
                PToNextMonth(iFuncID)
                '进入上个月
            Case 80006
                PToLastMonth(iFuncID)
                '日结
            Case 80010
                PDailyBook(iFuncID)
                '结账
            Case 80007
                ' No argument is passed, so this handler cannot know which ID called it. The same
                ' holds for every other call here with empty parentheses.
                PAccountSetStart()
                '零售参数
            Case 20001
                PSetPosPara(iFuncID)
                '日结
            Case 20015
                PPosDayClear(iFuncID)
                '积分管理
            Case 31203
                PMemCardIntegralManage(iFuncID)
                '门市-商品销售
            Case 30625
                PShowGoodsRealize()
                '会员促销方案
            Case 31202, 31206
                PSalePromotionPlan(iFuncID)
            Case 1503, 1504
                OpenIncomeExpensesBill(iFuncID)
            Case 150499
                PIncomeBillBrow(iFuncID)
            Case 150399
                PExpenseBillBrow(iFuncID)
                '软件版本
            Case 85046
                PAboutSoft()
            Case 85047
                PQuestionSearch()
                '信息传达
            Case 80106
                PMsgInfrom()
            Case 64001, 64002, 64003, 64004
                PQueryProductCode(iFuncID)
            Case 80114
                PSendSMMessage(iFuncID)
            Case 80113
                PMessageAccount(iFuncID)
            Case 1505
                PBankBill(iFuncID)
            Case 150599
                PBankBillBrow(iFuncID)
            Case 30710
                PBank(iFuncID)
            Case 1000, 20016, 20019, 20042
                ' 1000 here and 1001 in the next branch call the same handler in the same way.
                ' Splitting them into two clauses changes nothing in what runs.
                PUseChkBillBrowseForm(iFuncID)
            Case 1001
                PUseChkBillBrowseForm(iFuncID)
            Case 20004
                PSetDeptPrice(iFuncID)
                '固定资产录入
            Case 30720
                PFixedAssets(iFuncID)
                '其他应收应付款
            Case 30730
                PWaitExpenses(iFuncID)
                '单据串连
            Case 1601
                POpenInOneForm(iFuncID)
            Case 160199
                PSampleBillBrow(iFuncID)
                '设置信息传达的文本
            Case 80011
                PSetInformTxt(iFuncID)
                '关闭数据库连接
            Case 80012
                PCloseServer(iFuncID)
                '采购管理
            Case 31210, 31215
                POpenPurchPlanBrowFrom(iFuncID)
            Case 80107
                PSendMail(iFuncID)
                '销售奖、销售提成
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
                '自动补货
            Case 30091
                PAutoRepairGoods(iFuncID)
                '自动调拨单
            Case 30092
                PAutoAllotGoods(iFuncID)
                '自动生成采购订单
            Case 30093
                PAutoBuildOrdGoods(iFuncID)
            Case 1407
                POpenInputInventTableForm(iFuncID)
                '查重
            Case 20020
                ' Handlers whose names start with mnu are reached the same way as the P routines
                ' and also receive the ID.
                mnuCheckProdCode(iFuncID)
                '新增储值卡初始化
            Case 30670
                mnuSaveCardIni(iFuncID)
                '新增会员卡初始化
            Case 30672
                mnuMemberCardIni(iFuncID)
                '会员卡发放
            Case 30680
                ' 30680, 30690 and 30333 all reach this handler with their own value. It must
                ' branch on the ID to behave differently for each.
                POpenSaveCardPutOutForm(iFuncID)
            Case 1410, 1411, 1412
                PSalePromotion(iFuncID) '旧单据
            Case 30690
                POpenSaveCardPutOutForm(iFuncID)
                '储值卡充值
            Case 1901
                mnuSaveCardFillValue(iFuncID)
                '会员卡出入库
            Case 1902
                mnuMemCardInOut(iFuncID)
            Case 190299
                ' This browse ID goes to the same bill browse form as the report list above; only
                ' its place in the Select differs.
                POpenBillBrowseForm(iFuncID)
            Case 30333
                POpenSaveCardPutOutForm(iFuncID)
                '预警提示
            Case 80112
                mnuWarningInform(iFuncID)
            Case 30061
                mnuGoodsSortDisc(iFuncID)
            Case 20040
                PBarCodePrint()
            Case 1509
                PShowClrShiftForm(iFuncID)
                '票据移交
            Case 150999
                ' 150999 joins the other browse IDs on the shared bill browse form.
                POpenBillBrowseForm(iFuncID)
                '市场部客户跟踪
            Case 1950
                PShowMarketRecordForm(iFuncID)
                '市场部业务核销
            Case 1951
                PShowVerifyBillForm(iFuncID)
            Case 1214, 1114
                ' The bare bill IDs 1214 and 1114 open invoice registration, while 121499 and
                ' 111499 open the invoice browse further up.
                PShowInvoiceRegForm(iFuncID)
            Case 1513, 1514
                ' 1513, 1514 and 1515 all reach the same settlement handler with their own value.
                PShowSettlementBill(iFuncID)
            Case 1515
                PShowSettlementBill(iFuncID)
                '删除当月
            Case 20044
                PDeleteNowMonth()
                '卡号更换
            Case 1903
                PMemberCardReplace(iFuncID)
                '自定义栏目名称
            Case 30186
                PCustomFieldsName()
                '在线备份
            Case 80014
                PBackUpDataBaseByOnLine()
            Case 30020
                ' 30020 here and 30628 below both reach PSettlement, which separates them by the
                ' ID it receives.
                PSettlement(iFuncID)
                '定义分类
            Case 30188
                PBasicSortForm(iFuncID)
                '设置商品排序
            Case 30120
                PBasicSort(iFuncID)
                '调整仓位
            Case 1409
                POpenPosAdjBillForm(iFuncID)
            Case 1215
                PCodeReplace(iFuncID)
            Case 121599
                PCodeReplaceBrowse(iFuncID)
            Case 30628
                PSettlement(iFuncID)
            Case 80133
                PShowNewDesk()
                '为修改密码，菜单修改为“录入密码”
            Case 80001
                ' The literal passed equals the Case value, so this behaves the same as passing
                ' iFuncID. The same holds for the other literal arguments that match their Case.
                PReplaceInput(80001)
            Case 80002
                PReplacePassWord(80002)
            Case 85002
                PExitSystem()
            Case 80109
                PSetExcelBill(iFuncID)
            Case 80110
                PSetIncomeExcelBill(80110)
            Case 80131
                PSetExcelReport(80131)
            Case 30908
                PSetExcelRecord(30908)
            Case 1217
                ' Unlike most branches, 1217 passes 35010 and 1 instead of its own ID, so the
                ' repair-bill handler never sees 1217.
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
            Case 30633
                PShowReCalPosIntegral(iFuncID)
            Case 1906
                PShowMemberIntegral(iFuncID)
            Case 1415
                PSetBusCommission(iFuncID)
            Case 20045
                ' 20045 and 20043 both use POpenOrderForm1, not the POpenOrderForm used by
                ' 1301–1310, and each passes its own value as a literal.
                POpenOrderForm1(20045)
                '寄销开票
            Case 20043
                POpenOrderForm1(20043)
        End Select
    End Sub
#End Region

End Class
