' Rebuilds a fixed set of SQL Server views over the order bill, stock in/out bill, goods,
' department, stock, unit and user tables. It does this by running one drop and one create
' statement per view through PRunTransCmd. Before each create, the code asks PSelectDSWithTrans
' for a sysobjects row with the view's name and drops the view only when such a row comes back, so
' the method can run again on a database where the views already exist. Most views pair a derived
' table of source bill lines, summed per bill and goods, with a derived table of later bills that
' point back through JUseID, and turn the two sums into carried-out, balance and status columns.
' The views are created in a fixed order, and each create is sent as its own command.
Partial Public Class AccountSet
    ''' <summary>
    ''' Takes no arguments and returns nothing; every step works on whatever database
    ''' PSelectDSWithTrans and PRunTransCmd reach. There is no Try block here, so an exception
    ''' raised by either helper leaves the method at that step, and the views after it are not
    ''' rebuilt.
    ''' </summary>
    Private Sub PAfterCreate2008_1_20080920()
        ' Reused for every statement; each view's text starts with a plain assignment that
        ' replaces the whole string, so no text from one view carries into the next.
        Dim strSql As String = ""

        ' Existence test: the first table of the returned data set holds the sysobjects rows whose
        ' name matches, so a count above zero means an object of that name is present. The lookup
        ' is by name alone, not by object type.
        Dim blnExists As Boolean = PSelectDSWithTrans("sysobjects", " where name = 'VOrderBillDetail'").Tables(0).Rows.Count > 0
        ' SQL Server rejects CREATE VIEW for a name already in use, so the old view must be
        ' dropped first; on a database without the view the drop is skipped.
        If blnExists = True Then
            strSql = " Drop View VOrderBillDetail"
            ' Sent as its own command because CREATE VIEW has to be the first statement in its
            ' batch; putting the drop and the create into one text would be rejected.
            PRunTransCmd(strSql)
        End If
        ' Flat line-level listing of order bills: one row per TOrderGrid line, joined to lookup
        ' tables for display names. Every join is a left outer join, so a bill with no grid rows
        ' still yields one row with NULL goods and quantity columns, and a missing lookup row
        ' gives NULL instead of dropping the line.
        strSql = "create View VOrderBillDetail "
        strSql = strSql & "   as select "
        strSql = strSql & "    TOrderBill.JID,"
        strSql = strSql & "TOrderBill.JBillType,TOrderBill.JBillDate,TOrderBill.JBillCode,"
        strSql = strSql & "  TOrderBill.JDeptID, "
        ' A JDeptID of 0 is shown as an empty name; any other ID whose TDepartment row is missing
        ' yields NULL, since this branch has no isnull.
        strSql = strSql & "  JDeptName =case TOrderBill.JDeptID when 0 then '' else TDepartment.JClassName end,"
        strSql = strSql & "  TOrderBill.JSupClientID,  "
        strSql = strSql & "  JSupClientName ="
        ' The supplier/client column switches source by bill type. For type 1303, or type 1301
        ' with JSupplyType 1, it shows the name of the second department (the TDepartment1 alias
        ' joined on JSecondDeptID); otherwise it shows the TSupClient name. Example: a 1301 bill
        ' with JSupplyType 1 and JSecondDeptID 7 shows department 7's name, while the same bill
        ' with any other JSupplyType shows the name for its JSupClientID. Both branches fall back
        ' to an empty string when the join finds nothing.
        strSql = strSql & "case when TOrderBill.JBillType =1303 or (TOrderBill.JBillType=1301 and TOrderBill.JSupplyType=1)   "
        strSql = strSql & " then isnull(TDepartment1.JClassName,'') else isnull(TSupClient.JSupClientName,'') end,  "
        strSql = strSql & "  TOrderBill.JStockID,  "
        ' Same zero-means-empty rule as the department name, applied to the stock lookup.
        strSql = strSql & " JStockName=case TOrderBill.JStockID when 0 then '' else TStock.JClassName end,  "
        strSql = strSql & "  TOrderGrid.JGoodsID,"
        strSql = strSql & "TGoods.JGoodsCode,TGoods.JGoodsName,"
        strSql = strSql & "TGoods.JModel, "
        strSql = strSql & "TOrderGrid.JMultiunitID, "
        strSql = strSql & "TOrderGrid.JMultiunitText, "
        strSql = strSql & "TOrderGrid.JTransRate, "
        ' Grid quantities and amounts are returned per line without aggregation; the status views
        ' below sum them per bill and goods instead.
        strSql = strSql & "  TOrderGrid.JGridQty,TOrderGrid.JChkrQty,"
        strSql = strSql & "TOrderGrid.JGridPrice,TOrderGrid.JDiscRate,TOrderGrid.JGridAmt,   "
        strSql = strSql & "   "
        strSql = strSql & "TOrderBill.JHandleID,   "
        ' The handler name comes from TEmployee through JHandleID, and a JHandleID of 0 gives an
        ' empty string.
        strSql = strSql & "  JEmpName =case TOrderBill.JHandleID when 0 then '' else TEmployee.JEmpName end,"
        strSql = strSql & "TOrderBill.JAskType,  "
        strSql = strSql & "  TOrderBill.JDeliveryDaten, "
        strSql = strSql & "TOrderBill.JUseID,   "
        strSql = strSql & " TOrderBill.JInputrID, "
        ' The entering user's name has no zero test and no isnull, so a JInputrID without a TUser
        ' row shows NULL.
        strSql = strSql & "JInputrName=TUser.JUserName,"
        strSql = strSql & "TOrderBill.JChkrID, "
        strSql = strSql & "  TOrderBill.JChkrID2,"
        strSql = strSql & "TOrderBill.JSupplyType,"
        strSql = strSql & "TOrderBill.JSecondDeptID,   "
        ' Reuses the TDepartment1 alias that also feeds JSupClientName above. For 1303 bills, the
        ' two columns therefore show the same name whenever JSecondDeptID is nonzero and its
        ' department row exists.
        strSql = strSql & "  JSecondDeptName= case TOrderBill.JSecondDeptID when 0 then '' else TDepartment1.JClassName end,  "
        strSql = strSql & "  JChkrName ="
        ' Only the first checker, JChkrID, is resolved to a name through the TUserChkrID alias;
        ' JChkrID2 is returned as the raw ID.
        strSql = strSql & "case TOrderBill.JChkrID when 0 then '' else TUserChkrID.JUserName end,  "
        strSql = strSql & "TOrderBill.JMemo  "
        ' TOrderBill is the driving table; every other table hangs off it or off TOrderGrid.
        strSql = strSql & " From TOrderBill  "
        strSql = strSql & "LEFT OUTER JOIN TEmployee on TOrderBill.JHandleID = TEmployee.JID     "
        ' The grid join fans each bill out into one row per line, so bill-level columns repeat on
        ' every line of the same bill.
        strSql = strSql & " LEFT OUTER JOIN TOrderGrid on TOrderGrid.JBillID = TOrderBill.JID    "
        strSql = strSql & " LEFT OUTER JOIN TGoods on TGoods.JID = TOrderGrid.JGoodsID   "
        strSql = strSql & " LEFT OUTER JOIN TDepartment on TOrderBill.JDeptID = TDepartment.JID   "
        ' Second alias of TDepartment, so the same table can be joined once for JDeptID and once
        ' for JSecondDeptID.
        strSql = strSql & " LEFT OUTER JOIN TDepartment as TDepartment1 on TOrderBill.JSecondDeptID = TDepartment1.JID  "
        strSql = strSql & "LEFT OUTER JOIN TStock on TOrderBill.JStockID = TStock.JID    "
        strSql = strSql & " LEFT OUTER JOIN TUser on TOrderBill.JInputrID = TUser.JID      "
        ' TUser is joined twice in the same way: unaliased for the entering user and as
        ' TUserChkrID for the first checker.
        strSql = strSql & " LEFT OUTER JOIN TUser as TUserChkrID on TOrderBill.JChkrID = TUserChkrID.JID   "
        strSql = strSql & " LEFT OUTER JOIN TSupClient on TOrderBill.JSupClientID = TSupClient.JID   "
        ' Rows with a negative or NULL JUseID are left out. Most views below use the same JUseID
        ' >= 0 cutoff for their source bills, while most of their carried-out subqueries use
        ' JUseID > 0.
        strSql = strSql & "Where TOrderBill.JUseID >=0  "
        ' If a table or column named in the text does not exist, SQL Server rejects the create.
        ' The view then stays absent, because any old one was already dropped.
        PRunTransCmd(strSql)

        ' The name in this filter must match the one in the drop and create texts; with a mismatch
        ' nothing would be dropped and the create would fail on an existing view.
        blnExists = PSelectDSWithTrans("sysobjects", " where name = 'VRepairCarryOutStatus'").Tables(0).Rows.Count > 0
        If blnExists = True Then
            strSql = " Drop VIEW VRepairCarryOutStatus"
            PRunTransCmd(strSql)
        End If
        ' Compares, per bill and goods, the checked quantity on order bills of type 1303 with the
        ' quantity on stock in/out bills of type 1203 that name that bill through JUseBillType
        ' 1303 and JUseID. The inner query also groups by JUseID, so its HAVING clause can filter
        ' on it; every filtered column is a grouping column, so HAVING keeps the same rows WHERE
        ' would. The outer subquery sums JGridQty per JUseID and goods, and the join on both
        ' columns attaches that total to each line group.
        strSql = " create VIEW VRepairCarryOutStatus " _
        & "         as " _
        & "  select VOrderBill.JID,VOrderBill.JBillType,VOrderBill.JBillDate,VOrderBill.JBillCode," _
        & "         VOrderBill.JDeptID,JDeptName=TDepartment.JClassName,VOrderBill.JStockID,JStockName=TStock.JClassName," _
        & "         JSecondDeptID=VOrderBill.JSecondDeptID,JSecondDeptName=isnull(TSecondDepartment.JClassName,'')," _
        & "         VOrderBill.JGoodsID,TGoods.JBarCode,TGoods.JGoodsCode,TGoods.JGoodsName,TGoods.JModel," _
        & "       JUnit=case VOrderBill.JMultiUnitID when 0 then TGoods.JUnit else  TMultiUnit.JUnit  end,      " _
        & "  VOrderBill.JMultiUnitID,VOrderBill.JMultiUnitText,VOrderBill.JTransRate," _
        & "        JRepairQty=VOrderBill.JChkrQty,JCarryOutQty=isnull(VMoveOutBill.JGridQty,0)," _
        & "         JBalanceQty=case when VOrderBill.JChkrQty>isnull(VMoveOutBill.JGridQty,0) " _
        & "          then VOrderBill.JChkrQty-isnull(VMoveOutBill.JGridQty,0) else 0 end," _
        & "         JCarryOutStatus=case when VOrderBill.JChkrQty>isnull(VMoveOutBill.JGridQty,0) then 0 else 1 end" _
        & "         from ( 	" _
        & "       select TOrderBill.JID,TOrderBill.JBillType,TOrderBill.JBillDate,TOrderBill.JBillCode, " _
        & " 	        TOrderBill.JDeptID,TOrderBill.JStockID,TOrderBill.JSecondDeptID,TOrderGrid.JGoodsID, " _
        & "                 TOrderGrid.JMultiUnitID,TOrderGrid.JMultiUnitText,TOrderGrid.JTransRate," _
        & "	        JChkrQty=sum(TOrderGrid.JChkrQty)  	" _
        & "	        from TOrderBill  	" _
        & "	        left outer join TOrderGrid on TOrderGrid.JBillID=TOrderBill.JID  " _
        & " 	        group by TOrderBill.JID,TOrderBill.JBillType,TOrderBill.JBillDate,TOrderBill.JBillCode, " _
        & " 	        TOrderBill.JDeptID,TOrderBill.JStockID,TOrderBill.JSecondDeptID,TOrderBill.JUseID,TOrderGrid.JGoodsID," _
        & "                 TOrderGrid.JMultiUnitID,TOrderGrid.JMultiUnitText,TOrderGrid.JTransRate" _
        & "	        having TOrderBill.JBillType=1303 and TOrderBill.JUseID>=0            " _
        & " )         " _
        & " as VOrderBill           " _
        & " left outer join (select TStockIOBill.JBillType,TStockIOBill.JUseID,TStockIOBill.JUseBillType," _
        & "         TStockIOGrid.JGoodsID,JGridQty=sum(TStockIOGrid.JGridQty) " _
        & "  from TStockIOBill left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID" _
        & "         group by TStockIOBill.JBillType,TStockIOBill.JUseID,TStockIOBill.JUseBillType,TStockIOGrid.JGoodsID" _
        & "         having TStockIOBill.JBillType=1203 and TStockIOBill.JUseBillType=1303 and TStockIOBill.JUseID>0)" _
        & "         as VMoveOutBill on VMoveOutBill.JUseID=VOrderBill.JID and VMoveOutBill.JGoodsID=VOrderBill.JGoodsID" _
        & "         left outer join TDepartment on TDepartment.JID=VOrderBill.JDeptID" _
        & "         left outer join TDepartment as TSecondDepartment on TSecondDepartment.JID=VOrderBill.JSecondDeptID" _
        & "         left outer join TStock on TStock.JID=VOrderBill.JStockID" _
        & "         left outer join TGoods on TGoods.JID=VOrderBill.JGoodsID" _
        & "        LEFT outer join TMultiUnit on TMultiUnit.JID=VOrderBill.JMultiUnitID"
        ' Worked example for the columns built above: a 1303 line with JChkrQty 10 and 4 units
        ' moved out gives JCarryOutQty 4, JBalanceQty 6 and JCarryOutStatus 0; with 12 moved out
        ' it gives 12, 0 and 1. With no 1203 bill at all, isnull turns the missing sum into 0, so
        ' the balance is the full 10. The moved-out sum is matched on bill and goods only, so a
        ' goods listed on the order under two unit IDs gets the same moved-out total on both rows.
        PRunTransCmd(strSql)

        ' This view reads VDeptRelation, which this method does not create, so that view must
        ' already exist for the create below to succeed.
        blnExists = PSelectDSWithTrans("sysobjects", " where name = 'VAllotMoveOutCarryOutStatus'").Tables(0).Rows.Count > 0
        If blnExists = True Then
            strSql = " Drop VIEW VAllotMoveOutCarryOutStatus"
            PRunTransCmd(strSql)
        End If
        ' Takes order bills of type 1304 with JUseID >= 0, JChkrID above 0, and a department and
        ' second department that map to the same JIndieDeptID in VDeptRelation. Their summed
        ' JGridQty is compared with stock in/out bills of type 1203 that point back through
        ' JUseBillType 1304. Each scalar subquery must return at most one row per JDeptID, or SQL
        ' Server raises an error when the view is read; if either returns no row, the comparison
        ' is unknown and the bill is excluded. JGridPrice is the amount-weighted average: amounts
        ' 30 and 20 over quantities 2 and 3 give round(50/5,6) = 10, and the price is 0 when the
        ' quantity sum is 0.
        strSql = "create VIEW VAllotMoveOutCarryOutStatus " _
        & "           as select VAllotBill.JID,VAllotBill.JBillType,VAllotBill.JBillDate,VAllotBill.JBillCode, " _
        & "           VAllotBill.JDeptID,JDeptName=TDepartment.JClassName,VAllotBill.JStockID,JStockName=isnull(TStock.JClassName,''), " _
        & "           JSecondDeptID=VAllotBill.JSecondDeptID,JSecondDeptName=isnull(TSecondDepartment.JClassName,''), " _
        & "           VAllotBill.JGoodsID,TGoods.JBarCode,TGoods.JGoodsCode,TGoods.JGoodsName,TGoods.JModel, " _
        & "        JUnit=case VAllotBill.JMultiUnitID when 0 then TGoods.JUnit else  TMultiUnit.JUnit  end," _
        & "        VAllotBill.JMultiUnitID,VAllotBill.JMultiUnitText,VAllotBill.JTransRate," _
        & "        VAllotBill.JGridPrice, " _
        & "           JAllotQty=VAllotBill.JGridQty,JCarryOutQty=isnull(VMoveOutBill.JGridQty,0), " _
        & "           JBalanceQty=case when VAllotBill.JGridQty>isnull(VMoveOutBill.JGridQty,0) " _
        & "            then VAllotBill.JGridQty-isnull(VMoveOutBill.JGridQty,0) else 0 end, " _
        & "           JCarryOutStatus=case when VAllotBill.JGridQty>isnull(VMoveOutBill.JGridQty,0) then 0 else 1 end " _
        & "           from  	 " _
        & "( 	select TAllotBill.JID,TAllotBill.JBillType,TAllotBill.JBillDate,TAllotBill.JBillCode,  " _
        & "	        TAllotBill.JDeptID,TAllotBill.JStockID,TAllotBill.JSecondDeptID,TAllotGrid.JGoodsID,  " _
        & "	        JGridQty=sum(TAllotGrid.JGridQty),JGridPrice=case sum(TAllotGrid.JGridQty) when 0 then 0 " _
        & "    	        else round(sum(TAllotGrid.JGridAmt)/sum(TAllotGrid.JGridQty),6) end  ," _
        & "                TAllotGrid.JMultiUnitID,TAllotGrid.JMultiUnitText,TAllotGrid.JTransRate       " _
        & " 	        from TOrderBill as TAllotBill  " _
        & "  	        left outer join TOrderGrid as TAllotGrid on TAllotGrid.JBillID=TAllotBill.JID   " _
        & "  	        where TAllotBill.JBillType=1304 and TAllotBill.JUseID>=0 and JChkrID >0 " _
        & "   	        and (select JIndieDeptID from VDeptRelation where JDeptID=TAllotBill.JDeptID) " _
        & "   	        =(select JIndieDeptID from VDeptRelation where JDeptID=TAllotBill.JSecondDeptID)" _
        & "   	        group by TAllotBill.JID,TAllotBill.JBillType,TAllotBill.JBillDate,TAllotBill.JBillCode,  " _
        & "    	        TAllotBill.JDeptID,TAllotBill.JStockID,TAllotBill.JSecondDeptID,TAllotBill.JUseID,TAllotGrid.JGoodsID," _
        & "                TAllotGrid.JMultiUnitID,TAllotGrid.JMultiUnitText,TAllotGrid.JTransRate          " _
        & "  )            as VAllotBill             " _
        & "           left outer join (select TStockIOBill.JUseID,TStockIOGrid.JGoodsID,JGridQty=sum(TStockIOGrid.JGridQty)" _
        & "           from TStockIOBill left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID  " _
        & "          where TStockIOBill.JBillType=1203 and TStockIOBill.JUseBillType=1304 and TStockIOBill.JUseID>0" _
        & "           group by TStockIOBill.JUseID,TStockIOBill.JUseBillType,TStockIOGrid.JGoodsID)  " _
        & "          as VMoveOutBill on VMoveOutBill.JUseID=VAllotBill.JID and VMoveOutBill.JGoodsID=VAllotBill.JGoodsID  " _
        & "          left outer join TDepartment on TDepartment.JID=VAllotBill.JDeptID  " _
        & "          left outer join TDepartment as TSecondDepartment on TSecondDepartment.JID=VAllotBill.JSecondDeptID  " _
        & "          left outer join TStock on TStock.JID=VAllotBill.JStockID  " _
        & "          left outer join TGoods on TGoods.JID=VAllotBill.JGoodsID " _
        & "        LEFT outer join TMultiUnit on TMultiUnit.JID=VAllotBill.JmultiUnitID"
        ' Here the filters sit in WHERE, so rows are dropped before grouping. JStockName gets
        ' isnull, while JDeptName can still be NULL when the department row is missing. The
        ' balance follows the same comparison as the previous view: JGridQty 8 with 8 moved out
        ' gives balance 0 and status 1.
        PRunTransCmd(strSql)

        ' The next view links two bill types held in the same TOrderBill table, so both of its
        ' derived tables alias TOrderBill and TOrderGrid under different names.
        blnExists = PSelectDSWithTrans("sysobjects", " where name = 'VRepairAllotCarryOutStatus'").Tables(0).Rows.Count > 0
        If blnExists = True Then
            strSql = " Drop VIEW VRepairAllotCarryOutStatus"
            PRunTransCmd(strSql)
        End If
        ' Sums the checked quantity per 1303 bill and goods, then subtracts the JGridQty of 1304
        ' bills whose JUseID names that 1303 bill; the aliases TRepairBill and TAllotBill keep the
        ' two roles apart. The 1304 side has no checker filter, so any 1304 bill with JUseID > 0
        ' adds to the carried-out total. JSupClientID and JSupplyType in this view come from
        ' TGoods, not from the bill.
        strSql = " create VIEW VRepairAllotCarryOutStatus" _
        & "         as select VRepairBill.JID,VRepairBill.JBillType,VRepairBill.JBillDate,VRepairBill.JBillCode," _
        & "         VRepairBill.JDeptID,JDeptName=TDepartment.JClassName,VRepairBill.JStockID,JStockName=TStock.JClassName," _
        & "         JSecondDeptID=VRepairBill.JSecondDeptID,JSecondDeptName=isnull(TSecondDepartment.JClassName,'')," _
        & "         TGoods.JSupClientID,TGoods.JSupplyType,VRepairBill.JGoodsID,TGoods.JBarCode," _
        & "         TGoods.JGoodsCode,TGoods.JGoodsName,TGoods.JModel," _
        & "      VRepairBill.JMultiUnitID,VRepairBill.JMultiUnitText,VRepairBill.JTransRate," _
        & "        JUnit=case VRepairBill.JMultiUnitID when 0 then TGoods.JUnit else  TMultiUnit.JUnit  end," _
        & "        JRepairQty=VRepairBill.JChkrQty,JCarryOutQty=isnull(VAllotBill.JGridQty,0)," _
        & "          JBalanceQty=case when VRepairBill.JChkrQty>isnull(VAllotBill.JGridQty,0) " _
        & "          then VRepairBill.JChkrQty-isnull(VAllotBill.JGridQty,0) else 0 end," _
        & "         JCarryOutStatus=case when VRepairBill.JChkrQty>isnull(VAllotBill.JGridQty,0) then 0 else 1 end" _
        & "         from        ( 	" _
        & "       select TRepairBill.JID,TRepairBill.JBillType,TRepairBill.JBillDate,TRepairBill.JBillCode, " _
        & " 	        TRepairBill.JDeptID,TRepairBill.JStockID,TRepairBill.JSecondDeptID,TRepairGrid.JGoodsID," _
        & "                 TRepairGrid.JMultiUnitID,TRepairGrid.JMultiUnitText,TRepairGrid.JTransRate," _
        & "	        JChkrQty=sum(TRepairGrid.JChkrQty)  	" _
        & "	        from TOrderBill as TRepairBill  	" _
        & "	        left outer join TOrderGrid as TRepairGrid on TRepairGrid.JBillID=TRepairBill.JID  " _
        & "	        where TRepairBill.JBillType=1303 and TRepairBill.JUseID>=0 " _
        & " 	        group by TRepairBill.JID,TRepairBill.JBillType,TRepairBill.JBillDate,TRepairBill.JBillCode, " _
        & " 	        TRepairBill.JDeptID,TRepairBill.JStockID,TRepairBill.JSecondDeptID,TRepairBill.JUseID,TRepairGrid.JGoodsID," _
        & "                     TRepairGrid.JMultiUnitID,TRepairGrid.JMultiUnitText,TRepairGrid.JTransRate      " _
        & "  )         " _
        & " as VRepairBill           " _
        & "          left outer join          " _
        & "         (select TAllotBill.JUseID,TAllotGrid.JGoodsID,JGridQty=sum(TAllotGrid.JGridQty)          " _
        & "          from TOrderBill as TAllotBill         " _
        & "         left outer join TOrderGrid as TAllotGrid on TAllotGrid.JBillID=TAllotBill.JID         " _
        & "         where TAllotBill.JBillType=1304 and TAllotBill.JUseID>0         " _
        & "         group by TAllotBill.JUseID,TAllotGrid.JGoodsID)         " _
        & "         as VAllotBill on VAllotBill.JUseID=VRepairBill.JID and VAllotBill.JGoodsID=VRepairBill.JGoodsID         " _
        & "         left outer join TDepartment on TDepartment.JID=VRepairBill.JDeptID         " _
        & "         left outer join TDepartment as TSecondDepartment on TSecondDepartment.JID=VRepairBill.JSecondDeptID         " _
        & "         left outer join TStock on TStock.JID=VRepairBill.JStockID         " _
        & "         left outer join TGoods on TGoods.JID=VRepairBill.JGoodsID" _
        & "        LEFT outer join TMultiUnit on TMultiUnit.JID=VRepairBill.JmultiUnitID"
        ' Example: a 1303 bill with JChkrQty 5 for a goods, and two 1304 bills taking 2 and 3 of
        ' it, gives JCarryOutQty 5, JBalanceQty 0 and JCarryOutStatus 1. JUnit takes TGoods.JUnit
        ' when JMultiUnitID is 0, otherwise the unit of the TMultiUnit row.
        PRunTransCmd(strSql)

        ' This view and VLFlowPurchStatus2 read TDeptPara, which must already exist for their
        ' creates to succeed.
        blnExists = PSelectDSWithTrans("sysobjects", " where name = 'VLFlowSaleStatus'").Tables(0).Rows.Count > 0
        If blnExists = True Then
            strSql = " Drop VIEW VLFlowSaleStatus"
            PRunTransCmd(strSql)
        End If
        ' Source lines are stock in/out bills of type 1201 with JPurchSaleMethod 5001, or of type
        ' 1199 with any method. They are limited to departments that have a TDeptPara row with
        ' JParaID 7007 and JPara 1, and to JUseID >= 0; JPurchSaleMethod is in the GROUP BY so
        ' HAVING may name it. Carried-out lines are type 1202 bills whose JUseBillType is 1201 or
        ' 1199. For type 1201 only the positive comparison is made. Type 1199 follows the sign of
        ' JGridQty, so a negative line stays open while its carried-out total is still above it.
        strSql = "create VIEW VLFlowSaleStatus " _
        & "    	as SELECT VSaleBill.JID, VSaleBill.JBillType, VSaleBill.JBillDate, VSaleBill.JBillCode,  " _
        & "    	VSaleBill.JDeptID, JDeptName = TDepartment.JClassName, VSaleBill.JStockID,  " _
        & "    	JStockName = TStock.JClassName, VSaleBill.JGoodsID, TGoods.JBarCode,  " _
        & "    	TGoods.JGoodsCode, TGoods.JGoodsName, TGoods.JModel, " _
        & "               JUnit=case VSaleBill.JMultiUnitID when 0 then TGoods.JUnit else  TMultiUnit.JUnit  end," _
        & "              VSaleBill.JMultiUnitID,VSaleBill.JMultiUnitText,VSaleBill.JTransRate, " _
        & "    	VSaleBill.JGridQty, JCarryOutQty = isnull(VStockOutBill.JGridQty, 0),  " _
        & "    	JBalanceQty = CASE VSaleBill.JBillType WHEN 1201 THEN  " _
        & "    	CASE WHEN VSaleBill.JGridQty > isnull(VStockOutBill.JGridQty, 0)  " _
        & "    	THEN VSaleBill.JGridQty - isnull(VStockOutBill.JGridQty, 0)  ELSE 0 END  " _
        & "    	WHEN 1199 THEN CASE WHEN VSaleBill.JGridQty>0 THEN  " _
        & "    	CASE WHEN VSaleBill.JGridQty>isnull(VStockOutBill.JGridQty,0)    " _
        & "    	THEN VSaleBill.JGridQty-isnull(VStockOutBill.JGridQty,0) ELSE 0 END ELSE   " _
        & "    	CASE WHEN VSaleBill.JGridQty<isnull(VStockOutBill.JGridQty,0)    " _
        & "    	THEN VSaleBill.JGridQty-isnull(VStockOutBill.JGridQty,0) ELSE 0 END END END, " _
        & "                    VSaleBill.JGridPrice," _
        & "    	JCarryOutStatus = CASE VSaleBill.JBillType WHEN 1201 THEN CASE WHEN VSaleBill.JGridQty   " _
        & "    	> isnull(VStockOutBill.JGridQty, 0)  " _
        & "    	THEN 0 ELSE 1 END WHEN 1199 THEN CASE WHEN VSaleBill.JGridQty>0 THEN   " _
        & "    	  CASE WHEN VSaleBill.JGridQty > isnull(VStockOutBill.JGridQty,0) THEN 0 ELSE 1 END ELSE  " _
        & "    	 CASE WHEN VSaleBill.JGridQty < isnull(VStockOutBill.JGridQty,0) THEN 0 ELSE 1 END  END END            " _
        & "   FROM            " _
        & "    (  SELECT TStockIOBill.JID, TStockIOBill.JBillType, TStockIOBill.JBillDate,  " _
        & "    	        TStockIOBill.JBillCode, TStockIOBill.JDeptID, TStockIOBill.JStockID,  " _
        & "    	        TStockIOBill.JUseID, TStockIOGrid.JGoodsID,  " _
        & "              TStockIOGrid.JMultiUnitID,TStockIOGrid.JMultiUnitText,TStockIOGrid.JTransRate, " _
        & "    	        JGridQty = SUM(TStockIOGrid.JGridQty),  " _
        & "    	        JGridPrice = CASE SUM(TStockIOGrid.JGridQty)  " _
        & "    	        WHEN 0 THEN 0.0 ELSE round(SUM(TStockIOGrid.JGridAmt)  " _
        & "    	        / SUM(TStockIOGrid.JGridQty), 6) END  " _
        & "         FROM TStockIOBill LEFT OUTER JOIN  " _
        & "    	        TStockIOGrid ON TStockIOGrid.JBillID = TStockIOBill.JID  " _
        & "         GROUP BY TStockIOBill.JID, TStockIOBill.JBillType,  " _
        & "    	        TStockIOBill.JPurchSaleMethod, TStockIOBill.JBillDate,  " _
        & "    	        TStockIOBill.JBillCode, TStockIOBill.JOperType, TStockIOBill.JDeptID,  " _
        & "    	        TStockIOBill.JStockID, TStockIOBill.JUseID, TStockIOGrid.JGoodsID, " _
        & "            TStockIOGrid.JMultiUnitID,TStockIOGrid.JMultiUnitText,TStockIOGrid.JTransRate          " _
        & "         HAVING ((TStockIOBill.JBillType = 1201 AND  " _
        & "    	        TStockIOBill.JPurchSaleMethod = 5001) OR  " _
        & "    	        TStockIOBill.JBillType = 1199) AND TStockIOBill.JDeptID IN  " _
        & "                        (SELECT JDeptID " _
        & "                         FROM TDeptPara " _
        & "                         WHERE JParaID = 7007 AND JPara = 1) AND TStockIOBill.JUseID >= 0       " _
        & "       )             " _
        & "    AS VSaleBill LEFT OUTER JOIN   " _
        & "         (SELECT TStockIOBill.JBillType, TStockIOBill.JUseID, TStockIOBill.JUseBillType,   " _
        & "    	           TStockIOGrid.JGoodsID, JGridQty = SUM(TStockIOGrid.JGridQty)  " _
        & "           FROM TStockIOBill LEFT OUTER JOIN   " _
        & "    	          TStockIOGrid ON TStockIOGrid.JBillID = TStockIOBill.JID   " _
        & "           GROUP BY TStockIOBill.JBillType, TStockIOBill.JUseID,   " _
        & "    	          TStockIOBill.JUseBillType,   " _
        & "    	          TStockIOGrid.JGoodsID  " _
        & "           HAVING TStockIOBill.JBillType = 1202 AND TStockIOBill.JUseBillType IN (1201,  " _
        & "    	          1199) AND TStockIOBill.JUseID > 0) AS VStockOutBill ON  " _
        & "         VStockOutBill.JUseID = VSaleBill.JID AND  " _
        & "         VStockOutBill.JGoodsID = VSaleBill.JGoodsID       " _
        & "       LEFT OUTER JOIN    TStock ON TStock.JID = VSaleBill.JStockID    " _
        & "        LEFT OUTER JOIN    TDepartment ON TDepartment.JID = VSaleBill.JDeptID     " _
        & "         LEFT OUTER JOIN   TGoods ON TGoods.JID = VSaleBill.JGoodsID      " _
        & "          LEFT outer join   TMultiUnit on TMultiUnit.JID=VSaleBill.JMultiUnitID"
        ' Worked numbers for type 1199: JGridQty -5 with -2 carried out gives -5 < -2, so
        ' JBalanceQty is -3 and JCarryOutStatus 0; with -5 carried out, the balance is 0 and the
        ' status 1. A positive 1199 line behaves like a 1201 line. The CASE on JBillType has no
        ' ELSE, so any other type would get a NULL balance and status, but HAVING admits only 1201
        ' and 1199. JGridPrice is 0.0 when the quantity sum is 0, which keeps the division from
        ' running on zero.
        PRunTransCmd(strSql)

        blnExists = PSelectDSWithTrans("sysobjects", " where name = 'VSupInSaleStatus'").Tables(0).Rows.Count > 0
        If blnExists = True Then
            strSql = " Drop VIEW VSupInSaleStatus"
            PRunTransCmd(strSql)
        End If
        strSql = "create VIEW VSupInSaleStatus " _
        & "         as select VDeptOrderBill.JID,VDeptOrderBill.JBillType,VDeptOrderBill.JBillDate, " _
        & "          VDeptOrderBill.JBillCode,VDeptOrderBill.JDeptID,JDeptName=TDepartment.JClassName, " _
        & "          VDeptOrderBill.JStockID,JStockName=TStock.JClassName,VDeptOrderBill.JSecondDeptID, " _
        & "          JSecondDeptName=isnull(TSecondDepartment.JClassName,''), " _
        & "            JGridUseBillType=case when VDeptOrderBill.JGridUseID>0 then 1303 else 0 end, " _
        & "            VDeptOrderBill.JGridUseID,VDeptOrderBill.JGoodsID,TGoods.JBarCode,TGoods.JGoodsCode, " _
        & "          TGoods.JGoodsName,TGoods.JModel, " _
        & "        JUnit =case VDeptOrderBill.JMultiUnitID when 0 then TGoods.JUnit else TMultiUnit.JUnit end," _
        & "        VDeptOrderBill.JMultiUnitID,VDeptOrderBill.JMultiUnitText,VDeptOrderBill.JTransRate," _
        & "        VDeptOrderBill.JChkrQty,VDeptOrderBill.JChkrPrice, " _
        & "          VDeptOrderBill.JChkrAmt,JCarryOutQty=isnull(VSupInSaleBill.JGridQty,0), " _
        & "            JCarryOutAmt=round(isnull(VSupInSaleBill.JGridQty,0)*VDeptOrderBill.JChkrPrice,2), " _
        & "            JBalanceQty=case when VDeptOrderBill.JChkrQty>=0 then case " _
        & "           when VDeptOrderBill.JChkrQty>isnull(VSupInSaleBill.JGridQty,0) " _
        & "             then VDeptOrderBill.JChkrQty-isnull(VSupInSaleBill.JGridQty,0) else 0 end else  " _
        & "           case when VDeptOrderBill.JChkrQty<isnull(VSupInSaleBill.JGridQty,0) " _
        & "             then VDeptOrderBill.JChkrQty-isnull(VSupInSaleBill.JGridQty,0) else 0 end end," _
        & "            JBalanceAmt=case when VDeptOrderBill.JChkrAmt>=0 then  " _
        & "            case when VDeptOrderBill.JChkrAmt>round(isnull(VSupInSaleBill.JGridQty,0)*VDeptOrderBill.JChkrPrice,2)" _
        & "            then VDeptOrderBill.JChkrAmt-round(isnull(VSupInSaleBill.JGridQty,0)*VDeptOrderBill.JChkrPrice,2) else 0 end " _
        & "             else case when VDeptOrderBill.JChkrAmt<round(isnull(VSupInSaleBill.JGridQty,0)*VDeptOrderBill.JChkrPrice,2)" _
        & "            then VDeptOrderBill.JChkrAmt-round(isnull(VSupInSaleBill.JGridQty,0)*VDeptOrderBill.JChkrPrice,2) else 0 end end," _
        & "            JCarryOutStatus=case when VDeptOrderBill.JChkrQty>=0 then  " _
        & "            case when VDeptOrderBill.JChkrQty>isnull(VSupInSaleBill.JGridQty,0) then 0 else 1 end else  " _
        & "             case when VDeptOrderBill.JChkrQty<isnull(VSupInSaleBill.JGridQty,0) then 0 else 1 end end," _
        & "          VDeptOrderBill.JReceivingInform " _
        & "            from           " _
        & "           (select TOrderBill.JID,TOrderBill.JBillType,TOrderBill.JBillDate,TOrderBill.JBillCode, " _
        & "            TOrderBill.JDeptID,TOrderBill.JStockID,TOrderBill.JSecondDeptID,TOrderBill.JUseID, " _
        & "            JGridUseID=TOrderGrid.JUseID, " _
        & "            TOrderGrid.JGoodsID,TOrderGrid.JMultiUnitID,TOrderGrid.JMultiUnitText,TOrderGrid.JTransRate," _
        & "        JGridQty=sum(TOrderGrid.JGridQty),JGridPrice=case sum(TOrderGrid.JGridQty) when 0 then 0 " _
        & "           else sum(TOrderGrid.JGridAmt)/sum(TOrderGrid.JGridQty) end,JGridAmt=sum(TOrderGrid.JGridAmt), " _
        & "            JChkrQty=sum(TOrderGrid.JChkrQty),JChkrPrice=case sum(TOrderGrid.JChkrQty) when 0 then 0  " _
        & "           else sum(round(TOrderGrid.JChkrQty*TOrderGrid.JGridPrice*TOrderGrid.JDiscRate,2))/sum(TOrderGrid.JChkrQty) end, " _
        & "            JChkrAmt=sum(round(TOrderGrid.JChkrQty*TOrderGrid.JGridPrice*TOrderGrid.JDiscRate,2)),TOrderGrid.JReceivingInform " _
        & "            from TOrderBill " _
        & "         left outer join TOrderGrid on TOrderGrid.JBillID=TOrderBill.JID " _
        & "            where TOrderBill.JBillType=1301 and TOrderBill.JChkrID2>0 and TOrderBill.JUseID>=0  " _
        & "             and TOrderBill.JSupplyType=1 and TOrderGrid.JChkrQty>0 " _
        & "            group by TOrderBill.JID,TOrderBill.JBillType,TOrderBill.JBillDate,TOrderBill.JBillCode,TOrderBill.JDeptID, " _
        & "            TOrderBill.JStockID,TOrderBill.JSecondDeptID,TOrderBill.JUseID,TOrderGrid.JUseID,TOrderGrid.JGoodsID,TOrderGrid.JReceivingInform, " _
        & "        TOrderGrid.JMultiUnitID,TOrderGrid.JMultiUnitText,TOrderGrid.JTransRate)               " _
        & " as VDeptOrderBill         " _
        & "          left outer join             " _
        & "         (select TStockIOBill.JBillType,TStockIOBill.JUseID,TStockIOBill.JUseBillType,JGridUseBillType=TStockIOGrid.JUseBillType," _
        & "            JGridUseID=TStockIOGrid.JUseID,TStockIOGrid.JGoodsID,JGridQty=sum(TStockIOGrid.JGridQty)         " _
        & "            from TStockIOBill left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID         " _
        & "            where TStockIOBill.JBillType=1206 and TStockIOBill.JUseBillType=1301 and TStockIOBill.JUseID>=0  " _
        & "             and TStockIOBill.JDeptID in (select JID from TDepartment where JDeptType = 30) " _
        & "            and TStockIOBill.JSecondDeptID in (select JID from TDepartment where JDeptType between 1 and 19) " _
        & "            group by TStockIOBill.JBillType,TStockIOBill.JUseID,TStockIOBill.JUseBillType,TStockIOGrid.JUseBillType," _
        & "           TStockIOGrid.JUseID,TStockIOGrid.JGoodsID)           " _
        & "           as VSupInSaleBill             on VSupInSaleBill.JUseID=VDeptOrderBill.JID and VSupInSaleBill.JUseBillType=VDeptOrderBill.JBillType " _
        & "            and VSupInSaleBill.JGridUseID=VDeptOrderBill.JGridUseID " _
        & "            and VSupInSaleBill.JGoodsID=VDeptOrderBill.JGoodsID " _
        & "            left outer join TStock on TStock.JID=VDeptOrderBill.JStockID " _
        & "            left outer join TDepartment on TDepartment.JID=VDeptOrderBill.JDeptID  " _
        & "           left outer join TDepartment as TSecondDepartment on TSecondDepartment.JID=VDeptOrderBill.JSecondDeptID" _
        & "            left outer join TGoods on TGoods.JID=VDeptOrderBill.JGoodsID " _
        & "      left outer join TMultiUnit on TMultiUnit.JID=VDeptOrderBill.JMultiUnitID  "
        ' Carried-out lines are type 1206 stock bills that point at a 1301 bill, whose department
        ' has JDeptType 30 and whose second department has JDeptType 1 to 19. They are matched on
        ' bill, bill type, grid JUseID and goods. Continuing the example, carrying out 1 of the 3
        ' gives JCarryOutQty 1, JCarryOutAmt round(9.333...,2) = 9.33, JBalanceQty 2, JBalanceAmt
        ' 28.00 - 9.33 = 18.67 and status 0. Only lines with JChkrQty > 0 are summed, so the
        ' quantity is positive and the JChkrQty >= 0 branches are the ones taken.
        PRunTransCmd(strSql)

        ' The next view walks a chain of bills; each bill-to-bill link matches JBillType against
        ' the referencing JUseBillType and JID against JUseID.
        blnExists = PSelectDSWithTrans("sysobjects", " where name = 'VAutoBuildInSaleBill2'").Tables(0).Rows.Count > 0
        If blnExists = True Then
            strSql = " Drop VIEW VAutoBuildInSaleBill2"
            PRunTransCmd(strSql)
        End If
        ' Lists type 1106 stock bills (department JDeptType 1 to 19, second department JDeptType
        ' 30) that point through JUseID to a type 1206 bill, which in turn points to a 1301 order
        ' bill with JChkrID2 above 0 and JSupplyType 1. The WHERE filters on TInSupSaleBill,
        ' TOrderBill and TOrderGrid make each of those left joins act as a required match, and
        ' goods must agree at every step. A 1106 bill is left out once its ID appears as JUseID on
        ' a 1206 grid row whose JUseBillType is 1106. NOT IN returns nothing at all if that
        ' subquery yields a NULL JUseID.
        strSql = " create VIEW VAutoBuildInSaleBill2 " _
        & "          as select VDeptInSupBill.JID,VDeptInSupBill.JBillType,VDeptInSupBill.JBillDate, " _
        & "          VDeptInSupBill.JBillCode,VDeptInSupBill.JDeptID,JDeptName=TDepartment.JClassName, " _
        & "          VDeptInSupBill.JStockID,JStockName=TStock.JClassName,VDeptInSupBill.JSecondDeptID, " _
        & "          JSecondDeptName=isnull(TSecondDepartment.JClassName,''),VClientRepairBill.JJoinSaleID, " _
        & "          VDeptInSupBill.JGoodsID,TGoods.JBarCode,TGoods.JGoodsCode,TGoods.JGoodsName,TGoods.JModel, " _
        & "          JUnit =case VDeptInSupBill.JMultiUnitID when 0 then TGoods.JUnit else TMultiUnit.JUnit end," _
        & "        VDeptInSupBill.JMultiUnitID,VDeptInSupBill.JMultiUnitText,VDeptInSupBill.JTransRate," _
        & "        VDeptInSupBill.JGridQty,JGridPrice=isnull(VClientRepairBill.JGridPrice,0), " _
        & "          JGridAmt=round(VDeptInSupBill.JGridQty*isnull(VClientRepairBill.JGridPrice,0),2) " _
        & "          from " _
        & "          (select TDeptInPurchBill.JID,TDeptInPurchBill.JBillType,TDeptInPurchBill.JBillDate, " _
        & "          TDeptInPurchBill.JBillCode,TDeptInPurchBill.JDeptID,TDeptInPurchBill.JStockID, " _
        & "          TDeptInPurchBill.JSecondDeptID,JUseID=isnull(TOrderGrid.JUseID,0), " _
        & "          TDeptInPurchGrid.JGoodsID," _
        & "        TDeptInPurchGrid.JMultiUnitID,TDeptInPurchGrid.JMultiUnitText,TDeptInPurchGrid.JTransRate," _
        & "        JGridQty=sum(TDeptInPurchGrid.JGridQty) " _
        & "          from TStockIOBill as TDeptInPurchBill " _
        & "          left outer join TStockIOGrid as TDeptInPurchGrid  " _
        & "           on TDeptInPurchGrid.JBillID=TDeptInPurchBill.JID " _
        & "          left outer join TStockIOBill as TInSupSaleBill  " _
        & "         on TInSupSaleBill.JBillType=TDeptInPurchBill.JUseBillType " _
        & "          and TInSupSaleBill.JID=TDeptInPurchBill.JUseID " _
        & "          left outer join TStockIOGrid as TInSupSaleGrid  " _
        & "         on TInSupSaleGrid.JBillID=TInSupSaleBill.JID " _
        & "          and TInSupSaleGrid.JGoodsID=TDeptInPurchGrid.JGoodsID " _
        & "          left outer join TOrderBill on TOrderBill.JBillType=TInSupSaleBill.JUseBillType  " _
        & "          and TOrderBill.JID=TInSupSaleBill.JUseID  " _
        & "          left outer join TOrderGrid on TOrderGrid.JBillID=TOrderBill.JID  " _
        & "          and TOrderGrid.JGoodsID=TInSupSaleGrid.JGoodsID  " _
        & "          where TDeptInPurchBill.JBillType=1106 and TDeptInPurchBill.JUseID>0  " _
        & "          and TDeptInPurchBill.JDeptID in (select JID from TDepartment where JDeptType between 1 and 19)" _
        & "         and TDeptInPurchBill.JSecondDeptID in (select JID from TDepartment where JDeptType = 30)  " _
        & "          and TDeptInPurchBill.JUseBillType = 1206  " _
        & "          and TDeptInPurchBill.JID not in (select VDeptInSaleGrid.JUseID from TStockIOBill as VDeptInSaleBill " _
        & "          left outer join TStockIOGrid as VDeptInSaleGrid on VDeptInSaleGrid.JBillID=VDeptInSaleBill.JID " _
        & "         where VDeptInSaleBill.JBillType=1206 and VDeptInSaleGrid.JUseBillType=1106)  " _
        & "          and TInSupSaleBill.JBillType=1206 and TInSupSaleBill.JUseID>0  " _
        & "          and TInSupSaleBill.JDeptID in (select JID from TDepartment where JDeptType = 30) " _
        & "         and TInSupSaleBill.JSecondDeptID in (select JID from TDepartment where JDeptType between 1 and 19)  " _
        & "          and TInSupSaleBill.JUseBillType = 1301 " _
        & "         and TOrderBill.JBillType=1301 and TOrderBill.JUseID<>-1 " _
        & "          and TOrderBill.JChkrID2>0 and TOrderBill.JSupplyType=1 " _
        & "          and TOrderGrid.JChkrQty>0 " _
        & "          group by TDeptInPurchBill.JID,TDeptInPurchBill.JBillType,TDeptInPurchBill.JBillDate, " _
        & "          TDeptInPurchBill.JBillCode,TDeptInPurchBill.JDeptID,TDeptInPurchBill.JStockID, " _
        & "          TDeptInPurchBill.JSecondDeptID,TDeptInPurchBill.JUseID,TDeptInPurchGrid.JGoodsID,TOrderGrid.JUseID, " _
        & "        TDeptInPurchGrid.JMultiUnitID,TDeptInPurchGrid.JMultiUnitText,TDeptInPurchGrid.JTransRate)  " _
        & "          as VDeptInSupBill " _
        & "          left outer join  " _
        & "           (select TOrderBill.JID,JJoinSaleID=TOrderBill.JDeptID,TOrderGrid.JGoodsID, " _
        & "          JGridPrice=case sum(TOrderGrid.JGridQty) when 0 then 0  " _
        & "           else sum(TOrderGrid.JGridAmt)/sum(TOrderGrid.JGridQty) end " _
        & "         from TOrderBill " _
        & "          left outer join TOrderGrid on TOrderGrid.JBillID=TOrderBill.JID " _
        & "          where TOrderBill.JBillType=1303 and TOrderBill.JUseID<>-1  " _
        & "           and JDeptID in (select JID from TDepartment where JDeptType = 20) " _
        & "          and JSecondDeptID in (select JID from TDepartment where JDeptType between 1 and 19) " _
        & "          group by TOrderBill.JID,TOrderBill.JDeptID,TOrderGrid.JGoodsID)  " _
        & "          as VClientRepairBill  " _
        & "         on VClientRepairBill.JID=VDeptInSupBill.JUseID and VClientRepairBill.JGoodsID=VDeptInSupBill.JGoodsID " _
        & "          left outer join TStock on TStock.JID=VDeptInSupBill.JStockID " _
        & "          left outer join TDepartment on TDepartment.JID=VDeptInSupBill.JDeptID " _
        & "          left outer join TDepartment as TSecondDepartment on TSecondDepartment.JID=VDeptInSupBill.JSecondDeptID " _
        & "          left outer join TGoods on TGoods.JID=VDeptInSupBill.JGoodsID" _
        & "        left outer join TMultiUnit on TMultiUnit.JID=VDeptInSupBill.JMultiUnitID  "
        ' The price comes from 1303 order bills whose department has JDeptType 20 and whose second
        ' department has JDeptType 1 to 19. These are matched on the order grid's JUseID carried
        ' down the chain and on goods, and JJoinSaleID is that 1303 bill's department. Example: a
        ' 1303 line total of 45 over 3 units gives price 15, so 4 units on the 1106 line give
        ' JGridAmt round(4 x 15, 2) = 60. Without a matching 1303 bill, the price and amount are 0
        ' and JJoinSaleID is NULL.
        PRunTransCmd(strSql)

        ' The next view selects 1304 bills whose two departments map to different JIndieDeptID
        ' values, the opposite of the equality test in VAllotMoveOutCarryOutStatus.
        blnExists = PSelectDSWithTrans("sysobjects", " where name = 'VAllotInSaleCarryOutStatus'").Tables(0).Rows.Count > 0
        If blnExists = True Then
            strSql = " Drop VIEW VAllotInSaleCarryOutStatus"
            PRunTransCmd(strSql)
        End If
        ' Takes 1304 bills with JUseID > 0 and no checker filter. A 1304 bill with JUseID 0 whose
        ' departments map to different groups therefore lands in neither this view nor
        ' VAllotMoveOutCarryOutStatus, and a department missing from VDeptRelation excludes the
        ' bill from both. Carried-out lines are 1206 stock bills pointing back through
        ' JUseBillType 1304. Amounts use the checked price of the 1303 bill named by the 1304
        ' bill's JUseID, with each 1303 line rounded to 2 places before averaging. The price is
        ' 0.0 when no such 1303 bill with JChkrID above 0 exists.
        strSql = "create VIEW VAllotInSaleCarryOutStatus " _
        & "          as select VAllotBill.JID,VAllotBill.JBillType,VAllotBill.JBillDate,VAllotBill.JBillCode, " _
        & "          VAllotBill.JDeptID,JDeptName=TDepartment.JClassName,VAllotBill.JStockID, " _
        & "          JStockName=isnull(TStock.JClassName,''),VAllotBill.JSecondDeptID, " _
        & "          JSecondDeptName=isnull(TSecondDepartment.JClassName,''),VAllotBill.JGoodsID, " _
        & "          TGoods.JBarCode,TGoods.JGoodsCode,TGoods.JGoodsName,TGoods.JModel, " _
        & "        JUnit =case VAllotBill.JMultiUnitID when 0 then TGoods.JUnit else TMultiUnit.JUnit end," _
        & "        VAllotBill.JMultiUnitID,VAllotBill.JMultiUnitText,VAllotBill.JTransRate," _
        & "        JAllotQty=VAllotBill.JGridQty,JAllotPrice=isnull(VRepairBill.JChkrPrice,0.0), " _
        & "          JAllotAmt=round(VAllotBill.JGridQty*isnull(VRepairBill.JChkrPrice,0.0),2), " _
        & "          JCarryOutQty=isnull(VDeptInSaleBill.JGridQty,0), " _
        & "          JCarryOutAmt=round(isnull(VDeptInSaleBill.JGridQty,0)*isnull(VRepairBill.JChkrPrice,0.0),2), " _
        & "          JBalanceQty=case when VAllotBill.JGridQty>=0 then case  " _
        & "           when VAllotBill.JGridQty>isnull(VDeptInSaleBill.JGridQty,0)  " _
        & "           then VAllotBill.JGridQty-isnull(VDeptInSaleBill.JGridQty,0) else 0 end else  " _
        & "          case when VAllotBill.JGridQty<isnull(VDeptInSaleBill.JGridQty,0)  " _
        & "           then VAllotBill.JGridQty-isnull(VDeptInSaleBill.JGridQty,0) else 0 end end, " _
        & "          JBalanceAmt=case when round(VAllotBill.JGridQty*isnull(VRepairBill.JChkrPrice,0.0),2)>=0 then  " _
        & "          case when round(VAllotBill.JGridQty*isnull(VRepairBill.JChkrPrice,0.0),2)  " _
        & "          >round(isnull(VDeptInSaleBill.JGridQty,0)*isnull(VRepairBill.JChkrPrice,0.0),2)  " _
        & "          then round(VAllotBill.JGridQty*isnull(VRepairBill.JChkrPrice,0.0),2)  " _
        & "          -round(isnull(VDeptInSaleBill.JGridQty,0)*isnull(VRepairBill.JChkrPrice,0.0),2) else 0 end   " _
        & "          else case when round(VAllotBill.JGridQty*isnull(VRepairBill.JChkrPrice,0.0),2)  " _
        & "          <round(isnull(VDeptInSaleBill.JGridQty,0)*isnull(VRepairBill.JChkrPrice,0.0),2)  " _
        & "          then round(VAllotBill.JGridQty*isnull(VRepairBill.JChkrPrice,0.0),2)  " _
        & "          -round(isnull(VDeptInSaleBill.JGridQty,0)*isnull(VRepairBill.JChkrPrice,0.0),2) else 0 end end, " _
        & "          JCarryOutStatus=case when VAllotBill.JGridQty>=0 then  " _
        & "          case when VAllotBill.JGridQty>isnull(VDeptInSaleBill.JGridQty,0) then 0 else 1 end else   " _
        & "           case when VAllotBill.JGridQty<isnull(VDeptInSaleBill.JGridQty,0) then 0 else 1 end end  " _
        & "          from " _
        & "          (select TAllotBill.JID,TAllotBill.JBillType,TAllotBill.JBillDate,TAllotBill.JBillCode, " _
        & "          TAllotBill.JDeptID,TAllotBill.JStockID,TAllotBill.JSecondDeptID,TAllotBill.JUseID, " _
        & "          TAllotGrid.JGoodsID,TAllotGrid.JMultiUnitID,TAllotGrid.JMultiUnitText,TAllotGrid.JTransRate," _
        & "        JGridQty=sum(TAllotGrid.JGridQty) " _
        & "          from TOrderBill as TAllotBill " _
        & "          left outer join TOrderGrid as TAllotGrid on TAllotGrid.JBillID=TAllotBill.JID " _
        & "          where TAllotBill.JBillType=1304 and TAllotBill.JUseID>0  " _
        & "         and (select JIndieDeptID from VDeptRelation where JDeptID=TAllotBill.JDeptID)  " _
        & "          <>(select JIndieDeptID from VDeptRelation where JDeptID=TAllotBill.JSecondDeptID) " _
        & "          group by TAllotBill.JID,TAllotBill.JBillType,TAllotBill.JBillDate,TAllotBill.JBillCode, " _
        & "          TAllotBill.JDeptID,TAllotBill.JStockID,TAllotBill.JSecondDeptID,TAllotBill.JUseID,TAllotGrid.JGoodsID," _
        & "        TAllotGrid.JMultiUnitID,TAllotGrid.JMultiUnitText,TAllotGrid.JTransRate" _
        & "        ) " _
        & "          as VAllotBill  " _
        & "         left outer join   " _
        & "           (select TStockIOBill.JBillType,TStockIOBill.JUseID,TStockIOGrid.JGoodsID,JGridQty=sum(TStockIOGrid.JGridQty) " _
        & "          from TStockIOBill " _
        & "          left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID " _
        & "          where TStockIOBill.JBillType=1206 and TStockIOBill.JUseBillType=1304 and TStockIOBill.JUseID>0  " _
        & "           group by TStockIOBill.JBillType,TStockIOBill.JUseID,TStockIOGrid.JGoodsID)  " _
        & "          as VDeptInSaleBill   " _
        & "          on VDeptInSaleBill.JUseID=VAllotBill.JID and VDeptInSaleBill.JGoodsID=VAllotBill.JGoodsID  " _
        & "          left outer join  " _
        & "          (select TRepairBill.JID,TRepairGrid.JGoodsID,JChkrPrice=case sum(TRepairGrid.JChkrQty) when 0 then 0  " _
        & "           else sum(round(TRepairGrid.JChkrQty*TRepairGrid.JGridPrice*TRepairGrid.JDiscRate,2))/sum(TRepairGrid.JChkrQty) end  " _
        & "          from TOrderBill as TRepairBill " _
        & "          left outer join TOrderGrid as TRepairGrid on TRepairGrid.JBillID=TRepairBill.JID " _
        & "          where TRepairBill.JBillType=1303 and TRepairBill.JChkrID>0 " _
        & "          group by TRepairBill.JID,TRepairGrid.JGoodsID)  " _
        & "          as VRepairBill on VRepairBill.JID=VAllotBill.JUseID and VRepairBill.JGoodsID=VAllotBill.JGoodsID  " _
        & "          left outer join TStock on TStock.JID=VAllotBill.JStockID  " _
        & "          left outer join TDepartment on TDepartment.JID=VAllotBill.JDeptID   " _
        & "         left outer join TDepartment as TSecondDepartment on TSecondDepartment.JID=VAllotBill.JSecondDeptID  " _
        & "          left outer join TGoods on TGoods.JID=VAllotBill.JGoodsID" _
        & "        left outer join TMultiUnit on TMultiUnit.JID=VAllotBill.JMultiUnitID  "
        ' Example: a 1304 quantity of 6 at a checked price of 12.50 gives JAllotAmt 75.00; 2
        ' carried out gives JCarryOutAmt 25.00, JBalanceQty 4, JBalanceAmt 50.00 and
        ' JCarryOutStatus 0. A negative allot quantity uses the mirrored comparisons, so -6 with
        ' -2 carried out gives JBalanceQty -4. JBalanceAmt branches on the sign of the rounded
        ' allot amount, not on the quantity.
        PRunTransCmd(strSql)

        ' Last view rebuilt; it pairs type 1299 stock bills with later type 1102 bills.
        blnExists = PSelectDSWithTrans("sysobjects", " where name = 'VLFlowPurchStatus2'").Tables(0).Rows.Count > 0
        If blnExists = True Then
            strSql = " Drop View VLFlowPurchStatus2"
            PRunTransCmd(strSql)
        End If
        ' Source lines are type 1299 stock in/out bills with JUseID >= 0 from departments that
        ' have a TDeptPara row with JParaID 7007 and JPara 1; carried-out lines are type 1102
        ' bills whose JUseBillType is 1299. The output JRedKey is the constant 1, and the table's
        ' own JRedKey only takes part in the grouping. JTaxRate and the unit columns are grouped
        ' as well, so one goods on one bill gives a row per distinct tax rate and unit. JGridPrice
        ' is the amount-weighted average rounded to 6 places, and 0 when the quantity sum is 0.
        strSql = "create VIEW VLFlowPurchStatus2 " _
        & "      as select VStockInBill.JID,VStockInBill.JBillType,VStockInBill.JRedKey,VStockInBill.JBillDate, " _
        & "       VStockInBill.JBillCode,VStockInBill.JDeptID,JDeptName=TDepartment.JClassName,VStockInBill.JStockID, " _
        & "       JStockName=TStock.JClassName,VStockInBill.JGoodsID,TGoods.JBarCode,TGoods.JGoodsCode, " _
        & "      TGoods.JGoodsName,TGoods.JModel," _
        & "       JUnit =case VStockInBill.JMultiUnitID when 0 then TGoods.JUnit else TMultiUnit.JUnit end," _
        & "      VStockInBill.JMultiUnitID,VStockInBill.JMultiUnitText,VStockInBill.JTransRate," _
        & "      VStockInBill.JGridQty, " _
        & "       VStockInBill.JGridPrice,VStockInBill.JTaxRate,JCarryOutQty=isnull(VPurchBill.JGridQty,0), " _
        & "       JBalanceQty=case when VStockInBill.JGridQty>0 then case when VStockInBill.JGridQty>isnull(VPurchBill.JGridQty,0)  " _
        & "        then VStockInBill.JGridQty-isnull(VPurchBill.JGridQty,0) else 0 end else " _
        & "       case when VStockInBill.JGridQty<isnull(VPurchBill.JGridQty,0)  " _
        & "        then VStockInBill.JGridQty-isnull(VPurchBill.JGridQty,0) else 0 end end, " _
        & "       JCarryOutStatus=case when VStockInBill.JGridQty>0 then  " _
        & "       case when VStockInBill.JGridQty>isnull(VPurchBill.JGridQty,0) then 0 else 1 end else  " _
        & "        case when VStockInBill.JGridQty<isnull(VPurchBill.JGridQty,0) then 0 else 1 end end " _
        & "       from (select TStockIOBill.JID,TStockIOBill.JBillType,JRedKey=1,TStockIOBill.JBillDate, " _
        & "          TStockIOBill.JBillCode,TStockIOBill.JDeptID,TStockIOBill.JStockID,TStockIOBill.JUseID, " _
        & "          TStockIOGrid.JGoodsID, " _
        & "    TStockIOGrid.JMultiUnitID,TStockIOGrid.JMultiUnitText,TStockIOGrid.JTransRate," _
        & "    JGridQty=sum(TStockIOGrid.JGridQty), " _
        & "          JGridPrice=case sum(TStockIOGrid.JGridQty) when 0 then 0  " _
        & "           else round(sum(TStockIOGrid.JGridAmt)/sum(TStockIOGrid.JGridQty),6) end,TStockIOGrid.JTaxRate " _
        & "          from TStockIOBill " _
        & "          left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID " _
        & "          group by TStockIOBill.JID,TStockIOBill.JBillType,TStockIOBill.JRedKey,TStockIOBill.JBillDate, " _
        & "          TStockIOBill.JBillCode,TStockIOBill.JOperType,TStockIOBill.JDeptID,TStockIOBill.JStockID, " _
        & "          TStockIOBill.JUseID,TStockIOGrid.JGoodsID,TStockIOGrid.JTaxRate," _
        & "    TStockIOGrid.JMultiUnitID,TStockIOGrid.JMultiUnitText,TStockIOGrid.JTransRate " _
        & "          having TStockIOBill.JBillType=1299 and TStockIOBill.JDeptID  " _
        & "           in (select JDeptID from TDeptPara where JParaID=7007 and JPara=1) and TStockIOBill.JUseID>=0) " _
        & "      as VStockInBill " _
        & "      left outer join  " _
        & "           (select TStockIOBill.JBillType,TStockIOBill.JUseID,TStockIOBill.JUseBillType,TStockIOGrid.JGoodsID, " _
        & "          JGridQty=sum(TStockIOGrid.JGridQty) " _
        & "          from TStockIOBill  " _
        & "          left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID " _
        & "          group by TStockIOBill.JBillType,TStockIOBill.JUseID,TStockIOBill.JUseBillType,TStockIOGrid.JGoodsID " _
        & "          having TStockIOBill.JBillType in (1102) and TStockIOBill.JUseBillType=1299 and TStockIOBill.JUseID>0) " _
        & "          as VPurchBill on VPurchBill.JUseID=VStockInBill.JID and VPurchBill.JGoodsID=VStockInBill.JGoodsID" _
        & "      left outer join TStock on TStock.JID=VStockInBill.JStockID " _
        & "      left outer join TDepartment on TDepartment.JID=VStockInBill.JDeptID " _
        & "      left outer join TGoods on TGoods.JID=VStockInBill.JGoodsID " _
        & "   left outer join TMultiUnit on TMultiUnit.JID=VStockInBill.JMultiUnitID  "
        ' The sign test here is JGridQty > 0, so a zero quantity takes the negative branch: 0 with
        ' nothing carried out gives 0 < 0 false, balance 0 and status 1. A positive line of 10
        ' with 10 carried out also closes with balance 0 and status 1, while -4 with -1 carried
        ' out stays open with balance -3 and status 0.
        PRunTransCmd(strSql)

    End Sub

End Class
