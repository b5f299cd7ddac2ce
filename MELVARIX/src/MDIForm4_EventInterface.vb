' Routes a numeric menu function ID on the MDI main form to the one routine that opens the
' matching window or runs the matching action. PEventInterface is the single entry point. It first
' lets PShowHider consume the ID. If PShowHider does not, a Select Case picks exactly one handler
' by exact ID match. Most handlers receive the ID itself, so one routine can serve several menu
' entries. Every ID that gets past PShowHider, handled or not, then goes to PMax, and the shared
' bYes field is raised only for 80112.
Imports C1.Win.C1FlexGrid
Imports DevExpress.XtraBars
Imports System.Windows.Forms
Imports SystemShare
Imports Performance
Imports BasicEdit

Partial Public Class MDIForm4
    Inherits SystemShare.ImeForm

    ''' <summary>
    ''' Takes one function ID and dispatches it. There is no range check, so any integer is
    ''' accepted, and an ID that matches no case still reaches the PMax call at the end.
    ''' </summary>
    Public Sub PEventInterface(ByVal iFuncID As Integer)
        ' A True result from PShowHider ends the call at once, so the Select Case, PMax and the
        ' bYes assignment are all skipped for that ID.
        If PShowHider(iFuncID) Then
            Return
        End If

        ' Select Case runs only the first clause whose list holds the ID and never falls through.
        ' An ID must therefore appear in one list only; a copy of it in a later clause would never
        ' be reached.
        Select Case iFuncID
            '进销存模块
            Case 61103, 61507, 61601, _
            61506, 61501, 61503, _
            61505, 61801, _
            61206, 61204, 61517, _
            61602, 61516, _
            61205, 61509, 61502, _
            61504, 61515, _
                    61805, 61803, _
                    62000, 61902, _
                    61903, 61904, 61901, _
                    61704, 61703, 61702, _
                    61701, 61705, 61706, _
                    61707, 61104, 61208, _
                    61207, 61905, 61906, _
                    61907, 61401, _
                    61402, 61403, _
                    61404, 61990, _
                    61518, _
                    61519, _
                    61211, _
                    61105, _
                    61607, _
                    61508, _
                    61510, _
                    61802, _
                    61806, _
                    61807, _
                    61813, _
                    61815, _
                    61814, _
                    61816, _
                    61809, _
                    61811, _
                    61810, _
                    61812, _
                    61908, _
                    61980, _
                    61982, _
                    61203, _
                    61818, _
                    61817, _
                    61304, _
                    61305, _
                    61306, _
                    61851, _
                    61521, _
                    61520, _
                    61210, _
                    61209, _
                    61215, _
                    61214, _
                    61213, _
                    61212, _
                    61216, _
                    61301, _
                    61303, _
                    61307, _
                    61309, _
                    61308, _
                    61819, _
                    61910, _
                    61911, _
                    61991, _
                    61523, _
                    61522, _
                    61912, 61512, 61511, 61302, _
                    61913, 61217, 61708, 61914, 61915, _
                        61916, 61310, 61311, 61219, _
                        61220, 61221, 61609, _
                        61312, 61222, 61821, 61822, _
                        61223, 61224, 61313, 61524, 61804, _
                        61225, 61226, 61917, 61227, _
                        61228, 61229, 61823, 61230, 61918, _
                        61314, 61325, 61326, _
                        61983, 61920, 61921, 61525, 61406, _
                        62001, 61407, 61833, 61834, _
                        61835, 61845, 61925, 61923, 61922

                ' All the 61xxx and 62xxx IDs above share one report output routine, which
                ' receives the ID to tell the reports apart. A new report of this kind only needs
                ' its ID added to the list.
                Me.PUseReportOutputForm(iFuncID)
            ' These six-digit IDs ending in 99 share the bill browse routine, which gets the full
            ' ID. Other 99-ending IDs are handled elsewhere: 190299 and 150999 reach the same call
            ' in their own clauses, while 111499, 121499, 150199 and 160199 go to different
            ' routines.
            Case 130199, 130299, 130399, 110199, 129999, 120199, 119999 _
                    , 140499, 140299, 140199, 110399, 120399, 120599, _
                    110299, 120299, 110499, 120499, 140399, 140799, _
                    110699, 120699, 110899, _
                    110999, 140599, 120899, 120999, 140699, 130499, _
                    111099, 121099, 190199, _
                    130799, 130999, 131099, 131199, 195099, 195199, _
                    190399, 131299

                '单据业务
                Call Me.POpenBillBrowseForm(iFuncID)
            ' 30631 is the only ID sent to the query-condition routine rather than the browse
            ' routine.
            Case 30631
                '单据业务
                Call Me.POpenBillQueryConditionForm(iFuncID)
            Case 111499, _
              30095, _
              30096
                ' 111499, 30095 and 30096 all open the invoice browse with the fixed first
                ' argument 1114, the leading four digits of 111499. The second argument keeps the
                ' actual ID, so the routine can tell which of the three entries was chosen.
                Me.POpenInvoiceBillBrowseForm(1114, iFuncID)

            Case 121499, _
              30097, _
              30098
                ' Mirrors the clause above with 1214 for 121499, 30097 and 30098. The four-digit
                ' IDs 1114 and 1214 themselves go to PShowInvoiceRegForm further down.
                Me.POpenInvoiceBillBrowseForm(1214, iFuncID)

            ' 30100 and 80057 both open basic form 30100, so the form ID is fixed here rather than
            ' taken from iFuncID. Only the second argument differs: 1 for 30100 and 2 for 80057.
            Case 30100
                '基础数据
                Call Me.POpenBasicFormByDept(30100, 1)
            Case 80057
                '基础数据
                Call Me.POpenBasicFormByDept(30100, 2)
            ' Unlike the two clauses above, these basic forms receive the ID unchanged.
            Case 30200, 30130, 30135, 30300, 30600, _
                                30400, 30500, 30620, 30650, 30610, _
                                30160, 30170, 30180, 30182, 30184
                '基础数据
                Call Me.POpenBasicForm(iFuncID)

            Case 80001
                '修改口令
                Call Me.PReplaceInput(iFuncID)
            Case 30011, 30031
                '单位编码
                '商品编码
                Call Me.POpenTAuxClassForm(iFuncID)
            Case 31200
                '员工列表查询
                Me.PEmployeeBrowseForm(iFuncID)
            Case 31201
                '会员卡管理
                Call Me.PMemberCard(iFuncID)
            Case 85045
                Me.PUseEleTiecketBrowForm(iFuncID)
            Case 31100, 31110, 30630, 30640, 30660
                '收银员付款回款
                '订货管理
                Call Me.POpenSettlementForm(iFuncID)
            Case 30900
                Call Me.PGoodsListBrowseForm(iFuncID)
            Case 30700, 30750, 30800
                '门店入库
                '门店参考库存
                Call Me.PUseSupplyClientForm(iFuncID)
            Case 31220
                '施工组别
                Call Me.PConstructionRelatetion(iFuncID)
            Case 30050, 30060, 30150
                Call Me.POpenSetIntegralRuleForm(iFuncID)
            ' This handler takes no argument, as do the exit, account-start, help, about, message,
            ' barcode, delete-month and backup calls below. Those routines get nothing from the
            ' ID.
            Case 30052
                '会员分级
                Call Me.PMemberGradeSystem()
            Case 80105
                '用户管理
                Call Me.PUserMana(iFuncID)
            Case 33300, 33200, 33201
                '银行账户期初
                Call Me.PPayCollectAcc(iFuncID)

            Case 33100, 33601, 33501, 33400
                '设置初始状态
                Call Me.POpenIniForm(iFuncID)

            Case 1301, 1302, 1303, 1304, 1310
                '订单录入
                Call Me.POpenOrderForm(iFuncID)
            ' Four menu entries share two bill types through a second method code. 1101 opens 1101
            ' with 4001, and 80058 opens 1101 with 4002. Likewise 1201 uses 5001 and 80059 opens
            ' 1201 with 5002.
            Case 1101
                '采购订单
                Call Me.POpenPurchSaleFormByMethod(1101, 4001)
            Case 80058
                '补货采购订单
                Call Me.POpenPurchSaleFormByMethod(1101, 4002)
            Case 1201
                '销售订单
                Call Me.POpenPurchSaleFormByMethod(1201, 5001)
            Case 80059
                '销售出货单
                Call Me.POpenPurchSaleFormByMethod(1201, 5002)
            ' These purchase and sale IDs go to the general routine without a method code, unlike
            ' 1101 and 1201 above.
            Case 1199, 1299, 1106, 1206, 1109, 1209
                '采购销售补货入库销售出库
                Call Me.POpenPurchSaleForm(iFuncID)
            Case 1404, 1402, 1401, 1405, 1406
                '调整单
                Call Me.POpenAdjbillForm(iFuncID)

            ' Each of these bill IDs is passed through unchanged, so the routine must handle all
            ' listed values.
            Case 1103, 1203, 1205
                Call Me.POpenMoveBill(iFuncID)

            Case 1202, 1102, 1108, 1208
                '采购补货入库销售出库
                Call Me.POpenInOutBill(iFuncID)

            Case 1104
                '采购订单入库
                Call Me.PLongBill(iFuncID)

            Case 1204
                '销售订单出库
                Call Me.PShortBill(iFuncID)

            Case 1110, 1210
                Call Me.POpenConstructionBill(iFuncID)

            Case 1403
                Call Me.PInventTable(iFuncID)
            Case 1408
                Call PInventTableCompare(iFuncID)


            Case 20017
                Call Me.PSurePurchOrderBillQty(iFuncID)
            Case 20018
                '采购补货单
                Call Me.PChkFillUpBill(iFuncID)

            ' These 15xx99 IDs use the pay-collect browse, not the general bill browse, even
            ' though 150999 below shares their pattern.
            Case 150199, 150299, 150799, 150899, 151399, _
                    151499, 151599
                '付款单_期初
                Me.POpenPaycollectBillBrow(iFuncID)

            ' The four-digit 15xx IDs open single bills, while their 99-suffixed counterparts
            ' above open browse lists.
            Case 1501, 1502, 1507, 1508
                Call Me.POpenPayCollectBill(iFuncID)

            Case 30094
                '定时自动采购
                Call Me.PAutoPurchOrderByTime(iFuncID)

            Case 1308, 1309, 1311, 1312
                '销售合同单
                Call Me.POpenContractBill(iFuncID)

            Case 1307
                Call Me.POpenQuotationBill(iFuncID)

            Case 20021
                '批量供应商改价
                Call Me.PSupClientGoodsPrice(iFuncID)

            Case 80004
                ' 向后一月
                Call Me.PToNextMonth(iFuncID)

            Case 80006
                ' 向前一月
                Call Me.PToLastMonth(iFuncID)

            Case 80010
                ' 当日帐本
                Call Me.PDailyBook(iFuncID)

            Case 85002
                ' 退出系统
                Me.PExitSystem()

            Case 80007
                ' 账期设置
                Me.PAccountSetStart()

            Case 85044
                ' 系统帮助
                Me.PHelpList()

            Case 20001
                '后台参数
                Me.PSetPosPara(iFuncID)

            Case 20015
                '日清日结
                Me.PPosDayClear(iFuncID)

            Case 31203
                '积分管理
                Me.PMemCardIntegralManage(iFuncID)

            ' 31202 and 31206 reach the same promotion routine, which receives the ID to tell them
            ' apart.
            Case 31202, 31206
                '会员促销
                Me.PSalePromotionPlan(iFuncID)
            ' Follows the same pattern as the P-prefixed handlers: 1503 and 1504 share the routine
            ' and pass their ID.
            Case 1503, 1504
                Me.OpenIncomeExpensesBill(iFuncID)
            Case 150499
                '收入单表
                Me.PIncomeBillBrow(iFuncID)

            Case 150399
                '费用单表
                Me.PExpenseBillBrow(iFuncID)

            Case 85046
                Me.PAboutSoft()
            Case 80106
                '系统消息
                Me.PMsgInfrom()

            Case 80002
                '密码修改
                Call Me.PReplacePassWord(iFuncID)

            Case 64001, 64002, 64003, 64004
                '商品编码打印
                Call Me.PQueryProductCode(iFuncID)

            Case 80114
                '群发短信
                Call Me.PSendSMMessage(iFuncID)

            Case 80113
                '短信消息记录
                Call Me.PMessageAccount(iFuncID)
            Case 1505
                ' 银行账户 
                Me.PBankBill(iFuncID)
            Case 150599
                Me.PBankBillBrow(iFuncID)
            Case 30710
                Me.PBank(iFuncID)

            ' Four unrelated-looking IDs share the check-bill browse routine, so that routine must
            ' accept every one of them.
            Case 1000, 20016, 20019, 20042
                '验货单
                Me.PUseChkBillBrowseForm(iFuncID)

            Case 20004
                '设置部门价格
                Me.PSetDeptPrice(iFuncID)
            Case 30720
                Me.PFixedAssets(iFuncID)
            Case 30730
                '待摊费用
                Me.PWaitExpenses(iFuncID)
            Case 1601
                '样板单
                Me.POpenInOneForm(iFuncID)
            Case 160199
                '样板单_单据
                Me.PSampleBillBrow(iFuncID)
            Case 80011
                Me.PSetInformTxt(iFuncID)
            Case 80012
                '关闭服务器按钮
                Me.PCloseServer(iFuncID)

            Case 31210, 31215
                '用品调拨
                Me.POpenPurchPlanBrowFrom(iFuncID)
            Case 80107
                '发送邮件
                Call Me.PSendMail(iFuncID)

            Case 31204
                '店员销量排行
                Me.PPerSalePerPresent(iFuncID)

            ' 31207 has its own clause but calls the same routine as 31204, passing its own ID.
            Case 31207
                '店员销售榜
                Me.PPerSalePerPresent(iFuncID)
            Case 1506
                '银行转帐
                '0’正常1‘作废2‘未复核
                Me.PBankTransBill(iFuncID)
            Case 150699
                '银行转帐单表
                Me.PBankTransBillBrow(iFuncID)

            Case 30070
                '部门采购订单
                Me.PDeptAllotOrder(iFuncID)

            Case 30080
                Me.PPurcherPeriod(iFuncID)


            Case 30090
                Me.PAllotPara(iFuncID)

            Case 30091
                Me.PAutoRepairGoods(iFuncID)

            Case 30092
                Me.PAutoAllotGoods(iFuncID)

            Case 30093
                Me.PAutoBuildOrdGoods(iFuncID)

            Case 1407
                Me.POpenInputInventTableForm(iFuncID)

            Case 20020
                ' The mnu-prefixed handlers here and below are called the same way as the
                ' P-prefixed ones, with the ID as their only argument.
                Me.mnuCheckProdCode(iFuncID) '检查产品编码

            Case 30672
                Me.mnuMemberCardIni(iFuncID)
            Case 30680
                ' 30680 here and 30690 and 30333 in the next clause call the same routine with
                ' their own ID, so the two clauses could be merged without changing behaviour.
                Me.POpenSaveCardPutOutForm(iFuncID)

            Case 30690, 30333
                Me.POpenSaveCardPutOutForm(iFuncID)

            Case 1901
                Me.mnuSaveCardFillValue(iFuncID)

            Case 1902
                '会员卡充值消费
                Call Me.mnuMemCardInOut(iFuncID)

            Case 190299 '会员消费清单
                Call Me.POpenBillBrowseForm(iFuncID)

            Case 80112
                Call Me.mnuWarningInform(iFuncID)
            Case 30061
                '()部门完成折扣
                Call Me.mnuGoodsSortDisc(iFuncID)

            Case 20040
                Call Me.PBarCodePrint()
            Case 1509
                Me.PShowClrShiftForm(iFuncID)

            Case 150999 '现金日记账
                Call Me.POpenBillBrowseForm(iFuncID)

            Case 1950
                Call Me.PShowMarketRecordForm(iFuncID)
            Case 1951
                '核销单
                Call Me.PShowVerifyBillForm(iFuncID)

            Case 1114, 1214
                '发票登记
                Call Me.PShowInvoiceRegForm(iFuncID)
            Case 1513, 1514
                'word 打印控制
                Call Me.PShowSettlementBill(iFuncID)
            ' 1515 uses the same settlement routine as 1513 and 1514 in the clause above.
            Case 1515
                '回款截单
                Call Me.PShowSettlementBill(iFuncID)

            Case 20044
                Call Me.PDeleteNowMonth()
            Case 1903
                Me.PMemberCardReplace(iFuncID)

            Case 30186  '影印报表第五-七列开发
                Call Me.PCustomFieldsName(iFuncID)

            Case 80014
                Me.PBackUpDataBaseByOnLine()
            Case 30020
                '门店结转
                Me.PSettlement(iFuncID)

            Case 30188
                Call Me.PBasicSortForm(iFuncID)

            Case 30120
                Me.PBasicSort(iFuncID)

            Case 30625
                ' The literal 30625 always equals iFuncID in this clause. Changing the case value
                ' without changing this argument would make the two differ.
                Me.PSetGoods_Show(30625)

            Case 30627
                Call Me.PMerberConsume_Show(iFuncID)

            Case 31205
                Call Me.PShowReal(iFuncID)

            Case 80109 '2011-01-29 设置单据自动导出参数
                Call Me.PSetExcelBill(iFuncID)

            Case 30601 '2011-06-01设置商品信息参数
                Call Me.PShowGoodsInfo(iFuncID)

            ' Unmatched IDs do nothing here but still continue to PMax below.
            Case Else

        End Select


        ' PMax receives every ID that got past PShowHider, including unmatched ones from Case
        ' Else. It runs only after the chosen handler has returned.
        Me.PMax(iFuncID)
        ' bYes is set only after both mnuWarningInform and PMax have finished for 80112. No other
        ' ID touches it here, and this method never sets it back to False.
        If iFuncID = 80112 Then
            bYes = True
        End If
    End Sub

End Class
