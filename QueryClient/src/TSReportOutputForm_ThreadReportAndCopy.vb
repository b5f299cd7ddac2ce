Imports ClientDataManage
Imports ClientShare
Imports C1.Win.C1FlexGrid

Partial Public Class TSReportOutputForm
    Inherits UIBrowseForm

    Private isupclienttype As Integer       '往来单位类型（查询条件）

    ''' <summary>金额格式（兑现金额显示用），即 sAmtFormat。</summary>
    Private ReadOnly Property sAmtFormating() As String
        Get
            Return sAmtFormat
        End Get
    End Property

#Region "取报表数据"
    ''' <summary>
    ''' 按报表号定报表所取的视图/表（sVTableName）。由专门过程取数的报表（科目、日记账、零售收款汇总等）
    ''' 在过程中自定表名，这里不改。查询条件窗体（TSReportQueryConditionForm）也由它知道视图有哪些条件列。
    ''' </summary>
    Friend Sub PGetVTableName()
        Select Case iReportJID
            Case 61901 '零售单据浏览：汇总为单据，明细为货品行
                sVTableName = IIf(bIsCollect, "VPosBill", "VPosBillList")
            Case 61301
                sVTableName = "VPOrderCarryOutStatus"
            Case 61302
                sVTableName = "VSOrderCarryOutStatus"
            Case 61303
                sVTableName = "VRepairBillCarryOutStatus"
            Case 61304
                sVTableName = "VDeptOrderConfirmList"
            Case 61307
                sVTableName = IIf(iJPurchSaleMethod = 5002, "VInStockSaleStatus", "VLFlowSBillCarryOutStatus")
            Case 61308
                sVTableName = "VMoveOutCarryOutStatus"
            Case 61309
                sVTableName = "VLFlowStockInCarryOutStatus"
            Case 61311
                sVTableName = "VInSBillCarryOutStatus"
            Case 61314
                sVTableName = "VLFlowPurchStatus2"
            Case 61783
                sVTableName = "VInStockPurchStatus"
            Case 61506 '供应商往来对账单
                sVTableName = "VPurchaseAccCompare"
            Case 61516 '客户往来对账单
                sVTableName = "VSaleAccCompare"
            Case 61705 '现金银行日记账
                sVTableName = "VBankIOList"
            Case 61754 '科目汇总表：凭证分录
                If iFirstYM = iCurrentYear * 100 + iCurrentMonth Then
                    sVTableName = "VCurVoucherList"
                ElseIf iLastYM < iCurrentYear * 100 + iCurrentMonth Then
                    sVTableName = "VVoucherListHist"
                Else
                    sVTableName = "VVoucherListGather"
                End If
            Case 61230 '库龄分析表
                sVTableName = "VStockAnalyse"
            ' 以下视图的列含报表（TBodyCol）的全部打印列
            Case 61203 '积分兑奖浏览
                sVTableName = "VIntegralRealizeBillBrowse"
            Case 61323 '补货单统计表
                sVTableName = "VOrderInList"
            Case 61826 '变价调拨单明细表
                sVTableName = "VLocalTranStockListBy1216"
            Case 61910 '营业员日报表
                sVTableName = "VPosBill"
            Case 61919 '会员卡领用/返还统计
                sVTableName = "VMemberCardInOut"
            Case 61921 '充值分级提成兑现表
                sVTableName = "VRakeoffBill"
            Case 61926 '会员积分统计表
                sVTableName = "VMemberCardIntegralIOList"
            Case 61930, 61931 '货品兑奖明细表、统计表
                sVTableName = "VGoodsIntegralList"
            Case 61983 '会员消费排行榜：会员卡（JCardType 0）或储值卡（1），两视图与本表列同一升级步骤所建
                sVTableName = IIf(iCardType = 1, "VSaveConsumeDesc", "VMemConsumeDesc")
            Case 61324 '补货单明细表：补货单统计表（61323）带其条件打开
                sVTableName = "VOrderInList"
            Case 61825 '变价调拨单统计表：其明细表（61826）带其条件
                sVTableName = "VLocalTranStockListBy1216"
            Case 61922, 61927 '会员储值额明细账、会员储值统计表（61927 按 JCardCode 打开 61922）
                sVTableName = "VMemberCardValueIOList"
            Case 61923 '会员积分明细账（会员积分统计表 61926 按 JCardCode 打开）
                sVTableName = "VMemberCardIntegralIOList"
            Case 61208, 61206 '销售明细表（销售日报表 61206 按其分组打开）
                sVTableName = "VSaleStatus"
            Case 61204, 61227, 61209 '销售统计表、含税销售统计表按 sGroupByID 分组；其明细销售毛利明细表 61209（带 JSupplierID、JSupplyType）
                sVTableName = "VSaleAnalyse"
            Case 61103, 61228, 61104 '采购统计表、含税采购统计表；其明细采购明细表 61104
                sVTableName = "VPurchaseStatus"
            ' 以下报表读已有的视图（行为单据行或结存），列为其 TBodyCol 所列；分组、合计由表格做
            Case 61105, 61225, 61226 '内部采购统计表、货品进价跟踪表、供应商货品进价对比表
                sVTableName = "VPurchaseStatus"
            Case 62301 '采购订单统计表
                sVTableName = "VPOrderCarryOutStatus"
            Case 61315 '销售订单统计表
                sVTableName = "VSaleOrderStatus"
            Case 61305, 61306 '采购、销售计划执行情况表
                sVTableName = "VPurchSalePlanStatus"
            Case 61310, 61524 '序列号核销统计表、序列号收发查询
                sVTableName = "VProductCodeIOList"
            Case 61312 '销售合同执行情况表
                sVTableName = "VSaleContractCarryOutStatus"
            Case 61313 '货品预留明细表
                sVTableName = "VGoodsKeepList"
            Case 61318 '售卡分析表
                sVTableName = "VCardSaleDetail"
            Case 61327 '返利明细表
                sVTableName = "VContractReturn1309"
            Case 61207, 61211, 61212, 61214, 61216, 61217, 61220, 61221, 61222, 61325, 61326, 61406, 61844, 61845 '年、内部销售汇总/统计/日报/明细表，滞销、酬金、结算价、售价跟踪，销售明细统计、赠品，销量分布
                sVTableName = "VSaleStatus"
            Case 61205, 61210, 61213, 61215 '销售（内部销售）比重分析、明细、毛利明细表
                sVTableName = "VSaleAnalyse"
            Case 61229, 61782 '销售预收款日汇总表、销售日收款汇总表
                sVTableName = "VSalePreCollect"
            Case 61501, 61502, 61503, 61504, 61511, 61512 '付款、收款明细表与统计表，付款单、收款单返利统计表
                sVTableName = "VPayCollectBillBrow"
            Case 61505, 61515 '供应商、客户单据结算明细表
                sVTableName = "VBillSettlementList"
            Case 61522, 61523 '客户货品结算统计表、明细表
                sVTableName = "VGoodsSettlementList"
            Case 61507, 61509, 61517, 61518, 61520, 61530, 61609 '应付、应收（机构、内部）总账，账龄（privitec）：按年月的往来汇总
                sVTableName = "VPayCollectGather"
            Case 61508, 61519, 61602, 61607 '应收款账龄分析，内部应收款、应收款明细账，超期应收款
                sVTableName = "VAccRecList"
            Case 61510, 61521, 61601 '应付款账龄分析，内部应付款、应付款明细账
                sVTableName = "VAccPayRecList"
            Case 61525 '过保修期商品浏览
                sVTableName = "VProductCodeStock"
            Case 61401, 61402 '固定资产总账、明细账
                sVTableName = "VFixAssetDetailReport"
            Case 61415, 61416 '职员提成明细表、统计表
                sVTableName = "VEmployeeComm"
            Case 61701, 61702, 61703, 61704 '支出、收入汇总表与流水账
                sVTableName = "VIncomeExpensesList"
            Case 61706, 61708 '资金日报表、现金银行总账
                sVTableName = "VBankIOList"
            Case 61707 '在途资金报表
                sVTableName = "VBankOnWay"
            Case 61817 '转仓单统计表
                sVTableName = "VGoodsIOSList"
            Case 61801 '货品明细账：行后结存
                sVTableName = "VGoodsIOSLedger"
            Case 61802, 61803, 61806 '委托、受托代销库存汇总表，收发存汇总表：按年月的库存汇总
                sVTableName = "VStockAccGather"
            Case 61805, 61821, 61822, 61851 '库存分布表、分级库存分布表、货品批次库存表、加盟供应商实时库存表
                sVTableName = "VStockDistribut"
            Case 61807 '库存上下限分析
                sVTableName = "VGoodsStockStatus"
            Case 61819 '库存断码查询
                sVTableName = "VAuxGoodsStock"
            Case 61823 '可发货量查询
                sVTableName = "VGoodsStockQty"
            Case 61809, 61810, 61811, 61812, 61827 '调拨收货单、送货单统计表与明细表，机构调拨汇总表
                sVTableName = "VMoveInOutList"
            Case 61813, 61815 '入库单统计表、明细表
                sVTableName = "VMoveInList"
            Case 61814, 61816, 61818 '出库单统计表、明细表，转仓单明细表
                sVTableName = "VMoveIOList"
            Case 61833, 61834, 61839 '盘盈（亏）单统计表、明细表，盘点盈亏百分比表
                sVTableName = "VInventBillList"
            Case 61835 '每日发货量汇总表
                sVTableName = "VOrderInList"
            Case 61902, 61903, 61836, 61837 '零售统计表、零售毛利表，零售比重分析表、明细表
                sVTableName = "VPosSaleAnalyse"
            Case 61905, 61906, 61907, 61909 '零售货品年、月销售汇总表，销售排行榜，零售机构统计表
                sVTableName = "VPosBillList"
            Case 61912, 61918, 61920 '银行佣金统计表、团购金额汇总、客单分析表
                sVTableName = "VPosBill"
            Case 61908 '会员消费统计表
                sVTableName = "VMemberStat"
            Case 61913, 61925, 61982 '会员尺码统计表、会员积分储值总账、会员情况统计表
                sVTableName = "VMemberCard"
            Case 61914, 61917 '交班收款统计、交班统计表
                sVTableName = "VShiftRecordBrow"
            Case 61915, 61916 '充值卡消费统计表、明细表
                sVTableName = "VSaveCardSaleList"
            Case 61924 '维修单统计表
                sVTableName = "VRepairBill"
            Case 60185 '单据汇总表
                sVTableName = "VStockIOBillBrow"
        End Select
        If iReportJID = 61506 Or iReportJID = 61516 Then sVOpenTableName = "VPayCollectGather" '往来期初（PAddSupClientCurAmt 亦按 sOpenSelectCondition 读它）
    End Sub

    ''' <summary>
    ''' 取数线程：按报表号调用相应的取数过程，结果放在 oReportDataSet（表名为 sVTableName）；
    ''' 完成后复位 bGettingReport，PGetReport 的等待循环随之结束。
    ''' </summary>
    Private Sub PThreadGetReport()
        Try
            Select Case iReportJID
                Case 61751 '科目余额表
                    oReportDataSet = PGetAccountBalanceReport()
                Case 61754 '科目汇总表
                    oReportDataSet = PGetAccountBalanceGroup()
                Case 61752 '总账
                    oReportDataSet = PGetGeneralLedger()
                Case 61753, 61763, 61764 '明细账、日记账、多栏账
                    oReportDataSet = PGetAccList()
                Case 61755, 61757, 61759, 61760, 61765, 61766, 61767, 61768, 61771, 61772, 61775, 61776, 61777, 61778, 61780, 61781
                    oReportDataSet = PGetAccAuxReport(iReportJID) '辅助核算账
                Case 61904, 61911 '收款员日报表、零售日收款汇总表
                    PGetPosCollectReport()
                Case 61230
                    PGetStockAnalyseDataSet()
                Case 61219 '销售分级统计表
                    PSaleLevelCountReport()
                Case 61223
                    oReportDataSet = PGetSaleTaxCountReport("JBillDate = CONVERT(char(10), JBillDate, 102)")
                Case 61224
                    oReportDataSet = PGetSaleTaxCountReport("JBillDate = CONVERT(char(10), JBillDate, 102),JMachineID,JBillCode,JGoodsCode,JGoodsName,JModel,JUnit")
                Case 61705
                    PGetDataBy61705(oReportDataSet, iJBankID, sJBankID)
                Case 61103, 61105, 61204, 61205, 61206, 61212, 61213, 61227, 61228, 61836 '统计表、比重分析表、（内部）销售日报表：按所选分组合计
                    oReportDataSet = PGetGroupReport()
                Case 61804 '日收发存汇总表
                    If iStockCostMethod = 1 Then
                        oReportDataSet = PGetGoodsDailyGenLedgerByFirstIn(sJBillDate1, sJBillDate2, iJDeptID, iJStockID, iJClassID, iJGoodsID)
                    Else
                        oReportDataSet = PGetGoodsDailyGeneralLedger(sJBillDate1, sJBillDate2, iJDeptID, iJStockID, iJClassID, iJGoodsID)
                    End If
                Case Else
                    If sVTableName <> "" Then oReportDataSet = objClientData.PSelect(sVTableName, sVSelectCondition)
            End Select
            Select Case iReportJID
                Case 61801, 61601, 61602, 61519, 61521, 61922, 61923 '加期初行
                    PAddOpenRow()
                Case 61506, 61516 '期初行，再加期初日前的本期发生
                    PAddOpenRow()
                    PAddSupClientCurAmt()
                Case 61316, 61317
                    PAddReportRowColSum(oReportDataSet)
                Case 61406
                    PSetReportTop61406()
            End Select
        Catch ex As Exception
            ' 主线程正以 DoEvents 等待，提示交给它显示
            If IsHandleCreated Then Invoke(New MethodInvoker(Sub() objMsg.PShowMsgFrom("错误", ex.ToString())))
        Finally
            If oReportDataSet Is Nothing Then oReportDataSet = New DataSet
            If oReportDataSet.Tables.Count = 0 Then oReportDataSet.Tables.Add(sVTableName)
            sVTableName = oReportDataSet.Tables(0).TableName
            bGetReportDone = True
            bGettingReport = False
        End Try
    End Sub

    ''' <summary>
    ''' 统计表（61103、61105、61204、61227、61228）、比重分析表（61205、61213、61836）与（内部）销售日报表（61206、61212）：视图 sVTableName 按 sGroupByID（查询所选，缺省为货品 JGoodsID）分组，
    ''' 合计报表列（TBodyCol）中视图所有的数量、金额列；分组的编码、名称另列为 JCode、JName，单价、毛利率由合计求得。
    ''' </summary>
    Private Function PGetGroupReport() As DataSet
        If sGroupByID = "" Then sGroupByID = "JGoodsID"
        Dim sPrefix As String = Mid(sGroupByID, 1, Len(sGroupByID) - 2)
        Dim sGroup As String = sGroupByID & "," & sPrefix & "Code," & sPrefix & "Name" & IIf(sGroupByID = "JGoodsID", ",JModel,JUnit", "")
        Dim oViewCols As DataColumnCollection = objClientData.PSelect(sVTableName, " where 1 = 0").Tables(0).Columns
        Dim sSelectFields As String = sGroup & "," & sPrefix & "Code as JCode," & sPrefix & "Name as JName"
        For Each oRow As DataRow In objClientData.PSelect("TBodyCol", " where JFunctionID = " & iReportJID).Tables(0).Rows
            Dim sCol As String = oRow("JFieldName").ToString
            If (sCol Like "*Qty" OrElse sCol Like "*Amt") AndAlso oViewCols.Contains(sCol) AndAlso Not sSelectFields.EndsWith(" as " & sCol) AndAlso Not sSelectFields.Contains(" as " & sCol & ",") Then sSelectFields &= ",sum(" & sCol & ") as " & sCol
        Next
        PGetGroupReport = objClientData.PSelectByFields(sVTableName, sSelectFields, sVSelectCondition & " group by " & sGroup & " order by " & sPrefix & "Code")
        Dim oTable As DataTable = PGetGroupReport.Tables(0)
        oTable.TableName = sVTableName
        If oTable.Columns.Contains("JPurchaseAmt") AndAlso oTable.Columns.Contains("JPurchaseQty") Then
            oTable.Columns.Add("JPurchasePrice", GetType(Decimal))
            oRowColumn.PGetPrice(oTable, "JPurchaseQty", "JPurchaseAmt", "JPurchasePrice")
        End If
        If oTable.Columns.Contains("JGPAmt") AndAlso oTable.Columns.Contains("JSaleAmt") Then
            oTable.Columns.Add("JSingleGPPercent", GetType(Decimal))
            oRowColumn.PGetRowPercent(PGetGroupReport, "JGPAmt", "JSaleAmt", "JSingleGPPercent")
        End If
    End Function
#End Region

    ''' <summary>特定报表的两行列头（第 0 行为分组标题）：尺码报表各尺码列，库存分布表的“合计”。</summary>
    Private Sub PChangeSpecificHeaderCaption()
        If iReportJID = 61764 Then PAddMultiColBody()
        If thisGrid.Rows.Fixed < 2 Then Exit Sub
        If objSizeAL.Count > 0 Then PChangeHeaderCaptionForSize(iReportJID)
        If iReportJID = 61805 Then
            For Each sCol As String In New String() {"JPrice", "JAmt", "JPointSalePrice", "JPointSaleAmt"}
                If thisGrid.Cols.Contains(sCol) Then thisGrid.Rows(0).Item(sCol) = "合计"
            Next
        End If
    End Sub

    ''' <summary>多栏账：各栏（TAccMultiColGrid）的金额列 JAccMutilCol_科目Amt 以其显示名称列入表体（格式同借方金额列）。</summary>
    Private Sub PAddMultiColBody()
        Dim oBody As DataTable = oReportBodyDataSet.Tables(0)
        Dim oDebit() As DataRow = oBody.Select("JFieldName = 'JDebitAmt'")
        If objAccDS Is Nothing OrElse oDebit.Length = 0 Then Exit Sub
        For Each oAcc As DataRow In objAccDS.Tables(0).Rows
            Dim sCol As String = "JAccMutilCol_" & oAcc("JAccID") & "Amt"
            If Not thisGrid.Cols.Contains(sCol) OrElse oBody.Select("JFieldName = '" & sCol & "'").Length > 0 Then Continue For
            Dim oRow As DataRow = oBody.NewRow
            oRow.ItemArray = oDebit(0).ItemArray
            oRow("JFieldName") = sCol
            For Each sName As String In New String() {"JSystemName", "JCustomName"}
                If oBody.Columns.Contains(sName) Then oRow(sName) = oAcc("JDisplayName")
            Next
            oBody.Rows.Add(oRow)
        Next
    End Sub

    ''' <summary>
    ''' 科目 iAccID 的各金额、数量字段取其下级科目之和（末级科目取自身），并记下层次 JLevelID、是否末级 JLastLevelID。
    ''' </summary>
    Private Sub PAccountBalance(ByVal oTable As DataTable, ByVal iAccID As Integer, ByVal arrFields() As String, ByVal iLevel As Integer, ByVal iLastLevel As Integer, Optional ByVal iRepID As Integer = 0)
        Dim oRows() As DataRow = oTable.Select("JID = " & iAccID)
        If oRows.Length = 0 Then Exit Sub
        Dim oChildren() As DataRow = oTable.Select("JParentID = " & iAccID & " and JID <> " & iAccID)
        If oTable.Columns.Contains("JLevelID") Then oRows(0)("JLevelID") = PAccLevel(oTable, iAccID)
        If oTable.Columns.Contains("JLastLevelID") Then oRows(0)("JLastLevelID") = IIf(oChildren.Length = 0, 1, 0)
        If oChildren.Length = 0 Then Exit Sub
        For Each sField As String In arrFields
            If Not oTable.Columns.Contains(sField) Then Continue For
            Dim dSum As Decimal = 0
            For Each oChild As DataRow In oChildren
                PAccountBalance(oTable, CInt(oChild("JID")), New String() {sField}, iLevel + 1, iLastLevel, iRepID)
                If Not IsDBNull(oChild(sField)) Then dSum += CDec(oChild(sField))
            Next
            oRows(0)(sField) = dSum
        Next
    End Sub

    ''' <summary>科目层次，顶级为 1。</summary>
    Private Function PAccLevel(ByVal oTable As DataTable, ByVal iAccID As Integer) As Integer
        Dim oRows() As DataRow = oTable.Select("JID = " & iAccID)
        Do While oRows.Length > 0 AndAlso PAccLevel < 100
            PAccLevel += 1
            oRows = oTable.Select("JID = " & Val(oRows(0)("JParentID").ToString) & " and JID <> " & oRows(0)("JID").ToString)
        Loop
    End Function

    ''' <summary>
    ''' 总账：上级科目 iAccID 在 oLedgerDS 中没有自身的行时，按年月把各下级科目的行合计成它的行（期初行 JYear 为年*10000）。
    ''' </summary>
    Private Sub PParentAccount(ByVal oAccTable As DataTable, ByVal iAccID As Integer, ByVal oLedgerDS As DataSet, ByVal iStartMonth As Integer, ByVal iEndMonth As Integer, ByVal oOpenDS As DataSet)
        Dim oLedger As DataTable = oLedgerDS.Tables(0)
        If oAccTable.Select("JParentID = " & iAccID & " and JID <> " & iAccID).Length = 0 Then Exit Sub
        If oLedger.Select("JAccID = " & iAccID).Length > 0 Then Exit Sub
        Dim sChildIDs As String = oTreeRelation.PTreeID(oAccTable, iAccID, 0)
        Dim oAccRow As DataRow = oAccTable.Select("JID = " & iAccID)(0)
        Dim oKeys As New Dictionary(Of String, DataRow)
        For Each oRow As DataRow In oLedger.Select("JAccID in (" & sChildIDs & ") and JAccID <> " & iAccID)
            Dim sKey As String = oRow("JYear").ToString & "/" & If(oLedger.Columns.Contains("JMonth"), oRow("JMonth").ToString, "")
            Dim oNew As DataRow = Nothing
            If Not oKeys.TryGetValue(sKey, oNew) Then
                oNew = oLedger.NewRow
                oNew.ItemArray = oRow.ItemArray
                For Each oCol As DataColumn In oLedger.Columns
                    If oAccTable.Columns.Contains(oCol.ColumnName) AndAlso oCol.ColumnName <> "JID" Then oNew(oCol) = oAccRow(oCol.ColumnName)
                Next
                oNew("JAccID") = iAccID
                oKeys.Add(sKey, oNew)
                oLedger.Rows.Add(oNew)
            Else
                For Each oCol As DataColumn In oLedger.Columns
                    If (oCol.DataType Is GetType(Decimal) OrElse oCol.DataType Is GetType(Double)) AndAlso oCol.ColumnName <> "JYear" AndAlso Not IsDBNull(oRow(oCol)) Then
                        oNew(oCol) = IIf(IsDBNull(oNew(oCol)), 0, oNew(oCol)) + oRow(oCol)
                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>显示货品照片（TGoods.JPhoto）。</summary>
    Private Sub PUseDisplayPhoto(ByVal sValue As String, ByVal sField As String)
        Dim oDS As DataSet = objClientData.PSelectByFields("TGoods", "JPhoto", " where " & sField & " = '" & Replace(sValue, "'", "''") & "'")
        If oDS Is Nothing OrElse oDS.Tables(0).Rows.Count = 0 OrElse IsDBNull(oDS.Tables(0).Rows(0)(0)) Then
            objMsg.PMsgString("该货品没有照片。")
            Exit Sub
        End If
        Dim frmPhoto As New Form
        Dim picPhoto As New PictureBox
        picPhoto.Dock = DockStyle.Fill
        picPhoto.SizeMode = PictureBoxSizeMode.Zoom
        picPhoto.Image = Image.FromStream(New IO.MemoryStream(CType(oDS.Tables(0).Rows(0)(0), Byte())))
        frmPhoto.Text = sValue
        frmPhoto.Controls.Add(picPhoto)
        frmPhoto.ShowDialog(Me)
    End Sub

    ''' <summary>一行各可见列的文字，以制表符分隔（粘贴到 Excel 成一行）。</summary>
    Private Function PGridRowText(ByVal iRow As Integer) As String
        Dim oTexts As New List(Of String)
        For iCol As Integer = 0 To grdList.Cols.Count - 1
            If grdList.Cols(iCol).Visible Then oTexts.Add(If(IsDBNull(grdList(iRow, iCol)) OrElse grdList(iRow, iCol) Is Nothing, "", grdList(iRow, iCol).ToString))
        Next
        Return String.Join(vbTab, oTexts.ToArray)
    End Function

    Private Sub cmiCopyReport_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmiCopyReport.Click
        Dim oLines As New List(Of String)
        For iRow As Integer = 0 To grdList.Rows.Count - 1
            oLines.Add(PGridRowText(iRow))
        Next
        If oLines.Count > 0 Then Clipboard.SetText(String.Join(vbCrLf, oLines.ToArray))
    End Sub

    Private Sub cmiCopyRow_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmiCopyRow.Click
        If grdList.Row >= 0 Then Clipboard.SetText(PGridRowText(grdList.Row))
    End Sub

End Class
