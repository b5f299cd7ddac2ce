' Sets the report window's heading, caption and date line from the report id in iReportJID, and
' hides a fixed list of filter labels. PChooseReportTitle maps the id to a title, centers the
' title label across the form and copies its text to the window caption. PChooseReportDate maps
' the same id to one of several date-line formats, built from form fields such as sJBillDate1,
' sJBillDate2, sJYear1, sJMonth1 and iYear, then centers that label too. Both methods read state
' that other parts of the class must fill in before they run. Neither clears its label when the id
' has no matching case. PHideControl passes False to oControlFix.PSingleDisplay for each label in
' its list.
Imports System.Drawing.Printing
Imports ClientShare
Imports ClientDataManage
Imports SystemShare
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Chart
Partial Public Class TSReportOutputForm
    Inherits ClientShare.UIBrowseForm

    '选择报表的标题
    Private Sub PChooseReportTitle()
        ' Only the first matching Case runs. An id with no Case here leaves lblReportTitle with
        ' whatever text it already had, and that old text is still centered and copied to the
        ' caption below.
        Select Case iReportJID
            Case 61847
                lblReportTitle.Text = "固定资产及折旧明细表"
            Case 61846
                lblReportTitle.Text = "固定资产及折旧表汇总表"
            Case 61844
                lblReportTitle.Text = "库存销量报表"
            Case 61845
                lblReportTitle.Text = "内部销售分布表"
            Case 61836
                lblReportTitle.Text = "零售比重分析表"
            Case 61837
                lblReportTitle.Text = "零售比重明细表"
            Case 61835
                lblReportTitle.Text = "每日发货量汇总表"
            Case 61407 '日报表
                lblReportTitle.Text = "辉皇每日经营汇总表"
            Case 62001
                lblReportTitle.Text = "辉皇损益表"
            Case 61301
                lblReportTitle.Text = "采购订单执行情况表"
            Case 61103
                lblReportTitle.Text = "采购统计表"
            Case 61228
                lblReportTitle.Text = "含税采购统计表"
            Case 61225
                lblReportTitle.Text = "货品进价跟踪表"
            Case 61226
                lblReportTitle.Text = "供应商货品进价对比表"
            Case 61302
                lblReportTitle.Text = "销售订单执行情况表"
            Case 61204
                lblReportTitle.Text = "销售统计表"
            Case 61325 '销售明细统计表
                lblReportTitle.Text = "销售明细统计表"
            Case 61326
                lblReportTitle.Text = "赠品统计表"
            Case 61315
                lblReportTitle.Text = "销售订单统计表"
            Case 62301
                lblReportTitle.Text = "采购订单统计表"
            Case 61227
                lblReportTitle.Text = "含税销售统计表"
            Case 61205
                lblReportTitle.Text = "销售比重分析表"
            Case 61303
                lblReportTitle.Text = "补货单执行情况表"
            Case 61502 '收款明细表
                lblReportTitle.Text = "收款明细表"
            Case 61501 '付款明细表
                lblReportTitle.Text = "付款明细表"
            Case 61504
                lblReportTitle.Text = "收款统计表"
            Case 61503
                lblReportTitle.Text = "付款统计表"
            Case 61505
                lblReportTitle.Text = "供应商单据结算明细表"
            Case 61515
                lblReportTitle.Text = "客户单据结算明细表"
            Case 61506
                lblReportTitle.Text = "供应商往来对账单"
            Case 61516
                lblReportTitle.Text = "客户往来对账单"
            Case 61507
                lblReportTitle.Text = "应付款总账"
            Case 61517
                lblReportTitle.Text = "应收款总账"
            Case 61508
                lblReportTitle.Text = "应收款账龄分析"
            Case 61530
                lblReportTitle.Text = "应收款账龄分析(privitec)"
            Case 61510
                lblReportTitle.Text = "应付款账龄分析"
            Case 61602
                lblReportTitle.Text = "应收款明细账"
            Case 61601
                lblReportTitle.Text = "应付款明细账"
            Case 61604
                lblReportTitle.Text = "超信用应收款汇总表"
            Case 61606
                lblReportTitle.Text = "超信用应收款明细表"
            Case 61509
                lblReportTitle.Text = "机构应收总账"
            Case 61801 '货品明细账
                lblReportTitle.Text = "货品明细账"
            Case 61803 '收发存汇总表
                lblReportTitle.Text = "收发存汇总表"
            Case 61805 '库存分布表
                lblReportTitle.Text = "库存分布表"
            Case 61823
                lblReportTitle.Text = "可发货量查询"
            Case 61807 '库存上下限分析
                lblReportTitle.Text = "库存上下限分析"
            Case 62000
                lblReportTitle.Text = "损益表"
            Case 61901
                ' A new SystemPara is built on each call and only its iVerID is read; when it
                ' equals 10 the alternative title is used, otherwise the default one.
                Dim oSystemPara As New SystemPara
                If oSystemPara.iVerID = 10 Then
                    lblReportTitle.Text = "营业记录单据浏览"
                Else
                    lblReportTitle.Text = "零售单据浏览"
                End If
            Case 61983
                lblReportTitle.Text = "会员消费排行榜"
            Case 61902
                lblReportTitle.Text = "零售统计表"
            Case 61917
                lblReportTitle.Text = "交班统计表"
            Case 61903
                lblReportTitle.Text = "零售毛利表"
            Case 61904
                lblReportTitle.Text = "收款员日报表"
            Case 61206
                lblReportTitle.Text = "销售日报表"
            Case 61406
                lblReportTitle.Text = "辉皇销售日报表"
            Case 61703 '收支流水账
                lblReportTitle.Text = "支出流水账"
            Case 61704 '收支流水账
                lblReportTitle.Text = "收入流水账"
            Case 61701 '收支汇总表
                lblReportTitle.Text = "支出汇总表"
            Case 61702 '收支汇总表
                lblReportTitle.Text = "收入汇总表"
            Case 61705 '现金银行日记账
                lblReportTitle.Text = "现金银行日记账"
            Case 61706   '资金报表-日报表
                lblReportTitle.Text = "资金日报表"
            Case 61707   '资金报表-在途资金报表
                lblReportTitle.Text = "在途资金报表"
            Case 61207
                lblReportTitle.Text = "年销售汇总表"
            Case 61216
                lblReportTitle.Text = "内部年销售汇总表"
            Case 61208
                lblReportTitle.Text = "销售明细表"
            Case 61214
                lblReportTitle.Text = "内部销售明细表"
            Case 61215
                lblReportTitle.Text = "内部销售毛利明细表"
            Case 61209
                lblReportTitle.Text = "销售毛利明细表"
            Case 61210
                lblReportTitle.Text = "销售比重明细表"
            Case 61104
                lblReportTitle.Text = "采购明细表"
            Case 61905 '零售货品年销售汇总表
                lblReportTitle.Text = "零售货品年销售汇总表"
            Case 61906  '零售货品月销售汇总表
                lblReportTitle.Text = "零售货品月销售汇总表"
            Case 61907 '零售货品销售排行榜
                lblReportTitle.Text = "零售货品销售排行榜"
            Case 61401 '固定资产总账
                lblReportTitle.Text = "固定资产总账"
            Case 61402 '固定资产明细账
                lblReportTitle.Text = "固定资产明细账"
            Case 61403 '待摊费用总账
                lblReportTitle.Text = "待摊费用总账"
            Case 61404 '待摊费用明细账
                lblReportTitle.Text = "待摊费用明细账"
            Case 61990
                lblReportTitle.Text = "资产负债表"
            Case 61211
                lblReportTitle.Text = "内部销售统计表"
            Case 61105
                lblReportTitle.Text = "内部采购统计表" '内部采购
            Case 61518
                lblReportTitle.Text = "内部应收款总账"
            Case 61519
                lblReportTitle.Text = "内部应收款明细账"
            Case 61520
                lblReportTitle.Text = "内部应付款总账"
            Case 61521
                lblReportTitle.Text = "内部应付款明细账"
            Case 61607
                lblReportTitle.Text = "超期应收款明细表"
            Case 61802
                lblReportTitle.Text = "委托代销库存汇总表"
            Case 61806
                lblReportTitle.Text = "受托代销库存汇总表"
            Case 61809
                lblReportTitle.Text = "调拨收货单统计表"
            Case 61810
                lblReportTitle.Text = "调拨送货单统计表"
            Case 61811
                lblReportTitle.Text = "调拨收货单明细表"
            Case 61812
                lblReportTitle.Text = "调拨送货单明细表"
            Case 61833
                lblReportTitle.Text = "盘盈(亏)单统计表"
            Case 61834
                lblReportTitle.Text = "盘盈(亏)单明细表"
            Case 61839
                lblReportTitle.Text = "盘点盈亏百分比表"
            Case 61813
                lblReportTitle.Text = "入库单统计表"
            Case 61814
                lblReportTitle.Text = "出库单统计表"
            Case 61815
                lblReportTitle.Text = "入库单明细表"
            Case 61816
                lblReportTitle.Text = "出库单明细表"
            Case 61908 '会员消费统计表
                lblReportTitle.Text = "会员消费统计表"
            Case 61980
                lblReportTitle.Text = "会员消费记录表"
            Case 61931
                lblReportTitle.Text = "货品兑奖统计表"
            Case 61930
                lblReportTitle.Text = "货品兑奖明细表"
            Case 61415      '职员提成明细表
                lblReportTitle.Text = "职员提成明细表"
            Case 61416      '职员提成统计表
                lblReportTitle.Text = "职员提成统计表"
            Case 61982
                lblReportTitle.Text = "会员情况统计表"
            Case 61817
                lblReportTitle.Text = "转仓单统计表"
            Case 61818
                lblReportTitle.Text = "转仓单明细表"
            Case 61304
                lblReportTitle.Text = "采购订单确认情况明细表"
            Case 61851
                lblReportTitle.Text = "加盟供应商实时库存表"
            Case 61305
                lblReportTitle.Text = "采购计划执行情况表"
            Case 61306
                lblReportTitle.Text = "销售计划执行情况表"
            Case 61212
                lblReportTitle.Text = "内部销售日报表"
            Case 61213
                lblReportTitle.Text = "内部销售比重分析表"
            Case 61309
                lblReportTitle.Text = "入库单执行情况表"
            Case 61314
                lblReportTitle.Text = "采购退货单执行情况表"
            Case 61308
                lblReportTitle.Text = "调拨送货单执行情况表"
            Case 61307
                lblReportTitle.Text = "销售开票执行情况表"
            Case 61819
                lblReportTitle.Text = "库存断码查询"
            Case 61910
                lblReportTitle.Text = "营业员日报表"
            Case 61911 '零售日收款汇总表
                lblReportTitle.Text = "零售日收款汇总表"
            Case 61782 '销售日收款汇总表
                lblReportTitle.Text = "销售日收款汇总表"
            Case 61991
                lblReportTitle.Text = "机构经营分析表"
            Case 61522
                lblReportTitle.Text = "客户货品结算统计表"
            Case 61523
                lblReportTitle.Text = "客户货品结算明细表"
            Case 61912
                lblReportTitle.Text = "银行佣金统计表"
            Case 61511 '付款单返利统计表
                lblReportTitle.Text = "付款单返利统计表"
            Case 61512 '收款单返利统计表
                lblReportTitle.Text = "收款单返利统计表"
            Case 61913
                lblReportTitle.Text = "会员尺码统计表"
            Case 61217
                lblReportTitle.Text = "滞销货品分析表"
            Case 61218
                lblReportTitle.Text = "畅销货品分析表"
            Case 61708 '现金银行总账
                lblReportTitle.Text = "现金银行总账"
            Case 61914
                ' The choice depends on element index 3 of BasicClientData.iDALPara; only the
                ' exact value 80008 picks the first title.
                If BasicClientData.iDALPara(3) = 80008 Then
                    lblReportTitle.Text = "交班收款统计"
                Else
                    lblReportTitle.Text = "收款统计"
                End If
            Case 61915 '充值卡消费统计表
                ' The default title is assigned first and then overwritten when iVerID is 10, so
                ' the order of these two assignments matters; swapping them would always leave the
                ' default title.
                lblReportTitle.Text = "充值卡消费统计表"
                Dim oSystemPara As New SystemPara
                If oSystemPara.iVerID = 10 Then
                    lblReportTitle.Text = "美容卡消费统计表"
                End If
            Case 61916 '充值卡消费明细表
                ' Same set-then-override order as the 61915 case, with its own pair of titles.
                lblReportTitle.Text = "充值卡消费明细表"
                Dim oSystemPara As New SystemPara
                If oSystemPara.iVerID = 10 Then
                    lblReportTitle.Text = "美容卡消费明细表"
                End If
            Case 61310
                lblReportTitle.Text = "序列号核销统计表"
            Case 61311
                lblReportTitle.Text = "内部销售单执行情况表"
            Case 61219
                lblReportTitle.Text = "销售分级统计表"
            Case 61220
                lblReportTitle.Text = "销售酬金统计表"
            Case 61221
                lblReportTitle.Text = "结算价收入统计表"
            Case 61609
                lblReportTitle.Text = "机构应付总账"
            Case 61312
                lblReportTitle.Text = "销售合同执行情况表"
            Case 61222
                lblReportTitle.Text = "客户售价跟踪" '客户售价跟踪
            Case 61821
                lblReportTitle.Text = "分级库存分布表"
            Case 61822
                lblReportTitle.Text = "货品批次库存表"
            Case 61751 '科目余额表
                lblReportTitle.Text = "科目余额表"
            Case 61755  '个人科目余额表
                lblReportTitle.Text = "个人科目余额表"
            Case 61775 '内部客户科目余额表
                lblReportTitle.Text = "内部客户科目余额表"
            Case 61777 '内部供应商科目余额表
                lblReportTitle.Text = "内部供应商科目余额表"
            Case 61756  '个人往来-部门余额表
                lblReportTitle.Text = "个人往来-部门余额表"
            Case 61770 '个人往来明细表
                lblReportTitle.Text = "个人往来明细表"
            Case 61757   '个人余额表
                lblReportTitle.Text = "个人余额表"
            Case 61759   '部门科目余额表
                lblReportTitle.Text = "部门科目余额表"
            Case 61760  '部门余额表
                lblReportTitle.Text = "部门余额表"
            Case 61765 '外部客户科目余额表
                lblReportTitle.Text = "外部客户科目余额表"
            Case 61766 '外部客户余额表
                lblReportTitle.Text = "外部客户余额表"
            Case 61767 '外部供应商科目余额表
                lblReportTitle.Text = "外部供应商科目余额表"
            Case 61768 '外部供应商余额表
                lblReportTitle.Text = "外部供应商余额表"
            Case 61771 '项目科目余额表
                lblReportTitle.Text = "项目科目余额表"
            Case 61772 '项目余额表
                lblReportTitle.Text = "项目余额表"
            Case 61776 '内部客户余额表
                lblReportTitle.Text = "内部客户余额表"
            Case 61778 '内部供应商余额表
                lblReportTitle.Text = "内部供应商余额表"
            Case 61918
                lblReportTitle.Text = "团购金额汇总"
            Case 61920 '客单分析表
                lblReportTitle.Text = "客单分析表"
            Case 61223
                lblReportTitle.Text = "销售报税统计表"
            Case 61224
                lblReportTitle.Text = "销售报税明细表"
            Case 61313
                lblReportTitle.Text = "货品预留明细表"
            Case 61525
                lblReportTitle.Text = "过保修期商品浏览"
            Case 61752 '总账
                lblReportTitle.Text = "总账"
            Case 61753 '明细账
                lblReportTitle.Text = "明细账"
            Case 61763 '日记账
                lblReportTitle.Text = "日记账"
            Case 61764 '多栏账
                ' The title is the form field sJMultiColName followed by a fixed suffix, so that
                ' field must be set before this method runs for the heading to name the chosen
                ' columns.
                lblReportTitle.Text = sJMultiColName + "多栏账"
            Case 61524 '序列号收发查询
                lblReportTitle.Text = "序列号收发查询"
            Case 61804
                lblReportTitle.Text = "日收发存汇总表"
            Case 61229
                lblReportTitle.Text = "销售预收款日汇总表"
            Case 61230
                lblReportTitle.Text = "库龄分析表"
            Case 61316
                lblReportTitle.Text = "营业统计表"
            Case 61317
                lblReportTitle.Text = "营业明细表"
            Case 61318
                lblReportTitle.Text = "售卡分析表"
            Case 61319
                lblReportTitle.Text = "产品销售分析表"
            Case 61320
                lblReportTitle.Text = "服务项目分析表"
            Case 61321
                lblReportTitle.Text = "库存商品统计表"
            Case 61322
                lblReportTitle.Text = "营业单据浏览"
            Case 61323
                lblReportTitle.Text = "补货单统计表"
            Case 61324
                lblReportTitle.Text = "补货单明细表"
            Case 61825
                lblReportTitle.Text = "变价调拨单统计表"
            Case 61826
                lblReportTitle.Text = "变价调拨单明细表"
            Case 61827
                lblReportTitle.Text = "机构调拨汇总表"
            Case 61919
                lblReportTitle.Text = "会员卡领用/返还统计"
            Case 61203    '积分兑奖浏览
                lblReportTitle.Text = "积分兑奖浏览"
            Case 61327 '返利明细表
                lblReportTitle.Text = "返利明细表"
            Case 61754 '科目汇总表
                lblReportTitle.Text = "科目汇总表"
            Case 61921 '充值分级提成兑现表
                lblReportTitle.Text = "充值分级提成兑现表"
            Case 61922 '核对会员消费金额与储值总额的明细账
                lblReportTitle.Text = "会员储值额明细账"
            Case 61923 '核对会员消费金额与储值总额的明细账
                lblReportTitle.Text = "会员积分明细账"
            Case 61926   '核对会员积分的统计表
                lblReportTitle.Text = "会员积分统计表"
            Case 61927  '核对会员储值的统计表
                lblReportTitle.Text = "会员储值统计表"
            Case 61924
                lblReportTitle.Text = "维修单统计表"
            Case 61925 '核对会员消费金额与储值总额的明细账
                lblReportTitle.Text = "会员积分储值总账"
            Case 61780 '收支项目余额表
                lblReportTitle.Text = "收支项目余额表"
            Case 61781 '收支项目科目余额表
                lblReportTitle.Text = "收支项目科目余额表"
            Case 61783 '直拨采购单执行情况表
                lblReportTitle.Text = "直拨采购单执行情况表"
            Case 61909
                lblReportTitle.Text = "零售机构统计表"
        End Select

        ' Centering uses the label's Width as it is at this point, after the text change. The
        ' division yields a Double that VB converts to Integer with round-half-to-even: a form 801
        ' wide and a label 200 wide give 300.5, which becomes 300. A label wider than the form
        ' gets a negative X, and the Y position is kept.
        lblReportTitle.Location = New System.Drawing.Point((Me.Width - lblReportTitle.Width) / 2, lblReportTitle.Location.Y)
        ' The window caption always mirrors the heading, including the stale text left when the id
        ' matched no Case.
        Me.Text = lblReportTitle.Text
    End Sub

    '选择报表的日期
    Private Sub PChooseReportDate()
        Dim dNow As Date

        ' Case ranges are inclusive and Select Case stops at the first match, so the first list is
        ' carved around ids handled by later branches. For example, 61312 falls between 61307 To
        ' 61311 and 61313 To 61320, so it reaches its own branch. Likewise 61754 sits in the first
        ' list, while 61751 To 61753 and 61755 To 61757 go to the month format. A new id must be
        ' kept out of the earlier lists if it is meant to reach a later branch.
        Select Case iReportJID
            Case 61103 To 61104, 61203 To 61206, 61208 To 61215, 61219 To 61221, 61227 To 61230, 61301 To 61304, 61307 To 61311, 61313 To 61320, 61322 To 61327, 61501 To 61507, 61509, 61511, 61512, 61515 To 61524, 61601, 61602, 61609, 61701 To 61708, 61754, 61782, 61783, 61804, 61809 To 61818, 61823 To 61827, 61833, 61834, 61836, 61837, 61839, 61844, 61845, 61901 To 61904, 61907 To 61912, 61914 To 61920, 61924, 61926, 61927, 61930, 61931, 61980, 61982, 61983, 62301
                ' Shows the two bill-date fields exactly as stored, with no reformatting, as a
                ' from-to range.
                lblReportDate.Text = "日期：" + sJBillDate1 + " 至 " + sJBillDate2
            Case 61835

                ' When bThreadWaning is set, both form-level date fields are overwritten with
                ' today's date, so any later code reading sJBillDate1 or sJBillDate2 also sees
                ' today. The parts are joined without zero padding, so a single-digit month or day
                ' stays one digit.
                If bThreadWaning = True Then
                    sJBillDate1 = Date.Today.Year & "-" & Date.Today.Month & "-" & Date.Today.Day
                    sJBillDate2 = Date.Today.Year & "-" & Date.Today.Month & "-" & Date.Today.Day
                End If

                ' Runs whether or not the dates were replaced above, so without bThreadWaning the
                ' stored range is shown unchanged.
                lblReportDate.Text = "日期：" + sJBillDate1 + " 至 " + sJBillDate2

            Case 61406
                ' IsDate is checked first because CDate throws on text it cannot parse; when the
                ' check fails, only the prefix is shown.
                If IsDate(sJBillDate1) Then
                    Dim dTime As DateTime = CDate(sJBillDate1)
                    ' objCNDate is a form field, so the CNDate built here replaces any earlier one
                    ' and stays available after this method. Its GetDate, GetWeek and GetCNDate
                    ' results are joined with single spaces.
                    objCNDate = New CNDate(dTime)
                    lblReportDate.Text = "日期：" + objCNDate.GetDate + " " + objCNDate.GetWeek + " " + objCNDate.GetCNDate
                Else
                    lblReportDate.Text = "日期："
                End If
            Case 61407
                ' Only the start date is shown for this report; sJBillDate2 is not used.
                lblReportDate.Text = "日期：" + sJBillDate1

            Case 61105, 61217, 61218, 61225, 61401 To 61404, 61415, 61416, 61751 To 61753, 61755 To 61757, 61759 To 61761, 61763 To 61768, 61770 To 61772, 61775 To 61778, 61780, 61781, 61801 To 61803, 61806, 61846, 61847, 61922, 61923, 61925, 61991
                ' LSet pads or cuts the year text to exactly 4 characters, left-aligned, and RSet
                ' right-aligns the month in 2 characters. So month "3" becomes " 3" with a leading
                ' space, month "12" stays "12", and a 5-character year text is cut to its first 4
                ' characters.
                lblReportDate.Text = "月份：" + LSet(sJYear1, 4) + "年" + RSet(sJMonth1, 2) + "月 至 " + LSet(sJYear2, 4) + "年" + RSet(sJMonth2, 2) + "月"
            Case 61604, 61606
                ' Only sJBillDate1 is used, as the cut-off.
                lblReportDate.Text = "截止日期：" + sJBillDate1
            Case 61222, 61305, 61306, 61805, 61807, 61819, 61821, 61822, 61851
                ' These reports get an empty date line, but the label itself stays visible.
                lblReportDate.Text = ""
            Case 61223, 61224, 61226, 61906, 61990, 62000, 62001
                ' Single-month form of the padded format above, using only the first year and
                ' month fields.
                lblReportDate.Text = "月份：" + LSet(sJYear1, 4) + "年" + RSet(sJMonth1, 2) + "月"
            Case 61312
                ' bIsTransfer alone decides between a blank line and the normal date range for
                ' this report.
                If bIsTransfer = True Then
                    lblReportDate.Text = ""
                Else
                    lblReportDate.Text = "日期：" + sJBillDate1 + " 至 " + sJBillDate2
                End If

            Case 61525
                lblReportDate.Text = "日期：" + sJBillDate1
            Case 61207, 61216, 61905
                ' An iYear of 0 is treated as no year chosen and prints a blank placeholder
                ' instead of a number.
                If iYear = 0 Then
                    lblReportDate.Text = "年度：     年"
                Else
                    lblReportDate.Text = "年度：" + CStr(iYear) + " 年"
                End If
            Case 61607
                ' Uses today's date at the moment the label is built, not any form field, so the
                ' text does not follow the query dates.
                lblReportDate.Text = "截止日期：" & Format(Now.Date, "yyyy-MM-dd")
            Case 61321 '库存商品统计表
                ' Now is concatenated as text, so its layout follows the current culture's default
                ' date-time string and includes the time of day.
                lblReportDate.Text = "日期时间：" & Now
            Case 61508, 61510
                ' Takes the cut-off from the field dLastDateInCurMonth, formatted with a
                ' four-digit year and two-digit month and day.
                lblReportDate.Text = "截止日期：" & Format(dLastDateInCurMonth.Date, "yyyy-MM-dd")
            Case 61530
                ' Unlike the month formats above, the year and month are inserted raw, without
                ' LSet/RSet padding.
                lblReportDate.Text = "截止日期：" & sJYear1 & "年 " & sJMonth1 & "月"
            Case 61913 '会员尺码统计表
                ' This report hides the date label instead of setting its text, so the label keeps
                ' any earlier text. The centering below still runs on the hidden label.
                lblReportDate.Visible = False
        End Select

        ' Same centering rule as the title: the width is taken as it stands now, the Double result
        ' is rounded half-to-even into X, and Y is unchanged.
        lblReportDate.Location = New System.Drawing.Point((Me.Width - lblReportDate.Width) / 2, lblReportDate.Location.Y)
    End Sub

    '隐藏基础属性
    Private Sub PHideControl()

        '隐藏相应基本信息，从而在列过多时只显示单据序号、日期、主要金额
        oControlFix.PSingleDisplay(Me.lblJGoodsID, False)
        ' Every label in this list gets the same False argument through
        ' oControlFix.PSingleDisplay, and nothing in this file shows them again, so adding or
        ' dropping a label is a one-line change here.
        oControlFix.PSingleDisplay(Me.lblJGoodsName, False)
        oControlFix.PSingleDisplay(Me.lblJModel, False)
        oControlFix.PSingleDisplay(Me.lblJUnit, False)
        oControlFix.PSingleDisplay(Me.lblJStockID, False)
        oControlFix.PSingleDisplay(Me.lblJClassID, False)
        oControlFix.PSingleDisplay(Me.lblJDeptID, False)
        oControlFix.PSingleDisplay(Me.lblJSupClientID, False)
        oControlFix.PSingleDisplay(Me.lblJBankID, False)
        oControlFix.PSingleDisplay(Me.lblJSecondDeptID, False)
        oControlFix.PSingleDisplay(Me.lblJAccID, False)
        oControlFix.PSingleDisplay(Me.lblJMoveInStockID, False)
        oControlFix.PSingleDisplay(Me.lblJInputrID, False)
    End Sub
End Class
