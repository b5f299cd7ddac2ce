' Calculates supplier rebate settlement rows from a supplier's contract and its rebate settings,
' and fills a distribution bill's grid rows from inventory over/short data with prices and
' amounts. PCalculateReturnBySale loads the contract, its plain rebate settings and its tiered
' settings. For each setting it calls PReturnAddRow, which builds one result row. That method
' relies on PIsTheReturnTime to decide whether a quarterly or yearly rebate is due, and on
' PGetPurchAmt and PGetSaleAmt for amounts net of what was already settled. Both public methods
' need PBuildString to succeed before they open objConnection, and they close it in Finally.
Imports SystemShare
Partial Public Class QueryData
    Inherits TransBasic
    Implements IQueryData


    Dim oMnemonicCode As New SystemShare.MnemonicCode

   
#Region "按销售计算返利"
    ''' <summary>
    ''' Returns the rebate rows in a DataSet shaped like VSettleConReturnGrid, compressed unless
    ''' bCompress is False. iRetID becomes -25245 when the supplier has no contract, and -25246 when
    ''' no contract begins on or before dClrDate. The result is Nothing when PBuildString fails or
    ''' any step throws. Each setting can give two rows: a plain one, and a tier row flagged
    ''' JBenchReturn = 1.
    ''' </summary>
    Public Function PCalculateReturnBySale(ByVal iSupClientID As Integer, ByVal iBillType As Integer, ByVal dInSelectAmt As Decimal, ByVal sOldIOBillID As String, _
                                            ByVal dClrDate As Date, ByVal dEndDate As Date, ByRef iRetID As Integer, ByVal iDALPara() As Integer, Optional ByVal bCompress As Boolean = True) As DataSet Implements SystemShare.IQueryData.PCalculateReturnBySale
        Dim dSupDS As DataSet
        Dim dRetDS As DataSet '结算单主
        Dim dReturnSetDS As DataSet '返利设置单主
        Dim drSet As DataRow
        Dim drs() As DataRow
        Dim drMain1 As DataRow
        Dim drReturn As DataRow
        Dim drs1() As DataRow
        If PBuildString(iDALPara) < 0 Then GoTo EndPoint

        Try

            objConnection.Open()
            dSupDS = PSelectDSWithNOTrans("TContractBill", " Where JSupClientID =" & iSupClientID)

            If Not SystemLogic.PDSHasRows(dSupDS) Then
                iRetID = -25245
                Exit Try
            End If
            ' Only the first contract that has begun by the clear date is used. drs(0) serves as
            ' the contract row for every later query.
            drs = dSupDS.Tables(0).Select("JBeginDate <= '" & dClrDate & "'")
            If drs.Length = 0 Then
                iRetID = -25246
                Exit Try
            End If
            ' JID = -1 matches no rows, so this only brings back an empty table with the result
            ' schema, which later rows are inserted into.
            dRetDS = PSelectDSWithNOTrans("VSettleConReturnGrid", " Where JID =-1")
            dReturnSetDS = PSelectDSWithNOTrans("TReturnContractGrid", " Where JBillID =" & drs(0)("JID"))
            Dim dReturnBenchSetDS As DataSet = PSelectDSWithNOTrans("TReturnContractBenchGrid", " Where JBillID =" & drs(0)("JID"))
            ' With no rebate settings the loop is skipped and the empty result set is returned,
            ' not Nothing.
            If Not SystemLogic.PDSHasRows(dReturnSetDS) Then Exit Try
            For Each drSet In dReturnSetDS.Tables(0).Rows
                drMain1 = Nothing
                ' Adds the plain (non-tier) row first. It is Nothing when a quarterly or yearly
                ' rebate is not yet due or its calculation failed, and in that case the tier row
                ' for this setting is skipped too.
                drReturn = PReturnAddRow(dRetDS, drSet, drs(0), dInSelectAmt, dClrDate, dEndDate, False)
                If drReturn Is Nothing Then Continue For
                ' Tier rows are matched to the setting only by time type. A setting with no tier
                ' rows of its type gets just its plain row.
                drs1 = dReturnBenchSetDS.Tables(0).Select("JReturnTimeType = " & drSet("JReturnTimeType"))
                If drs1.Length > 0 Then
                    ' The tier table has no method type or validity dates of its own. These
                    ' columns are added once, so the chosen tier row can carry the setting's
                    ' values into PReturnAddRow, which reads JReturnMethodType, JBeginDate and
                    ' JEndDate from the row it is given.
                    If Not dReturnBenchSetDS.Tables(0).Columns.Contains("JReturnMethodType") Then dReturnBenchSetDS.Tables(0).Columns.Add("JReturnMethodType", Type.GetType("System.Int32"))
                    If Not dReturnBenchSetDS.Tables(0).Columns.Contains("JBeginDate") Then dReturnBenchSetDS.Tables(0).Columns.Add("JBeginDate", Type.GetType("System.DateTime"))
                    If Not dReturnBenchSetDS.Tables(0).Columns.Contains("JEndDate") Then dReturnBenchSetDS.Tables(0).Columns.Add("JEndDate", Type.GetType("System.DateTime"))
                Else
                    Continue For
                End If
                Dim dTotlePurchAmt As Decimal
                Dim dTotleSaleAmt As Decimal
                Select Case Convert.ToInt32(drReturn("JReturnTimeType"))
                    Case RebateTimeType.Month
                        dTotlePurchAmt = dInSelectAmt
                        dTotleSaleAmt = drReturn("JSaleAmt")
                    Case RebateTimeType.Quarter, RebateTimeType.Year
                        dTotlePurchAmt = drReturn("JPurchAmt")
                        dTotleSaleAmt = drReturn("JSaleAmt")
                End Select
                ' The maximum is taken over all tier rows, whatever their time type. It is
                ' compared with the purchase amount of the plain row just added, which for a
                ' monthly rebate is dInSelectAmt.
                Dim dMaxEndAmt As Decimal = dReturnBenchSetDS.Tables(0).Compute("max(JEndAmt)", "")
                If dMaxEndAmt > drReturn("JPurchAmt") Then
                    ' Picks the tier whose range holds the purchase amount. Example: with tiers
                    ' 0–5000 and 5000–20000 and a purchase amount of 8000, the maximum 20000
                    ' exceeds 8000 and the second tier is chosen.
                    Dim drs2() As DataRow = dReturnBenchSetDS.Tables(0).Select("JBeginAmt <= " & drReturn("JPurchAmt") & " and JEndAmt >= " & drReturn("JPurchAmt") & " and JReturnTimeType = " & drReturn("JReturnTimeType"))
                    If drs2.Length > 0 Then
                        drMain1 = drs2(0)
                    End If
                Else
                    drMain1 = dReturnBenchSetDS.Tables(0).Select("max(JEndAmt)")(0)
                End If
                ' If no tier range holds the amount, drMain1 is still Nothing and this assignment
                ' throws. Control then goes to the Catch, so the whole result becomes Nothing.
                drMain1("JReturnMethodType") = drSet("JReturnMethodType")
                drMain1("JBeginDate") = drSet("JBeginDate")
                drMain1("JEndDate") = drSet("JEndDate")
                ' The tier row is passed as the settings row, so the percentages used are the
                ' tier's JReturnPurchPer and JReturnSalePer, while the method type and dates come
                ' from the setting.
                PReturnAddRow(dRetDS, drMain1, drs(0), dInSelectAmt, dClrDate, dEndDate, True)
            Next
        Catch ex As Exception
            dRetDS = Nothing
        Finally
            objConnection.Close()
        End Try
EndPoint:
        ' Reached also through the GoTo when PBuildString fails, in which case dRetDS is still
        ' Nothing.
        If bCompress Then
            Return PCompressDataSet(dRetDS)
        Else
            Return dRetDS
        End If

    End Function

    ''' <summary>
    ''' Inserts one result row into oRetDS and fills it from oRow. oRow is either a rebate setting
    ''' row or a tier row carrying the setting's method type and dates. Returns the new row, or
    ''' Nothing when a quarterly or yearly rebate is not due or an exception occurs. Time types
    ''' other than month, quarter and year insert nothing and also return Nothing.
    ''' </summary>
    Private Function PReturnAddRow(ByRef oRetDS As DataSet, ByVal oRow As DataRow, ByVal oContractRow As DataRow, ByVal dInSelectAmt As Decimal, _
                                    ByVal dClrDate As DateTime, ByVal dEndDate As DateTime, ByVal bIsBench As Boolean) As DataRow
        Dim drReturn As DataRow = Nothing
        Try
            ' Each time type fills the same columns. They differ only in the name text and in
            ' where the purchase amount comes from.
            Select Case Convert.ToInt32(oRow("JReturnTimeType"))
                Case RebateTimeType.Month
                    drReturn = oSystemLogic.PInsertRows(oRetDS)
                    drReturn("JReturnMethodType") = oRow("JReturnMethodType")
                    If bIsBench Then
                        drReturn("JReturnMethodName") = "月台阶返"
                    Else
                        drReturn("JReturnMethodName") = "月返"
                    End If
                    drReturn("JReturnTimeType") = oRow("JReturnTimeType")

                    ' Monthly rebates take the caller's amount as the purchase total instead of
                    ' querying stock bills.
                    drReturn("JPurchAmt") = dInSelectAmt    '这个为获得的累计
                    drReturn("JPurchPer") = oRow("JReturnPurchPer")
                    drReturn("JSaleAmt") = PGetSaleAmt(oContractRow, oRow, dClrDate, dEndDate)
                    drReturn("JSalePer") = oRow("JReturnSalePer")
                    If bIsBench Then
                        drReturn("JBenchReturn") = 1
                    Else
                        drReturn("JBenchReturn") = 0
                    End If
                    Select Case Convert.ToInt32(oRow("JReturnMethodType"))
                        Case ReturnMethodType.Purch
                            ' Example: purchases of 10000 at a JReturnPurchPer of 2 give a rebate
                            ' of 10000 * 2 / 100 = 200.
                            drReturn("JReturnAmt") = dInSelectAmt * oRow("JReturnPurchPer") / 100
                            drReturn("JReturnTimeName") = "进货额*百分点"
                        Case ReturnMethodType.Sale
                            ' The sales part is only computed when the net sales amount is
                            ' nonzero.
                            If drReturn("JSaleAmt") <> 0 Then
                                drReturn("JReturnAmt") = drReturn("JSaleAmt") * oRow("JReturnSalePer") / 100
                            End If
                            drReturn("JReturnTimeName") = "销售额*百分点"
                        Case ReturnMethodType.Both
                            ' The purchase part is assigned first and the sales part is added to
                            ' it. Only the sales part is guarded by the zero check.
                            drReturn("JReturnAmt") = dInSelectAmt * oRow("JReturnPurchPer") / 100
                            If drReturn("JSaleAmt") <> 0 Then
                                drReturn("JReturnAmt") += drReturn("JSaleAmt") * oRow("JReturnSalePer") / 100
                            End If
                            drReturn("JReturnTimeName") = "进货额*百分点 + 销售额*百分点"
                    End Select

                Case RebateTimeType.Quarter
                    ' A quarterly rebate is only produced once a full quarter has passed since the
                    ' last settlement. The GoTo skips the insert, so Nothing is returned.
                    If Not PIsTheReturnTime(oContractRow, oRow, dClrDate) Then GoTo EndPoint
                    drReturn = oSystemLogic.PInsertRows(oRetDS)
                    drReturn("JReturnMethodType") = oRow("JReturnMethodType")
                    drReturn("JReturnTimeType") = oRow("JReturnTimeType")
                    If bIsBench Then
                        drReturn("JReturnMethodName") = "季台阶返"
                    Else
                        drReturn("JReturnMethodName") = "季返"
                    End If
                    ' The purchase amount is the supplier's receipts within the setting's date
                    ' range, minus the purchase amounts already settled under the same method
                    ' type.
                    drReturn("JPurchAmt") = PGetPurchAmt(oContractRow, oRow, dClrDate, dEndDate)
                    drReturn("JPurchPer") = oRow("JReturnPurchPer")
                    drReturn("JSaleAmt") = PGetSaleAmt(oContractRow, oRow, dClrDate, dEndDate)
                    drReturn("JSalePer") = oRow("JReturnSalePer")
                    If bIsBench Then
                        drReturn("JBenchReturn") = 1
                    Else
                        drReturn("JBenchReturn") = 0
                    End If
                    Select Case Convert.ToInt32(oRow("JReturnMethodType"))
                        Case ReturnMethodType.Purch
                            ' A net purchase amount of zero or less, for example when more has
                            ' been settled than received, yields no purchase part.
                            If drReturn("JPurchAmt") > 0 Then
                                drReturn("JReturnAmt") = drReturn("JPurchAmt") * oRow("JReturnPurchPer") / 100
                            End If
                            drReturn("JReturnTimeName") = "进货额*百分点"
                        Case ReturnMethodType.Sale
                            If drReturn("JSaleAmt") <> 0 Then
                                drReturn("JReturnAmt") = drReturn("JSaleAmt") * oRow("JReturnSalePer") / 100
                            End If
                            drReturn("JReturnTimeName") = "销售额*百分点"
                        Case ReturnMethodType.Both
                            If drReturn("JPurchAmt") > 0 Then
                                drReturn("JReturnAmt") = drReturn("JPurchAmt") * oRow("JReturnPurchPer") / 100
                            End If
                            If drReturn("JSaleAmt") <> 0 Then
                                drReturn("JReturnAmt") += drReturn("JSaleAmt") * oRow("JReturnSalePer") / 100
                            End If
                            drReturn("JReturnTimeName") = "进货额*百分点 + 销售额*百分点"
                    End Select

                Case RebateTimeType.Year
                    ' Same due-date check as the quarterly case, with a one-year interval.
                    If Not PIsTheReturnTime(oContractRow, oRow, dClrDate) Then GoTo EndPoint
                    drReturn = oSystemLogic.PInsertRows(oRetDS)
                    drReturn("JReturnTimeType") = oRow("JReturnTimeType")
                    drReturn("JReturnMethodType") = oRow("JReturnMethodType")
                    If bIsBench Then
                        drReturn("JReturnMethodName") = "年台阶返"
                    Else
                        drReturn("JReturnMethodName") = "年返"
                    End If
                    drReturn("JPurchAmt") = PGetPurchAmt(oContractRow, oRow, dClrDate, dEndDate)
                    drReturn("JPurchPer") = oRow("JReturnPurchPer")
                    drReturn("JSaleAmt") = PGetSaleAmt(oContractRow, oRow, dClrDate, dEndDate)
                    drReturn("JSalePer") = oRow("JReturnSalePer")
                    If bIsBench Then
                        drReturn("JBenchReturn") = 1
                    Else
                        drReturn("JBenchReturn") = 0
                    End If
                    Select Case Convert.ToInt32(oRow("JReturnMethodType"))
                        Case ReturnMethodType.Purch
                            If drReturn("JPurchAmt") > 0 Then
                                drReturn("JReturnAmt") = drReturn("JPurchAmt") * oRow("JReturnPurchPer") / 100
                            End If
                            drReturn("JReturnTimeName") = "进货额*百分点"
                        Case ReturnMethodType.Sale
                            If drReturn("JSaleAmt") <> 0 Then
                                drReturn("JReturnAmt") = drReturn("JSaleAmt") * oRow("JReturnSalePer") / 100
                            End If
                            drReturn("JReturnTimeName") = "销售额*百分点"
                        Case ReturnMethodType.Both
                            If drReturn("JPurchAmt") > 0 Then
                                drReturn("JReturnAmt") = drReturn("JPurchAmt") * oRow("JReturnPurchPer") / 100
                            End If
                            If drReturn("JSaleAmt") <> 0 Then
                                drReturn("JReturnAmt") += drReturn("JSaleAmt") * oRow("JReturnSalePer") / 100
                            End If
                            drReturn("JReturnTimeName") = "进货额*百分点 + 销售额*百分点"
                    End Select
            End Select
        Catch ex As Exception
            drReturn = Nothing
        End Try
EndPoint:
        Return drReturn
    End Function

    ''' <summary>
    ''' Decides whether a quarterly or yearly rebate is due. The clear date is first moved forward
    ''' by the contract's JPayPeriod days. The reference date is the latest settlement bill date for
    ''' this supplier and method type, or the setting's JBeginDate when there is none. Example: for
    ''' a quarterly rebate with a 10-day pay period, the rebate is due once the reference date plus
    ''' 3 months is no later than the clear date plus 10 days. Other time types always return True.
    ''' Any exception returns False.
    ''' </summary>
    Private Function PIsTheReturnTime(ByVal oContractRow As DataRow, ByVal oReturnRow As DataRow, ByVal dClrDate As Date) As Boolean
        Dim dDate As Date
        Try
            dClrDate = dClrDate.AddDays(oContractRow("JPayPeriod"))
            Dim odsTemp As DataSet = PSelectWithConNoTrans("select Max(JBillDate)JBillDate from TSettleBill where JID in " & _
                                            " (select JBillID from TSettleConReturnGrid where JReturnMethodType = " & oReturnRow("JReturnMethodType") & " and JBillID in (select JID from TSettleBill where JSupClientID = " & oContractRow("JSupClientID") & "))")
            If SystemLogic.PDSHasRows(odsTemp) Then
                ' MAX over no rows returns one row holding NULL, so the DBNull check is the usual
                ' no-history path.
                If Not odsTemp.Tables(0).Rows(0)(0) Is DBNull.Value Then
                    dDate = odsTemp.Tables(0).Rows(0)("JBillDate")
                Else
                    dDate = oReturnRow("JBeginDate")
                End If
            Else
                dDate = oReturnRow("JBeginDate")
            End If
            Select Case Convert.ToInt32(oReturnRow("JReturnTimeType"))
                Case RebateTimeType.Quarter
                    If dDate.AddMonths(3) > dClrDate Then Return False
                Case RebateTimeType.Year
                    If dDate.AddYears(1) > dClrDate Then Return False
            End Select
            Return True
        Catch ex As Exception
            ex.ToString()
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Sums the JBillAmt of stock bills of type 1101 for the supplier dated within the setting's
    ''' JBeginDate–JEndDate range. From that it subtracts the JPurchAmt already recorded on
    ''' settlement rebate rows with the same method type, for settlement bills in that range.
    ''' Example: 50000 received and 30000 already settled gives 20000. The result may be negative,
    ''' and it is 0 on any exception.
    ''' </summary>
    Private Function PGetPurchAmt(ByVal oContractRow As DataRow, ByVal oReturnRow As DataRow, ByVal dClrDate As Date, ByVal dEndDate As Date) As Decimal
        Dim dAmount As Decimal
        Try
            dEndDate = dEndDate.AddDays(-oContractRow("JPayPeriod"))
            Dim odsTemp As DataSet = PSelectWithConNoTrans("select sum(JBillAmt)JBillAmt from TStockIOBill " & _
                            " where jbilltype in(1101) and JSupClientID = " & oContractRow("JSupClientID") & " and JBillDate between '" & oReturnRow("JBeginDate") & "' and '" & oReturnRow("JEndDate") & "'")
            If SystemLogic.PDSHasRows(odsTemp) Then
                If Not odsTemp.Tables(0).Rows(0)(0) Is DBNull.Value Then
                    dAmount = odsTemp.Tables(0).Rows(0)(0)
                End If
            End If
            Dim odsLowBill As DataSet = PSelectWithConNoTrans("select sum(JPurchAmt)JPurchAmt from TSettleConReturnGrid " & _
                              " where JBillID in (select JID from TSettleBill where JSupClientID = " & oContractRow("JSupClientID") & " and JBillDate between '" & oReturnRow("JBeginDate") & "' and '" & oReturnRow("JEndDate") & "')" & _
                              " and JReturnMethodType = " & oReturnRow("JReturnMethodType"))
            ' A NULL sum (nothing settled yet) leaves the received total unchanged.
            If SystemLogic.PDSHasRows(odsLowBill) Then
                If Not odsLowBill.Tables(0).Rows(0)(0) Is DBNull.Value Then
                    dAmount -= odsLowBill.Tables(0).Rows(0)(0)
                End If
            End If
        Catch ex As Exception
            dAmount = 0
        End Try
        Return dAmount
    End Function

    ''' <summary>
    ''' Sums JGridAmt over POS history bills dated within the setting's range and no later than
    ''' dEndDate minus the contract's pay period, limited to bills having at least one line for this
    ''' supplier. The outer sum covers every grid line of those bills. The sales amount already
    ''' settled under the same method type and range is then subtracted. The result is 0 on any
    ''' exception.
    ''' </summary>
    Private Function PGetSaleAmt(ByVal oContractRow As DataRow, ByVal oReturnRow As DataRow, ByVal dClrDate As Date, ByVal dEndDate As Date) As Decimal
        Dim dAmount As Decimal
        Try
            ' Moving the end date back by the pay period leaves the most recent JPayPeriod days of
            ' sales out of the sum.
            dEndDate = dEndDate.AddDays(-oContractRow("JPayPeriod"))
            Dim odsTemp As DataSet = PSelectWithConNoTrans("select sum(JGridAmt) from TPosGridHist" & _
                                " where  JBillID in (select jid from TPosBillHist where JBillDate Between '" & oReturnRow("JBeginDate") & "' and '" & oReturnRow("JEndDate") & "' and JBillDate <= '" & dEndDate & "'" & _
                                " and  jid in (select JBillID from TPosGridHist where JSupClientID = " & oContractRow("JSupClientID") & "))")
            If SystemLogic.PDSHasRows(odsTemp) Then
                If Not odsTemp.Tables(0).Rows(0)(0) Is DBNull.Value Then
                    dAmount += odsTemp.Tables(0).Rows(0)(0)
                End If
            End If
            Dim odsLowBill As DataSet = PSelectWithConNoTrans("select sum(JSaleAmt)JSaleAmt from TSettleConReturnGrid " & _
                             " where JBillID in (select JID from TSettleBill where JSupClientID = " & oContractRow("JSupClientID") & " and JBillDate between '" & oReturnRow("JBeginDate") & "' and '" & oReturnRow("JEndDate") & "')" & _
                             " And JReturnMethodType = " & oReturnRow("JReturnMethodType"))

            If SystemLogic.PDSHasRows(odsLowBill) Then
                If Not odsLowBill.Tables(0).Rows(0)(0) Is DBNull.Value Then
                    dAmount -= odsLowBill.Tables(0).Rows(0)(0)
                End If
            End If
        Catch ex As Exception
            dAmount = 0
        End Try
        Return dAmount
    End Function
#End Region

#Region "计算配货单价"
    ''' <summary>
    ''' Rebuilds oGridDS from scratch, with one grid row per inventory row, numbered from 1 in
    ''' inventory order. Quantities come from JOverOrShortQty, and prices come from
    ''' PGetInOutPriceByBill using the first bill row. Exceptions are swallowed, so rows built
    ''' before a failure stay in oGridDS.
    ''' </summary>
    Public Sub PGetInventBillPrice(ByRef oBillDS As DataSet, ByVal oInventDS As DataSet, ByRef oGridDS As DataSet, ByVal iUseID As Integer, ByVal iDALPara() As Integer) Implements IQueryData.PGetInventBillPrice '根据理论值算出单价等信息
        Dim iOrderID As Integer = 1
        Dim iBillType As Integer
        Dim iRetValue As Integer
        Dim drBill As DataRow
        Dim drInvent As DataRow
        iRetValue = PBuildString(iDALPara)
        If iRetValue < 0 Then Exit Sub
        Try
            objConnection.Open()
            oGridDS.Tables(0).Clear()
            ' The bill type is read only from the first bill row, and it decides the sign of every
            ' grid quantity.
            iBillType = oBillDS.Tables(0).Rows(0)("JBillType")
            For Each drInvent In oInventDS.Tables(0).Rows
                drBill = oSystemLogic.PInsertRows(oGridDS)
                oSystemLogic.PClearRows(drBill, iBillType) '清零
                oSystemLogic.PGoodsRowToRowBarCode(drBill, drInvent, 1, 0)
                drBill("JUseID") = iUseID
                ' Type 1204 negates the over/short quantity and 1104 keeps it. For other types
                ' JGridQty keeps whatever PClearRows set.
                If iBillType = 1204 Then
                    drBill("JGridQty") = -drInvent("JOverOrShortQty")
                ElseIf iBillType = 1104 Then
                    drBill("JGridQty") = drInvent("JOverOrShortQty")
                End If
                drBill("JGridOrderID") = iOrderID
                PGetInOutPriceByBill(oBillDS.Tables(0).Rows(0), drBill, drBill("JGoodsID"), False, 0, False)
                ' Amounts are computed after the price lookup fills JGridPrice and
                ' JPointSalePrice, and are rounded to two decimals through Format. Example: 3
                ' units at 2.455 give "7.37".
                drBill("JGridAmt") = Format(drBill("JGridQty") * drBill("JGridPrice"), "0.00")
                drBill("JPointSaleAmt") = Format(drBill("JGridQty") * drBill("JPointSalePrice"), "0.00") '积分卡折扣金额

                ' Int of iVerID / 10 tests the tens digit group. For example, iVerID 53 gives 5,
                ' so that version family also copies the quality period and the production date
                ' chosen by batch code.
                If Int(SystemPara.iVerID / 10) = 5 Then
                    drBill("JQualityPeriod") = drInvent("JQualityPeriod")
                    oSystemLogic.PProductiveDatenValueByBatchCode(drBill, drInvent) '根据当前的批号编号选择生产日期
                End If
                iOrderID = iOrderID + 1
            Next
        Catch ex As Exception

        Finally
            objConnection.Close()
        End Try
    End Sub

#End Region

End Class
