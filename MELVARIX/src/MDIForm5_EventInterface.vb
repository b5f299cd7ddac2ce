' Routes a numeric function ID to the routine that opens the matching screen or runs the matching
' action. PEventInterface first asks PShowHider about the ID and returns at once when it answers
' True. Otherwise a Select Case picks one handler, and most handlers get the ID itself, so one
' routine can serve several IDs. Some branches forward a different ID or add a fixed second
' argument, so two IDs reach the same routine with different arguments. After any branch runs, or
' when no Case matches, PWindowFormMax is called last with the ID that came in.
Imports SystemShare
Partial Public Class MDIForm5
    Inherits SystemShare.ImeForm
    ''' <summary>
    ''' Entry point for a function ID, with a fixed order: hide check, at most one dispatch branch,
    ''' then the window maximise step. An ID that matches no Case is not treated as an error; it
    ''' simply goes on to the maximise step.
    ''' </summary>
    Public Sub PEventInterface(ByVal iFuncID As Integer)

        ' PShowHider runs before any dispatch. A True result ends the call here, so neither a
        ' handler nor PWindowFormMax runs for that ID.
        Dim bIsHideFunc As Boolean = PShowHider(iFuncID)
        If bIsHideFunc Then
            Exit Sub
        End If

        ' Select Case tests the Case lists from top to bottom and runs only the first one that
        ' contains the ID. Adding an ID that already sits in an earlier list therefore does not
        ' change where it is routed.
        Select Case iFuncID
            ' Every ID in this long list goes to one handler, which receives the ID unchanged.
            ' Taking an ID out of here means giving it its own Case below, or it falls through
            ' with no handler.
            Case 61601, 61506, 61501, 61503, 61505, 61801, 61206, 61204, 61517, 61602, 61516, 61205, 61509, 61502, 61504, 61515, _
                 61805, 61803, 62000, 61902, 61903, 61904, 61901, 61704, 61703, 61702, 61701, 61705, 61706, 61707, 61103, 61104, _
                 61105, 61208, 61207, 61905, 61906, 61907, 61401, 61402, 61403, 61404, 61990, 61507, 61518, 61519, 61211, 61607, _
                 61508, 61510, 61802, 61806, 61807, 61815, 61813, 61814, 61816, 61809, 61811, 61812, 61908, 61818, 61810, _
                 61817, 61304, 61305, 61306, 61851, 61521, 61520, 61210, 61209, 61215, 61214, 61213, 61212, 61216, 61301, 61302, _
                 61303, 61307, 61309, 61308, 61819, 61910, 61911, 61312, 61991, 61523, 61522, 61912, 61512, 61804, 61511, 61913, 61217, _
                 61708, 61914, 61915, 61916, 61310, 61311, 61219, 61220, 61221, 61609, 61312, 61222, 61821, 61822, 61823, 61223, _
                 61224, 61313, 61524, 61225, 61226, 61917, 61227, 61228, 61230, 61229, 61918, 61314, 61316, 61317, 61318, 61319, 61320, 61321, _
                 61322, 61325, 61203, 61326, 61920, 61921, 61525, 61406, 62001, 61407, 61833, 61834, 61835, 61530
                ' File Edit Query Sort Down_Print
                Call PUseReportOutputForm(iFuncID)

                '未录单据浏览
            Case 130199, 130299, 130399, 110199, 129999, 120199, 119999, 140499, 140299, 140199, 110399, 120399, _
                120599, 110299, 120299, 110499, 120499, 140399, 140799, 110699, 120699, 110899, 110999, 140599, 120899, 120999, 140699, 130499, _
                130799, 111099, 121099, 190199, 130999, 131099, 131199, 195099, 195199, 190399, 140999, 131299
                ' Every ID in this list ends in 99. The IDs 190299 and 150999 further down reach
                ' the same routine through their own Case blocks.
                Call POpenBillBrowseForm(iFuncID)

            Case 30631
                Call POpenBillQueryConditionForm(iFuncID)

            ' This block and the next pass a fixed first argument, 1114 or 1214, ahead of the
            ' incoming ID. Those two numbers are themselves IDs, routed further down to
            ' PShowInvoiceRegForm.
            Case 111499, 30095, 30096
                Call POpenInvoiceBillBrowseForm(1114, iFuncID)

            Case 121499, 30097, 30098
                Call POpenInvoiceBillBrowseForm(1214, iFuncID)

            Case 30100
                Call POpenBasicFormByDept(iFuncID, 1)

            ' 80057 is not forwarded as itself; the call becomes POpenBasicFormByDept(30100, 2),
            ' while ID 30100 above yields (30100, 1). Only the second argument tells the two
            ' apart.
            Case 80057
                '品牌信息
                Call POpenBasicFormByDept(30100, 2)
            ' These IDs are passed through unchanged, so the ID is the only thing that separates
            ' them at this call.
            Case 30200, 30130, 30135, 30300, 30600, 30400, 30500, 30620, 30650, 30610, 30160, 30170, 30180, 30182, 30184, 30622
                '客户、供应商、\配货人员、地区、配送单位  调仓楼层资料
                Call POpenBasicForm(iFuncID)

            Case 30011, 30031
                '商品、员工组别、员工工种 大小类车间资料（增加权限使用）
                Call POpenTAuxClassForm(iFuncID)
            Case 31200
                '员工列表，员工资料
                Call PEmployeeBrowseForm(iFuncID)
            Case 31201
                '会员发展
                Call PMemberCard(iFuncID)
            Case 30760, 30761
                '打印模板设置，公司信息设置
                Call PUseSaveCardBrowForm(iFuncID)

            Case 85045
                Call PUseEleTiecketBrowForm(iFuncID)
            ' IDs 31100, 31110, 30630, 30640 and 30660 sit in four separate Case blocks, yet each
            ' makes the same POpenSettlementForm call with its own ID.
            Case 31100, 31110
                '汽车库存管理
                Call POpenSettlementForm(iFuncID)

            Case 30630
                '显示基础设置（所有信息）
                Call POpenSettlementForm(iFuncID)

            Case 30640
                '显示基础设置（所有信息）
                Call POpenSettlementForm(iFuncID)

            Case 30660
                '显示基础设置（所有信息）
                Call POpenSettlementForm(iFuncID)

            Case 30900
                '显示基础设置（所有信息）
                Call PGoodsListBrowseForm(iFuncID)

            Case 30700, 30750, 30800
                '服务人员列表 提成方案 客户列表
                Call PUseSupplyClientForm(iFuncID)

            Case 31220
                '服务明细表
                Call PConstructionRelatetion(iFuncID)

            Case 30150, 30050, 30060
                '费用编码 商品类别 商品信息
                Call POpenSetIntegralRuleForm(iFuncID)

            ' PMemberGradeSystem takes no argument, so the ID is dropped here. The same holds
            ' below for PAccountSetStart, PAboutSoft, PMsgInfrom, PBarCodePrint, PDeleteNowMonth
            ' and PBackUpDataBaseByOnLine.
            Case 30052
                '积分规则制定
                Call PMemberGradeSystem()

            Case 80105
                Call PUserMana(iFuncID)

            Case 33300, 33200, 33201
                Call PPayCollectAcc(iFuncID)

            Case 33100, 33601, 33501, 33400
                Call POpenIniForm(iFuncID)

            Case 1301, 1302, 1303, 1304, 1310
                '新增、编辑、复查、确认、还有一个其他信息按钮订货单
                Call POpenOrderForm(iFuncID)

            Case 1101
                '采购订单
                Call POpenPurchSaleFormByMethod(iFuncID, 4001)
            ' 80058 forwards 1101 with 4002 as the second argument, while 1101 itself passes 4001.
            ' The handler therefore sees 1101 in both cases, and only the second argument differs.
            Case 80058
                '采购收货单
                Call POpenPurchSaleFormByMethod(1101, 4002)
            Case 1201
                '销售订单
                Call POpenPurchSaleFormByMethod(iFuncID, 5001)
            ' Same pattern as 80058: 80059 forwards 1201 with 5002, while 1201 itself passes 5001.
            Case 80059
                '销售发货单
                Call POpenPurchSaleFormByMethod(1201, 5002)
            Case 1199, 1299, 1106, 1206, 1109, 1209
                '其他出入库单
                Call POpenPurchSaleForm(iFuncID)

            Case 1404, 1402, 1405, 1406
                '3个调价单(新建、确认、复查) 调价
                Call POpenAdjbillForm(iFuncID)

            ' 1401 is kept out of the list above and goes to PCostAdjbillForm, while 1402, 1404,
            ' 1405 and 1406 go to POpenAdjbillForm.
            Case 1401
                Call PCostAdjbillForm(iFuncID)

            Case 1103, 1203, 1205
                '调拨出库单 1103、1203，调拨入库单 1205
                Call POpenMoveBill(iFuncID)

            Case 1202, 1102, 1108, 1208
                '1102 1108 1202 1208
                Call POpenInOutBill(iFuncID)

            Case 1104
                '已发出商品跟踪
                Call PLongBill(iFuncID)

            Case 1204
                '未到货商品跟踪
                Call PShortBill(iFuncID)

            Case 1110, 1210
                Call POpenConstructionBill(iFuncID)

            Case 1403
                '小盘点单
                Call PInventTable(iFuncID)
            Case 1408
                '滚动盘点单
                Call PInventTableCompare(iFuncID)
            Case 20017
                '关于待采
                Call PSurePurchOrderBillQty(iFuncID)
            Case 20018
                '关于填单
                Call PChkFillUpBill(iFuncID)

            Case 150199, 150299, 150799, 150899, 151399, 151499, 151599
                '收付款单  单据浏览
                Call POpenPaycollectBillBrow(iFuncID)

            Case 1501, 1502, 1507, 1508
                '收款单  付款单
                Call POpenPayCollectBill(iFuncID)

            Case 30094
                '自动订货
                Call PAutoPurchOrderByTime(iFuncID)

            Case 1308, 1309, 1311, 1312
                '终端客户购销 1311合同印刷
                Call POpenContractBill(iFuncID)
            Case 1307
                '汽车行业_汽车报价销售
                Call POpenQuotationBill(iFuncID)
            Case 20021
                Call PSupClientGoodsPrice(iFuncID)

            Case 80004
                Call PToNextMonth(iFuncID)

            Case 80006
                Call PToLastMonth(iFuncID)

            Case 80010
                Call PDailyBook(iFuncID)

            Case 80007
                Call PAccountSetStart()
            Case 20001
                Call PSetPosPara(iFuncID)
            Case 20015
                Call PPosDayClear(iFuncID)
            Case 31203
                Call PMemCardIntegralManage(iFuncID)

            Case 31202, 31206
                Call PSalePromotionPlan(iFuncID)

            Case 1503, 1504
                '往来对帐单，费用核销
                Call OpenIncomeExpensesBill(iFuncID)
            Case 150499
                '其他收入
                Call PIncomeBillBrow(iFuncID)
            Case 150399
                '其他支出
                Call PExpenseBillBrow(iFuncID)
            Case 85046
                Call PAboutSoft()
            Case 80106
                '通知列表
                Call PMsgInfrom()
            Case 64001, 64002, 64003, 64004
                '物料账务核算
                '应收款查询,快递查询
                Call PQueryProductCode(iFuncID)
                '支出,处理物料登记
            Case 80114
                Call PSendSMMessage(iFuncID)
            Case 80113
                '消息账户设置
                Call PMessageAccount(iFuncID)
            Case 1505
                '银行存款单
                Call PBankBill(iFuncID)
            Case 150599
                '单据浏览
                Call PBankBillBrow(iFuncID)
            Case 30710
                '行业模板接口_银行设置
                Call PBank(iFuncID)
            Case 1000, 20016, 20019, 20042
                Call PUseChkBillBrowseForm(iFuncID)
            Case 20004
                Call PSetDeptPrice(iFuncID)
            Case 30720
                '固定资产单据
                Call PFixedAssets(iFuncID)
            Case 30730
                '应付费用单据
                Call PWaitExpenses(iFuncID)
            Case 1601
                Call POpenInOneForm(iFuncID)
            Case 160199
                '试吃品单据浏览
                Call PSampleBillBrow(iFuncID)
            Case 80011
                '通知列表内容编辑
                Call PSetInformTxt(iFuncID)
            Case 80012
                '服务器中止
                Call PCloseServer(iFuncID)
            Case 31210, 31215
                '需采购统计表
                Call POpenPurchPlanBrowFrom(iFuncID)
            Case 80107
                Call PSendMail(iFuncID)
            Case 31204, 31207
                '品牌业务_保姆报表
                Call PPerSalePerPresent(iFuncID)
            Case 1506
                '转账单
                Call PBankTransBill(iFuncID)
            Case 150699
                '转账单单据浏览
                Call PBankTransBillBrow(iFuncID)
            Case 30070
                '科目分摊单
                Call PDeptAllotOrder(iFuncID)
            Case 30080
                Call PPurcherPeriod(iFuncID)
            Case 30090
                Call PAllotPara(iFuncID)
            Case 30091
                Call PAutoRepairGoods(iFuncID)
            Case 30092
                Call PAutoAllotGoods(iFuncID)
            Case 30093
                Call PAutoBuildOrdGoods(iFuncID)
            Case 1407
                '输入盘点单
                Call POpenInputInventTableForm(iFuncID)
            Case 20020
                Call mnuCheckProdCode(iFuncID)

            Case 30670
                '会员卡初始化
                Call mnuSaveCardIni(iFuncID)
            Case 30672
                Call mnuMemberCardIni(iFuncID)
            ' 30680 and the 30690/30333 block below both call POpenSaveCardPutOutForm with their
            ' own ID.
            Case 30680
                '品牌业务_营销金额
                Call POpenSaveCardPutOutForm(iFuncID)
            Case 30690, 30333
                '每天生日会员
                Call POpenSaveCardPutOutForm(iFuncID)
            Case 1901
                Call mnuSaveCardFillValue(iFuncID)
            Case 1902
                Call mnuMemCardInOut(iFuncID)
            Case 190299
                Call POpenBillBrowseForm(iFuncID)
            Case 80112
                Call mnuWarningInform(iFuncID)
            Case 30061
                '后台使用_折扣销售明细表
                Call mnuGoodsSortDisc(iFuncID)

            Case 20040
                ' 条码打印
                Call PBarCodePrint()
            Case 1509
                ' 交接班
                Call PShowClrShiftForm(iFuncID)
            Case 150999
                ' 交接班浏览
                Call POpenBillBrowseForm(iFuncID)
            Case 1950
                ' 抄表记录
                Call PShowMarketRecordForm(iFuncID)
            Case 1951
                ' 核销记录
                Call PShowVerifyBillForm(iFuncID)
            Case 1114, 1214
                Call PShowInvoiceRegForm(iFuncID)
            ' 1513, 1514 and 1515 all reach PShowSettlementBill, through two separate blocks.
            Case 1513, 1514
                Call PShowSettlementBill(iFuncID)
            Case 1515
                Call PShowSettlementBill(iFuncID)
            Case 20044
                Call PDeleteNowMonth()
            Case 1903
                Call PMemberCardReplace(iFuncID)
            Case 30186
                ' 自定义字段名称
                Call PCustomFieldsName(iFuncID)
            Case 80014
                ' 数据库备份在线？？？
                Call PBackUpDataBaseByOnLine()
            ' 30020 and 30628 further down both call PSettlement with their own ID.
            Case 30020
                ' 柜台结算
                Call PSettlement(iFuncID)
            Case 30188
                ' 无权限的基本信息，如科目等。加载了数据，但不显示列表
                Call PBasicSortForm(iFuncID)
            Case 30120
                ' 基本设置
                Call PBasicSort(iFuncID)
            Case 1409
                '短线盘点单
                Call POpenPosAdjBillForm(iFuncID)
            Case 1215
                '变码销售
                Call PCodeReplace(iFuncID)
            Case 121599
                '变码销售单据浏览
                Call PCodeReplaceBrowse(iFuncID)
            Case 30192, 30194, 30624, 30626
                '名称定义
                Call POpenBasicSort(iFuncID)
            Case 30910
                Call POpenEmployeeBrowse(iFuncID)
            Case 30198
                '显示所有服务项目的关系设置
                Call PServiceAndRelation(iFuncID)
            Case 30628
                '理赔    换销价格
                Call PSettlement(iFuncID)
            Case 80109
                Call PSetExcelBill(iFuncID)
            Case 30601
                '商品信息快速查询
                Call PShowGoodsInfo(iFuncID)
            Case 1231
                Call PShowPDACollect(iFuncID)
        End Select
        ' Runs after any branch, or after none, and always with the original ID rather than any ID
        ' a branch forwarded. For 80058, this call receives 80058 even though the handler was
        ' given 1101. It is skipped only when PShowHider returned True.
        PWindowFormMax(iFuncID)
    End Sub

End Class
