Imports SystemShare

Partial Public Class QueryData
    Inherits TransBasic
    Implements SystemShare.IQueryData

#Region "Pos模块，2007-02-06，非标准序列号"
    ''' <summary>
    ''' Fills in, row by row, the cost column named by sCostAmtColName and, when sGPAmtColName is
    ''' not empty, a gross profit column in oPosBillDataTable. It loads the IO queue rows and the
    ''' monthly account rows for the whole period once, then filters them in memory for each bill
    ''' row. Rows whose JBillType is not handled by any branch below are left unchanged.
    ''' </summary>
    Private Sub PPosBillGoodsCost(ByRef oPosBillDataTable As DataTable, ByVal sCostAmtColName As String, ByVal sGPAmtColName As String, ByVal sBeginDate As String, ByVal sEndDate As String, ByVal sAddCon As String, ByVal iDALPara() As Integer)
        Dim iYearMonth As Integer
        Dim iBeginYearMonth As Integer, iEndYearMonth As Integer
        'PBillDataTable 销售单或者退货单数据
        Dim oTempData As DataRow
        Dim sCmdText As String
        Dim oSelectData As DataSet, oCurIODs As DataSet, oCurAccDs As DataSet, oCurOpenDs As DataSet
        Dim sTableName As String, sFieldList As String, sCon As String
        Dim sWholeCon As String

        ' The period arrives in one of two forms. A value containing "-" is parsed as a date, so
        ' "2007-02-15" gives 2007*100+2 = 200702. Any other value must already be an integer
        ' year-month such as 200702; CInt throws if it is not numeric.
        If InStr(sBeginDate, "-") > 0 Then
            '包含短横线，则表示为期间年月(B2B账簿查询时按照年月期间查询)，将其转为整型年月期间
            iBeginYearMonth = CDate(sBeginDate).Year * 100 + CDate(sBeginDate).Month
            iEndYearMonth = CDate(sEndDate).Year * 100 + CDate(sEndDate).Month
            ' The year and month are split back out of the integer: Int(200702/100) = 2007, and
            ' 200702 - 200700 = 2. The date bounds are then rebuilt from the helper results for
            ' those parts rather than taken from the caller's day values.
            sBeginDate = oSysRowColumn.PFirstDateInMonth(CInt(Int(iBeginYearMonth / 100)), iBeginYearMonth - Int(iBeginYearMonth / 100) * 100, "")
            sEndDate = oSysRowColumn.PLastDateInMonth(CInt(Int(iEndYearMonth / 100)), iEndYearMonth - Int(iEndYearMonth / 100) * 100, 1, "")
        Else
            '为整型的年月期间，需要转为年月期间
            iBeginYearMonth = CInt(sBeginDate)
            iEndYearMonth = CInt(sEndDate)

            ' This is the same split as in the dash branch, applied to the integer year-month
            ' values.
            sBeginDate = oSysRowColumn.PFirstDateInMonth(Int(iBeginYearMonth / 100), iBeginYearMonth - Int(iBeginYearMonth / 100) * 100, "")
            sEndDate = oSysRowColumn.PLastDateInMonth(Int(iEndYearMonth / 100), iEndYearMonth - Int(iEndYearMonth / 100) * 100, 1, "")
        End If
        ' There are two filters for two sources. sCon limits the IO queue by bill date, and
        ' sWholeCon limits the account tables by JYear*100+JMonth. sAddCon is appended unchanged
        ' to both, so it must be empty or start with a connector such as " and ", and its columns
        ' must resolve in both queries.
        sCon = " where (JBillDate between '" + sBeginDate + "' and '" + sEndDate + "') " + sAddCon
        sWholeCon = " where (JYear*100+JMonth between " + iBeginYearMonth.ToString + " and " + iEndYearMonth.ToString + ") " + sAddCon
        '必须用所有的单据循环IO表来计算商品成本，然后累加求和，利用Dalpar OleDb这个参数，控制IO循环
        '2007-05-12，针对SqlServer需要把循环IO改为循环月份期初以及循环月份的月发生
        sTableName = "CGoodsIOQueue"
        sFieldList = " JID,JBillType,JBillDate,JStockID,JGridID,JUseID,JSecondStockID,JQueueID,JGoodsID,JCurrentInQty,JCurrentInPrice=round(JCurrentInPrice," + iPriceBitID.ToString + "),JCurrentInAmt,JCurrentOutQty,JCurrentOutPrice=round(JCurrentOutPrice," + iPriceBitID.ToString + "),JCurrentOutAmt "
        ' Single quotes in the condition are doubled before it is handed to PRunProc.
        oCurIODs = PRunProc(sTableName, sFieldList, Replace(sCon, "'", "''"), iDALPara, False)
        ' The loaded IO rows get JQueueID overwritten with 1, 2, 3, … in the order they were
        ' returned. iYearMonth is used here only as that counter, starting from its default of 0.
        ' The per-row filters below sort on JQueueID, so they keep this retrieval order.
        For Each oTempData In oCurIODs.Tables(0).Rows
            iYearMonth += 1
            oTempData("JQueueID") = iYearMonth
        Next

        '---读取月发生
        sCmdText = "select TStockQueueAcc.* from TStockQueueAcc left outer join TStock on TStock.JID = TStockQueueAcc.JStockID left outer join TGoods on TGoods.JID = TStockQueueAcc.JGoodsID " + sWholeCon
        sCmdText += " union all select TStockQueueAccHist.* from TStockQueueAccHist left outer join TStock on TStock.JID = TStockQueueAccHist.JStockID left outer join TGoods on TGoods.JID = TStockQueueAccHist.JGoodsID " + sWholeCon

        '无论什么情况下都可以先循环IO，然后从查询出的月期初月发生中找期初或者月发生，而不用分情况!!!!!!!!!!!!!!!!!!!!!!!!!
        oSelectData = PRunSelectCmd(sCmdText, iDALPara, False)

        '必须双重循环，因为必须分析月期初和月发生的完整的月份，或者分析所有的IO数据
        Dim bIsSerialNoUse As Boolean
        ' The JPurchSaleMethod check further down runs only when the table actually has that
        ' column; it affects only the 1201/1206 branch.
        bIsSerialNoUse = False
        If oPosBillDataTable.Columns.Contains("JPurchSaleMethod") = True Then
            bIsSerialNoUse = True
        End If
        Dim iBillType As Integer
        For Each oTempData In oPosBillDataTable.Rows
            ' Convert.ToInt32 throws if JBillType is DBNull.
            iBillType = Convert.ToInt32(oTempData("JBillType"))
            If iBillType = 1207 Then
                ' This selects the IO rows with the same stock and goods whose JBillDate falls in
                ' the bill's calendar month, ordered by the renumbered JQueueID.
                sCmdText = "JBillDate >= '" + oSysRowColumn.PFirstDateInMonth(oTempData("JBillDate").Year, oTempData("JBillDate").Month, "") _
                + "' and JBillDate <= '" + oSysRowColumn.PLastDateInMonth(oTempData("JBillDate").Year, oTempData("JBillDate").Month, 1, "") _
                + "' and JStockID = " + oTempData("JStockID").ToString + " and JGoodsID = " + oTempData("JGoodsID").ToString
                '过滤出月份之前的月初和月发生数据，已经是按照期次排序的了
                oCurOpenDs = oSysRowColumn.PSelectDsByOrderCon(oCurIODs, sCmdText, "JQueueID")

                '过滤出可能是同一月份的月发生数据，已经经过按照期次排序的了
                sCmdText = "JYear = " + oTempData("JBillDate").Year.ToString + " and JMonth = " + oTempData("JBillDate").Month.ToString + " and JStockID = " + oTempData("JStockID").ToString + " and JGoodsID = " + oTempData("JGoodsID").ToString
                ' This selects the account rows for the same year, month, stock and goods as the
                ' bill row.
                oCurAccDs = oSysRowColumn.PSelectDsByOrderCon(oSelectData, sCmdText, "JQueueID")
                oTempData(sCostAmtColName) = PCurSaleBillGoodsCost(oTempData("JBillType"), oTempData("JID"), oTempData("JGridID"), oCurOpenDs.Tables(0), oCurAccDs.Tables(0), True, iDALPara)
                If sGPAmtColName <> "" Then
                    '2009-10-05，增加刷卡等手续费处理试用
                    If oPosBillDataTable.Columns.Contains("JPosDescAmt") = True Then
                        ' When a JPosDescAmt column exists it is subtracted as well. For example,
                        ' JNoTaxAmt 100, cost 60 and JPosDescAmt 2 give a profit of 38.
                        oTempData(sGPAmtColName) = oTempData("JNoTaxAmt") - oTempData(sCostAmtColName) - oTempData("JPosDescAmt")
                    Else
                        oTempData(sGPAmtColName) = oTempData("JNoTaxAmt") - oTempData(sCostAmtColName)
                    End If
                End If
            ElseIf iBillType = 1202 _
                OrElse iBillType = 1203 _
                OrElse iBillType = 1204 _
                OrElse iBillType = 1205 _
                OrElse iBillType = 1208 _
                OrElse iBillType = 1199 _
                OrElse iBillType = 1210 _
                OrElse iBillType = 1211 Then
                ' The filters are identical to the 1207 branch. What differs is the profit base,
                ' which is JSaleAmt instead of JNoTaxAmt.
                sCmdText = "JBillDate >= '" + oSysRowColumn.PFirstDateInMonth(oTempData("JBillDate").Year, oTempData("JBillDate").Month, "") _
         + "' and JBillDate <= '" + oSysRowColumn.PLastDateInMonth(oTempData("JBillDate").Year, oTempData("JBillDate").Month, 1, "") _
         + "' and JStockID = " + oTempData("JStockID").ToString + " and JGoodsID = " + oTempData("JGoodsID").ToString
                '过滤出月份之前的月初和月发生数据，已经是按照期次排序的了
                oCurOpenDs = oSysRowColumn.PSelectDsByOrderCon(oCurIODs, sCmdText, "JQueueID")

                '过滤出可能是同一月份的月发生数据，已经经过按照期次排序的了
                sCmdText = "JYear = " + oTempData("JBillDate").Year.ToString + " and JMonth = " + oTempData("JBillDate").Month.ToString + " and JStockID = " + oTempData("JStockID").ToString + " and JGoodsID = " + oTempData("JGoodsID").ToString
                oCurAccDs = oSysRowColumn.PSelectDsByOrderCon(oSelectData, sCmdText, "JQueueID")
                oTempData(sCostAmtColName) = PCurSaleBillGoodsCost(oTempData("JBillType"), oTempData("JID"), oTempData("JGridID"), oCurOpenDs.Tables(0), oCurAccDs.Tables(0), True, iDALPara)
                ' For example, JSaleAmt 50 and cost 35 store 15.
                If sGPAmtColName <> "" Then oTempData(sGPAmtColName) = oTempData("JSaleAmt") - oTempData(sCostAmtColName)
            ElseIf iBillType = 1103 _
                OrElse iBillType = 1107 Then
                ' The month and stock/goods filters are built the same way as in the other
                ' branches.
                sCmdText = "JBillDate >= '" + oSysRowColumn.PFirstDateInMonth(oTempData("JBillDate").Year, oTempData("JBillDate").Month, "") _
         + "' and JBillDate <= '" + oSysRowColumn.PLastDateInMonth(oTempData("JBillDate").Year, oTempData("JBillDate").Month, 1, "") _
         + "' and JStockID = " + oTempData("JStockID").ToString + " and JGoodsID = " + oTempData("JGoodsID").ToString
                '过滤出月份之前的月初和月发生数据，已经是按照期次排序的了
                oCurOpenDs = oSysRowColumn.PSelectDsByOrderCon(oCurIODs, sCmdText, "JQueueID")

                '过滤出可能是同一月份的月发生数据，已经经过按照期次排序的了
                sCmdText = "JYear = " + oTempData("JBillDate").Year.ToString + " and JMonth = " + oTempData("JBillDate").Month.ToString + " and JStockID = " + oTempData("JStockID").ToString + " and JGoodsID = " + oTempData("JGoodsID").ToString
                oCurAccDs = oSysRowColumn.PSelectDsByOrderCon(oSelectData, sCmdText, "JQueueID")
                ' For these types the result goes into JCurrentInAmt, computed by
                ' PSingleBillGoodsCost from the row itself. Neither the sCostAmtColName column nor
                ' the profit column is touched.
                oTempData("JCurrentInAmt") = PSingleBillGoodsCost(oTempData, True, iDALPara)
            ElseIf iBillType = 1201 _
                OrElse iBillType = 1206 Then
                ' This builds the same month and stock/goods filters as the other branches.
                sCmdText = "JBillDate >= '" + oSysRowColumn.PFirstDateInMonth(oTempData("JBillDate").Year, oTempData("JBillDate").Month, "") _
                 + "' and JBillDate <= '" + oSysRowColumn.PLastDateInMonth(oTempData("JBillDate").Year, oTempData("JBillDate").Month, 1, "") _
                 + "' and JStockID = " + oTempData("JStockID").ToString + " and JGoodsID = " + oTempData("JGoodsID").ToString
                '过滤出月份之前的月初和月发生数据，已经是按照期次排序的了
                oCurOpenDs = oSysRowColumn.PSelectDsByOrderCon(oCurIODs, sCmdText, "JQueueID")

                '过滤出可能是同一月份的月发生数据，已经经过按照期次排序的了
                sCmdText = "JYear = " + oTempData("JBillDate").Year.ToString + " and JMonth = " + oTempData("JBillDate").Month.ToString + " and JStockID = " + oTempData("JStockID").ToString + " and JGoodsID = " + oTempData("JGoodsID").ToString
                oCurAccDs = oSysRowColumn.PSelectDsByOrderCon(oSelectData, sCmdText, "JQueueID")

                '2008-05-20
                If bIsSerialNoUse = True Then
                    ' Rows whose JPurchSaleMethod equals 5002 are skipped, so their cost and
                    ' profit columns keep whatever values they already held.
                    If oTempData("JPurchSaleMethod") <> 5002 Then
                        oTempData(sCostAmtColName) = PCurSaleBillGoodsCost(oTempData("JBillType"), oTempData("JID"), oTempData("JGridID"), oCurOpenDs.Tables(0), oCurAccDs.Tables(0), True, iDALPara)
                        If sGPAmtColName <> "" Then oTempData(sGPAmtColName) = oTempData("JSaleAmt") - oTempData(sCostAmtColName)
                    End If
                Else
                    ' Without a JPurchSaleMethod column, every 1201/1206 row gets its cost, and
                    ' its profit is computed from JSaleAmt.
                    oTempData(sCostAmtColName) = PCurSaleBillGoodsCost(oTempData("JBillType"), oTempData("JID"), oTempData("JGridID"), oCurOpenDs.Tables(0), oCurAccDs.Tables(0), True, iDALPara)
                    If sGPAmtColName <> "" Then oTempData(sGPAmtColName) = oTempData("JSaleAmt") - oTempData(sCostAmtColName)
                End If
            End If
        Next
    End Sub

#End Region
End Class
