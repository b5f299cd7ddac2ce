' Schema-upgrade steps for the AccountSet class that rebuild database objects through the class's
' transactional helpers. The first routine recreates three objects: the stored procedure
' CGoodsIOQueue and the views VLocalTranStockListBy1216 and VMemberCardInOut. CGoodsIOQueue unions
' lines from TStockIOBill, TConstructionBill, VPosBillListQueue and TAdjBill into one ordered
' goods in/out list. Each of these three objects is looked up in sysobjects with
' PSelectDSWithTrans and dropped with PRunTransCmd before its create command is sent, so a rerun
' replaces it. The second routine adds the JMakeRule column to TGoods when it is missing and then
' sets its NULL values to 0.
Option Strict Off
Option Explicit On
Imports System.Data.SqlClient
Imports SystemShare.GeneralFun
Imports SystemShare.SystemSet
Partial Public Class AccountSet

    ''' <summary>
    ''' Recreates three database objects in a fixed order, and for each one the existence test and
    ''' drop run before the create, since creating a name that is already present fails. Each drop
    ''' and each create goes out as its own PRunTransCmd call, which fits the SQL Server rule that
    ''' CREATE PROCEDURE and CREATE VIEW must stand alone in their batch.
    ''' </summary>
    Private Sub PAfterCreate2008_0_20080718_5()
        Dim sCommand As String
        Dim bExits As Boolean
        ' True when sysobjects holds at least one row with this name; the match is by name alone,
        ' not by object type, and the same variable is reused for each later check.
        bExits = PSelectDSWithTrans("sysobjects", " where name = 'CGoodsIOQueue'").Tables(0).Rows.Count > 0
        If bExits Then
            sCommand = " Drop proc CGoodsIOQueue"
            PRunTransCmd(sCommand)
        End If
        ' Starts the procedure text. @sFields picks the output columns, every column by default,
        ' and @sCon is a clause spliced into each union branch. The body is one exec of a dynamic
        ' string, so inside it each doubled quote '' becomes a single quote and '''' becomes an
        ' empty string literal. JSummary builds a bracketed label: a fixed text for some bill
        ' types, otherwise TBillInfo.JName looked up by type. For the listed purchase and sale
        ' types it then adds the supplier or client name when JSupClientID is not 0.
        sCommand = "create proc CGoodsIOQueue @sFields varchar(500)='*',@sCon varchar(1000)='where JBillDate>=''1990-01-01'''" & _
                    "      as exec('select ' + @sFields + ' from (select VGoodsIOQueue.JID,VGoodsIOQueue.JGridID,     " & _
                    " VGoodsIOQueue.JBillDate,VGoodsIOQueue.JBillCode,VGoodsIOQueue.JBillType,VGoodsIOQueue.JDeptID,     " & _
                    " VGoodsIOQueue.JStockID,VGoodsIOQueue.JSecondStockID,VGoodsIOQueue.JUseID,     " & _
                    " VGoodsIOQueue.JInputrID,VGoodsIOQueue.JClassID,VGoodsIOQueue.JGoodsID,      " & _
                    "VGoodsIOQueue.JCurrentInQty,VGoodsIOQueue.JCurrentInPrice,VGoodsIOQueue.JCurrentInAmt,     " & _
                    " VGoodsIOQueue.JCurrentOutQty,VGoodsIOQueue.JCurrentOutPrice,VGoodsIOQueue.JCurrentOutAmt,JQueueID," & _
                    "      JSummary=''[''+case VGoodsIOQueue.JBillType when 1207 then ''零售单据''       " & _
                    " when 1107 then ''转仓单'' when 1116 then ''变价调拨单'' when 1111 then ''拆卸单'' when 1211 then" & _
                    " ''组装单'' else TBillInfo.JName end+'']''      " & _
                    " +case when VGoodsIOQueue.JBillType in (1101,1102,1299,1108,1201,1202,1199,1208) " & _
                    "       then case VGoodsIOQueue.JSupClientID when 0 then '''' else ''[''+TSupClient.JSupClientName+'']''" & _
                    ""

        ' Finishes JSummary and opens the first union branch over TStockIOBill lines.
        ' JCurrentInPrice strips tax, applies the discount rate and spreads the shared fee per
        ' unit, and only when quantity is above 0, so the division is defined. Example: price 113,
        ' tax rate 0.13, discount rate 1, fee 20 and quantity 10 give 113/1.13*1+20/10 = 102, and
        ' JCurrentInAmt gives round(1130/1.13,2)+20 = 1020. The out price is TGoods.JRefCostPrice
        ' only for negative out quantities and 0 otherwise, so a positive out quantity yields an
        ' out amount of 0.
        sCommand = sCommand & _
                    " end       when VGoodsIOQueue.JBillType in (1106,1206) then case VGoodsIOQueue.JSupClientID when 0 then ''''" & _
                    "        else ''[''+TDepartment.JClassName+'']'' end       " & _
                    "when VGoodsIOQueue.JBillType = 1103 then case VGoodsIOQueue.JSecondDeptID when 0 then ''''        " & _
                    "else ''[从''+TSecondDept.JClassName+''调入]'' end       " & _
                    "when VGoodsIOQueue.JBillType = 1203 then case VGoodsIOQueue.JSecondDeptID when 0 then ''''       " & _
                    " else ''[调出到''+TSecondDept.JClassName+'']'' end       " & _
                    "when VGoodsIOQueue.JBillType in (1107,1116) then ''[从''+TSecondStock.JClassName+''转入''+TStock.JClassName+'']''" & _
                    "       " & _
                    "when VGoodsIOQueue.JBillType = 1205 then ''[从''+TStock.JClassName+''转入''+TSecondStock.JClassName+'']''       e" & _
                    "lse '''' end+case VGoodsIOQueue.JHandleID when 0 then '''' else ''[''+TEmployee.JEmpName+'']'' end   " & _
                    "    " & _
                    "+VGoodsIOQueue.JMemo from       (select TStockIOBill.JID,JGridID=TStockIOGrid.JID,TStockIOBill.JBillDate,TStockIOB" & _
                    "ill.JBillCode,TStockIOBill.JBillType,        " & _
                    " TStockIOBill.JDeptID,TStockIOBill.JStockID,TStockIOBill.JSecondDeptID,         JSecondStockID" & _
                    "=TStockIOBill.JMoveInStockID,TStockIOBill.JUseID,TGoods.JClassID,TStockIOGrid.JGoodsID,        " & _
                    " JCurrentInQty=case when TStockIOBill.JBillType in (1102,1104,1108,1101,1299,1106,1103,1401)   " & _
                    "       then TStockIOGrid.JGridQty else 0.0 end,         JCurrentInPrice=case wh" & _
                    "en TStockIOBill.JBillType in (1102,1104,1108,1101,1106,1103) and TStockIOGrid.JGridQty>0      " & _
                    "   then TStockIOGrid.JGridPrice/(1+TStockIOGrid.JTaxRate)*TStockIOGrid.JDiscRate" & _
                    "+TStockIOGrid.JSharedFeeAmt/TStockIOGrid.JGridQty         " & _
                    " when TStockIOBill.JBillType = 1401 then TStockIOGrid.JGridPrice - TStockIOGrid.JOldPr" & _
                    "ice else 0.0 end,         JCurrentInAmt=case when TStockIOBill.JBillType in (1102,11" & _
                    "04,1108,1101,1106,1401,1103)          then round(TStockIOGrid.JGridAmt/(1+TStockIOGrid.J" & _
                    "TaxRate),2)+TStockIOGrid.JSharedFeeAmt else 0.0 end,        " & _
                    " JCurrentOutQty=case when TStockIOBill.JBillType in (1202,1203,1204,1205,1208,1199,1201," & _
                    "1206,1216)         " & _
                    " then TStockIOGrid.JGridQty else 0.0 end,         JCurrentOutPrice=case when TStockI" & _
                    "OBill.JBillType in (1202,1203,1204,1205,1208,1199,1201,1206,1216)    " & _
                    "      and TStockIOGrid.JGridQty<0 then (select JRefCostPrice from TGoods where JI" & _
                    "D=TStockIOGrid.JGoodsID) else 0.0 end,        " & _
                    " JCurrentOutAmt=round((case when TStockIOBill.JBillType in (1202,1203,1204,1205,1208,11" & _
                    "99,1201,1206,1216)         " & _
                    " then TStockIOGrid.JGridQty else 0.0 end)*(case when TStockIOBill.JBillType in (1202," & _
                    "1203,1204,1205,1208,1199,1201,1206,1216)         " & _
                    " and TStockIOGrid.JGridQty<0 then (select JRefCostPrice from TGoods where JID=TStockI" & _
                    "OGrid.JGoodsID) else 0.0 end),2),         "

        ' Sets the sort group within a day. A row gets 1 for the in-side types with a positive
        ' quantity, for the listed out-side types with a negative quantity, or for type 1401 with
        ' a positive amount; every other row gets 2. Types 1203, 1205 and 1216 fall under the
        ' first test, so a positive quantity there also gets 1.
        sCommand = sCommand & _
                    "JQueueID=case when ((TStockIOBill.JBillType in (1102,1104,1108,1101,1106,1103,1203,1205,1" & _
                    "216) and TStockIOGrid.JGridQty>0)        " & _
                    " or (TStockIOBill.JBillType in (1202,1204,1208,1199,1201,1206)         " & _
                    " and TStockIOGrid.JGridQty<0) or (TStockIOBill.JBillType=1401 and TStockIOGrid.JGridAmt>0)) then 1 else 2 "
        ' For types 1106 and 1206, JSupClientID carries JSecondDeptID instead of the bill's
        ' client, which the outer TDepartment join relies on. The grid subquery converts
        ' multi-unit lines to base units. With JMultiUnitID above 0 and JTransRate 12, a quantity
        ' of 2 becomes 24 and a price of 120 becomes 10, leaving the amount of 240 unchanged. When
        ' JTransRate is 0, the price stays as stored.
        sCommand = sCommand & _
                    "end,         TStockIOBill.JInputrID,TStockIOBill.JChkrID,         JSupClientID=cas" & _
                    "e when TStockIOBill.JBillType in (1106,1206) then TStockIOBill.JSecondDeptID         " & _
                    " else TStockIOBill.JSupClientID end,TStockIOBill.JHandleID,TStockIOBill.JMemo  " & _
                    "       from TStockIOBill         left outer join         (select JID, JBillID, JGood" & _
                    "sID,  " & _
                    vbTab & "JGridQty=case when JMultiUnitID>0 then JGridQty*JTransRate else JGridQty end, JGridAmt,  " & _
                    vbTab & "JGridPrice=case when JMultiUnitID>0 and JTransRate>0  then JGridPrice/JTransRate else " & _
                    "JGridPrice end  ,  " & _
                    vbTab & "JOldPrice, JCostPrice, JTaxRate,  " & vbTab & "JDiscRate, JUseID, JUseBillType, JMemo, JClrPrice, J" & _
                    "OrderID, JBatchCode, JProductiveDaten,  " & _
                    vbTab & "JExpirationDaten, JSharedFeeAmt, JStockOutQty, JIsPresent, JSetID, JExchangeRate, JFCurre" & _
                    "ncyPrice,  " & _
                    vbTab & "JFCurrencyAmt, JPointSalePrice, JMultiUnitID, JMultiUnitText, JTransRate from TStockIOGri" & _
                    "d)      " & _
                    "as TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID          left outer join TGoods "
        ' The string closes here so @sCon is inserted verbatim after the last join. The text that
        ' follows begins with ' and', so @sCon must start with a where clause holding at least one
        ' condition, as the default does. Because the filter tests TGoods.JMainProductsMark, lines
        ' with no matching goods row, and bills with no grid lines, drop out despite the outer
        ' joins.
        sCommand = sCommand & _
                    "on TGoods.JID=TStockIOGrid.JGoodsID '" & _
                    "         + @sCon + '" & _
                    " and (TGoods.JMainProductsMark between 0 and 9) and TStockIOBill.JUseID>=0       " & _
                    "   and (TStockIOBill.JBillType in (1102,1104,1106,1401,1108,1103,1202,1203,1204,12" & _
                    "05,1206,1208,1216)          "
        ' Types 1101, 1299, 1199 and 1201 are kept only for departments that have a TDeptPara row
        ' with JParaID 7007 and JPara 0. Bills whose JPurchSaleMethod is 4002 or 5002 are left out
        ' of this branch.
        sCommand = sCommand & _
                    "or (TStockIOBill.JBillType in (1101,1299,1199,1201)          and TStockIOBill.JDeptID in " & _
                    "(select JDeptID from TDeptPara where JParaID=7007 and JPara=0)))         " & _
                    "and TStockIOBill.JPurchSaleMethod not in (4002,5002)       union all         selec" & _
                    "t TStockIOBill.JID,JGridID=TStockIOGrid.JID,TStockIOBill.JBillDate,TStockIOBill.JBi" & _
                    "llCode,         "

        ' Second branch: adds a receiving-side row for each 1205 or 1216 line, which the first
        ' branch already lists on the sending side. The inner select swaps the two departments and
        ' uses JMoveInStockID as the stock, and the types are relabeled 1107 and 1116. All
        ' quantity, price and amount go to the In columns, with JQueueID 1.
        sCommand = sCommand & _
                    "JBillType=case TStockIOBill.JBillType when 1205 then 1107 when 1216 then 1116 else " & _
                    "TStockIOBill.JBillType end,    TStockIOBill.JDeptID,TStockIOBill.JStockID,TStockIOBill.J" & _
                    "SecondDeptID,         " & _
                    "TStockIOBill.JSecondStockID,TStockIOBill.JUseID,TGoods.JClassID,TStockIOGrid.JGoodsID" & _
                    ",JCurrentInQty=TStockIOGrid.JGridQty,         " & _
                    "JCurrentInPrice=TStockIOGrid.JGridPrice,JCurrentInAmt=TStockIOGrid.JGridAmt,JCurrentO" & _
                    "utQty=0.0,         JCurrentOutPrice=0.0,JCurrentOutAmt=0.0,JQueueID=1,TStockIOBi" & _
                    "ll.JInputrID,TStockIOBill.JChkrID,         TStockIOBill.JSupClientID,TStockIOBill.JH" & _
                    "andleID,TStockIOBill.JMemo         from (select JID,JBillDate,JBillCode,JBillType,JDe" & _
                    "ptID=JSecondDeptID,         JStockID=JMoveInStockID,JSecondDeptID=JDeptID,JSecondStock" & _
                    "ID=JStockID,JUseID,         JInputrID,JChkrID,JSupClientID,JHandleID,JMemo from TStoc" & _
                    "kIOBill)" & _
                    "     as TStockIOBill         left outer join         (select JID, JBillID, JGoodsID,  " & _
                    vbTab & "JGridQty=case when JMultiUnitID>0 then JGridQty*JTransRate else JGridQty end, JGridAm" & _
                    "t,  " & vbTab & "JGridPrice=case when JMultiUnitID>0 and JTransRate>0  then JGridPrice/JTransRate el" & _
                    "se JGridPrice end  ,  " & _
                    vbTab & "JOldPrice, JCostPrice, JTaxRate,  " & vbTab & "JDiscRate, JUseID, JUseBillType, JMemo, JClrPrice, J" & _
                    "OrderID, JBatchCode, JProductiveDaten,  " & _
                    vbTab & "JExpirationDaten, JSharedFeeAmt, JStockOutQty, JIsPresent, JSetID, JExchangeRate, JFCurre" & _
                    "ncyPrice,  " & _
                    vbTab & "JFCurrencyAmt, JPointSalePrice, JMultiUnitID, JMultiUnitText, JTransRate from TStockIOGri" & _
                    "d)      as TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID           left outer joi" & _
                    "n TGoods on TGoods.JID=TStockIOGrid.JGoodsID '"
        ' Third branch: one row per construction bill header, with JGridID 0. Type 1110 fills the
        ' In columns and type 1210 the Out columns. Each is priced as JBillAmt divided by
        ' JStrucQty, or 0 when that quantity is 0; for example, an amount of 500 over a quantity
        ' of 4 gives 125.
        sCommand = sCommand & _
                    "         + @sCon + ' and (TGoods.JMainProductsMark between 0 and 9)          and TStoc" & _
                    "kIOBill.JUseID>=0 and TStockIOBill.JBillType in (1205,1216)       union all         sel" & _
                    "ect TConstructionBill.JID,JGridID=0,TConstructionBill.JBillDate,         TConstructi" & _
                    "onBill.JBillCode,TConstructionBill.JBillType,TConstructionBill.JDeptID,         TConst" & _
                    "ructionBill.JStockID,JSecondDeptID=0,JSecondStockID=0,TConstructionBill.JUseID,       " & _
                    "  TGoods.JClassID,TConstructionBill.JGoodsID,         JCurrentInQty=case TConstruction" & _
                    "Bill.JBillType when 1110 then TConstructionBill.JStrucQty else 0.0 end,         JCurren" & _
                    "tInPrice=case TConstructionBill.JBillType when 1110 then case when TConstructionBill.J" & _
                    "StrucQty<>0          "
        sCommand = sCommand & _
                    "then TConstructionBill.JBillAmt/TConstructionBill.JStrucQty else 0.0 end else 0.0 end" & _
                    ",         JCurrentInAmt=case TConstructionBill.JBillType when 1110 then TConstructionB" & _
                    "ill.JBillAmt else 0.0 end,         JCurrentOutQty=case TConstructionBill.JBillType when 1" & _
                    "210 then TConstructionBill.JStrucQty else 0.0 end,         JCurrentOutPrice=case TCons" & _
                    "tructionBill.JBillType when 1210 then case when TConstructionBill.JStrucQty<>0          " & _
                    "then TConstructionBill.JBillAmt/TConstructionBill.JStrucQty else 0.0 end else 0.0 end" & _
                    ",     "

        ' JQueueID is 1 for 1110 headers and 2 for 1210 headers. The fourth branch begins here. It
        ' is wrapped as a derived table so that @sCon, applied after its alias, filters the
        ' computed columns rather than the raw construction tables.
        sCommand = sCommand & _
                    "    JCurrentOutAmt=case TConstructionBill.JBillType when 1210 then TConstructionBill.JBil" & _
                    "lAmt else 0.0 end,         JQueueID=case TConstructionBill.JBillType when 1110 then 1 " & _
                    "else 2 end,         TConstructionBill.JInputrID,TConstructionBill.JChkrID,JSupClient" & _
                    "ID=0,         TConstructionBill.JHandleID,TConstructionBill.JMemo         from TConstr" & _
                    "uctionBill         left outer join TGoods on TGoods.JID=TConstructionBill.JGoodsID '" & _
                    "         + @sCon + ' and (TGoods.JMainProductsMark between 0 and 9)          and TCon" & _
                    "structionBill.JUseID>=0 and TConstructionBill.JBillType in (1110,1210)       union a" & _
                    "ll         select * from          (select TConstructionBill.JID,JGridID=TConstructionGrid" & _
                    ".JID,TConst"
        ' Construction grid lines are relabeled: 1110 becomes 1211 and 1210 becomes 1111, and the
        ' department comes from the TStock row of the line's stock. The direction is the opposite
        ' of the header's, so a 1210 bill's lines fill the In columns while a 1110 bill's lines
        ' fill the Out columns.
        sCommand = sCommand & _
                    "ructionBill.JBillDate,TConstructionBill.JBillCode,         JBillType=case TConstructionBill" & _
                    ".JBillType when 1110 then 1211 when 1210 then 1111 end,         TStock.JDeptID,TConstru" & _
                    "ctionGrid.JStockID,JSecondDeptID=0,JSecondStockID=0,TConstructionBill.JUseID,         TGo" & _
                    "ods.JClassID,TConstructionGrid.JGoodsID,         JCurrentInQty=case TConstructionBill.JBi" & _
                    "llType when 1210 then TConstructionGrid.JGridQty else 0.0 end,         JCurrentInP" & _
                    "rice=case TConstructionBill.JBillType when 1210 then TConstructionGrid.JGridPrice else " & _
                    "0.0 end,         JCurrentInAmt=case TConstructionBill.JBillType when 1210 then TConstructio" & _
                    "nGrid.JGridAmt else "
        ' Line rows under a 1210 bill get JQueueID 1, and those under a 1110 bill get 2. This
        ' branch carries its own where clause, so @sCon is applied afterwards on the derived table
        ' TConsGrid.
        sCommand = sCommand & _
                    "0.0 end,         JCurrentOutQty=case TConstructionBill.JBillType when 1110 then TConst" & _
                    "ructionGrid.JGridQty else 0.0 end,         JCurrentOutPrice=case TConstructionBill.JBi" & _
                    "llType when 1110 then TConstructionGrid.JGridPrice else 0.0 end,         JCurrentOutAmt" & _
                    "=case TConstructionBill.JBillType when 1110 then TConstructionGrid.JGridAmt else 0.0 en" & _
                    "d,         JQueueID=case TConstructionBill.JBillType when 1210 then 1 else 2 end,      " & _
                    "   TConstructionBill.JInputrID,TConstructionBill.JChkrID,JSupClientID=0,         TC" & _
                    "onstructionBill.JHandleID,TConstructionGrid.JMemo         from TConstructionGrid         " & _
                    "left outer join TConstructionBill on TConstructionGrid.JBillID=TConstructionBill.JID   " & _
                    "      left outer join TStock on TStock.JID=TConstructionGrid.JStockID         left outer" & _
                    " join TGoods on TGoods.JID=TConstructionGrid.JGoodsID         where (TGoods.JMainProduct" & _
                    "sMark between"
        ' Fifth branch: point-of-sale lines from VPosBillListQueue, listed as type 1207 with an
        ' empty bill code, JUseID 0 and only Out columns. Quantities are summed per bill, date,
        ' department, stock, class and goods. A negative sum is priced at TGoods.JRefCostPrice; a
        ' sum of 0 or more gets price 0.
        sCommand = sCommand & _
                    " 0 and 9)          and TConstructionBill.JUseID>=0 and TConstructionBill.JBillType in" & _
                    " (1110,1210))         as TConsGrid '+ @sCon + '        union all         select * from  " & _
                    "       (select VPosBillListQueue.JID,JGridID=0,VPosBillListQueue.JBillDate,JBillCode=''" & _
                    "'',         JBillType=1207,VPosBillListQueue.JDeptID,VPosBillListQueue.JStockID,JSecond" & _
                    "DeptID=0,JSecondStockID=0,JUseID=0,TGoods.JClassID,         VPosBillListQueue.JGoodsID" & _
                    ",JCurrentInQty=0.0,JCurrentInPrice=0.0,JCurrentInAmt=0.0,JCurrentOutQty=sum(VPosBillList" & _
                    "Queue.JGridQty),         JCurrentOutPrice=case when sum(VPosBillListQueue.JGridQty)<0 " & _
                    "         then (select JRefCostPrice from TGoods where JID = VPosBillListQueue.JGoodsID" & _
                    ") else"
        ' The out amount is the rounded product of the summed quantity and that price, so only
        ' negative sums carry an amount. A sum of -3 at a reference cost of 4.5 gives -13.5, with
        ' JQueueID 1; a positive sum gives amount 0 and JQueueID 2.
        sCommand = sCommand & _
                    " 0.0 end,         JCurrentOutAmt=round(sum(VPosBillListQueue.JGridQty)*(case when sum" & _
                    "(VPosBillListQueue.JGridQty)<0          then (select JRefCostPrice from TGoods where JI" & _
                    "D = VPosBillListQueue.JGoodsID) else 0.0 end),2),         JQueueID=case when sum(VPosB" & _
                    "illListQueue.JGridQty)<0 then 1 else 2 end,         JInputrID=0,JChkrID=0,JSupClientID=0,J" & _
                    "HandleID=0,JMemo=''''         from VPosBillListQueue         left outer join TGoods on TG" & _
                    "oods.JID=VPosBillListQueue.JGoodsID          where (TGoods.JMainProductsMark between 0 " & _
                    "and 9)          group by VPosBillListQueue.JID,VPosBillListQueue.JBillDate,         VPos" & _
                    "BillListQueue.JDeptID,VPosBillListQueue.JStockID,TGoods.JClassID,VPosBillListQueue.JG" & _
                    "oodsID"
        ' Sixth branch: price-adjustment lines from TAdjBill of type 1404 with JInventType 1. The
        ' quantity goes to JCurrentInQty, the price is the change from JOldPrice to JGridPrice,
        ' and the amount is the line's JGridAmt. A positive amount puts the row in queue 1, any
        ' other amount in queue 2.
        sCommand = sCommand & _
                    " ) as TemVPosBillList         '+ @sCon + '       union all         select TAdjBill.JI" & _
                    "D,JGridID=TAdjGrid.JID,TAdjBill.JBillDate,TAdjBill.JBillCode,TAdjBill.JBillType,TAdjBi" & _
                    "ll.JDeptID,TAdjBill.JStockID,         JSecondDeptID=0,JSecondStockID=0,TAdjBill.JUseID,T" & _
                    "Goods.JClassID,TAdjGrid.JGoodsID,JCurrentInQty=TAdjGrid.JGridQty,         JCurrentInPr" & _
                    "ice=TAdjGrid.JGridPrice-TAdjGrid.JOldPrice,JCurrentInAmt=TAdjGrid.JGridAmt,         JC" & _
                    "urrentOutQty=0.0,JCurrentOutPrice=0.0,JCurrentOutAmt=0.0,         JQueueID=case when T" & _
                    "AdjGrid.JGridAmt>0 then 1 else 2 end,         TAdjBill.JInputrID,TAdjBill.JChkrID,TAdj" & _
                    "Bill.JSupClientID,TAdjBill.JHandleID,TAdjBill.JMemo         from TAdjBill         left " & _
                    "outer join         (select JID,"
        ' The TAdjGrid subquery applies the same multi-unit conversion as the stock grid. After
        ' this branch the union is closed as VGoodsIOQueue and joined to TBillInfo for the type
        ' name that JSummary uses when no fixed label applies.
        sCommand = sCommand & _
                    " JBillID, JGoodsID, JSaleQty,  " & _
                    vbTab & "JGridQty=case when JMultiUnitID>0 then JGridQty*JTransRate else JGridQty end, JGridAmt,  " & _
                    vbTab & "JGridPrice=case when JMultiUnitID>0 and JTransRate>0  then JGridPrice/JTransRate else JGr" & _
                    "idPrice end ," & _
                    "  " & vbTab & "JOldPrice, JUseID, JOrderID,JMultiUnitID, JMultiUnitText, JTransRate " & vbTab & "from TAdjGrid)    " & _
                    "as TAdjGrid  on TAdjGrid.JBillID=TAdjBill.JID           left outer join TGoods on TGoods.J" & _
                    "ID=TAdjGrid.JGoodsID '         + @sCon + ' and (TGoods.JMainProductsMark between 0 and 9) and TAdjBill.JUseID>=0" & _
                    "          and TAdjBill.JBillType = 1404 and TAdjBill.JInv" & _
                    "entType=1) as VGoodsIOQueue         left outer join TBillInfo on VGoodsIOQueue.JBillType=T" & _
                    "BillInfo.JID         left outer join TSupClient on TSupClient.JID=VGoodsIOQueue.JSupCli" & _
                    "entID         left outer join TDepartment on TDepartment.JID=VGoodsIOQueue.JSupClientID "
        ' These joins supply the names used in JSummary. TDepartment is joined on JSupClientID,
        ' which holds a department only for types 1106 and 1206. Rows are ordered by calendar day
        ' through convert style 102 (yyyy.mm.dd), then by JQueueID, then by full date, bill and
        ' line. Example: on the same day, a queue 1 row at 15:00 comes before a queue 2 row at
        ' 09:00.
        sCommand = sCommand & _
                    "        left outer join TEmployee on TEmployee.JID=VGoodsIOQueue.JHandleID         left " & _
                    "outer join TDepartment as TSecondDept on TSecondDept.JID=VGoodsIOQueue.JSecondDeptID   " & _
                    "      left outer join TStock on TStock.JID=VGoodsIOQueue.JStockID         left outer jo" & _
                    "in TStock as TSecondStock on TSecondStock.JID=VGoodsIOQueue.JSecondStockID) as VGoodsIO" & _
                    "SQueue          order by convert(char(10),JBillDate,102),JQueueID,JBillDate,JID,JGrid" & _
                    "ID')   "

        PRunTransCmd(sCommand)

        ' Same drop-then-create pattern for the view VLocalTranStockListBy1216.
        bExits = PSelectDSWithTrans("sysobjects", " where name = 'VLocalTranStockListBy1216'").Tables(0).Rows.Count > 0
        If bExits Then
            sCommand = " Drop View VLocalTranStockListBy1216"
            PRunTransCmd(sCommand)
        End If
        '新增成本调拨单
        sCommand = "create  VIEW VLocalTranStockListBy1216 as " & _
                    "select  " & _
                    "TStockIOBill.JID,TStockIOBill.JBillDate,TStockIOBill.JBillCode,TStockIOBill.JBillType, " & _
                    " TStockIOBill.JDeptID,JDeptCode=TDepartment.JClassCode,JDeptName=TDepartment.JClassName, " & _
                    " TStockIOBill.JStockID,TStockIOBill.JSecondDeptID," & _
                    " JSecondDeptCode=TSecondDepartment.JClassCode,JSecondDeptName=TSecondDepartment.JClassName," & _
                    " JMoveInStockID, TGoods.JClassID, TStockIOGrid.JGoodsID,TGoods.JGoodsCode,TGoods.JGoodsName,TGoods.JModel,TGoods.JUnit, " & _
                    " JGridQty=case when JMultiUnitID>0 then JGridQty*JTransRate else JGridQty end," & _
                    " JMoveInPrice=case when JMultiUnitID>0 and JTransRate>0  then JGridPrice/JTransRate else JGridPrice end," & _
                    " TStockIOGrid.JGridAmt, JOutGridAmt=round(TStockIOGrid.JGridQty*isnull(VSaleCostPrice.JCostPrice,0),2), " & _
                    " TStockIOBill.JHandleID, " & _
                    " TStockIOBill.JUseID " & _
                    " from TStockIOBill  left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID  " & _
                    "    left outer join VSaleCostPrice on VSaleCostPrice.JYear=year(TStockIOBill.JBillDate)  and VSaleCostPrice.JMonth=month(TStockIOBill.JBillDate) " & _
                    " and VSaleCostPrice.JDeptID=TStockIOBill.JDeptID and VSaleCostPrice.JGoodsID=TStockIOGrid.JGoodsID " & _
                    " left outer join TGoods on TGoods.JID=TStockIOGrid.JGoodsID  " & _
                    "inner join TDepartment on TStockIOBill.JDeptID =  TDepartment.JID   left  join TDepartment as TSecondDepartment on TStockIOBill.JSecondDeptID =TSecondDepartment.JID  " & _
                    "  where TStockIOBill.JBillType in (1216) and TStockIOBill.JUseID >=0 "
        ' Creates the view listing lines of type 1216 bills with JUseID of 0 or more. JGridQty and
        ' JMoveInPrice use the multi-unit conversion. JOutGridAmt multiplies the stored grid
        ' quantity by the VSaleCostPrice cost for the bill's year, month, department and goods,
        ' using 0 when no cost row matches. The inner join to TDepartment leaves out bills whose
        ' department has no row.
        PRunTransCmd(sCommand)


        bExits = PSelectDSWithTrans("sysobjects", " where name = 'VMemberCardInOut'").Tables(0).Rows.Count > 0
        If bExits Then
            sCommand = " Drop View VMemberCardInOut"
            PRunTransCmd(sCommand)
        End If
        ' The view lists member card issue lines with readable names; missing department, employee
        ' and user names become empty strings through isnull. JInOutType and JOutMethod each map 0
        ' to one label and any other value to a second label. JUseState labels card states -3 to 3
        ' and is NULL for any other state, because the case has no else.
        sCommand = "create VIEW VMemberCardInOut " & _
                   "          AS select  " & _
                   "          TMemberCardIssueBill.JID,  " & _
                   "          JBillDate,  " & _
                   "          JBillCode,  " & _
                   "          JBillType,  " & _
                   "          TMemberCardIssueBill.JDeptID,  " & _
                   "          JDeptName=isnull(TDepartment1.JClassName,''), " & _
                   "          JSecondDeptID,  " & _
                   "          JSecondDeptName=isnull(TDepartment2.JClassName,''), " & _
                   "          JInOutType,  " & _
                   "          JInOutTypeName=case TMemberCardIssueBill.JInOutType when 0 then '发放' else '返还' end, " & _
                   "          JOutMethod,  " & _
                   "          JOutMethodName=case TMemberCardIssueBill.JOutMethod when 0 then '到机构' else '到个人' end, " & _
                   "          TMemberCardIssueGrid.JCardID, " & _
                   "          JCardCode=TMemberCard.JEmpCode, " & _
                   "          TMemberCardIssueBill.JHandleID,  " & _
                   "          JHandleName=isnull(TEmployee.JEmpName,''), " & _
                   "          TMemberCardIssueBill.JInputrID, " & _
                   "          JInputrName=isnull(TUser1.JUserName,''),  " & _
                   "          TMemberCardIssueBill.JChkrID,  " & _
                   "          JChkrName=isnull(TUser2.JUserName,''), " & _
                   "          JChkrDate,  " & _
                   "          JUseState=case TMemberCard.JStateID When -3 then '作废' when -2 then '挂失' when -1 then '停用' " & _
                   "               when 0 then '未使用' when 1 then '领用中' when 2 then '已发放' when 3 then '已使用' end , " & _
                   "             TMemberCardIssueGrid.JMemo,  " & _
                   "          TMemberCardIssueBill.JUseID " & _
                   "          from TMemberCardIssueBill " & _
                   "          left outer join TMemberCardIssueGrid on TMemberCardIssueGrid.JBillID=TMemberCardIssueBill.JID " & _
                   "          left outer join TDepartment as TDepartment1 on TDepartment1.JID=TMemberCardIssueBill.JDeptID " & _
                   "          left outer join TDepartment as TDepartment2 on TDepartment2.JID=TMemberCardIssueBill.JSecondDeptID " & _
                   "          left outer join TMemberCard  on TMemberCardIssueGrid.JCardID=TMemberCard.JID " & _
                   "          left outer join TEmployee on TEmployee.JID=TMemberCardIssueBill.JHandleID " & _
                   "          left outer join TUser as TUser1 on TUser1.JID=TMemberCardIssueBill.JInputrID " & _
                   "          left outer join TUser as TUser2 on TUser2.JID=TMemberCardIssueBill.JChkrID  "
        PRunTransCmd(sCommand)

    End Sub

    ''' <summary>
    ''' Adds JMakeRule to TGoods and gives it 0 on every row left NULL; both steps can run again
    ''' without error.
    ''' </summary>
    Private Sub PAfterCreate2008_0_20080719()

        Dim sCommand As String

        ' The column is added only when TGoods exists and has no JMakeRule yet, so a second run
        ' does nothing. A DEFAULT on a nullable column added by ALTER TABLE fills only later
        ' inserts and leaves existing rows NULL, which is why the update below follows.
        sCommand = "if exists (Select * From sysobjects where name ='TGoods')If Not Exists (SELECT * FROM syscolumns WHERE name = 'JMakeRule' and id = " & _
                    "(Select id From sysobjects  where name ='TGoods')) ALTER TABLE TGoods ADD JMakeRule int DEFAULT 0"
        PRunTransCmd(sCommand)

        ' This update fills only the NULL rows, so a rerun keeps any stored JMakeRule.
        sCommand = "update TGoods set JMakeRule=0 where JMakeRule is null"
        PRunTransCmd(sCommand)
    End Sub

End Class
