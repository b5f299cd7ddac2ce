' Fills price, cost and multi-unit fields on bill grid rows by building SQL text from row values
' and running it through PSelectWithTrans. The selector routines PSetPriceBy1106 and
' PGetSalePriceByClientPriceType pick a price source from an integer code. They then either read
' sale history through PGetSupClientLastPrice or pass a goods price row to PGetInOutPriceByTax.
' That helper chooses tax-inclusive or plain columns from the bill's JGridType and the shared
' iCludingTaxID setting. Lookups return the first row of the first table or Nothing, and callers
' then skip the assignment or fall back to a second price type.
Imports SystemShare
Partial Public Class TransBasic
    Inherits MarshalByRefObject
    Implements ITransBasic

    '客户促销价
    Private Function PClientPromoSalePrice(ByVal oBillRow As DataRow, ByRef oGridRow As DataRow, ByVal iGoodsID As Integer) As Boolean
        ' Applies only to bill type 1201 and returns True only when a promotion price was written
        ' into oGridRow. Only the single cheapest matching row (ordered by JPromoSalePrice) is
        ' examined, so if it fails the day check the result is False and no other promotion is
        ' tried.
        Dim bRet As Boolean = False
        Dim dNow As DateTime
        ' Stays 0, so only promotion rows with JMultiUnitID 0 can match.
        Dim iMultiUnitID As Integer = 0
        Dim oPromoRow As DataRow
        Dim oPromoSet As DataSet
        Dim sWhere, sTime, sPeriodDay As String
        Dim iBillType As Integer = Convert.ToInt32(oBillRow("JBillType"))
        If iBillType = 1201 Then
            dNow = Now
            sTime = dNow.ToString("HH:mm:ss")
            ' JDeptID 0 rows match every department. Periodic rows (JIsPeriod 1) compare
            ' zero-padded HH:mm:ss strings, so at 14:30:00 a 09:00:00–18:00:00 promotion matches.
            ' Other rows compare against dNow's default string form. Both bounds are strict.
            sWhere = " where JGoodsID = " & iGoodsID & " and JMultiUnitID = " & iMultiUnitID & " and (JDeptID= " & Convert.ToInt32(oBillRow("JDeptID")) & "  or JDeptID=0 )and JSupClientID =" & Convert.ToInt32(oBillRow("JSupClientID")) & _
                " and ((JIsPeriod = 1 and JBeginTimeDisp < '" & sTime & "' and JEndTimeDisp > '" & sTime & "') or (JIsPeriod = 0 and JBeginTimeDisp < '" & dNow & "' and JEndTimeDisp > '" & dNow & "'))"
            oPromoSet = PSelectWithTrans("select top 1 * from VClientPromoSaleBrow " & sWhere & "  order by JPromoSalePrice")
            If oPromoSet.Tables(0).Rows.Count > 0 Then
                sPeriodDay = CStr(oPromoSet.Tables(0).Rows(0)("JPeriodDay"))
                ' A leading W or M restricts the promotion to listed days, and today's token from
                ' SystemLogic.PGetTodayStr for that letter must appear in the string. Any other
                ' leading character applies on every day.
                Select Case sPeriodDay.Chars(0)
                    Case "W"c
                        If sPeriodDay.IndexOf(SystemLogic.PGetTodayStr("W")) < 0 Then Return bRet
                    Case "M"c
                        If sPeriodDay.IndexOf(SystemLogic.PGetTodayStr("M")) < 0 Then Return bRet
                End Select
                oPromoRow = oPromoSet.Tables(0).Rows(0)
                ' Each branch marks the row with JIsPresent 3 and JDiscRate 1. The branches differ
                ' only in which promotion column feeds the two price fields and whether tax is
                ' removed.
                If oBillRow("JGridType") = 3002 Then
                    oGridRow("JGridPrice") = Format(oPromoRow("JPromoSaleTaxPrice"), "##,##0.00")
                    oGridRow("JTaxGridPrice") = oPromoRow("JPromoSaleTaxPrice")
                    oGridRow("JIsPresent") = 3
                    oGridRow("JDiscRate") = 1
                ElseIf oBillRow("JGridType") = eGridType.CheckGrid Then
                    ' Strips tax from the tax-inclusive promotion price, for example 11.30 with
                    ' JTaxRate 0.13 gives 10.00, while JTaxGridPrice keeps the gross 11.30.
                    oGridRow("JGridPrice") = Format(oPromoRow("JPromoSaleTaxPrice") / (1 + oGridRow("JTaxRate")), "##,##0.00")
                    oGridRow("JTaxGridPrice") = oPromoRow("JPromoSaleTaxPrice")
                    oGridRow("JIsPresent") = 3
                    oGridRow("JDiscRate") = 1
                Else
                    oGridRow("JGridPrice") = oPromoRow("JPromoSalePrice")
                    oGridRow("JTaxGridPrice") = oPromoRow("JPromoSalePrice")
                    oGridRow("JIsPresent") = 3
                    oGridRow("JDiscRate") = 1
                End If
                bRet = True
            End If
        End If
        Return bRet
    End Function

    '获取商品的成本价 结存记录法
    Public Function PGetGoodsCostPrice(ByVal iMyDeptID As Integer, ByVal iMyStockID As Integer, ByVal iMyGoodsID As Integer, ByVal bTrans As Boolean) As DataSet Implements ITransBasic.PGetGoodsCostPrice
        ' The batch fills tmp<client machine code>CostPrice, the calling client's own, selects it and drops it. All three
        ' statements must run together, or the table stays behind.
        Dim oRetSet As DataSet = PSelectWithTrans(" exec CCostPriceForAvg  @sMachineCode='" & iClientMachineID & "',@sDeptID =" & iMyDeptID & ",@sGoodsID =" & iMyGoodsID & _
       "    select * from tmp" & iClientMachineID & "CostPrice     drop table tmp" & iClientMachineID & "CostPrice", bTrans)
        ' The first result table is renamed so callers can find it as VCurCostPrice.
        oRetSet.Tables(0).TableName = "VCurCostPrice"
        Return oRetSet
    End Function

    '成本调价单获取出库数量
    Private Sub PGetCostAdjBillOutQty(ByRef myGridRow As DataRow, ByVal iDeptID As Integer, ByVal bTrans As Boolean)
        ' When iCostMethodID is 0, the adjustment amount covers the period's outgoing and on-hand
        ' quantity, less this month's move-ins. Otherwise only the grid quantity is repriced.
        Dim dCurMoveInQty, dCurOutQty As Decimal
        Dim oRetSetStockQty, oRetSetMoveInQty As DataSet
        If iCostMethodID = 0 Then
            Dim sSQL(1) As String
            Dim aCol(1) As String
            ' Sums JCurOutQty plus JStockQty over every department sharing iDeptID's JIndieDeptID.
            ' isnull turns an empty match into 0.
            sSQL(0) = "select JCurOutQty=isnull(sum(JCurOutQty+JStockQty),0.0) from VGoodsStock left outer join TDepartment on TDepartment.JID=VGoodsStock.JDeptID" & _
            " where VGoodsStock.JGoodsID=" & Convert.ToInt32(myGridRow.Item("JGoodsID")) & " and TDepartment.JIndieDeptID " & " in (select top 1 JIndieDeptID from TDepartment where JID=" & iDeptID & ") "
            aCol(0) = "CurOutQty"
            oRetSetStockQty = PSelectWithTrans(sSQL(0), bTrans)
            ' If no row comes back, dCurOutQty keeps its Decimal default of 0.
            If oRetSetStockQty.Tables(0).Rows.Count > 0 Then dCurOutQty = CType(oRetSetStockQty.Tables(0).Rows(0)("JCurOutQty"), Decimal)

            ' Move-ins are grid quantities on bill types 1205 and 1103 dated in iCurrYear and
            ' iCurrMonth, for the same goods and department group.
            sSQL(1) = "select JCurMoveInQty=isnull(sum(TStockIOGrid.JGridQty),0.0) from TStockIOBill left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID left outer join TDepartment on TDepartment.JID=TStockIOBill.JDeptID" & _
            " where year(TStockIOBill.JBillDate)=" & iCurrYear & " and month(TStockIOBill.JBillDate)=" & iCurrMonth & _
             " and TStockIOBill.JBillType in (1205,1103) and TStockIOGrid.JGoodsID=" & Convert.ToInt32(myGridRow.Item("JGoodsID")) & " and TDepartment.JIndieDeptID " & " in (select top 1 JIndieDeptID from TDepartment where JID=" & iDeptID & ") "
            oRetSetMoveInQty = PSelectWithTrans(sSQL(1), bTrans)
            If oRetSetMoveInQty.Tables(0).Rows.Count > 0 Then dCurMoveInQty = CType(oRetSetMoveInQty.Tables(0).Rows(0)("JCurMoveInQty"), Decimal)
            ' JStockOutQty is dCurOutQty minus the row's own quantity minus move-ins, so a row's
            ' quantity is not counted twice when added back below.
            myGridRow("JStockOutQty") = dCurOutQty - myGridRow("JGridQty")
            myGridRow("JStockOutQty") = myGridRow("JStockOutQty") - dCurMoveInQty
            ' The base quantity is JGridQty plus JStockOutQty, which equals dCurOutQty minus
            ' dCurMoveInQty. For example, 100 out, 20 moved in and 30 on the row give JStockOutQty
            ' 50. A price rise from 8 to 10 then gives 80 × 2 = 160.
            myGridRow("JGridAmt") = Math.Round((myGridRow("JGridQty") + myGridRow("JStockOutQty")) * (myGridRow("JGridPrice") - myGridRow("JOldPrice")), iAmtBit)
        Else
            ' Without the stock lookup, only the row quantity is repriced, for example 30 × (10 −
            ' 8) = 60.
            myGridRow("JGridAmt") = Math.Round(myGridRow("JGridQty") * (myGridRow("JGridPrice") - myGridRow("JOldPrice")), iAmtBit)
        End If
    End Sub

    '获取分类商品最后一次价格
    Private Function PGetSupClientLastPrice(ByVal iMySupCliID As Integer, ByVal iMyGoodsID As Integer, ByVal iMyMultiID As Integer, ByVal iDeptID As Integer, ByVal bInner As Boolean, ByVal bTrans As Boolean) As DataRow
        ' Returns the most recent history row by JBillDate, with JLastPrice equal to grid price
        ' times discount rate, for example 10.00 × 0.9 = 9.00. bInner matches bill types 1106 and
        ' 1206 by JSecondDeptID; otherwise bill types 1101 and 1201 are matched by JSupClientID.
        Dim oSup_LastPriceRecSet As DataSet
        Dim oRetRow As DataRow = Nothing
        Dim sSQL As String
        '取消出库的历史售价(要不会管制价无效)
        If bInner Then
            ' This branch has no top 1, so every matching row is returned, but only row 0, the
            ' newest by JBillDate, is used.
            sSQL = "select TStockIOBill.JID,TStockIOBill.JSecondDeptID,TStockIOGrid.JGoodsID,TStockIOGrid.JMultiunitID, JLastPrice=TStockIOGrid.JGridPrice*TStockIOGrid.JDiscRate from TStockIOBill " & _
             " left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID where TStockIOBill.JBillType in(1106,1206) and JDeptID =" & iDeptID.ToString & " and JSecondDeptID=" & iMySupCliID.ToString & " and JGoodsID=" & iMyGoodsID & " and JMultiUnitID =" & iMyMultiID.ToString & " order by JBillDate desc"
        Else
            sSQL = "select top 1 TStockIOBill.JID,TStockIOBill.JSupClientID,TStockIOGrid.JGoodsID,TStockIOGrid.JMultiunitID, JLastPrice=TStockIOGrid.JGridPrice*TStockIOGrid.JDiscRate from TStockIOBill " & _
         " left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID where TStockIOBill.JBillType in(1101,1201) and JDeptID=" & iDeptID & "  and JGoodsID=" & iMyGoodsID & " and JMultiUnitID =" & iMyMultiID.ToString & " and JSupClientID=" & iMySupCliID & " order by JBillDate desc"
        End If
        oSup_LastPriceRecSet = PSelectWithTrans(sSQL, bTrans)
        ' A null set or an empty table both give Nothing, which callers test before reading
        ' JLastPrice.
        If oSup_LastPriceRecSet IsNot Nothing Then
            If oSup_LastPriceRecSet.Tables(0).Rows.Count > 0 Then
                oRetRow = oSup_LastPriceRecSet.Tables(0).Rows(0)
            End If
        End If
        Return oRetRow
    End Function

    '获取分类商品最后一次的第二个价格
    Private Function PGetSupClientLastPrice2(ByVal iMySupCliID As Integer, ByVal iMyGoodsID As Integer, ByVal bInner As Boolean, ByVal bTrans As Boolean) As DataRow
        ' Reads JLastPrice from the quotation (bill type 1307) with the highest JID for this
        ' partner and goods, so recency follows JID rather than bill date. No unit filter is
        ' applied.
        Dim oSup_LastPriceRecSet As DataSet
        Dim oRetRow As DataRow = Nothing
        Dim sSQL As String
        If bInner Then
            ' The inner subquery finds the partner's highest JID, and the outer query then keeps
            ' only that bill's lines for the goods.
            sSQL = "select JLastPrice from (select TQuotationBill.JID,TQuotationBill.JSecondDeptID,TQuotationGrid.JGoodsID, JLastPrice=TQuotationGrid.JGridPrice from TQuotationBill " & _
            " left outer join TQuotationGrid on TQuotationGrid.JBillID=TQuotationBill.JID where TQuotationBill.JBillType in(1307)) as TPriceRecord where JGoodsID=" & iMyGoodsID & _
            " and JID=(select max(JID)  from (select TQuotationBill.JID,TQuotationBill.JSecondDeptID,TQuotationGrid.JGoodsID, JLastPrice=TQuotationGrid.JGridPrice from TQuotationBill " & _
            " left outer join TQuotationGrid on TQuotationGrid.JBillID=TQuotationBill.JID where TQuotationBill.JBillType in(1307)) as TMaxPriceRecord where JSecondDeptID=" & iMySupCliID & " and JGoodsID= " & iMyGoodsID & ")"
        Else
            sSQL = "select JLastPrice from (select TQuotationBill.JID,TQuotationBill.JSupClientID,TQuotationGrid.JGoodsID, JLastPrice=TQuotationGrid.JGridPrice from TQuotationBill " & _
                   " left outer join TQuotationGrid on TQuotationGrid.JBillID=TQuotationBill.JID where TQuotationBill.JBillType in(1307)) as TPriceRecord where JGoodsID=" & iMyGoodsID & _
                   " and JID=(select max(JID)  from (select TQuotationBill.JID,TQuotationBill.JSupClientID,TQuotationGrid.JGoodsID, JLastPrice=TQuotationGrid.JGridPrice from TQuotationBill " & _
                " left outer join TQuotationGrid on TQuotationGrid.JBillID=TQuotationBill.JID where TQuotationBill.JBillType in(1307)) as TMaxPriceRecord where JSupClientID=" & iMySupCliID & " and JGoodsID= " & iMyGoodsID & ")"
        End If
        oSup_LastPriceRecSet = PSelectWithTrans(sSQL, bTrans)
        If oSup_LastPriceRecSet IsNot Nothing Then
            If oSup_LastPriceRecSet.Tables(0).Rows.Count > 0 Then
                oRetRow = oSup_LastPriceRecSet.Tables(0).Rows(0)
            End If
        End If
        Return oRetRow
    End Function

    ''' <summary>
    ''' sDetpID and sSecondDeptID are column names read from oBillRow, not IDs. iInterInPriceID
    ''' codes not listed below leave JGridPrice unchanged.
    ''' </summary>
    Private Sub PSetPriceBy1106(ByVal iInterInPriceID As Integer, ByVal oGridRow As DataRow, ByVal oBillRow As DataRow, ByVal iMyGoodsID As Integer, ByVal sDetpID As String, ByVal sSecondDeptID As String, ByVal bTrans As Boolean)
        Select Case iInterInPriceID
            Case 0 : oGridRow("JGridPrice") = 0
            Case 1
                ' The bill's second department is passed as the partner, with bInner True, so
                ' internal transfer history is searched.
                Dim oSup_PriceRow As DataRow = PGetSupClientLastPrice(CInt(oBillRow.Item(sSecondDeptID)), iMyGoodsID, CInt(oGridRow.Item("JMultiunitID")), CInt(oBillRow.Item(sDetpID)), True, bTrans)
                If oSup_PriceRow IsNot Nothing Then
                    oGridRow("JGridPrice") = Format(oSup_PriceRow("JLastPrice"), sPriceBit)
                End If
            ' Codes 3–7 map to PointSale, Wholesale, Sale3, Sale4 and Sale5, and codes 9 and 10
            ' map to Sale6 and Sale7. Code 2 uses the reference cost.
            Case 2, 3, 4, 5, 6, 7, 9, 10
                '价格 =  未税价/1.税率；含税价 = 未税价
                Dim oPriceRow As DataRow = PGetPriceFromTGoods(iMyGoodsID, oGridRow("JMultiUnitID"), oBillRow(sDetpID), 1, bTrans)
                If Not oPriceRow Is Nothing Then
                    Select Case iInterInPriceID
                        Case 2
                            oGridRow("JGridPrice") = Format(oPriceRow.Item("JRefCostPrice"), sPriceBit)
                        Case 3
                            PGetInOutPriceByTax(oGridRow, oBillRow, oPriceRow, "JTaxPointSalePrice", "JPointSalePrice")
                        Case 4
                            PGetInOutPriceByTax(oGridRow, oBillRow, oPriceRow, "JTaxWholesalePrice", "JWholesalePrice")
                        Case 5
                            PGetInOutPriceByTax(oGridRow, oBillRow, oPriceRow, "JTaxSale3Price", "JSale3Price")
                        Case 6
                            PGetInOutPriceByTax(oGridRow, oBillRow, oPriceRow, "JTaxSale4Price", "JSale4Price")
                        Case 7
                            PGetInOutPriceByTax(oGridRow, oBillRow, oPriceRow, "JTaxSale5Price", "JSale5Price")
                        Case 9
                            PGetInOutPriceByTax(oGridRow, oBillRow, oPriceRow, "JTaxSale6Price", "JSale6Price")
                        Case 10
                            PGetInOutPriceByTax(oGridRow, oBillRow, oPriceRow, "JTaxSale7Price", "JSale7Price")
                    End Select
                End If

            Case 8 '过去第二供应商的单价
                Dim oPriceRow As DataRow = PGetPriceFromTGoods(iMyGoodsID, oGridRow("JMultiUnitID"), oBillRow(sDetpID), 2, bTrans)
                If Not oPriceRow Is Nothing Then
                    oGridRow("JGridPrice") = Format(oPriceRow.Item("JRefCostPrice"), sPriceBit)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' A missing price row leaves the grid untouched. For grid type 3002 and CheckGrid,
    ''' iCludingTaxID 1 selects the tax column and any other value selects the plain one.
    ''' JTaxGridPrice gets the unformatted source value.
    ''' </summary>
    Private Sub PGetInOutPriceByTax(ByVal oGridRow As DataRow, ByVal oBillRow As DataRow, ByVal oRetPriceRow As DataRow, ByVal sTaxName As String, ByVal sName As String)
        If IsNothing(oRetPriceRow) Then Exit Sub
        If oBillRow.Table.Columns.Contains("JGridType") Then
            If oBillRow.Item("JGridType") = 3002 Then
                If iCludingTaxID = 1 Then
                    oGridRow("JGridPrice") = Format(oRetPriceRow.Item(sTaxName), sPriceBit)
                    oGridRow("JTaxGridPrice") = oRetPriceRow.Item(sTaxName)
                Else
                    oGridRow("JGridPrice") = Format(oRetPriceRow.Item(sName), sPriceBit)
                    oGridRow("JTaxGridPrice") = oRetPriceRow.Item(sName)
                End If
            ElseIf oBillRow.Item("JGridType") = eGridType.CheckGrid Then
                If iCludingTaxID = 1 Then
                    ' Removes tax from the chosen column, for example 11.30 / (1 + 0.13) = 10.00.
                    ' The plain column is divided the same way when iCludingTaxID is not 1.
                    oGridRow("JGridPrice") = Format(oRetPriceRow.Item(sTaxName) / (1 + oGridRow.Item("JTaxRate")), sPriceBit)
                    oGridRow("JTaxGridPrice") = oRetPriceRow.Item(sTaxName)
                Else
                    oGridRow("JGridPrice") = Format(oRetPriceRow.Item(sName) / (1 + oGridRow.Item("JTaxRate")), sPriceBit)
                    oGridRow("JTaxGridPrice") = oRetPriceRow.Item(sName)
                End If
            Else '不是含税录入方式属性
                ' In this branch and the next, only JGridPrice is set and JTaxGridPrice keeps
                ' whatever it held.
                oGridRow("JGridPrice") = Format(oRetPriceRow.Item(sName), sPriceBit)
            End If
        Else 'NET录单不知道是不是含税 一般是不含税 就赋值不含税单价
            oGridRow("JGridPrice") = Format(oRetPriceRow.Item(sName), sPriceBit)
        End If
    End Sub

    ''' <summary>
    ''' Returns the partner's preset default and default tax price for the goods and unit from
    ''' TSupClientGoodsPrice, or Nothing when none is stored.
    ''' </summary>
    Private Function PGetSupClientPreSetPrice(ByVal iMySupCliID As Integer, ByVal iMyGoodsID As Integer, ByVal iMyMultiID As Integer, ByVal bTrans As Boolean) As DataRow
        Dim oSup_LastPriceRecSet As DataSet
        Dim oRetRow As DataRow = Nothing
        Dim sSQL As String
        sSQL = "select JDefaultPrice,JDefaultTaxPrice from TSupClientGoodsPrice Where JSupClientID =" & iMySupCliID & " and JGoodsID =" & iMyGoodsID & " and JMultiUnitID =" & iMyMultiID
        oSup_LastPriceRecSet = PSelectWithTrans(sSQL, bTrans)
        If oSup_LastPriceRecSet IsNot Nothing Then
            If oSup_LastPriceRecSet.Tables(0).Rows.Count > 0 Then
                oRetRow = oSup_LastPriceRecSet.Tables(0).Rows(0)
            End If
        End If
        Return oRetRow
    End Function
    ''' <summary>
    ''' Partner ID 0, a null result or an unknown partner leaves the row untouched. The JPriceType
    ''' codes here run 1 to 7 as PointSale, WholeSale and Sale3–Sale7, which is not the same
    ''' numbering PSetPriceBy1106 uses.
    ''' </summary>
    Private Sub PGetSalePriceByClientPriceType(ByVal oBillRow As DataRow, ByRef oGridRow As DataRow, ByVal oRecRow As DataRow, ByVal bTrans As Boolean)
        If oBillRow.Item("JSupClientID") = 0 Then Exit Sub
        Dim oRet As DataSet = PSelectWithTrans("Select JPriceType,JPriceType2 from TSupClient " & " Where JID =" & Convert.ToInt32(oBillRow("JSupClientID")), bTrans)
        If oRet Is Nothing Then Exit Sub
        If oRet.Tables(0).Rows.Count <= 0 Then Exit Sub
        Select Case Convert.ToInt32(oRet.Tables(0).Rows(0).Item("JPriceType"))
            Case 0 : oGridRow("JGridPrice") = 0
            Case 1
                PGetInOutPriceByTax(oGridRow, oBillRow, oRecRow, "JTaxPointSalePrice", "JPointSalePrice")

            Case 2
                PGetInOutPriceByTax(oGridRow, oBillRow, oRecRow, "JTaxWholeSalePrice", "JWholeSalePrice")

            Case 3
                PGetInOutPriceByTax(oGridRow, oBillRow, oRecRow, "JTaxSale3Price", "JSale3Price")

            Case 4
                PGetInOutPriceByTax(oGridRow, oBillRow, oRecRow, "JTaxSale4Price", "JSale4Price")

            Case 5
                PGetInOutPriceByTax(oGridRow, oBillRow, oRecRow, "JTaxSale5Price", "JSale5Price")
            Case 6
                PGetInOutPriceByTax(oGridRow, oBillRow, oRecRow, "JTaxSale6Price", "JSale6Price")
            Case 7
                PGetInOutPriceByTax(oGridRow, oBillRow, oRecRow, "JTaxSale7Price", "JSale7Price")
            Case 8
                '过去客户的最后一次零售价
                Dim oPriceRow As DataRow = PGetSupClientLastPrice(CInt(oBillRow("JSupClientID")), CInt(oGridRow("JGoodsID")), CInt(oGridRow("JMultiunitID")), CInt(oBillRow("JDeptID")), False, bTrans)

                If oPriceRow IsNot Nothing Then
                    oGridRow("JGridPrice") = Format(oPriceRow("JLastPrice"), sPriceBit)
                Else
                    '如果第一次没到价格 设置为客户初始化的价格类型
                    Select Case Convert.ToInt32(oRet.Tables(0).Rows(0).Item("JPriceType2"))
                        ' This fallback applies only when the client has no sale history.
                        ' JPriceType2 follows the same mapping, and a JPriceType2 of 8 or any
                        ' value outside 0–7 leaves JGridPrice unchanged.
                        Case 0 : oGridRow("JGridPrice") = 0
                        Case 1
                            PGetInOutPriceByTax(oGridRow, oBillRow, oRecRow, "JTaxPointSalePrice", "JPointSalePrice")

                        Case 2
                            PGetInOutPriceByTax(oGridRow, oBillRow, oRecRow, "JTaxWholeSalePrice", "JWholeSalePrice")

                        Case 3
                            PGetInOutPriceByTax(oGridRow, oBillRow, oRecRow, "JTaxSale3Price", "JSale3Price")

                        Case 4
                            PGetInOutPriceByTax(oGridRow, oBillRow, oRecRow, "JTaxSale4Price", "JSale4Price")

                        Case 5
                            PGetInOutPriceByTax(oGridRow, oBillRow, oRecRow, "JTaxSale5Price", "JSale5Price")
                        Case 6
                            PGetInOutPriceByTax(oGridRow, oBillRow, oRecRow, "JTaxSale6Price", "JSale6Price")
                        Case 7
                            PGetInOutPriceByTax(oGridRow, oBillRow, oRecRow, "JTaxSale7Price", "JSale7Price")
                    End Select
                End If

        End Select

    End Sub
    ''' <summary>
    ''' Expresses the row's quantity across the goods' units as text in JMultiUnitText. Units are
    ''' ordered by JTransRate so PReurnMultiQty receives them smallest rate first.
    ''' </summary>
    Protected Sub PMultiUnit(ByRef oCurrRow As DataRow, Optional ByVal bUseTrans As Boolean = False) Implements ITransBasic.PMultiUnit
        Dim oMultiSet As DataSet = PSelectWithTrans("select * from VGoodsMultiUnit " & _
                                              "where JGoodsID=" & Convert.ToInt32(oCurrRow.Item("JGoodsID")) & "  order by JTransRate", bUseTrans)
        Dim sMultiText As String
        Dim dStockQty As Decimal
        ' JGridQty takes precedence over JStockQty. With neither column present, dStockQty stays
        ' 0. A nonzero JTransRate converts to base units, for example 3 × 12 = 36.
        If oCurrRow.Table.Columns.Contains("JGridQty") Then
            If oCurrRow.Item("JTransRate") <> 0 Then
                dStockQty = CType(oCurrRow.Item("JGridQty") * oCurrRow.Item("JTransRate"), Decimal)
            Else
                dStockQty = CType(oCurrRow.Item("JGridQty"), Decimal)
            End If

        ElseIf oCurrRow.Table.Columns.Contains("JStockQty") Then
            If oCurrRow.Item("JTransRate") <> 0 Then
                dStockQty = CType(oCurrRow.Item("JStockQty") * oCurrRow.Item("JTransRate"), Decimal)
            Else
                dStockQty = CType(oCurrRow.Item("JStockQty"), Decimal)
            End If
        End If
        sMultiText = ""
        If Not oMultiSet Is Nothing Then
            If oMultiSet.Tables.Count > 0 Then
                If oMultiSet.Tables(0).Rows.Count > 0 Then
                    ' The rows of the unit table are passed as an array together with the "0.00"
                    ' number format.
                    sMultiText = oSystemLogic.PReurnMultiQty(dStockQty, oMultiSet.Tables(0).Select, "0.00")
                End If
            End If
        End If
        ' Always written, and set to empty text when the goods have no unit rows.
        oCurrRow("JMultiUnitText") = sMultiText
    End Sub

End Class
