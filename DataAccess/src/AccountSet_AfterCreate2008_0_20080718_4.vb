Partial Public Class AccountSet
    ''' <summary>
    ''' Rebuilds seven reporting views, one after another, with the same pattern for each: look the
    ''' name up in sysobjects, drop it if found, then create it. CREATE VIEW fails if the name is
    ''' already taken, so each drop has to run before its create. The lookup is by name only and
    ''' matches an object of any type.
    ''' </summary>
    Private Sub PAfterCreate2008_0_20080718_4()
        ' Holds one SQL statement at a time. Each assignment replaces the whole text, and each
        ' statement is sent by PRunTransCmd before the next assignment, so nothing from one view's
        ' text carries into the next.
        Dim strSql As String
        ' Set afresh by each sysobjects lookup and read only by the If right after it, so the
        ' result for one view never decides the drop of another.
        Dim blnExist As Boolean

        ' PSelectDSWithTrans gets the table name and a WHERE fragment. Only the row count of the
        ' first table it returns is used: one row or more means the name is taken. The view name
        ' is a fixed literal inside the fragment, so the text needs no escaping.
        blnExist = PSelectDSWithTrans("sysobjects", " where name = 'VGoodsSettlementStatus'").Tables(0).Rows.Count > 0
        ' On a fresh database nothing is found and only the CREATE runs. Where this sub has run
        ' before, the old view is dropped first, so calling the sub again replaces each definition
        ' with the text below instead of failing on the CREATE.
        If blnExist Then
            ' Dropping a view removes only its definition, and the tables it reads keep their
            ' rows. In SQL Server any permissions granted on the old view go with it, and the
            ' CREATE below does not grant them again.
            strSql = " Drop View VGoodsSettlementStatus"
            ' The drop and the create are sent as two separate commands. SQL Server requires
            ' CREATE VIEW to be the first statement in its batch, so they cannot share one command
            ' string.
            Call PRunTransCmd(strSql)
        End If
        ' Covers sales bills of type 1201 and 1206 with JUseID >= 0; the detailed browse view
        ' shows JUseID -1 as voided. Grid rows are first converted to the base unit. When
        ' JMultiUnitID > 0 the quantity is multiplied by JTransRate, e.g. 3 boxes at rate 12 give
        ' 36. The price is divided by JTransRate only when the rate is above zero, which avoids
        ' dividing by zero. Rows are then summed per bill and goods. A bill with no grid rows
        ' still gives one row, with NULL goods and NULL sums.
        strSql = "CREATE View VGoodsSettlementStatus " & _
                    "  as select TmpStockIOBill.JID,TmpStockIOBill.JBillType,TmpStockIOBill.JBillCode, " & _
                    "  TmpStockIOBill.JDeptID,TmpStockIOBill.JSupClientID,TmpStockIOBill.JBillDate,TGoods.JClassID,TmpStockIOBill.JGoodsID, " & _
                    "  TGoods.JGoodsCode,TGoods.JGoodsName,TGoods.JModel,TGoods.JUnit,TmpStockIOBill.JGridQty, " & _
                    "  TmpStockIOBill.JGridAmt,JClrQty=isnull(TGoodsClrBill.JCurClrQty,0.0), " & _
                    "  JClrAmt=isnull(TGoodsClrBill.JCurClrAmt,0.0)+isnull(TGoodsClrBill.JCurDiscAmt,0.0), " & _
                    "  JBalanceQty=TmpStockIOBill.JGridQty-isnull(TGoodsClrBill.JCurClrQty,0.0), " & _
                    "  JBalanceAmt=TmpStockIOBill.JGridAmt-(isnull(TGoodsClrBill.JCurClrAmt,0.0)+isnull(TGoodsClrBill.JCurDiscAmt,0.0)) " & _
                    "  from  " & _
                    "  (select TStockIOBill.JID,TStockIOBill.JBillType,TStockIOBill.JBillCode,TStockIOBill.JDeptID, " & _
                    "  TStockIOBill.JSupClientID,TStockIOBill.JBillDate,TStockIOGrid.JGoodsID, " & _
                    "  JGridQty=sum(TStockIOGrid.JGridQty),JGridAmt=sum(TStockIOGrid.JGridAmt) " & _
                    "  from TStockIOBill  " & _
                    "  left outer join  " & _
                    "	(select JID, JBillID, JGoodsID,  " & _
                    "	JGridQty=case when JMultiUnitID>0 then JGridQty*JTransRate else JGridQty end, JGridAmt,  " & _
                    "	JGridPrice=case when JMultiUnitID>0 and JTransRate>0  then JGridPrice/JTransRate else JGridPrice end  ,  " & _
                    "	JOldPrice, JCostPrice, JTaxRate,  " & _
                    "	JDiscRate, JUseID, JUseBillType, JMemo, JClrPrice, JOrderID, JBatchCode, JProductiveDaten,  " & _
                    "	JExpirationDaten, JSharedFeeAmt, JStockOutQty, JIsPresent, JSetID, JExchangeRate, JFCurrencyPrice,  " & _
                    "	JFCurrencyAmt, JPointSalePrice, JMultiUnitID, JMultiUnitText, JTransRate from TStockIOGrid) " & _
                    " as TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID    " & _
                    " where TStockIOBill.JBillType in (1201,1206) and TStockIOBill.JUseID>=0 and TStockIOBill.JID not in " & _
                    "   (select TPayCollectGrid.JUseID from TPayCollectGrid " & _
                    "   left outer join TPayCollectBill on TPayCollectBill.JID = TPayCollectGrid.JBillID " & _
                    "  where TPayCollectGrid.JUseBillType in (1201,1206) and TPayCollectGrid.JUseID>0 and TPayCollectBill.JUseID>=0  " & _
                    "  and TPayCollectGrid.JBillID not in (select JBillID from TPayCollectGoodsGrid))  " & _
                    " group by TStockIOBill.JID,TStockIOBill.JBillType,TStockIOBill.JBillCode,TStockIOBill.JDeptID, " & _
                    "  TStockIOBill.JSupClientID,TStockIOBill.JBillDate,TStockIOGrid.JGoodsID)  " & _
                    " as TmpStockIOBill  " & _
                    " left outer join   " & _
                    " (select TPayCollectGoodsGrid.JPurSaleUseID,TPayCollectGoodsGrid.JPurSaleUseType,TPayCollectGoodsGrid.JGoodsID, " & _
                    "  JCurClrQty=sum(TPayCollectGoodsGrid.JCurClrQty),JCurClrAmt=sum(TPayCollectGoodsGrid.JCurClrAmt),  " & _
                    " JCurDiscAmt=sum(TPayCollectGoodsGrid.JCurDiscAmt)   " & _
                    " from TPayCollectGoodsGrid   " & _
                    " left outer join TPayCollectBill on TPayCollectBill.JID=TPayCollectGoodsGrid.JBillID " & _
                    "  where TPayCollectBill.JUseID>=0  " & _
                    " group by TPayCollectGoodsGrid.JPurSaleUseID,TPayCollectGoodsGrid.JPurSaleUseType,TPayCollectGoodsGrid.JGoodsID)  " & _
                    "  as TGoodsClrBill on TGoodsClrBill.JPurSaleUseID=TmpStockIOBill.JID  " & _
                    "  and TGoodsClrBill.JPurSaleUseType=TmpStockIOBill.JBillType and TGoodsClrBill.JGoodsID=TmpStockIOBill.JGoodsID " & _
                    "  left outer join TGoods on TGoods.JID = TmpStockIOBill.JGoodsID "
        ' The NOT IN list removes bills that were settled as a whole by a pay/collect bill with no
        ' goods-level rows. The JUseID > 0 filter also keeps NULL out of that list. One NULL in a
        ' NOT IN list would make the test unknown for every bill and empty the view. The WHERE on
        ' TPayCollectBill.JUseID drops grid rows that have no bill, so that outer join acts as an
        ' inner join. Settlement is summed on the same key as the bill side: bill ID, bill type
        ' and goods. That gives at most one match per row. The settled amount includes the
        ' discount. Example: JGridAmt 500, cleared 450 and discount 20 give JClrAmt 470 and
        ' JBalanceAmt 30. Lines with no settlement show 0 settled and the full amount as balance.
        Call PRunTransCmd(strSql)

        ' None of the seven views reads another of the seven, so each lookup, drop and create
        ' block can be moved as a unit. Only the order inside a block is fixed.
        blnExist = PSelectDSWithTrans("sysobjects", " where name = 'VGoodsSettlementList'").Tables(0).Rows.Count > 0
        ' The list view repeats the status view's bill-side subquery word for word. A change to
        ' which bills or lines count must be made in both strings, or the two views will disagree
        ' on the set of goods lines.
        If blnExist Then
            ' Six of the seven views paste in the converted-grid subquery, and
            ' VGoodsIOSListByFirstIn uses it twice. VMoveInList does the conversion inline
            ' instead. A change to the unit conversion has to be repeated in each copy.
            strSql = " Drop View VGoodsSettlementList"
            Call PRunTransCmd(strSql)
        End If
        ' Uses the same bill-side set as VGoodsSettlementStatus. Here the settlement side is also
        ' grouped by each pay/collect bill, so there is one row per settling bill. A goods line
        ' settled by two bills appears twice, each time with the same JGridQty and JGridAmt.
        ' Summing those columns over this view counts them more than once. Unsettled lines get
        ' JClrID 0, JClrBillType 0 and JClrCode ''. Their JClrDate stays NULL.
        strSql = " CREATE View VGoodsSettlementList  " & _
                    "   as select TmpStockIOBill.JID,TmpStockIOBill.JBillType,TmpStockIOBill.JBillCode,TmpStockIOBill.JDeptID,  " & _
                    "   TmpStockIOBill.JSupClientID, TSupClient.JSupClientCode,TSupClient.JSupClientName, " & _
                    "  TmpStockIOBill.JBillDate,TGoods.JClassID,TmpStockIOBill.JGoodsID,  " & _
                    "   TGoods.JGoodsCode,TGoods.JGoodsName,TGoods.JModel,TGoods.JUnit,TmpStockIOBill.JGridQty,  " & _
                    "   TmpStockIOBill.JGridAmt,JClrID=isnull(TGoodsClrBill.JID,0),JClrBillType=isnull(TGoodsClrBill.JBillType,0),  " & _
                    "   JClrDate=TGoodsClrBill.JBillDate,JClrCode=isnull(TGoodsClrBill.JBillCode,''),  " & _
                    "   JClrQty=isnull(TGoodsClrBill.JCurClrQty,0.0),  " & _
                    "   JClrAmt=isnull(TGoodsClrBill.JCurClrAmt,0.0)+isnull(TGoodsClrBill.JCurDiscAmt,0.0)  " & _
                    "   from   " & _
                    "   (select TStockIOBill.JID,TStockIOBill.JBillType,TStockIOBill.JBillCode,  " & _
                    "   TStockIOBill.JDeptID,TStockIOBill.JSupClientID,TStockIOBill.JBillDate,TStockIOGrid.JGoodsID,  " & _
                    "   JGridQty=sum(TStockIOGrid.JGridQty),JGridAmt=sum(TStockIOGrid.JGridAmt)  " & _
                    "   from TStockIOBill   " & _
                    "   left outer join  " & _
                    "	(select JID, JBillID, JGoodsID,  " & _
                    "	JGridQty=case when JMultiUnitID>0 then JGridQty*JTransRate else JGridQty end, JGridAmt,  " & _
                    "	JGridPrice=case when JMultiUnitID>0 and JTransRate>0  then JGridPrice/JTransRate else JGridPrice end  ,  " & _
                    "	JOldPrice, JCostPrice, JTaxRate,  " & _
                    "	JDiscRate, JUseID, JUseBillType, JMemo, JClrPrice, JOrderID, JBatchCode, JProductiveDaten,  " & _
                    "	JExpirationDaten, JSharedFeeAmt, JStockOutQty, JIsPresent, JSetID, JExchangeRate, JFCurrencyPrice,  " & _
                    "	JFCurrencyAmt, JPointSalePrice, JMultiUnitID, JMultiUnitText, JTransRate from TStockIOGrid) " & _
                    " as TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID      " & _
                    " where TStockIOBill.JBillType in (1201,1206) and TStockIOBill.JUseID>=0 and TStockIOBill.JID not in   " & _
                    "   (select TPayCollectGrid.JUseID from TPayCollectGrid   " & _
                    "   left outer join TPayCollectBill on TPayCollectBill.JID = TPayCollectGrid.JBillID  " & _
                    "   where TPayCollectGrid.JUseBillType in (1201,1206) and TPayCollectGrid.JUseID>0 and TPayCollectBill.JUseID>=0   " & _
                    "   and TPayCollectGrid.JBillID not in (select JBillID from TPayCollectGoodsGrid))  " & _
                    "   group by TStockIOBill.JID,TStockIOBill.JBillType,TStockIOBill.JBillCode,  " & _
                    "   TStockIOBill.JDeptID,TStockIOBill.JSupClientID,TStockIOBill.JBillDate,TStockIOGrid.JGoodsID)  " & _
                    "   as TmpStockIOBill  " & _
                    "   left outer join   " & _
                    "   (select TPayCollectBill.JID,TPayCollectBill.JBillType,TPayCollectBill.JBillDate,TPayCollectBill.JBillCode, " & _
                    "    TPayCollectGoodsGrid.JPurSaleUseID,TPayCollectGoodsGrid.JPurSaleUseType,TPayCollectGoodsGrid.JGoodsID,  " & _
                    "   JCurClrQty=sum(TPayCollectGoodsGrid.JCurClrQty),JCurClrAmt=sum(TPayCollectGoodsGrid.JCurClrAmt),  " & _
                    "   JCurDiscAmt=sum(TPayCollectGoodsGrid.JCurDiscAmt)   " & _
                    "   from TPayCollectGoodsGrid   " & _
                    "   left outer join TPayCollectBill on TPayCollectBill.JID=TPayCollectGoodsGrid.JBillID  " & _
                    "   where TPayCollectBill.JUseID>=0  " & _
                    "   group by TPayCollectBill.JID,TPayCollectBill.JBillType,TPayCollectBill.JBillDate,TPayCollectBill.JBillCode,  " & _
                    "   TPayCollectGoodsGrid.JPurSaleUseID,TPayCollectGoodsGrid.JPurSaleUseType,TPayCollectGoodsGrid.JGoodsID)   " & _
                    "   as TGoodsClrBill on TGoodsClrBill.JPurSaleUseID=TmpStockIOBill.JID   " & _
                    "   and TGoodsClrBill.JPurSaleUseType=TmpStockIOBill.JBillType and TGoodsClrBill.JGoodsID=TmpStockIOBill.JGoodsID " & _
                    "    left outer join TGoods on TGoods.JID = TmpStockIOBill.JGoodsID " & _
                    "  left outer join TSupClient on TSupClient.JID=TmpStockIOBill.JSupClientID  "
        ' Unlike the status view, this one has no balance columns. A goods line's balance is its
        ' JGridAmt taken once, minus the sum of JClrAmt over all its rows: 500 − (300 + 170) = 30.
        ' TSupClient is joined with no zero guard, so JSupClientCode and JSupClientName are NULL
        ' when JSupClientID matches no client.
        Call PRunTransCmd(strSql)

        ' Only type 1201 bills count here. The 1206 bills that the settlement views include play
        ' no part. The correlated subquery has no department condition, so the latest bill is
        ' picked across all departments, and that bill's JDeptID is the one returned.
        blnExist = PSelectDSWithTrans("sysobjects", " where name = 'VClientLastSalePrice'").Tables(0).Rows.Count > 0
        If blnExist Then
            ' Client and goods are joined outer, so a client or goods ID with no matching row
            ' still yields a price row, with NULL code and name.
            strSql = " Drop View VClientLastSalePrice"
            Call PRunTransCmd(strSql)
        End If
        ' "Last" means the highest bill JID among non-voided 1201 bills for that client and goods,
        ' not the latest JBillDate. The correlated subquery reads raw TStockIOGrid only to match
        ' JGoodsID, so unit conversion does not matter there. If that bill lists the same goods on
        ' two lines, both lines are returned. JLastPrice is the base-unit price times JDiscRate,
        ' e.g. 10 × 0.9 = 9.
        strSql = "CREATE VIEW VClientLastSalePrice " & _
                    "  as select TStockIOBill.JID,TStockIOBill.JDeptID,TStockIOBill.JSupClientID,TSupClient.JSupClientCode, " & _
                    "  TSupClient.JSupClientName,TGoods.JClassID,TStockIOGrid.JGoodsID,TGoods.JGoodsCode,TGoods.JGoodsName,  " & _
                    " TGoods.JModel,TGoods.JUnit,JLastPrice=TStockIOGrid.JGridPrice*TStockIOGrid.JDiscRate  " & _
                    " from TStockIOBill  " & _
                    " left outer join  " & _
                    "	(select JID, JBillID, JGoodsID,  " & _
                    "	JGridQty=case when JMultiUnitID>0 then JGridQty*JTransRate else JGridQty end, JGridAmt,  " & _
                    "	JGridPrice=case when JMultiUnitID>0 and JTransRate>0  then JGridPrice/JTransRate else JGridPrice end  ,  " & _
                    "	JOldPrice, JCostPrice, JTaxRate,  " & _
                    "	JDiscRate, JUseID, JUseBillType, JMemo, JClrPrice, JOrderID, JBatchCode, JProductiveDaten,  " & _
                    "	JExpirationDaten, JSharedFeeAmt, JStockOutQty, JIsPresent, JSetID, JExchangeRate, JFCurrencyPrice,  " & _
                    "	JFCurrencyAmt, JPointSalePrice, JMultiUnitID, JMultiUnitText, JTransRate from TStockIOGrid) " & _
                    " as TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID     " & _
                    " left outer join TSupClient on TSupClient.JID=TStockIOBill.JSupClientID  " & _
                    " left outer join TGoods on TGoods.JID=TStockIOGrid.JGoodsID  " & _
                    " where TStockIOBill.JBillType=1201 and TStockIOBill.JUseID>=0  " & _
                    " and TStockIOBill.JID=(select max(TmpStockIOBill.JID) from TStockIOBill as TmpStockIOBill   " & _
                    " left outer join TStockIOGrid as TmpStockIOGrid on TmpStockIOGrid.JBillID=TmpStockIOBill.JID  " & _
                    " where TmpStockIOBill.JBillType=1201 and TmpStockIOBill.JUseID>=0   " & _
                    " and TmpStockIOBill.JSupClientID=TStockIOBill.JSupClientID and TmpStockIOGrid.JGoodsID=TStockIOGrid.JGoodsID) "
        ' A bill with no grid rows has a NULL JGoodsID. The subquery then compares against NULL,
        ' matches nothing, and the bill drops out. The output JID is the bill ID, not the grid
        ' line ID, and a NULL JDiscRate gives a NULL JLastPrice. Example: client 5 bought goods 9
        ' on bills 101 and 130. Only bill 130's lines for goods 9 appear, even if bill 101 has a
        ' later JBillDate.
        Call PRunTransCmd(strSql)

        ' TUser is joined twice, the second time under the alias TUserChkrID. That lets the
        ' entering user and the checking user each be looked up from the same table without the
        ' joins clashing. TDepartment and TStock both supply JClassName, exposed as JDeptName and
        ' JStockName.
        blnExist = PSelectDSWithTrans("sysobjects", " where name = 'VStockIOBillDetailedBrow'").Tables(0).Rows.Count > 0
        If blnExist Then
            strSql = " Drop View VStockIOBillDetailedBrow"
            ' JOldPrice, JCostPrice, JTaxRate and JDiscRate pass through unconverted. Only
            ' quantity and price are restated per base unit.
            Call PRunTransCmd(strSql)
        End If
        ' One row per grid line of every stock bill, voided ones included. JUseID -1 is flagged in
        ' JUseState and not filtered out. Bill-level columns such as JBillAmt repeat on each line,
        ' so summing them over rows counts them more than once. An ID of 0 means none, and the
        ' matching name comes back as '' instead of NULL. JInputrName has no such guard and is
        ' NULL when no user matches. JYear and JMonth are computed for period grouping. JMemo is
        ' the bill memo, not the line memo.
        strSql = "Create  View VStockIOBillDetailedBrow   " & _
                    " as select     TStockIOBill.JID,TStockIOBill.JBillType,   " & _
                    " JYear=year(TStockIOBill.JBillDate), " & _
                    " JMonth=month(TStockIOBill.JBillDate),     " & _
                    " TStockIOBill.JBillCode,   " & _
                    " TStockIOBill.JSupClientID, " & _
                    " JSupClientCode= case TStockIOBill.JSupClientID when 0 then '' else TSupClient.JSupClientCode end,   " & _
                    " JSupClientName = case TStockIOBill.JSupClientID when 0 then '' else TSupClient.JSupClientName end,   " & _
                    " TStockIOBill.JBillAmt, " & _
                    " TStockIOBill.JHandleID,   " & _
                    " JEmpName =case TStockIOBill.JHandleID when 0 then '' else TEmployee.JEmpName end,   " & _
                    " TStockIOBill.JDeptID, " & _
                    " JDeptName =case TStockIOBill.JDeptID when 0 then '' else TDepartment.JClassName end,   " & _
                    " TStockIOBill.JStockID, " & _
                    " JStockName =case TStockIOBill.JStockID when 0 then '' else TStock.JClassName end,  " & _
                    " TStockIOBill.JOperType, " & _
                    " TStockIOBill.JPurchSaleMethod, " & _
                    " TStockIOBill.JGridType, " & _
                    " TStockIOBill.JSecondDeptID,   " & _
                    " TStockIOBill.JUseID, " & _
                    " JUseState=case TStockIOBill.JUseID when -1 then '作废' else '' end,   " & _
                    " TStockIOBill.JUseBillType, " & _
                    " TStockIOBill.JInputrID, " & _
                    " JInputrName=TUser.JUserName, " & _
                    " TStockIOBill.JChkrID,   " & _
                    " JChkrName = case TStockIOBill.JChkrID When 0 then '' else TUserChkrID.JUserName end,   " & _
                    " TStockIOGrid.JGoodsID, JGoodsCode=case TStockIOGrid.JGoodsID when 0 then '' else TGoods.JGoodsCode end, " & _
                    " JGoodsName=case TStockIOGrid.JGoodsID when 0 then '' else TGoods.JGoodsName end, " & _
                    " JModel=case TStockIOGrid.JGoodsID when 0 then '' else TGoods.JModel end, " & _
                    " JUnit=case TStockIOGrid.JGoodsID when 0 then '' else TGoods.JUnit end,TStockIOGrid.JGridQty,  " & _
                    " TStockIOGrid.JGridAmt, TStockIOGrid.JGridPrice, TStockIOGrid.JOldPrice, TStockIOGrid.JCostPrice,  " & _
                    " TStockIOGrid.JTaxRate, TStockIOGrid.JDiscRate, TStockIOBill.JMemo  " & _
                    "From TStockIOBill  " & _
                    " left outer join  " & _
                    "	(select JID, JBillID, JGoodsID,  " & _
                    "	JGridQty=case when JMultiUnitID>0 then JGridQty*JTransRate else JGridQty end, JGridAmt,  " & _
                    "	JGridPrice=case when JMultiUnitID>0 and JTransRate>0  then JGridPrice/JTransRate else JGridPrice end  ,  " & _
                    "	JOldPrice, JCostPrice, JTaxRate,  " & _
                    "	JDiscRate, JUseID, JUseBillType, JMemo, JClrPrice, JOrderID, JBatchCode, JProductiveDaten,  " & _
                    "	JExpirationDaten, JSharedFeeAmt, JStockOutQty, JIsPresent, JSetID, JExchangeRate, JFCurrencyPrice,  " & _
                    "	JFCurrencyAmt, JPointSalePrice, JMultiUnitID, JMultiUnitText, JTransRate from TStockIOGrid) " & _
                    " as TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID     " & _
                    " LEFT OUTER JOIN TEmployee on TStockIOBill.JHandleID = TEmployee.JID   " & _
                    " LEFT OUTER JOIN TDepartment on TStockIOBill.JDeptID = TDepartment.JID    " & _
                    " LEFT OUTER JOIN TStock on TStockIOBill.JStockID = TStock.JID   " & _
                    " LEFT OUTER JOIN TUser on TStockIOBill.JInputrID = TUser.JID   " & _
                    " LEFT OUTER JOIN TUser as TUserChkrID on TStockIOBill.JChkrID = TUserChkrID.JID   " & _
                    " LEFT OUTER JOIN TSupClient on TStockIOBill.JSupClientID = TSupClient.JID   " & _
                    " LEFT OUTER JOIN TGoods on TGoods.JID = TStockIOGrid.JGoodsID  "
        ' Quantity and price come from the converted grid, while JGridAmt passes through
        ' unchanged, so quantity times price still matches the amount. Example: 3 boxes at 120
        ' with JTransRate 12 become 36 units at 10, and both give 360. A bill with no grid rows
        ' appears once with a NULL JGoodsID. The CASE on that NULL falls to its ELSE, so the goods
        ' columns are NULL rather than ''.
        Call PRunTransCmd(strSql)

        ' The ledger draws on stock bills, transfer receipts, assembly bill headers and lines,
        ' current and historical POS sales, and value adjustments. Each row has in and out
        ' columns, and it fills at most one side, with the other side at 0.0. Type 1401 is an
        ' exception: it gets JCurrentInAmt but zero in-quantity and in-price. Adjustment rows
        ' likewise carry an in-amount only.
        blnExist = PSelectDSWithTrans("sysobjects", " where name = 'VGoodsIOSListByFirstIn'").Tables(0).Rows.Count > 0
        ' Amounts in the first branch exclude tax and are rounded to 2 places: JGridAmt 113 with
        ' JTaxRate 0.13 gives 100. The in-amount adds the line's JSharedFeeAmt, and the in-price
        ' adds that fee per unit. Example: price 11.3, tax 0.13 and discount rate 1 give 10, and a
        ' fee of 6 over 3 units adds 2, for 12. A zero quantity makes the fee part 0 instead of
        ' dividing by zero.
        If blnExist Then
            ' In the first branch, types 1101, 1299, 1199 and 1201 count only for departments
            ' listed in TDeptPara with JParaID 7007 and JPara 0. The other listed types count for
            ' every department. Bills with JPurchSaleMethod 4002 or 5002 are left out whatever
            ' their type.
            strSql = " Drop View VGoodsIOSListByFirstIn"
            ' Types 1205 and 1216 appear twice. The first branch books the sending side as out.
            ' The second branch books the receiving side as in, relabelled 1107 and 1116, with
            ' department and stock taken from JSecondDeptID and JMoveInStockID. Type 1103 comes
            ' only from the second branch and keeps its own department and stock. Only 1216
            ' carries an in-price and in-amount there. Both sides of one transfer line share JID
            ' and JGridID, so only JBillType tells them apart.
            Call PRunTransCmd(strSql)
        End If
        ' Goods movement ledger built as a UNION ALL. Every branch must return the same columns in
        ' the same order. A column added to one branch has to be added to all of them. JSummary
        ' uses '+' concatenation, so a NULL part makes the whole summary NULL. This happens with a
        ' NULL JMemo, or a bill type with no TBillInfo row and no fixed label. The final filter on
        ' TGoods.JMainProductsMark also drops rows whose goods have no TGoods row.
        strSql = " create VIEW VGoodsIOSListByFirstIn " & _
                   "               as select TGoodsIOSList.JID,TGoodsIOSList.JGridID,TGoodsIOSList.JBillDate,TGoodsIOSList.JBillCode,TGoodsIOSList.JBillType, " & _
                   "              TGoodsIOSList.JDeptID,TGoodsIOSList.JStockID,TGoodsIOSList.JSecondStockID,TGoods.JClassID,TGoodsIOSList.JGoodsID, " & _
                   "              TGoods.JGoodsCode,TGoods.JGoodsName,TGoods.JModel,TGoods.JUnit, " & _
                   "              TGoodsIOSList.JCurrentInQty,TGoodsIOSList.JCurrentInPrice,TGoodsIOSList.JCurrentInAmt, " & _
                   "              TGoodsIOSList.JCurrentOutQty,TGoodsIOSList.JCurrentOutPrice,TGoodsIOSList.JCurrentOutAmt, " & _
                   "              TGoodsIOSList.JUseID,TGoodsIOSList.JChkrID,TGoodsIOSList.JSupClientID, " & _
                   "              JMemo=TGoodsIOSList.JMemo,TGoodsIOSList.JOperType, " & _
                   "              JSummary='['+case TGoodsIOSList.JBillType when 1207 then '零售单据' " & _
                   "                when 1107 then '转仓单' when 1116 then '变价调拨单' when 1111 then '拆卸单' when 1211 then '组装单' else TBillInfo.JName end+']'" & _
                   "                +case when TGoodsIOSList.JBillType in (1101,1102,1299,1108,1201,1202,1199,1208) " & _
                   "                then case TGoodsIOSList.JSupClientID when 0 then '' else '['+TSupClient.JSupClientName+']' end " & _
                   "               when TGoodsIOSList.JBillType in (1106,1206) then case TGoodsIOSList.JSupClientID when 0 then '' " & _
                   "                else '['+TDepartment.JClassName+']' end " & _
                   "               when TGoodsIOSList.JBillType = 1103 then case TGoodsIOSList.JSecondDeptID when 0 then '' " & _
                   "                else '[从'+TSecondDept.JClassName+'调入]' end " & _
                   "               when TGoodsIOSList.JBillType = 1203 then case TGoodsIOSList.JSecondDeptID when 0 then '' " & _
                   "                else '[调出到'+TSecondDept.JClassName+']' end " & _
                   "               when TGoodsIOSList.JBillType in (1107,1116) then '[从'+TSecondStock.JClassName+'转入'+TStock.JClassName+']' " & _
                   "               when TGoodsIOSList.JBillType = 1205 then '[从'+TStock.JClassName+'转入'+TSecondStock.JClassName+']' " & _
                   "               else '' end+case TGoodsIOSList.JHandleID when 0 then '' else '['+TEmployee.JEmpName+']' end " & _
                   "               +TGoodsIOSList.JMemo " & _
                   "              from " & _
                   "                 (select TStockIOBill.JID,JGridID=TStockIOGrid.JID,TStockIOBill.JBillDate,TStockIOBill.JBillCode, " & _
                   "                 TStockIOBill.JBillType,TStockIOBill.JDeptID,TStockIOBill.JStockID, " & _
                   "                 TStockIOBill.JSecondDeptID,JSecondStockID=TStockIOBill.JMoveInStockID,TStockIOGrid.JGoodsID, " & _
                   "                 JCurrentInQty=case when TStockIOBill.JBillType in (1102,1104,1108,1101,1299,1106)  " & _
                   "                 then TStockIOGrid.JGridQty else 0.0 end, " & _
                   "                 JCurrentInPrice=case when TStockIOBill.JBillType in (1102,1104,1108,1101,1299,1106)  " & _
                   "                 then TStockIOGrid.JGridPrice/(1+TStockIOGrid.JTaxRate)*TStockIOGrid.JDiscRate " & _
                   "                 +case TStockIOGrid.JGridQty when 0 then 0.0  " & _
                   "                 else TStockIOGrid.JSharedFeeAmt/TStockIOGrid.JGridQty end else 0.0 end, " & _
                   "                 JCurrentInAmt=case when TStockIOBill.JBillType in (1102,1104,1108,1101,1299,1106,1401)  " & _
                   "                 then round(TStockIOGrid.JGridAmt/(1+TStockIOGrid.JTaxRate),2)+ TStockIOGrid.JSharedFeeAmt else 0.0 end, " & _
                   "                 JCurrentOutQty=case when TStockIOBill.JBillType in (1202,1203,1204,1205,1208,1199,1201,1206,1216)  " & _
                   "                 then TStockIOGrid.JGridQty else 0.0 end, " & _
                   "                 JCurrentOutPrice=case when TStockIOBill.JBillType in (1202,1203,1204,1205,1208,1199,1201, " & _
                   "                 1206,1216) then TStockIOGrid.JGridPrice/(1+TStockIOGrid.JTaxRate)*TStockIOGrid.JDiscRate else 0.0 end, " & _
                   "                 JCurrentOutAmt=case when TStockIOBill.JBillType in (1202,1203,1204,1205,1208,1199, " & _
                   "                 1201,1206,1216) then round(TStockIOGrid.JGridAmt/(1+TStockIOGrid.JTaxRate),2) else 0.0 end, " & _
                   "                 JUseID=TStockIOBill.JUseID,TStockIOBill.JChkrID, " & _
                   "                 JSupClientID=case when TStockIOBill.JBillType in (1106,1206) then TStockIOBill.JSecondDeptID  " & _
                   "                 else TStockIOBill.JSupClientID end,TStockIOBill.JHandleID,TStockIOBill.JMemo,TStockIOBill.JOperType " & _
                   "                 from TStockIOBill " & _
                   "                 left outer join  " & _
                   "	       (select JID, JBillID, JGoodsID,  " & _
                   "		JGridQty=case when JMultiUnitID>0 then JGridQty*JTransRate else JGridQty end, JGridAmt,  " & _
                   "		JGridPrice=case when JMultiUnitID>0 and JTransRate>0  then JGridPrice/JTransRate else JGridPrice end  ,  " & _
                   "		JOldPrice, JCostPrice, JTaxRate,  " & _
                   "		JDiscRate, JUseID, JUseBillType, JMemo, JClrPrice, JOrderID, JBatchCode, JProductiveDaten,  " & _
                   "		JExpirationDaten, JSharedFeeAmt, JStockOutQty, JIsPresent, JSetID, JExchangeRate, JFCurrencyPrice,  " & _
                   "		JFCurrencyAmt, JPointSalePrice, JMultiUnitID, JMultiUnitText, JTransRate from TStockIOGrid) " & _
                   "           as TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID     " & _
                   "              where TStockIOBill.JUseID>=0 and (TStockIOBill.JBillType in (1102,1104,1106,1401,1108,1202,  " & _
                   "                 1203,1204,1205,1206,1208,1216) or (TStockIOBill.JBillType in (1101,1299,1199,1201)  " & _
                   "                 and TStockIOBill.JDeptID in (select JDeptID from TDeptPara where JParaID=7007 and JPara=0))) " & _
                   "                 and TStockIOBill.JPurchSaleMethod not in (4002,5002) " & _
                   "               union all " & _
                   "                 select TStockIOBill.JID,JGridID=TStockIOGrid.JID,TStockIOBill.JBillDate,TStockIOBill.JBillCode, " & _
                   "                 JBillType=case TStockIOBill.JBillType when 1205 then 1107 when 1216 then 1116 else TStockIOBill.JBillType end, " & _
                   "                 JDeptID=case TStockIOBill.JBillType when 1103 then TStockIOBill.JDeptID  " & _
                   "                 else TStockIOBill.JSecondDeptID end, " & _
                   "                 JStockID=case  TStockIOBill.JBillType when 1103 then TStockIOBill.JStockID  " & _
                   "                 else TStockIOBill.JMoveInStockID end, " & _
                   "                 JSecondDeptID=case TStockIOBill.JBillType when 1103 then TStockIOBill.JSecondDeptID  " & _
                   "                 else TStockIOBill.JDeptID end, " & _
                   "                 JSecondStockID=case TStockIOBill.JBillType when 1103 then TStockIOBill.JMoveInStockID  " & _
                   "                 else TStockIOBill.JStockID end, " & _
                   "                 TStockIOGrid.JGoodsID,JCurrentInQty=TStockIOGrid.JGridQty, " & _
                   "                 JCurrentInPrice=case TStockIOBill.JBillType when 1216 then TStockIOGrid.JGridPrice else 0.0 end, " & _
                   "                 JCurrentInAmt=case  TStockIOBill.JBillType when 1216 then TStockIOGrid.JGridAmt else 0.0 end,JCurrentOutQty=0.0, " & _
                   "                 JCurrentOutPrice=0.0,JCurrentOutAmt=0.0,JUseID=TStockIOBill.JUseID,TStockIOBill.JChkrID, " & _
                   "                 TStockIOBill.JSupClientID,TStockIOBill.JHandleID,TStockIOBill.JMemo,TStockIOBill.JOperType " & _
                   "                 from TStockIOBill " & _
                   "                 left outer join  " & _
                   "	       (select JID, JBillID, JGoodsID,  " & _
                   "		JGridQty=case when JMultiUnitID>0 then JGridQty*JTransRate else JGridQty end, JGridAmt,  " & _
                   "		JGridPrice=case when JMultiUnitID>0 and JTransRate>0  then JGridPrice/JTransRate else JGridPrice end  ,  " & _
                   "		JOldPrice, JCostPrice, JTaxRate,  " & _
                   "		JDiscRate, JUseID, JUseBillType, JMemo, JClrPrice, JOrderID, JBatchCode, JProductiveDaten,  " & _
                   "		JExpirationDaten, JSharedFeeAmt, JStockOutQty, JIsPresent, JSetID, JExchangeRate, JFCurrencyPrice,  " & _
                   "		JFCurrencyAmt, JPointSalePrice, JMultiUnitID, JMultiUnitText, JTransRate from TStockIOGrid) " & _
                   "           as TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID     " & _
                   "                        where TStockIOBill.JUseID>=0 and JBillType in (1103,1205,1216) " & _
                   "               union all " & _
                   "                 select TConstructionBill.JID,JGridID=TConstructionBill.JID,TConstructionBill.JBillDate,TConstructionBill.JBillCode, " & _
                   "                 TConstructionBill.JBillType,TConstructionBill.JDeptID,TConstructionBill.JStockID, " & _
                   "                 JSecondDeptID=0,JSecondStockID=0,TConstructionBill.JGoodsID, " & _
                   "                 JCurrentInQty=case TConstructionBill.JBillType when 1110 then TConstructionBill.JStrucQty else 0.0 end, " & _
                   "                 JCurrentInPrice=case TConstructionBill.JBillType when 1110 then case when TConstructionBill.JStrucQty<>0  " & _
                   "                 then TConstructionBill.JBillAmt/TConstructionBill.JStrucQty else 0.0 end else 0.0 end, " & _
                   "                 JCurrentInAmt=case TConstructionBill.JBillType when 1110 then TConstructionBill.JBillAmt else 0.0 end, " & _
                   "                 JCurrentOutQty=case TConstructionBill.JBillType when 1210 then TConstructionBill.JStrucQty else 0.0 end, " & _
                   "                 JCurrentOutPrice=case TConstructionBill.JBillType when 1210 then case when TConstructionBill.JStrucQty<>0  " & _
                   "                 then TConstructionBill.JBillAmt/TConstructionBill.JStrucQty else 0.0 end else 0.0 end, " & _
                   "                 JCurrentOutAmt=case TConstructionBill.JBillType when 1210 then TConstructionBill.JBillAmt else 0.0 end, " & _
                   "                 TConstructionBill.JUseID,TConstructionBill.JChkrID,JSupClientID=0, " & _
                   "                 TConstructionBill.JHandleID,TConstructionBill.JMemo,JOperType=0 " & _
                   "                 from TConstructionBill " & _
                   "                 where TConstructionBill.JUseID>=0 and TConstructionBill.JBillType in (1110,1210) " & _
                   "               union all " & _
                   "                 select TConstructionBill.JID,JGridID=TConstructionGrid.JID,TConstructionBill.JBillDate,TConstructionBill.JBillCode, " & _
                   "                 JBillType=case TConstructionBill.JBillType when 1110 then 1211 when 1210 then 1111 else 0 end, " & _
                   "                 TStock.JDeptID,TConstructionGrid.JStockID,JSecondDeptID=0,JSecondStockID=0,TConstructionGrid.JGoodsID, " & _
                   "                 JCurrentInQty=case TConstructionBill.JBillType when 1210 then TConstructionGrid.JGridQty else 0.0 end, " & _
                   "                 JCurrentInPrice=case TConstructionBill.JBillType when 1210 then TConstructionGrid.JGridPrice else 0.0 end, " & _
                   "                 JCurrentInAmt=case TConstructionBill.JBillType when 1210 then TConstructionGrid.JGridAmt else 0.0 end, " & _
                   "                 JCurrentOutQty=case TConstructionBill.JBillType when 1110 then TConstructionGrid.JGridQty else 0.0 end, " & _
                   "                 JCurrentOutPrice=case TConstructionBill.JBillType when 1110 then TConstructionGrid.JGridPrice else 0.0 end, " & _
                   "                 JCurrentOutAmt=case TConstructionBill.JBillType when 1110 then TConstructionGrid.JGridAmt else 0.0 end, " & _
                   "                 TConstructionBill.JUseID,TConstructionBill.JChkrID,JSupClientID=0, " & _
                   "                 TConstructionBill.JHandleID,TConstructionGrid.JMemo,JOperType=0 " & _
                   "                 from TConstructionGrid " & _
                   "                 left outer join TConstructionBill on TConstructionGrid.JBillID=TConstructionBill.JID " & _
                   "                 left outer join TStock on TStock.JID=TConstructionGrid.JStockID " & _
                   "                 where TConstructionBill.JUseID>=0 and TConstructionBill.JBillType in (1110,1210) " & _
                   "               union all  " & _
                   "                 select TPosBill.JID,JGridID=0,JBillDate,JBillCode='', " & _
                   "                 JBillType=1207,JDeptID,JStockID,JSecondDeptID=0,JSecondStockID=0,JGoodsID,JCurrentInQty=0.0, " & _
                   "                 JCurrentInPrice=0.0,JCurrentInAmt=0.0,JCurrentOutQty=sum(JGridQty), " & _
                   "                 JCurrentOutPrice=case sum(JGridQty) when 0 then 0 else sum(JGridAmt)/sum(JGridQty) end, " & _
                   "                 JCurrentOutAmt=sum(JGridAmt),JUseID=0,JChkrID=0,JSupClientID=0,JHandleID=0,JMemo='',JOperType=0 " & _
                   "                 from TPosBill " & _
                   "            left outer join TPosGrid on TPosBill.JID =TPosGrid.JBillID " & _
                   "            left outer join TStock on TPosBill.JStockID =TStock.JID " & _
                   "            left outer join TDepartment on TStock.JDeptID =TDepartment.JID " & _
                   "            group by TPosBill.JID,JBillDate,JDeptID,JStockID,JGoodsID    	" & _
                   "union all    	 select JID=TPosBillHist.JBillID,JGridID=0,JBillDate,JBillCode='', " & _
                   "                 JBillType=1207,JDeptID,JStockID,JSecondDeptID=0,JSecondStockID=0,JGoodsID,JCurrentInQty=0.0, " & _
                   "                 JCurrentInPrice=0.0,JCurrentInAmt=0.0,JCurrentOutQty=sum(JGridQty), " & _
                   "                 JCurrentOutPrice=case sum(JGridQty) when 0 then 0 else sum(JGridAmt)/sum(JGridQty) end, " & _
                   "                 JCurrentOutAmt=sum(JGridAmt),JUseID=0,JChkrID=0,JSupClientID=0,JHandleID=0,JMemo='',JOperType=0 " & _
                   "                 from TPosBillHist " & _
                   "            left outer join TPosGridHist on TPosBillHist.JBillID =TPosGridHist.JBillID " & _
                   "            left outer join TStock on TPosBillHist.JStockID =TStock.JID " & _
                   "            left outer join TDepartment on TStock.JDeptID =TDepartment.JID  " & _
                   "                 group by TPosBillHist.JBillID,JBillDate,JDeptID,JStockID,JGoodsID " & _
                   "               union all " & _
                   "                 select TAdjBill.JID,JGridID=TAdjGrid.JID,TAdjBill.JBillDate,TAdjBill.JBillCode,TAdjBill.JBillType,TAdjBill.JDeptID, " & _
                   "                 TAdjBill.JStockID,JSecondDeptID=0,JSecondStockID=0,TAdjGrid.JGoodsID,JCurrentInQty=0.0, " & _
                   "                 JCurrentInPrice=0.0,JCurrentInAmt=TAdjGrid.JGridAmt,JCurrentOutQty=0.0,JCurrentOutPrice=0.0, " & _
                   "                 JCurrentOutAmt=0.0,JUseID=TAdjBill.JUseID,TAdjBill.JChkrID,TAdjBill.JSupClientID, " & _
                   "                 TAdjBill.JHandleID,TAdjBill.JMemo,JOperType=0 " & _
                   "                 from TAdjBill " & _
                   "                 left outer join  " & _
                   "	       (select JID, JBillID, JGoodsID, JSaleQty,  " & _
                   "		JGridQty=case when JMultiUnitID>0 then JGridQty*JTransRate else JGridQty end, JGridAmt,  " & _
                   "		JGridPrice=case when JMultiUnitID>0 and JTransRate>0  then JGridPrice/JTransRate else JGridPrice end ,  " & _
                   "		JOldPrice, JUseID, JOrderID,JMultiUnitID, JMultiUnitText, JTransRate " & _
                   "		from TAdjGrid) " & _
                   "          as TAdjGrid  on TAdjGrid.JBillID=TAdjBill.JID     " & _
                   "              where TAdjBill.JUseID>=0 and TAdjBill.JBillType = 1404 and TAdjBill.JInventType=1) " & _
                   "              as TGoodsIOSList " & _
                   "                 left outer join TGoods on TGoods.JID=TGoodsIOSList.JGoodsID " & _
                   "                 left outer join TBillInfo on TGoodsIOSList.JBillType=TBillInfo.JID " & _
                   "                 left outer join TSupClient on TSupClient.JID=TGoodsIOSList.JSupClientID " & _
                   "                 left outer join TDepartment on TDepartment.JID=TGoodsIOSList.JSupClientID " & _
                   "                 left outer join TEmployee on TEmployee.JID=TGoodsIOSList.JHandleID " & _
                   "                 left outer join TDepartment as TSecondDept on TSecondDept.JID=TGoodsIOSList.JSecondDeptID " & _
                   "                 left outer join TStock on TStock.JID=TGoodsIOSList.JStockID " & _
                   "                 left outer join TStock as TSecondStock on TSecondStock.JID=TGoodsIOSList.JSecondStockID" & _
                   "                 where TGoods.JMainProductsMark between 0 and 9    "
        ' Assembly headers book JStrucQty in for 1110 and out for 1210, priced at
        ' JBillAmt/JStrucQty, e.g. 500/20 = 25. Their lines move the other way and are relabelled
        ' 1211 and 1111. POS rows are summed per bill and goods, with no void filter and JUseID 0,
        ' so 3 and 2 units for 50 give a price of 10. For 1106 and 1206 the first branch puts
        ' JSecondDeptID into JSupClientID. That is why TDepartment is joined on JSupClientID and
        ' JSummary names a department for those types. A summary reads
        ' [label][client][handler]memo.
        Call PRunTransCmd(strSql)

        ' Only quantity is converted here. JGridAmt and JPointSalePrice are taken as stored.
        ' Example: 2 boxes at rate 12 with amount 240 give JGridQty 24 and JGridAmt 240.
        blnExist = PSelectDSWithTrans("sysobjects", " where name = 'VMoveInList'").Tables(0).Rows.Count > 0
        If blnExist Then
            ' 1102 and 1202 rows share the same columns, and only JBillType tells an incoming line
            ' from an outgoing one.
            strSql = " Drop View VMoveInList"
            Call PRunTransCmd(strSql)
        End If
        ' Transfer bills 1102 and 1202 joined to raw TStockIOGrid, so the base-unit quantity is
        ' computed inline here. JPointSaleAmt is JPointSalePrice times that quantity, e.g. 2 × 12
        ' = 24 units at 5 gives 120. The inner join to TDepartment drops bills whose JDeptID has
        ' no department row. The isnull keeps the memo when no client matches, but a NULL memo
        ' still gives a NULL JSummary.
        strSql = "create VIEW VMoveInList " & _
                    "       as   " & _
                    "     select 	TStockIOBill.JID,TStockIOBill.JBillType,TStockIOBill.JBillDate,TStockIOBill.JBillCode,  " & _
                    "      	TStockIOBill.JDeptID,JDeptCode=TDepartment.JClassCode,JDeptName=TDepartment.JClassName, " & _
                    "     	TStockIOBill.JStockID,TStockIOBill.JSupClientID, " & _
                    "     	TStockIOBill.JHandleID,TStockIOBill.JOperType,TGoods.JClassID,      " & _
                    "     	TStockIOGrid.JGoodsID,TGoods.JGoodsCode,TGoods.JGoodsName, " & _
                    "     	TGoods.JModel,TGoods.JUnit, " & _
                    "   JGridQty=case when JMultiUnitID>0 then JGridQty*JTransRate else JGridQty end, " & _
                    "           	JGridAmt=TStockIOGrid.JGridAmt,  " & _
                    "       TStockIOGrid.JPointSalePrice,  " & _
                    "       JPointSaleAmt=TStockIOGrid.JPointSalePrice * (case when JMultiUnitID>0 then JGridQty*JTransRate else JGridQty end),      " & _
                    "      	TStockIOBill.JMemo,JSummary=isnull('['+TSupClient.JSupClientName+']','')+TStockIOBill.JMemo " & _
                    "          from 	TStockIOBill              " & _
                    "       left outer join   TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID       " & _
                    "        	left outer join TGoods on TGoods.JID=TStockIOGrid.JGoodsID       " & _
                    "      	left outer join TSupClient on TSupClient.JID=TStockIOBill.JSupClientID  " & _
                    "     	inner join TDepartment on TStockIOBill.JDeptID =  TDepartment.JID " & _
                    "       where TStockIOBill.JBillType in (1102,1202) and TStockIOBill.JUseID>=0     "
        ' A bill with no grid rows still appears once, with NULL goods columns and a NULL
        ' JPointSaleAmt. The view has no price column, so a per-unit figure is JGridAmt over
        ' JGridQty, e.g. 240 / 24 = 10. JSummary for client C and memo m is [C]m, and with no
        ' client it is m alone.
        Call PRunTransCmd(strSql)

        ' This is the only view here that reads another view, VSaleCostPrice, which this sub
        ' neither drops nor creates. Dropping VMoveIOList first leaves VSaleCostPrice untouched.
        blnExist = PSelectDSWithTrans("sysobjects", " where name = 'VMoveIOList'").Tables(0).Rows.Count > 0
        If blnExist Then
            ' The cost row is picked by the year and month of JBillDate, so each bill is costed
            ' with its own month's price for its department and goods. As in VMoveInList, the
            ' inner join to TDepartment drops bills whose department has no row.
            strSql = " Drop View VMoveIOList"
            Call PRunTransCmd(strSql)
        End If
        ' VSaleCostPrice must already exist when this runs, because SQL Server rejects a view that
        ' names a missing object. For 1102 the amount is the grid amount. For 1202 it is quantity
        ' times that month's cost price for the department and goods, rounded to 2 places. A
        ' missing cost counts as 0. Example: 24 × 3.456 gives 82.94. The CASE has no ELSE, which
        ' is harmless only while the WHERE keeps to these two types.
        strSql = "CREATE VIEW VMoveIOList   " & _
                    "          as     " & _
                    " select 	TStockIOBill.JID,TStockIOBill.JBillType,TStockIOBill.JBillDate,TStockIOBill.JBillCode, " & _
                    "    	TStockIOBill.JDeptID,JDeptCode=TDepartment.JClassCode,JDeptName=TDepartment.JClassName, " & _
                    "  	TStockIOBill.JStockID,TStockIOBill.JSupClientID, " & _
                    "  	TStockIOBill.JHandleID,TStockIOBill.JOperType,TGoods.JClassID,   " & _
                    "  	TStockIOGrid.JGoodsID,TGoods.JGoodsCode,TGoods.JGoodsName, " & _
                    "  	TGoods.JModel,TGoods.JUnit,TStockIOGrid.JGridQty,   " & _
                    "  	JGridAmt=case JBillType when 1102 then TStockIOGrid.JGridAmt when 1202    " & _
                    "  	then round(TStockIOGrid.JGridQty*isnull(VSaleCostPrice.JCostPrice,0),2) end,   " & _
                    "  	TStockIOBill.JMemo,JSummary=isnull('['+TSupClient.JSupClientName+']','')+TStockIOBill.JMemo   " & _
                    "  from 	TStockIOBill     " & _
                    "    left outer join    " & _
                    "     (select JID, JBillID, JGoodsID,  " & _
                    "	JGridQty=case when JMultiUnitID>0 then JGridQty*JTransRate else JGridQty end, JGridAmt,  " & _
                    "	JGridPrice=case when JMultiUnitID>0 and JTransRate>0  then JGridPrice/JTransRate else JGridPrice end  ,  " & _
                    "	JOldPrice, JCostPrice, JTaxRate,  " & _
                    "	JDiscRate, JUseID, JUseBillType, JMemo, JClrPrice, JOrderID, JBatchCode, JProductiveDaten,  " & _
                    "	JExpirationDaten, JSharedFeeAmt, JStockOutQty, JIsPresent, JSetID, JExchangeRate, JFCurrencyPrice,  " & _
                    "	JFCurrencyAmt, JPointSalePrice, JMultiUnitID, JMultiUnitText, JTransRate from TStockIOGrid) " & _
                    "        as TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID       " & _
                    "        	left outer join TGoods on TGoods.JID=TStockIOGrid.JGoodsID   " & _
                    "  	left outer join TSupClient on TSupClient.JID=TStockIOBill.JSupClientID   " & _
                    "  	left outer join VSaleCostPrice on VSaleCostPrice.JYear=year(TStockIOBill.JBillDate)   " & _
                    "  	and VSaleCostPrice.JMonth=month(TStockIOBill.JBillDate)   " & _
                    "  	and VSaleCostPrice.JDeptID=TStockIOBill.JDeptID   " & _
                    "  	and VSaleCostPrice.JGoodsID=TStockIOGrid.JGoodsID   " & _
                    "  	inner join TDepartment on TStockIOBill.JDeptID=TDepartment.JID " & _
                    "  where TStockIOBill.JBillType in (1102,1202) and TStockIOBill.JUseID>=0  "
        ' Quantity is converted to the base unit before it is multiplied by the cost. The cost
        ' join applies to both types. So if VSaleCostPrice returns more than one row for a year,
        ' month, department and goods, each matching 1102 or 1202 line repeats once per row. There
        ' is no Try block here. An exception from any call propagates to the caller, and the views
        ' after the failing step are not rebuilt in this call.
        Call PRunTransCmd(strSql)
    End Sub
End Class
