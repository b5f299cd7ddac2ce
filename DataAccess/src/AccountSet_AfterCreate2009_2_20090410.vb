' Rebuilds a set of reporting views and one stored procedure, adds one column to TShiftRecordBill
' and inserts one tbodycol row, all inside PAfterCreate2009_2_20090410 of the partial AccountSet
' class. Each object follows the same pattern: look up its name in sysobjects through
' PSelectDSWithTrans, drop it when a row comes back, then send the new CREATE text through
' PRunTransCmd. The blocks run strictly in order because later objects select from earlier ones.
' VPosBillList2 reads VPosBill, VProductCodeIOList reads VPosBillList2, and VCurPosBillGroup reads
' VCurPosBillList. All SQL is fixed text with nothing passed in from the VB side.
Imports System.Data.SqlClient
Imports BrataFen.SystemShare
Imports System.Windows.Forms
Imports Microsoft.Office.Interop

Partial Public Class AccountSet
    ''' <summary>
    ''' Sends every statement through PRunTransCmd one after another, with no Try block, so how a
    ''' failing statement affects the rest depends on how PRunTransCmd reports errors. Blocks can
    ''' only be reordered where no later object reads an earlier one. VPosBill must precede
    ''' VPosBillList2, which must precede VProductCodeIOList, and VCurPosBillList must precede
    ''' VCurPosBillGroup.
    ''' </summary>
    Private Sub PAfterCreate2009_2_20090410()
        ' Reused for every statement; each block overwrites it before calling PRunTransCmd, so no
        ' text from one block carries into the next.
        Dim sSql As String = ""
        ' Reused for every block; it holds whether the object about to be rebuilt was found in
        ' sysobjects.
        Dim bIsExit As Boolean

        ' Rebuilds VLFlowSBillCarryOutStatus. Its source side, VSaleBill, keeps bill type 1201
        ' only with JPurchSaleMethod 5001, and bill type 1199 only when JUseBillType is not 1202.
        ' It is limited to departments whose TDeptPara row with JParaID 7007 has JPara 1 and to
        ' JUseID of 0 or more, and it sums grid quantity per bill and goods. The carry-out side
        ' sums grid quantity of bill type 1202 documents with JUseID above 0, per JUseID and
        ' goods, and joins back on bill ID and goods.
        bIsExit = PSelectDSWithTrans("sysobjects", " where name = 'VLFlowSBillCarryOutStatus'").Tables(0).Rows.Count > 0
        ' Dropping before creating keeps the method rerunnable, since CREATE VIEW fails when the
        ' name is already taken. On a database where the view was never made, the drop is skipped
        ' and only the create runs.
        If bIsExit Then
            ' The drop goes out as its own command ahead of the CREATE, because CREATE VIEW has to
            ' start its batch and cannot follow the DROP in the same one.
            sSql = " Drop View VLFlowSBillCarryOutStatus"
            PRunTransCmd(sSql)
        End If
        '//11.26 
        sSql = "Create VIEW VLFlowSBillCarryOutStatus " & _
                "    	as select VSaleBill.JID,VSaleBill.JBillType,VSaleBill.JBillDate,VSaleBill.JBillCode,VSaleBill.JDeptID, " & _
                " 	JDeptCode=isnull(TDepartment.JClassCode,''),JDeptName=isnull(TDepartment.JClassName,''), " & _
                " 	VSaleBill.JStockID,JStockCode=TStock.JClassCode,JStockName=TStock.JClassName,     " & _
                "    VSaleBill.JHandleID,VSaleBill.JSupClientID,JSupClientCode=isnull(TSupClient.JSupClientCode,''), " & _
                " 	JSupClientName=isnull(TSupClient.JSupClientName,''),TGoods.JClassID,VSaleBill.JGoodsID,TGoods.JGoodsCode,TGoods.JGoodsName, " & _
                " 	TGoods.JModel,TGoods.JUnit,VSaleBill.JGridQty,JCarryOutQty=isnull(VStockOutBill.JGridQty,0.0), " & _
                " 	JBalanceQty=case VSaleBill.JBillType when 1201 then VSaleBill.JGridQty-isnull(VStockOutBill.JGridQty,0.0)  " & _
                "     when 1199 then case when VSaleBill.JGridQty >0 then " & _
                " 	case when VSaleBill.JGridQty>isnull(VStockOutBill.JGridQty,0.0) " & _
                " 	then VSaleBill.JGridQty-isnull(VStockOutBill.JGridQty,0.0) else 0 end " & _
                " 	else  case when VSaleBill.JGridQty<isnull(VStockOutBill.JGridQty,0.0) " & _
                " 	then VSaleBill.JGridQty-isnull(VStockOutBill.JGridQty,0.0) else 0 end end end, " & _
                " 	JCarryOutID=case VSaleBill.JBillType when 1201 then " & _
                " 	case when VSaleBill.JGridQty>isnull(VStockOutBill.JGridQty,0.0) then 0 else 1 end  " & _
                " 	when 1199 then case when VSaleBill.JGridQty >0 then " & _
                " 	case when VSaleBill.JGridQty>isnull(VStockOutBill.JGridQty,0.0) then 0 else 1 end else  " & _
                " 	case when VSaleBill.JGridQty<isnull(VStockOutBill.JGridQty,0.0) then 0 else 1 end end end, " & _
                " 	JCarryOutStatus=case VSaleBill.JBillType when 1201 then " & _
                " 	case when VSaleBill.JGridQty>isnull(VStockOutBill.JGridQty,0.0) then '未完成' else '完成' end  " & _
                " 	when 1199 then case when VSaleBill.JGridQty>0 then " & _
                " 	case when VSaleBill.JGridQty>isnull(VStockOutBill.JGridQty,0.0) then '未完成' else '完成' end " & _
                " 	else case when VSaleBill.JGridQty<isnull(VStockOutBill.JGridQty,0.0) then '未完成' else '完成' end end end, " & _
                " 	JUseAuxID=case when (JAuxClassID1 > 0 or JAuxClassID2 > 0 or JUseAuxID > 0) then 1 else 0 end " & _
                " 	from  " & _
                " 	(select TStockIOBill.JID,TStockIOBill.JBillType,TStockIOBill.JBillDate,TStockIOBill.JBillCode,TStockIOBill.JDeptID, " & _
                " 	TStockIOBill.JStockID,TStockIOBill.JHandleID,TStockIOBill.JSupClientID,TStockIOGrid.JGoodsID,JGridQty=sum(TStockIOGrid.JGridQty) " & _
                " 	from TStockIOBill " & _
                " 	left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID " & _
                " 	where ((TStockIOBill.JBillType=1201 and TStockIOBill.JPurchSaleMethod=5001) " & _
                "    or (TStockIOBill.JBillType=1199 and TStockIOBill.JUseBillType<>1202 )) " & _
                " 	and TStockIOBill.JDeptID in (select JDeptID from TDeptPara where JParaID=7007 and JPara=1) and TStockIOBill.JUseID>=0 " & _
                " 	group by TStockIOBill.JID,TStockIOBill.JBillType,TStockIOBill.JBillDate, " & _
                " 	TStockIOBill.JBillCode,TStockIOBill.JDeptID,TStockIOBill.JStockID, " & _
                " 	TStockIOBill.JHandleID,TStockIOBill.JSupClientID,TStockIOGrid.JGoodsID) " & _
                " 	as VSaleBill " & _
                " 	left outer join  " & _
                " 	(select TStockIOBill.JUseID,TStockIOGrid.JGoodsID,JGridQty=sum(TStockIOGrid.JGridQty) " & _
                " 	from TStockIOBill  " & _
                " 	left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID " & _
                " 	where TStockIOBill.JBillType=1202 and TStockIOBill.JUseBillType in (1201,1199)  " & _
                " 	and TStockIOBill.JUseID>0 " & _
                " 	group by TStockIOBill.JUseID,  " & _
                " 	TStockIOGrid.JGoodsID) " & _
                " 	as VStockOutBill " & _
                " 	on VStockOutBill.JUseID=VSaleBill.JID and VStockOutBill.JGoodsID=VSaleBill.JGoodsID  " & _
                " 	left outer join TDepartment on TDepartment.JID=VSaleBill.JDeptID " & _
                " 	left outer join TSupClient on TSupClient.JID=VSaleBill.JSupClientID " & _
                " 	left outer join TGoods on TGoods.JID=VSaleBill.JGoodsID " & _
                "left outer join TStock on TStock.JID=VSaleBill.JStockID "
        ' A missing carry-out match counts as 0 through isnull. For 1201 the balance is billed
        ' minus carried and can go negative: 10 billed and 4 carried gives 6 with JCarryOutID 0,
        ' while 12 carried gives -2 with JCarryOutID 1. For 1199 the sign of the billed quantity
        ' picks the test, and the balance is clipped to 0 once reached. So 10 billed and 12
        ' carried gives 0 and 1, while -5 billed and -2 carried gives -3 and 0. JCarryOutStatus
        ' mirrors JCarryOutID, with '未完成' for 0 and '完成' for 1.
        PRunTransCmd(sSql)
        '-------------------------------------------------------------------------------
        'VLFlowPRBillCarryOutStatus 采购退货单数量执行情况


        bIsExit = PSelectDSWithTrans("sysobjects", " where name = 'VLFlowPRBillCarryOutStatus'").Tables(0).Rows.Count > 0
        ' Same drop-and-create guard, here for VLFlowPRBillCarryOutStatus. It sets bill type 1299
        ' lines, except those whose JUseBillType is 1102, in departments flagged 1 for TDeptPara
        ' 7007, against the summed quantity of bill type 1102 documents whose JUseBillType is 1299
        ' and whose JUseID points back at the source bill.
        If bIsExit Then
            sSql = " Drop View VLFlowPRBillCarryOutStatus"
            PRunTransCmd(sSql)
        End If
        '//11.26 
        sSql = "Create VIEW VLFlowPRBillCarryOutStatus " & _
                "    	as select VPurchReturnBill.JID,VPurchReturnBill.JBillType,VPurchReturnBill.JBillDate,VPurchReturnBill.JBillCode,VPurchReturnBill.JDeptID, " & _
                " 	JDeptCode=isnull(TDepartment.JClassCode,''),JDeptName=isnull(TDepartment.JClassName,''), " & _
                " 	VPurchReturnBill.JStockID,JStockCode=TStock.JClassCode,JStockName=TStock.JClassName,     " & _
                "    VPurchReturnBill.JHandleID,VPurchReturnBill.JSupClientID,JSupClientCode=isnull(TSupClient.JSupClientCode,''), " & _
                " 	JSupClientName=isnull(TSupClient.JSupClientName,''),TGoods.JClassID, " & _
                "        VPurchReturnBill.JGoodsID,TGoods.JGoodsCode,TGoods.JGoodsName, " & _
                " 	TGoods.JModel,TGoods.JUnit,VPurchReturnBill.JGridQty,JCarryOutQty=isnull(VStockInBill.JGridQty,0.0), " & _
                " 	JBalanceQty=case when VPurchReturnBill.JGridQty >0 then " & _
                " 	case when VPurchReturnBill.JGridQty>isnull(VStockInBill.JGridQty,0.0) " & _
                " 	then VPurchReturnBill.JGridQty-isnull(VStockInBill.JGridQty,0.0) else 0 end " & _
                " 	else  case when VPurchReturnBill.JGridQty<isnull(VStockInBill.JGridQty,0.0) " & _
                " 	then VPurchReturnBill.JGridQty-isnull(VStockInBill.JGridQty,0.0) else 0 end end, " & _
                " 	JCarryOutID=case when VPurchReturnBill.JGridQty >0 then " & _
                " 	case when VPurchReturnBill.JGridQty>isnull(VStockInBill.JGridQty,0.0) then 0 else 1 end else  " & _
                " 	case when VPurchReturnBill.JGridQty<isnull(VStockInBill.JGridQty,0.0) then 0 else 1 end end, " & _
                " 	JCarryOutStatus=case when VPurchReturnBill.JGridQty>0 then " & _
                " 	case when VPurchReturnBill.JGridQty>isnull(VStockInBill.JGridQty,0.0) then '未完成' else '完成' end " & _
                " 	else case when VPurchReturnBill.JGridQty<isnull(VStockInBill.JGridQty,0.0) then '未完成' else '完成' end end, " & _
                " 	JUseAuxID=case when (JAuxClassID1 > 0 or JAuxClassID2 > 0 or JUseAuxID > 0) then 1 else 0 end " & _
                " 	from  " & _
                " 	(select TStockIOBill.JID,TStockIOBill.JBillType,TStockIOBill.JBillDate,TStockIOBill.JBillCode,TStockIOBill.JDeptID, " & _
                " 	TStockIOBill.JStockID,TStockIOBill.JHandleID,TStockIOBill.JSupClientID,TStockIOGrid.JGoodsID,JGridQty=sum(TStockIOGrid.JGridQty) " & _
                " 	from TStockIOBill  " & _
                " 	left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID " & _
                " 	where (TStockIOBill.JBillType=1299  and TStockIOBill.JUseBillType<>1102) " & _
                " 	and TStockIOBill.JDeptID in (select JDeptID from TDeptPara where JParaID=7007 and JPara=1) and TStockIOBill.JUseID>=0 " & _
                " 	group by TStockIOBill.JID,TStockIOBill.JBillType,TStockIOBill.JBillDate, " & _
                " 	TStockIOBill.JBillCode,TStockIOBill.JDeptID,TStockIOBill.JStockID, " & _
                " 	TStockIOBill.JHandleID,TStockIOBill.JSupClientID,TStockIOGrid.JGoodsID) " & _
                " 	as VPurchReturnBill " & _
                " 	left outer join  " & _
                " 	(select TStockIOBill.JUseID,TStockIOGrid.JGoodsID,JGridQty=sum(TStockIOGrid.JGridQty) " & _
                " 	from TStockIOBill  " & _
                " 	left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID " & _
                " 	where TStockIOBill.JBillType=1102 and TStockIOBill.JUseBillType=1299  " & _
                " 	and TStockIOBill.JUseID>0 " & _
                " 	group by TStockIOBill.JUseID,    " & _
                " TStockIOGrid.JGoodsID) " & _
                " 	as VStockInBill " & _
                " 	on VStockInBill.JUseID=VPurchReturnBill.JID and VStockInBill.JGoodsID=VPurchReturnBill.JGoodsID  " & _
                " 	left outer join TDepartment on TDepartment.JID=VPurchReturnBill.JDeptID " & _
                " 	left outer join TSupClient on TSupClient.JID=VPurchReturnBill.JSupClientID " & _
                " 	left outer join TGoods on TGoods.JID=VPurchReturnBill.JGoodsID " & _
                "left outer join TStock on TStock.JID=VPurchReturnBill.JStockID "
        ' Unlike the previous view there is no branch on bill type, so every row uses the
        ' sign-aware rule. With quantity 8 and 3 carried in, the balance is 5 and JCarryOutID 0;
        ' with 8 carried it is 0 and 1. With quantity -6 and -6 carried in, -6 is not below -6, so
        ' the balance is 0 and the line counts as done; with -2 carried it is -4 and still open. A
        ' source bill with no grid rows yields one row with null goods and quantity, because the
        ' grid join is outer.
        PRunTransCmd(sSql)

        '------------------------------
        '11.26

        sSql = "if not exists (select id from syscolumns where name ='JCollectcashAmt' and id = object_id('TShiftRecordBill'))alter table TShiftRecordBill add JCollectCashAmt Decimal(18,6) default 0"
        ' Adds JCollectCashAmt to TShiftRecordBill only when syscolumns has no column of that name
        ' on the table, so reruns leave the column alone. Guard and ALTER travel as one statement.
        ' Rows already present receive NULL, because the ALTER has no WITH VALUES; the default of
        ' 0 applies to rows inserted later.
        PRunTransCmd(sSql)
        ' Fills the column with 0 on every row, covering the rows the ALTER left NULL. It is sent
        ' as a separate command after the ALTER so that the column already exists when the UPDATE
        ' is compiled.
        sSql = "Update  TShiftRecordBill set JCollectCashAmt=0 "
        PRunTransCmd(sSql)
        ' Inserts one row with nine positional values and no column list, so the values must line
        ' up with tbodycol's column order and count. The row carries the field name JSaleType and
        ' the label '收款内容'.
        sSql = "insert into tbodycol  values (61911,40,'JSaleType','收款内容','',15,1,1,0)"
        PRunTransCmd(sSql)
        'VPosBill 
        '----------------------------------------------
        bIsExit = PSelectDSWithTrans("sysobjects", " where name = 'VPosBill'").Tables(0).Rows.Count > 0
        ' Rebuilds VPosBill, which merges four sources into one bill list. Current and archived
        ' POS bills are tagged JSaleType 0, TSaveCardSaleBill rows 1 and TSaveBill rows 2, and the
        ' view labels these '售货', '售卡' and '充值'.
        If bIsExit Then
            sSql = " Drop View VPosBill"
            ' Dropping VPosBill leaves VPosBillList2, which reads it, in place; that view is
            ' dropped and created again in the next block, so it picks up the new column list.
            PRunTransCmd(sSql)
        End If

        ' The archived branch maps TPosBillHist.JBillID to JID so both POS branches share one key.
        ' JSequenceID is cast to varchar(20) in the POS branches so it can share a column with
        ' JBillCode from the card branches under UNION ALL. Card branches carry no stock of their
        ' own, so each takes the highest TStock.JID among the stocks of the bill's department, or
        ' null when there is none. Department columns are then looked up through that stock, not
        ' through the bill's JDeptID.
        sSql = " create view VPosBill  " & _
                "                    as  " & _
                "            SELECT TPosBillGather.JID, TPosBillGather.JBillDate, TPosBillGather.JSequenceID,   " & _
                "                 TDepartment.JID AS JDeptID, TDepartment.JClassCode AS JDeptCode,   " & _
                "                 TDepartment.JClassName AS JDeptName, TPosBillGather.JStockID,   " & _
                "                 TStock.JClassCode AS JStockCode, TStock.JClassName AS JStockName,   " & _
                "                 TPosBillGather.JMachineID, TPosBillGather.JInputrID, TUser.JUserCode,   " & _
                "                 TUser.JUserName, TPosBillGather.JCustomID,   " & _
                "                 ISNULL(TMemberCard.JEmpCode, '') AS JCustomCode,   " & _
                "                 ISNULL(TMemberCard.JEmpName, '') AS JCustomName,   " & _
                "                 TPosBillGather.JHandleID, ISNULL(TEmployee.JEmpCode, '') AS JHandleCode,   " & _
                "                 ISNULL(TEmployee.JEmpName, '') AS JHandleName, TPosBillGather.JTeamCode,   " & _
                "                 TPosBillGather.JMemo, TPosBillGather.JBillAmt,   " & _
                "                 ROUND(TPosBillGather.JBillAmt * TPosBillGather.JCommissionRate, 2)   " & _
                "                 AS JCommissionAmt, TPosBillGather.JSupclientID,TPosBillGather.JSaleType, " & _
                "               case TPosBillGather.JSaleType when 0 then '售货' when 1 then '售卡'          " & _
                "               when 2 then '充值' else '' end as JSaleName,  " & _
                "                 TPosBillGather.JBillAmt - ROUND(TPosBillGather.JBillAmt * TPosBillGather.JCommissionRate,   " & _
                "                 2) AS JActualAmt, TPosBillGather.JGridType, TPosBillGather.JWithdrawID  " & _
                "                FROM (   " & _
                "               SELECT JID, JBillDate, convert(varchar(20),JSequenceID) as JSequenceID, JStockID, JMachineID, JInputrID, JCustomID,   " & _
                "                         JHandleID, JTeamCode, JCommissionRate, JMemo, JBillAmt, JGridType,   " & _
                "                         JWithdrawID, JSupclientID ,JSaleType=0 " & _
                "                FROM TPosBill  " & _
                "                UNION ALL   " & _
                "                SELECT JID = JBillID, JBillDate, convert(varchar(20),JSequenceID) as JSequenceID, JStockID, JMachineID, JInputrID,   " & _
                "                         JCustomID, JHandleID, JTeamCode, JCommissionRate, JMemo, JBillAmt,   " & _
                "                         JGridType, JWithdrawID, JSupclientID ,JSaleType=0 " & _
                "                FROM TPosBillHist                " & _
                "                UNion ALL                 " & _
                " select TSaveCardSaleBill.JID,JBillDate,JSequenceID=JBillCode,TStock.JID as JStockID,JMachineID =0 ,JInputrID,  " & _
                "                 JCustomID = 0,JHandleID,JTeamCode = '',1-(JDiscRate /100) as JCommissionRate ,JMemo,JBillAmt, " & _
                "               JGridType =0,JWithdrawID=0,JSupclientID = 0,JSaleType=1  " & _
                "                 from TSaveCardSaleBill  " & _
                "                 Left Outer Join TStock ON TStock.JID=(select max(S.JID) from TStock as S where S.JDeptID=TSaveCardSaleBill.JDeptID) " & _
                "	       UNION ALL  " & _
                "	       Select TSaveBill.JID,JBIllDate, JSequenceID=JBillCode,TStock.JID as JStockID,JMachineID=0,JInputrID, " & _
                "	       JCustomID=0,JHandleID,JTeamCode='',(1-JDiscRate) as JCommissionRate,Jmemo,JBillAmt,JGridType=0, " & _
                "	       JWithdrawID=0,JSupclientID = 0,JSaleType=2 from TSaveBill  " & _
                "	       Left Outer Join TStock ON TStock.JID=(select max(S.JID) from TStock as S where S.JDeptID=TSaveBill.JDeptID)                      " & _
                "                 ) TPosBillGather LEFT OUTER JOIN  " & _
                "                 TStock ON TPosBillGather.JStockID = TStock.JID LEFT OUTER JOIN  " & _
                "                 TDepartment ON TStock.JDeptID = TDepartment.JID LEFT OUTER JOIN  " & _
                "                 TUser ON TPosBillGather.JInputrID = TUser.JID LEFT OUTER JOIN  " & _
                "                 TMemberCard ON  " & _
                "                 TPosBillGather.JCustomID = TMemberCard.JID LEFT OUTER JOIN  " & _
                "                 TEmployee ON TEmployee.JID = TPosBillGather.JHandleID "
        ' JCommissionAmt is round(JBillAmt * JCommissionRate, 2) and JActualAmt is the remainder.
        ' The two card branches build the rate differently: TSaveCardSaleBill divides JDiscRate by
        ' 100, while TSaveBill uses it as it stands. A card sale of 200 with JDiscRate 5 gets rate
        ' 0.95, JCommissionAmt 190.00 and JActualAmt 10.00, and a TSaveBill with JDiscRate 0.05
        ' reaches the same rate. Machine, customer, team, withdraw and supplier fields are fixed
        ' at 0 or empty for card rows.
        PRunTransCmd(sSql)

        '--VPosBillList2
        '----------------------------------------------
        bIsExit = PSelectDSWithTrans("sysobjects", " where name = 'VPosBillList2'").Tables(0).Rows.Count > 0
        ' Rebuilds VPosBillList2 on top of VPosBill, so it must come after the block above. It
        ' expands each POS bill into its goods lines from TPosGrid and TPosGridHist.
        If bIsExit Then
            sSql = " Drop View VPosBillList2"
            PRunTransCmd(sSql)
        End If

        ' Goods lines and the collection row join only when VPosBill.JSaleType is 0, so card sale
        ' and top-up bills appear once each with null goods columns. JUnit comes from TMultiUnit
        ' when JMultiUnitID is non-zero, otherwise from the goods. JGridPrice is JGridAmt /
        ' JGridQty rounded to 2 places and 0.0 for zero quantity, so amount 25 over quantity 3
        ' gives 8.33. JSupplierCode and JSupplierName read a supplier when JSupplyType is 0 and a
        ' department otherwise, both looked up by TGoods.JSupClientID.
        sSql = " create view VPosBillList2 as       " & _
                "SELECT VPosBill.JID, VPosBill.JBillDate, JBillCode = VPosBill.JSequenceID,   " & _
                "              VPosBill.JDeptID, VPosBill.JDeptCode, VPosBill.JDeptName, VPosBill.JStockID,   " & _
                "              VPosBill.JStockCode, VPosBill.JStockName, VPosBill.JMachineID, TGoods.JClassID,   " & _
                "              JClassCode = isnull(TBasicSort.JClassCode, ''),   " & _
                "              JClassName = isnull(TBasicSort.JClassName, ''), VPosGrid.JGoodsID,   " & _
                "              TGoods.JGoodsCode, TGoods.JGoodsName, TGoods.JModel, VPosGrid.JMultiUnitID,   " & _
                "              JUnit = CASE VPosGrid.JMultiUnitID WHEN 0 THEN TGoods.JUnit ELSE TMultiUnit.JUnit   " & _
                "              END, JAuxAttID1 = isnull(VPosGrid.JAuxAttID1, 0),   " & _
                "              JAuxAttCode1 = isnull(TGoodsAuxAtt1.JClassCode, ''),   " & _
                "              JAuxAttName1 = isnull(TGoodsAuxAtt1.JClassName, ''),   " & _
                "              JAuxAttID2 = isnull(VPosGrid.JAuxAttID2, 0),   " & _
                "              JAuxAttCode2 = isnull(TGoodsAuxAtt2.JClassCode, ''),   " & _
                "              JAuxAttName2 = isnull(TGoodsAuxAtt2.JClassName, ''), VPosGrid.JPointSalePrice,   " & _
                "              VPosGrid.JGridQty,VPosGrid.JProductCode, " & _
                "             JGridPrice = CASE VPosGrid.JGridQty WHEN 0 THEN 0.0 ELSE round(VPosGrid.JGridAmt   " & _
                "              / VPosGrid.JGridQty, 2) END,   " & _
                "              JGridAmt = CASE VPosGrid.JGridQty WHEN 0 THEN 0.0 ELSE VPosGrid.JGridAmt END,   " & _
                "              VPosBill.JInputrID, VPosBill.JUserCode, VPosBill.JUserName, VPosBill.JCustomID,   " & _
                "              VPosBill.JCustomCode, VPosBill.JCustomName,   " & _
                "              JSaveCardID = isnull(TPosCollectGrid.JSaveCardID, 0),   " & _
                "              JCreditCardNo = isnull(TPosCollectGrid.JCreditCardNo, ''), VPosBill.JHandleID,   " & _
                "              VPosBill.JHandleCode, VPosBill.JHandleName, JSupplierID = TGoods.JSupClientID,   " & _
                "              TGoods.JSupplyType, VPosBill.JTeamCode, VPosBill.JMemo,VPosBill.JSaleType, " & _
                "              JSupplierCode = CASE TGoods.JSupplyType WHEN 0 THEN isnull(TSupClient.JSupClientCode,   " & _
                "              '') ELSE isnull(TDepartment.JClassCode, '') END,   " & _
                "              JSupplierName = CASE TGoods.JSupplyType WHEN 0 THEN isnull(TSupClient.JSupClientName,   " & _
                "              '') ELSE isnull(TDepartment.JClassName, '') END,       " & _
                "  	VPosBill.JSupClientID,       " & _
                "  	JSupClientCode = case isnull(VPosBill.JSupClientID,0) when 0 then '' else isnull(TSupClient2.JSupClientCode,'') end,       " & _
                "  	JSupClientName = case isnull(VPosBill.JSupClientID,0) when 0 then '' else isnull(TSupClient2.JSupClientName,'') end,       " & _
                "  	VPosBill.JGridType, " & _
                "              JGridTypeName = CASE VPosBill.JGridType WHEN 3001 THEN '收据' WHEN 3002 THEN   " & _
                "              '发票' ELSE '' END, VPosGrid.JCRCID, VPosBill.JBillAmt, VPosBill.JWithdrawID,   " & _
                "              JSaleMethodName = CASE VPosBill.JWithdrawID WHEN 0 THEN '销售' WHEN 1 THEN '退货'   " & _
                "              ELSE '' END ,   " & _
                "           VPosGrid.JPriceAttID      " & _
                " FROM VPosBill LEFT OUTER JOIN   " & _
                "                 (SELECT JBillID, JGoodsID, JMultiUnitID, JAuxAttID1, JAuxAttID2, JPointSalePrice,  " & _
                "                       JGridQty, JGridAmt, JCRCID ,JPriceAttID,JProductCode               " & _
                "                FROM TPosGrid                " & _
                "                UNION ALL                " & _
                "                SELECT JBillID, JGoodsID, JMultiUnitID, JAuxAttID1, JAuxAttID2, JPointSalePrice,  " & _
                "                       JGridQty, JGridAmt, JCRCID ,JPriceAttID,JProductCode              " & _
                "               FROM TPosGridHist) AS VPosGrid ON   " & _
                "              VPosGrid.JBillID = VPosBill.JID AND VPosBill.JSaleType = 0 LEFT OUTER JOIN   " & _
                "             TGoods ON VPosGrid.JGoodsID = TGoods.JID LEFT OUTER JOIN   " & _
                "             TMultiUnit ON TMultiUnit.JGoodsID = VPosGrid.JGoodsID AND   " & _
                "              TMultiUnit.JID = VPosGrid.JMultiUnitID LEFT OUTER JOIN   " & _
                "             TSupClient ON TSupClient.JID = TGoods.JSupClientID LEFT OUTER JOIN  " & _
                "             TSupClient as TSupClient2 ON TSupClient2.JID = VPosBill.JSupClientID LEFT OUTER JOIN  " & _
                "             TDepartment ON TDepartment.JID = TGoods.JSupClientID LEFT OUTER JOIN   " & _
                "             TBasicSort ON TGoods.JClassID = TBasicSort.JID LEFT OUTER JOIN   " & _
                "             TGoodsAuxAtt AS TGoodsAuxAtt1 ON   " & _
                "              TGoodsAuxAtt1.JID = VPosGrid.JAuxAttID1 LEFT OUTER JOIN   " & _
                "             TGoodsAuxAtt AS TGoodsAuxAtt2 ON   " & _
                "              TGoodsAuxAtt2.JID = VPosGrid.JAuxAttID2 LEFT OUTER JOIN   " & _
                "                 (SELECT *                " & _
                "                FROM TPosCollectGrid                " & _
                "                WHERE jid IN                          " & _
                "                          (SELECT MIN(JID)                         " & _
                "                         FROM TPosCollectGrid                         " & _
                "                         GROUP BY JBillID)                " & _
                "                UNION ALL                " & _
                "                SELECT *                " & _
                "                FROM TPosCollectGridHist                " & _
                "                WHERE jid IN                          " & _
                "                          (SELECT MIN(JID)                         " & _
                "                         FROM TPosCollectGridHist                         " & _
                "                         GROUP BY JBillID)) AS TPosCollectGrid ON   " & _
                "              TPosCollectGrid.JBillID = VPosBill.JID AND VPosBill.JSaleType = 0  "
        ' For payment details, TPosCollectGrid and TPosCollectGridHist each contribute only their
        ' row with the smallest JID per JBillID. JSaveCardID and JCreditCardNo therefore come from
        ' that single row, falling back to 0 and empty when there is none. JSupClientCode and
        ' JSupClientName are blank when the bill's JSupClientID is 0 or null. JGridTypeName turns
        ' JGridType 3001 and 3002 into fixed labels, and JSaleMethodName does the same for
        ' JWithdrawID 0 and 1; other values give an empty string.
        PRunTransCmd(sSql)



        '-------------------------------------------

        'VProductCodeIOList 产品条码出入库明细表

        '-------------------------------------------
        bIsExit = PSelectDSWithTrans("sysobjects", " where name = 'VProductCodeIOList'").Tables(0).Rows.Count > 0
        ' Rebuilds VProductCodeIOList, which reads VPosBillList2 and therefore must follow it. It
        ' lists each product code with its bill and goods. Stock bill codes come from
        ' TProductCode, and POS codes come from VPosBillList2 lines whose JProductCode is not
        ' empty.
        If bIsExit Then
            sSql = " Drop View VProductCodeIOList"
            PRunTransCmd(sSql)
        End If

        ' Stock bill rows take header fields from TStockIOBill and JGridPrice from the
        ' TStockIOGrid line with the same bill and goods. POS rows get bill type 1207 and a
        ' varchar bill code to line up with the first branch. JSummary wraps the TBillInfo name in
        ' brackets and appends a direction from integer division of the bill type by 100: 1102
        ' gives 11 and '入库', 1207 gives 12 and '出库', and anything else an empty suffix. Without a
        ' TBillInfo row, concatenating NULL leaves JSummary NULL under the default
        ' CONCAT_NULL_YIELDS_NULL setting.
        sSql = "create view VProductCodeIOList " & _
              "          as  select IOList.JID,IOList.JBillType, " & _
              "         IOList.JDeptID,IOList.JBillDate,IOList.JBillCode, " & _
              "         JSummary='['+TBillInfo.JName+']'+case JBillType/100 when 11 then '入库' when 12 then '出库' else '' end,     " & _
              "        IOList.JStockID,IOList.JSupClientID,IOList.JHandleID, " & _
              "          TGoods.JClassID,IOList.JGoodsID,TGoods.JGoodsCode,TGoods.JGoodsName,TGoods.JModel,TGoods.JUnit, " & _
              "          IOList.JProductCode,IOList.JGridPrice " & _
              "       from (  " & _
              "        select TStockIOBill.JID,JBillType,JBillDate,JBillCode,  " & _
              "          JDeptID,JStockID,JSupClientID,JHandleID, " & _
              "          TProductCode.JGoodsID, " & _
              "        JProductCode,JGridPrice  " & _
              "        from TProductCode  " & _
              "          left outer join TStockIOBill on TStockIOBill.JID=TProductCode.JBillID  " & _
              "          left outer join TStockIOGrid on TStockIOGrid.JBillID=TProductCode.JBillID and TStockIOGrid.JGoodsID=TProductCode.JGoodsID  " & _
              "          union all  " & _
              "        select JID,JBillType=1207,JBillDate,convert(varchar(20),JBillCode) as JBillCode,JDeptID,JStockID,JSupClientID,JHandleID,  " & _
              "        JGoodsID,JProductCode,JGridPrice  " & _
              "        from  VPosBillList2 where JProductCode<>'') as IOList left outer join TGoods on TGoods.JID=IOList.JGoodsID   " & _
              "  left outer join TBillInfo on TBillInfo.JID=IOList.JBillType "
        ' TProductCode drives the first branch through outer joins, so a code whose JBillID
        ' matches no TStockIOBill still appears, with null bill columns and a null bill type.
        PRunTransCmd(sSql)

        '---------------------------------------------------

        'VShiftClrGridBrow2 员工日结收款明细表  （营收员）
        'VShiftRecordBrow2 员工日结单	（收款员）

        bIsExit = PSelectDSWithTrans("sysobjects", " where name = 'VShiftClrGridBrow2'").Tables(0).Rows.Count > 0
        ' Rebuilds VShiftClrGridBrow2, the clearing-side view of TShiftRecordGrid. It keeps grid
        ' rows tied to a clearing bill, where JShiftClrBillID is not 0, that belong to no shift
        ' record bill, where JBillID is 0, on clearing bills whose JUseID is 0 or more.
        If bIsExit Then
            sSql = " Drop View VShiftClrGridBrow2"
            PRunTransCmd(sSql)
        End If

        ' The WHERE clause tests columns of the outer-joined TShiftRecordGrid, so clearing bills
        ' without matching grid rows drop out as they would in an inner join. An operator ID of 0
        ' gives a blank code and name instead of a user lookup. Settlement ID 0 gets the fixed
        ' label '团购' instead of a TPosSettlement name, and JSaleType 0, 1 and 2 get the sale
        ' labels.
        sSql = "create view VShiftClrGridBrow2 " & _
                "                     as  " & _
                "            SELECT TShiftRecordGrid.JID, TShiftRecordGrid.JBillID,  " & _
                "            TShiftRecordGrid.JShiftClrBillID, TShiftClrBill.JBillDate,  " & _
                "            TShiftClrBill.JBillCode, TShiftClrBill.JDeptID,  " & _
                "           TShiftRecordGrid.JPosOperatorID2,  " & _
                "           CASE TShiftRecordGrid.JPosOperatorID2 WHEN 0 THEN '' ELSE TUser.JUserCode END " & _
                "           AS JPosOperatorCode2,  " & _
                "           CASE TShiftRecordGrid.JPosOperatorID2 WHEN 0 THEN '' ELSE TUser.JUserName END " & _
                "           AS JPosOperatorName2, TShiftRecordGrid.JSettlementID,  " & _
                "           CASE TShiftRecordGrid.JSettlementID WHEN 0 THEN '团购' ELSE TPosSettlement.JClassName " & _
                "           END AS JSettlementName,   TShiftRecordGrid.JSaleType,  " & _
                "  case TShiftRecordGrid.JSaleType when 0 then  '售货'when 1 then'售卡' when 2 then '充值' else'' end as JSaleTypeName, " & _
                "           TShiftRecordGrid.JSettleAmt,   " & _
                "           TShiftRecordGrid.JClrAmt,  " & _
                "           CASE WHEN TShiftRecordGrid.JSettleAmt > TShiftRecordGrid.JClrAmt THEN 0 ELSE TShiftRecordGrid.JClrAmt " & _
                "           - TShiftRecordGrid.JSettleAmt END AS JDebitAmt, " & _
                "           CASE WHEN TShiftRecordGrid.JSettleAmt < TShiftRecordGrid.JClrAmt THEN 0 ELSE TShiftRecordGrid.JSettleAmt " & _
                "           - TShiftRecordGrid.JClrAmt END AS JCreditAmt, TShiftClrBill.JInputrID, " & _
                "           TShiftClrBill.JChkrID, TShiftClrBill.JPosClrBillDate, " & _
                "           TShiftRecordGrid.JMemo, TShiftRecordGrid.JTeamDescID, " & _
                "           TShiftClrBill.JUseID  " & _
                "         FROM TShiftClrBill LEFT OUTER JOIN  " & _
                "          TShiftRecordGrid ON  " & _
                "           TShiftRecordGrid.JShiftClrBillID = TShiftClrBill.JID LEFT OUTER JOIN  " & _
                "          TUser ON  " & _
                "           TUser.JID = TShiftRecordGrid.JPosOperatorID2 LEFT OUTER JOIN  " & _
                "          TPosSettlement ON  " & _
                "           TPosSettlement.JID = TShiftRecordGrid.JSettlementID  " & _
                "         WHERE (TShiftRecordGrid.JShiftClrBillID <> 0) AND (TShiftRecordGrid.JBillID = 0)  " & _
                "           AND (TShiftClrBill.JUseID >= 0)  "
        ' JDebitAmt and JCreditAmt split the gap between JClrAmt and JSettleAmt so that at most
        ' one is non-zero. Settle 100 and clear 120 give debit 20 and credit 0; settle 130 and
        ' clear 120 give debit 0 and credit 10; equal amounts give 0 on both. VShiftRecordGrid
        ' below repeats this rule, so a change to it belongs in both views.
        PRunTransCmd(sSql)

        '----------------------------------
        'VShiftRecordBrow2 员工日结单	（收款员）

        '----------------------------------


        bIsExit = PSelectDSWithTrans("sysobjects", " where name = 'VShiftRecordBrow2'").Tables(0).Rows.Count > 0
        ' Rebuilds VShiftRecordBrow2, which lists collected amounts per operator and settlement as
        ' a union of four parts. These are current POS bills, archived POS bills, and two parts
        ' drawn from TShiftRecordBill for JSaleType 1 and 2.
        If bIsExit Then
            sSql = " Drop View VShiftRecordBrow2"
            PRunTransCmd(sSql)
        End If

        ' Each POS bill yields three kinds of lines. A settlement 0 line with JTeamDescID 1 is
        ' worth JBillAmt * JCommissionRate, and appears only when JTeamCode is not empty and that
        ' product is non-zero. A settlement 1 line holds JBillAmt minus all of the bill's
        ' TPosCollectGrid amounts minus the same product, and is kept only when non-zero. Every
        ' TPosCollectGrid row is listed too. With amount 100, rate 0.1, a team code and one
        ' collection row of 50, the lines are 10, 40 and 50, which add back to 100.
        sSql = "create view VShiftRecordBrow2  " & _
                "            as   " & _
                "            SELECT TPosBill.JID, JBillDate, JMachineID, JStockID,   " & _
                "                  JPosOperatorID2 = TPosBill.JInputrID, JPosOperatorCode2 = TUser.JUserCode,   " & _
                "                 JPosOperatorName2 = TUser.JUserName, JSequenceID, JCustomID,   " & _
                "                 VPosCollectGrid.JSettlementID,   " & _
                "                 JSettlementName = CASE VPosCollectGrid.JSettlementID WHEN 0 THEN '团扣' ELSE isnull(TPosSettlement.JClassName,   " & _
                "                 '') END, JSaleType = 0,JSaleTypeName ='售货',VPosCollectGrid.JCollectAmt, TStock.JDeptID,   " & _
                "                 VPosCollectGrid.JTeamDescID   " & _
                "                FROM (SELECT JID = 0, JBillID = TPosBill.JID, JSettlementID = 0,   " & _
                "                         JCollectAmt = TPosBill.JBillAmt * TPosBill.JCommissionRate,   " & _
                "                         JCreditCardNO = '', JSaveCardID = 0, JTeamDescID = 1   " & _
                "                  FROM TPosBill   " & _
                "                  WHERE len(TPosBill.JTeamCode) > 0 AND   " & _
                "                         TPosBill.JBillAmt * TPosBill.JCommissionRate <> 0   " & _
                "                  UNION ALL   " & _
                "                  SELECT *   " & _
                "                  FROM (SELECT JID = 0, JBillID = TPosBill.JID, JSettlementID = 1,   " & _
                "                                 JCollectAmt = TPosBill.JBillAmt - isnull   " & _
                "                                    ((SELECT SUM(JCollectAmt)   " & _
                "                                    FROM TPosCollectGrid   " & _
                "                                    WHERE JBillID = TPosBill.JID), 0.0)   " & _
                "                                 - TPosBill.JBillAmt * TPosBill.JCommissionRate, JCreditCardNO = '',   " & _
                "                                 JSaveCardID = 0, JTeamDescID = 0   " & _
                "                          FROM TPosBill   " & _
                "                          WHERE TPosBill.JBillAmt <> 0) AS TCashCollect   " & _
                "                  WHERE JCollectAmt <> 0   " & _
                "                  UNION ALL   " & _
                "                  SELECT JID, JBillID, JSettlementID, JCollectAmt, JCreditCardNO, JSaveCardID,   " & _
                "                         JTeamDescID = 0   " & _
                "                  FROM TPosCollectGrid) AS VPosCollectGrid LEFT OUTER JOIN   " & _
                "                 TPosBill ON TPosBill.JID = VPosCollectGrid.JBillID LEFT OUTER JOIN   " & _
                "                 TStock ON TStock.JID = TPosBill.JStockID LEFT OUTER JOIN   " & _
                "                 TPosSettlement ON   " & _
                "                 TPosSettlement.JID = VPosCollectGrid.JSettlementID LEFT OUTER JOIN   " & _
                "                 TUser ON TUser.JID = TPosBill.JInputrID              " & _
                "            UNION ALL              " & _
                "           SELECT JID = TPosBillHist.JBillID, JBillDate, JMachineID, JStockID,   " & _
                "                   JPosOperatorID2 = TPosBillHist.JInputrID, JPosOperatorCode2 = TUser.JUserCode,   " & _
                "                  JPosOperatorName2 = TUser.JUserName, JSequenceID, JCustomID,   " & _
                "                  VPosCollectGridHist.JSettlementID,   " & _
                "                  JSettlementName = CASE VPosCollectGridHist.JSettlementID WHEN 0 THEN '团扣' ELSE   " & _
                "                         isnull(TPosSettlement.JClassName, '') END,JSaleType = 0, JSaleTypeName ='售货',   " & _
                "                VPosCollectGridHist.JCollectAmt, TStock.JDeptID, VPosCollectGridHist.JTeamDescID  " & _
                "             FROM (SELECT JID = 0, JBillID = TPosBillHist.JBillID, JSettlementID = 0,  " & _
                "                        JCollectAmt = TPosBillHist.JBillAmt * TPosBillHist.JCommissionRate,   " & _
                "                          JCreditCardNO = '', JSaveCardID = 0, JTeamDescID = 1   " & _
                "                   FROM TPosBillHist   " & _
                "                   WHERE len(TPosBillHist.JTeamCode) > 0 AND   " & _
                "                          TPosBillHist.JBillAmt * TPosBillHist.JCommissionRate <> 0   " & _
                "                   UNION ALL   " & _
                "                   SELECT *   " & _
                "                   FROM (SELECT JID = 0, JBillID = TPosBillHist.JBillID, JSettlementID = 1,   " & _
                "                                  JCollectAmt = TPosBillHist.JBillAmt - isnull   " & _
                "                                     ((SELECT SUM(JCollectAmt)   " & _
                "                                     FROM TPosCollectGridHist   " & _
                "                                     WHERE JBillID = TPosBillHist.JBillID), 0.0)   " & _
                "                                  - TPosBillHist.JBillAmt * TPosBillHist.JCommissionRate,   " & _
                "                                  JCreditCardNO = '', JSaveCardID = 0, JTeamDescID = 0   " & _
                "                           FROM TPosBillHist   " & _
                "                           WHERE TPosBillHist.JBillAmt <> 0) AS TCashCollectHist   " & _
                "                   WHERE JCollectAmt <> 0   " & _
                "                   UNION ALL   " & _
                "                   SELECT JID, JBillID, JSettlementID, JCollectAmt, JCreditCardNO, JSaveCardID,   " & _
                "                          JTeamDescID = 0   " & _
                "                   FROM TPosCollectGridHist) AS VPosCollectGridHist LEFT OUTER JOIN   " & _
                "                  TPosBillHist ON TPosBillHist.JBillID = VPosCollectGridHist.JBillID LEFT OUTER JOIN   " & _
                "                  TStock ON TStock.JID = TPosBillHist.JStockID LEFT OUTER JOIN   " & _
                "                  TPosSettlement ON   " & _
                "                  TPosSettlement.JID = VPosCollectGridHist.JSettlementID LEFT OUTER JOIN   " & _
                "                  TUser ON TUser.JID = TPosBillHist.JInputrID              " & _
                "           UNION ALL                  " & _
                "       Select * from  " & _
                "       (Select TShiftRecordBill.JID,JEndTime as JBillDate,TShiftRecordBill.JMachineID, " & _
                "       JStockID =0,JInputrID as JPosOperatorID2, " & _
                "       TUser.JUserCode as JPosOperatorCode2, TUser.JUserName as JposOperatorName2 ,JSequenceID=0 , JCustomID =0,VGrid.JSettlementID, " & _
                "       JSettlementName=TPosSettlement.JClassName,VGrid.JSaleType,JSaleTypeName ='售卡',VGrid.JSettleAmt as JCollectAmt, " & _
                "       TPospara.JPara as JDeptID  ,VGrid.JTeamDescID from TShiftRecordBill   " & _
                "        left outer join  " & _
                "        (select JBillID,JSettlementID,JSettleAmt,JTeamDescID,JSaleType from TShiftRecordgrid where jsaletype = 1 ) as VGrid on  " & _
                "        TShiftRecordBill.JID=VGrid.JBillID  " & _
                "        left outer join TUser on TUser.JID = TShiftRecordBill.JInputrID  " & _
                "        left outer join TPosSettlement on TPosSettlement.JID = VGrid.JSettlementID  " & _
                "        left outer join TPospara on TPospara.JMachineID = TShiftRecordBill.JMachineID and TPospara.JParaOrderID = 6 where JSaleType=1)  " & _
                "        as TShiftRecordBill " & _
                "    UNION ALL    " & _
                "      Select * from  " & _
                "       (Select TShiftRecordBill.JID,JEndTime as JBillDate,TShiftRecordBill.JMachineID, " & _
                "       JStockID =0,JInputrID as JPosOperatorID2, " & _
                "       TUser.JUserCode as JPosOperatorCode2, TUser.JUserName as JposOperatorName2 ,JSequenceID=0 , JCustomID =0,VGrid.JSettlementID, " & _
                "       JSettlementName=TPosSettlement.JClassName,VGrid.JSaleType,JSaleTypeName ='充值',VGrid.JSettleAmt as JCollectAmt, " & _
                "       TPospara.JPara as JDeptID  ,VGrid.JTeamDescID from TShiftRecordBill   " & _
                "        left outer join  " & _
                "        (select JBillID,JSettlementID,JSettleAmt,JTeamDescID,JSaleType from TShiftRecordgrid where jsaletype = 2 ) as VGrid on  " & _
                "        TShiftRecordBill.JID=VGrid.JBillID  " & _
                "        left outer join TUser on TUser.JID = TShiftRecordBill.JInputrID  " & _
                "        left outer join TPosSettlement on TPosSettlement.JID = VGrid.JSettlementID  " & _
                "        left outer join TPospara on TPospara.JMachineID = TShiftRecordBill.JMachineID and TPospara.JParaOrderID = 6 where JSaleType=2)  " & _
                "        as TShiftRecordBillCost  "
        ' The archived part repeats the same three kinds of lines against TPosBillHist and
        ' TPosCollectGridHist, keyed by JBillID. The last two parts read TShiftRecordBill with its
        ' JSaleType 1 or 2 grid rows, using JEndTime as the date and 0 for stock, sequence and
        ' customer. Their JDeptID is the JPara of the machine's TPospara row with JParaOrderID 6,
        ' and their WHERE on JSaleType drops shift bills without such rows. Output column names
        ' come from the first SELECT, and the SELECT * parts rely on their column order matching
        ' it.
        PRunTransCmd(sSql)

        'VShiftRecordGrid	员工日结单表体 -- OK

        bIsExit = PSelectDSWithTrans("sysobjects", " where name = 'VShiftRecordGrid'").Tables(0).Rows.Count > 0
        ' Rebuilds VShiftRecordGrid over every TShiftRecordGrid row with no filter, adding
        ' operator name, settlement name and a sale type label.
        If bIsExit Then
            sSql = " Drop View VShiftRecordGrid"
            PRunTransCmd(sSql)
        End If
        ' Settlement ID 0 is labelled '团购' and operator ID 0 gets a blank name, as in
        ' VShiftClrGridBrow2. JSaleType 0, 1 and 2 map to '售货', '售卡' and '充值', and any other value
        ' maps to an empty string.
        sSql = "create view VShiftRecordGrid " & _
                "           as  " & _
                "            SELECT TShiftRecordGrid.JID, TShiftRecordGrid.JBillID,  " & _
                "                  TShiftRecordGrid.JShiftClrBillID, TShiftRecordGrid.JPosOperatorID2,  " & _
                "                  CASE TShiftRecordGrid.JPosOperatorID2 WHEN 0 THEN '' ELSE TUser.JUserName END  " & _
                "                  AS JPosOperatorName2, TShiftRecordGrid.JSettlementID,  " & _
                "                  CASE TShiftRecordGrid.JSettlementID WHEN 0 THEN '团购' ELSE TPosSettlement.JClassName  " & _
                "                  END AS JSettlementName, TShiftRecordGrid.JSaleType, " & _
                "                 case TShiftRecordGrid.JSaleType when 1 then '售卡' when 0 then '售货' when 2 then '充值'else '' end as JSaleTypeName, " & _
                "                 TShiftRecordGrid.JSettleAmt, TShiftRecordGrid.JClrAmt,  " & _
                "                  CASE WHEN TShiftRecordGrid.JSettleAmt > TShiftRecordGrid.JClrAmt THEN 0 ELSE TShiftRecordGrid.JClrAmt  " & _
                "                  - TShiftRecordGrid.JSettleAmt END AS JDebitAmt,  " & _
                "                  CASE WHEN TShiftRecordGrid.JSettleAmt < TShiftRecordGrid.JClrAmt THEN 0 ELSE TShiftRecordGrid.JSettleAmt  " & _
                "                  - TShiftRecordGrid.JClrAmt END AS JCreditAmt, TShiftRecordGrid.JMemo, " & _
                "                  TShiftRecordGrid.JTeamDescID   " & _
                "           FROM TShiftRecordGrid LEFT OUTER JOIN  " & _
                "                 TUser ON  " & _
                "                  TUser.JID = TShiftRecordGrid.JPosOperatorID2 LEFT OUTER JOIN  " & _
                "                 TPosSettlement ON  " & _
                "                  TPosSettlement.JID = TShiftRecordGrid.JSettlementID  "
        ' Debit and credit follow the same split as in VShiftClrGridBrow2, so settle 50 and clear
        ' 45 give JCreditAmt 5 and JDebitAmt 0.
        PRunTransCmd(sSql)

        '-------------------------------------------
        bIsExit = PSelectDSWithTrans("sysobjects", " where name = 'CAuxGoodsStock2'").Tables(0).Rows.Count > 0
        ' Rebuilds procedure CAuxGoodsStock2 with the same name guard, using DROP PROC. Inside,
        ' TSystemPara rows 41006 and 41007 are compared with the year and month of bill dates,
        ' giving a period code of year*100+month. With those values as Y and M, stock bills and
        ' transfers count when their code is Y*100+M, or the second listed value: Y*100+89 when M
        ' is 12, otherwise Y*100+1. POS bills count from code Y*100+M onward. Every bill branch
        ' also needs JBillDate before @sEndDate.
        If bIsExit Then
            sSql = " Drop proc CAuxGoodsStock2"
            PRunTransCmd(sSql)
        End If

        ' @sFields is pasted directly after the word select, so it must read correctly joined to
        ' it, as the default '* ' does. @sCon is pasted after the closing alias A and must be a
        ' complete trailing clause, such as a where. Opening balances ignore @sEndDate. Any
        ' #tmpAuxGoodsStock left in the session is dropped before SELECT INTO recreates it, and
        ' the EXEC'd text can read it because it is created in the calling scope. Inside the
        ' dynamic text, four quotes yield an empty string literal.
        sSql = " create  PROCEDURE CAuxGoodsStock2 " & _
                "                   (	@sEndDate varchar(30)='2007-12-31', " & _
                "                        	@sFields varchar(200)='* ', " & _
                "                        	@sCon varchar(1000)='' " & _
                "                     	) " & _
                "           as  " & _
                "   DECLARE @SQL     VARCHAR(7000) " & _
                "   IF EXISTS (SELECT name FROM tempdb..sysobjects " & _
                "                   	WHERE id = object_id('tempdb..#tmpAuxGoodsStock')) " & _
                "   	DROP table #tmpAuxGoodsStock " & _
                "   begin " & _
                " 	select TAuxGoodsStock.JDeptID,TAuxGoodsStock.JStockID,TGoods.JClassID,TAuxGoodsStock.JGoodsID, " & _
                "                         	TAuxGoodsStock.JAuxAttID1,TAuxGoodsStock.JAuxAttID2,JStockQty=sum(TAuxGoodsStock.JStockQty), " & _
                "                         	JNowQty=sum(TAuxGoodsStock.JNowQty),JEnsendQty=sum(TAuxGoodsStock.JEnsendQty),TGoods.JNoUse " & _
                "                         into #tmpAuxGoodsStock from (select TStockAcc.JDeptID,TStockAcc.JStockID,TStockAcc.JGoodsID, " & _
                "                             	JAuxAttID1=isnull(TStockAuxAcc.JAuxAttID1,0),JAuxAttID2=isnull(TStockAuxAcc.JAuxAttID2,0), " & _
                "                             	JStockQty=case isnull(TStockAuxAcc.JGoodsID,0) when 0 then TStockAcc.JOpenQty  " & _
                "                             	else TStockAuxAcc.JOpenQty end, " & _
                "                             	JNowQty=case isnull(TStockAuxAcc.JGoodsID,0) when 0 then TStockAcc.JOpenQty  " & _
                "                             	else TStockAuxAcc.JOpenQty end, " & _
                "                             	JEnsendQty=case isnull(TStockAuxAcc.JGoodsID,0) when 0 then TStockAcc.JOpenQty  " & _
                "                             	else TStockAuxAcc.JOpenQty end " & _
                "                             from TStockAcc " & _
                "                             left outer join TStockAuxAcc  " & _
                "                             	on TStockAuxAcc.JStockID=TStockAcc.JStockID and TStockAuxAcc.JGoodsID=TStockAcc.JGoodsID " & _
                "                             	and TStockAuxAcc.JStockID=TStockAcc.JStockID " & _
                "                           union all " & _
                "                             select TStockIOBill.JDeptID,TStockIOBill.JStockID,TStockIOGrid.JGoodsID, " & _
                "                             	JAuxAttID1=isnull(TStockIOGridAux.JAuxAttID1,0),JAuxAttID2=isnull(TStockIOGridAux.JAuxAttID2,0), " & _
                "                             	JStockQty=case year(JBillDate)*100+month(JBillDate) when (select JPara  " & _
                "                             		from TSystemPara where JID=41006)*100+(select JPara from TSystemPara where JID=41007) " & _
                "                                         then case when TStockIOBill.JBillType in (1101,1102,1103,1104,1299,1106,1108) " & _
                "                                         then case isnull(TStockIOGridAux.JGoodsID,0) when 0 then TStockIOGrid.JGridQty  " & _
                "                                        		else isnull(TStockIOGridAux.JAuxQty,0) end else case isnull(TStockIOGridAux.JGoodsID,0) when 0  " & _
                "                             		then -TStockIOGrid.JGridQty else -isnull(TStockIOGridAux.JAuxQty,0) end end else 0.0 end, " & _
                "                             	JNowQty=case when TStockIOBill.JBillType in (1101,1102,1103,1104,1299,1106,1108) " & _
                "                             	then case isnull(TStockIOGridAux.JGoodsID,0) when 0 then TStockIOGrid.JGridQty  " & _
                "                             		else isnull(TStockIOGridAux.JAuxQty,0) end else case isnull(TStockIOGridAux.JGoodsID,0) when 0  " & _
                "                             		then -TStockIOGrid.JGridQty else -isnull(TStockIOGridAux.JAuxQty,0) end end, " & _
                "                          JEnSendQty=case when TStockIOBill.JBillType in (1101,1102,1103,1104,1299,1106,1108) " & _
                "                            then case isnull(TStockIOGridAux.JGoodsID,0) when 0 then TStockIOGrid.JGridQty  " & _
                "                            else isnull(TStockIOGridAux.JAuxQty,0) end else case isnull(TStockIOGridAux.JGoodsID,0) when 0  " & _
                "                             	then -TStockIOGrid.JGridQty else -isnull(TStockIOGridAux.JAuxQty,0) end end " & _
                "                             from TStockIOBill  " & _
                "                             left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID " & _
                "                             left outer join TStockIOGridAux on TStockIOGridAux.JBillID=TStockIOBill.JID " & _
                "                             	and TStockIOGridAux.JGoodsID=TStockIOGrid.JGoodsID " & _
                "                             where TStockIOBill.JUseID>=0 and (TStockIOBill.JBillType  " & _
                "                             	in (1102,1103,1104,1106,1108,1202,1203,1204,1205,1216,1206,1208) " & _
                "                             	or (TStockIOBill.JBillType in (1101,1199,1201,1299) and TStockIOBill.JDeptID  " & _
                "                             	in (select JDeptID from TDeptPara where JParaID=7007 and JPara=0))) " & _
                "                             and year(TStockIOBill.JBillDate)*100+month(TStockIOBill.JBillDate)  " & _
                "                             	in ((select JPara from TSystemPara where JID=41006)*100 " & _
                "                             +(select JPara from TSystemPara where JID=41007), " & _
                "                             (select JPara from TSystemPara where JID=41006)*100 " & _
                "                             +case (select JPara from TSystemPara where JID=41007) when 12 then 89 else 1 end) " & _
                "                             and TStockIOBill.JBillDate<@sEndDate      " & _
                "                             union all " & _
                "                             select JDeptID=TStockIOBill.JSecondDeptID,JStockID=TStockIOBill.JMoveInStockID, " & _
                "                             TStockIOGrid.JGoodsID,JAuxAttID1=isnull(TStockIOGridAux.JAuxAttID1,0), " & _
                "                             JAuxAttID2=isnull(TStockIOGridAux.JAuxAttID2,0), " & _
                "                             JStockQty=case year(TStockIOBill.JBillDate)*100+month(TStockIOBill.JBillDate)  " & _
                "                             	when (select JPara from TSystemPara where JID=41006)*100 " & _
                "                             	+(select JPara from TSystemPara where JID=41007)  " & _
                "                             then case isnull(TStockIOGridAux.JGoodsID,0) when 0 then TStockIOGrid.JGridQty  " & _
                "                             	else isnull(TStockIOGridAux.JAuxQty,0) end else 0.0 end,  " & _
                "                             JNowQty=case isnull(TStockIOGridAux.JGoodsID,0) when 0 then TStockIOGrid.JGridQty  " & _
                "                             	else isnull(TStockIOGridAux.JAuxQty,0) end,  " & _
                "                             JEnSendQty=case isnull(TStockIOGridAux.JGoodsID,0) when 0 then TStockIOGrid.JGridQty  " & _
                "                             	else isnull(TStockIOGridAux.JAuxQty,0) end " & _
                "                           from TStockIOBill  " & _
                "                             left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID " & _
                "                             left outer join TStockIOGridAux on TStockIOGridAux.JBillID=TStockIOBill.JID " & _
                "                             	and TStockIOGridAux.JGoodsID=TStockIOGrid.JGoodsID " & _
                "                             where TStockIOBill.JBillType in (1205,1216) and TStockIOBill.JUseID>=0 " & _
                "                             and year(TStockIOBill.JBillDate)*100+month(TStockIOBill.JBillDate)  " & _
                "                             	in ((select JPara from TSystemPara where JID=41006)*100 " & _
                "                             +(select JPara from TSystemPara where JID=41007), " & _
                "                             (select JPara from TSystemPara where JID=41006)*100 " & _
                "                             +case (select JPara from TSystemPara where JID=41007) when 12 then 89 else 1 end) and TStockIOBill.JBillDate<@sEndDate " & _
                "                           union all " & _
                "                             select TStockIOBill.JDeptID,TStockIOBill.JStockID,TStockIOGrid.JGoodsID, " & _
                "                             JAuxAttID1=isnull(TStockIOGridAux.JAuxAttID1,0),JAuxAttID2=isnull(TStockIOGridAux.JAuxAttID2,0), " & _
                "                             JStockQty=0.0,JNowQty=0.0, " & _
                "                             JEnsendQty=-(case when case isnull(TStockIOGridAux.JGoodsID,0) when 0 then isnull(TStockIOGrid.JGridQty,0)  " & _
                "                             	else isnull(TStockIOGridAux.JAuxQty,0) end-isnull(VStockOutBill.JGridQty,0)<0 then 0  " & _
                "                             	else case isnull(TStockIOGridAux.JGoodsID,0) when 0 then isnull(TStockIOGrid.JGridQty,0) " & _
                "                             else isnull(TStockIOGridAux.JAuxQty,0) end-isnull(VStockOutBill.JGridQty,0) end) " & _
                "                             from TStockIOBill  " & _
                "                             left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID " & _
                "                             left outer join TStockIOGridAux on TStockIOGridAux.JBillID=TStockIOBill.JID  " & _
                "                              and TStockIOGridAux.JGoodsID=TStockIOGrid.JGoodsID  " & _
                "                              left outer join (select TStockIOBill.JUseID,TStockIOGrid.JGoodsID, " & _
                "                             JAuxAttID1=isnull(TStockIOGridAux.JAuxAttID1,0),JAuxAttID2=isnull(TStockIOGridAux.JAuxAttID2,0), " & _
                "                             JGridQty=sum(case isnull(TStockIOGridAux.JGoodsID,0) when 0 then TStockIOGrid.JGridQty  " & _
                "                              	else TStockIOGridAux.JAuxQty end) " & _
                "                             from TStockIOBill left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID " & _
                "                             left outer join TStockIOGridAux on TStockIOGridAux.JBillID=TStockIOBill.JID " & _
                "                              and TStockIOGridAux.JGoodsID=TStockIOGrid.JGoodsID  " & _
                "                              group by TStockIOBill.JUseID,TStockIOGrid.JGoodsID,TStockIOGridAux.JAuxAttID1,  " & _
                "                             TStockIOGridAux.JAuxAttID2,TStockIOBill.JBillType " & _
                "                             Having TStockIOBill.JBillType=1202) " & _
                "                             as VStockOutBill " & _
                "                             on VStockOutBill.JUseID=TStockIOBill.JID and VStockOutBill.JGoodsID=TStockIOGrid.JGoodsID " & _
                "                             and VStockOutBill.JAuxAttID1=isnull(TStockIOGridAux.JAuxAttID1,0)  " & _
                "                              and VStockOutBill.JAuxAttID2=isnull(TStockIOGridAux.JAuxAttID2,0) " & _
                "                             where TStockIOBill.JBillType in (1201,1206) and TStockIOBill.JUseID>=0 " & _
                "                             and TStockIOBill.JDeptID in (select JDeptID from TDeptPara where JParaID=7007 and JPara=1) " & _
                "                             and TStockIOBill.JBillDate<@sEndDate " & _
                "                          union all " & _
                "                             select TStock.JDeptID,TPosBill.JStockID,TPosGrid.JGoodsID, " & _
                "                             JAuxAttID1=isnull(TPosGrid.JAuxAttID1,0),JAuxAttID2=isnull(TPosGrid.JAuxAttID2,0), " & _
                "                             JStockQty=case year(JBillDate)*100+month(JBillDate) when (select JPara  " & _
                "                              from TSystemPara where JID=41006)*100+(select JPara from TSystemPara where JID=41007) " & _
                "                             then -TPosGrid.JGridQty else 0.0 end, " & _
                "                             JNowQty=-TPosGrid.JGridQty,JEnsendQty=-TPosGrid.JGridQty " & _
                "                             from TPosBill " & _
                "                             left outer join TPosGrid on TPosGrid.JBillID=TPosBill.JID " & _
                "                             left outer join TStock on TPosBill.JStockID=TStock.JID " & _
                "                             where year(TPosBill.JBillDate)*100+month(TPosBill.JBillDate)  " & _
                "                              >=(select JPara from TSystemPara where JID=41006)*100 " & _
                "                             +(select JPara from TSystemPara where JID=41007) " & _
                "                            and TPosBill.JBillDate<@sEndDate " & _
                "                           union all " & _
                "                             select TStock.JDeptID,TPosBillHist.JStockID,TPosGridHist.JGoodsID, " & _
                "                             JAuxAttID1=isnull(TPosGridHist.JAuxAttID1,0),JAuxAttID2=isnull(TPosGridHist.JAuxAttID2,0), " & _
                "                             JStockQty=case year(JBillDate)*100+month(JBillDate) when (select JPara  " & _
                "                              from TSystemPara where JID=41006)*100+(select JPara from TSystemPara where JID=41007) " & _
                "                             then -TPosGridHist.JGridQty else 0.0 end, " & _
                "                             JNowQty=-TPosGridHist.JGridQty,JEnsendQty=-TPosGridHist.JGridQty " & _
                "                             from TPosBillHist " & _
                "                             left outer join TPosGridHist on TPosGridHist.JBillID=TPosBillHist.JBillID " & _
                "                             left outer join TStock on TPosBillHist.JStockID=TStock.JID " & _
                "                             where year(TPosBillHist.JBillDate)*100+month(TPosBillHist.JBillDate)  " & _
                "                              >=(select JPara from TSystemPara where JID=41006)*100 " & _
                "                             +(select JPara from TSystemPara where JID=41007)  and TPosBillHist.JBillDate<@sEndDate )  " & _
                "                             as TAuxGoodsStock " & _
                "                             left outer join TGoods on TGoods.JID=TAuxGoodsStock.JGoodsID " & _
                "                             group by TAuxGoodsStock.JDeptID,TAuxGoodsStock.JStockID,TGoods.JClassID, " & _
                "                             TAuxGoodsStock.JGoodsID,TAuxGoodsStock.JAuxAttID1,TAuxGoodsStock.JAuxAttID2,TGoods.JNoUse  " & _
                "    end " & _
                "    set @SQL=   'select' + @sFields +  ' from (select tmpAuxGoodsStock.JDeptID, " & _
                "                         tmpAuxGoodsStock.JStockID, " & _
                "                         tmpAuxGoodsStock.JClassID, " & _
                "                            tmpAuxGoodsStock.JGoodsID, " & _
                "                         TGoods.JBarCode, " & _
                "                         TGoods.JGoodsCode, " & _
                "                         TGoods.JGoodsName, " & _
                "                         TGoods.JModel, " & _
                "                         TGoods.JUnit, " & _
                "                            tmpAuxGoodsStock.JAuxAttID1, " & _
                "                         JAuxAttCode1=isnull(TGoodsAuxAtt1.JClassCode,''''),  " & _
                "                            JAuxAttName1=isnull(TGoodsAuxAtt1.JClassName,''''), " & _
                "                         tmpAuxGoodsStock.JAuxAttID2, " & _
                "                            JAuxAttCode2=isnull(TGoodsAuxAtt2.JClassCode,''''), " & _
                "                         JAuxAttName2=isnull(TGoodsAuxAtt2.JClassName,''''), " & _
                "                            tmpAuxGoodsStock.JStockQty, " & _
                "                         tmpAuxGoodsStock.JNowQty, " & _
                "                         tmpAuxGoodsStock.JEnsendQty, " & _
                "                         tmpAuxGoodsStock.JNoUse,  " & _
                "                         JAttOrderID=isnull(VAuxRelation2.JOrderID,0),   " & _
                "                    TGoods.JMainProductsMark  " & _
                "                       from #tmpAuxGoodsStock as tmpAuxGoodsStock  " & _
                "                            	left outer join TGoods on tmpAuxGoodsStock.JGoodsID=TGoods.JID  " & _
                "                            	left outer join TGoodsAuxAtt as TGoodsAuxAtt1 on TGoodsAuxAtt1.JID=tmpAuxGoodsStock.JAuxAttID1  " & _
                "                            	left outer join TGoodsAuxAtt as TGoodsAuxAtt2 on TGoodsAuxAtt2.JID=tmpAuxGoodsStock.JAuxAttID2  " & _
                "                         left outer join VAuxRelation as VAuxRelation2 on  TGoods.JAuxClassID2=VAuxRelation2.JClassID   " & _
                "                           and tmpAuxGoodsStock.JAuxAttID2=VAuxRelation2.JAuxAttID ) as A '+ @sCon " & _
                "exec(@SQL) "
        ' Opening figures come from TStockAcc, split by TStockAuxAcc where aux rows exist. Stock
        ' bill lines count positive for types 1101, 1102, 1103, 1104, 1299, 1106 and 1108 and
        ' negative otherwise, using the aux quantity when an aux row matched. Types 1101, 1199,
        ' 1201 and 1299 count only in departments flagged 0 for TDeptPara 7007. Types 1205 and
        ' 1216 add a positive line for JSecondDeptID and JMoveInStockID, and POS lines subtract.
        ' JStockQty keeps only current-period rows. For 1201 and 1206 in departments flagged 1,
        ' JEnsendQty also loses the unshipped rest: 10 ordered with 4 shipped gives -6.
        PRunTransCmd(sSql)

        '-------------------------------------------


        'VStockDistribut 库存分布表  （代码） -- OK

        '-------------------------------------------

        bIsExit = PSelectDSWithTrans("sysobjects", " where name = 'VStockDistribut'").Tables(0).Rows.Count > 0
        ' Rebuilds VStockDistribut, stock per department, stock and goods. Each figure is the
        ' TStockAcc opening quantity plus current-period in minus out from VGoodsIOSList, with the
        ' period again taken from the TSystemPara 41006 and 41007 year and month. VGoodsIOSList
        ' and VCurCostPrice must already exist when the create runs.
        If bIsExit Then
            sSql = " Drop VIEW VStockDistribut"
            PRunTransCmd(sSql)
        End If
        ' Rows with stock 0 are dropped, and so are goods whose JMainProductsMark lies between 10
        ' and 19. Because the test is on the outer-joined TGoods, rows with no goods or a null
        ' mark are dropped as well, since NOT BETWEEN on NULL is not true.
        sSql = "                   create View VStockDistribut " & _
                "                  " & _
                " 		        	as select VCurrentStockAcc.JDeptID,VCurrentStockAcc.JStockID,JStockName=TStock.JClassName,TGoods.JClassID, " & _
                "                  VCurrentStockAcc.JGoodsID,TGoods.JGoodsCode,TGoods.JBarCode,TGoods.JGoodsName,TGoods.JModel,  " & _
                "                  TGoods.JUnit,JSupplierID=TGoods.JSupClientID,TGoods.JSupplyType,TGoods.JSeasonID,  " & _
                "                  TGoods.JBrandID,TGoods.JSex,TGoods.JPlace,TGoods.JAuxClassID1,TGoods.JAuxClassID2,TGoods.JUseAuxID, " & _
                "              TGoods.JNoUse,   " & _
                "                 JStockQty=sum(VCurrentStockAcc.JStockQty),JStockPrice=isnull(VCurCostPrice.JCostPrice,0),  " & _
                "                  JStockAmt=round(sum(VCurrentStockAcc.JStockQty*isnull(VCurCostPrice.JCostPrice,0)),2),  " & _
                "                  TGoods.JPointSalePrice,JPointSaleAmt=round(sum(VCurrentStockAcc.JStockQty*TGoods.JPointSalePrice),2)  " & _
                "                  from ( " & _
                "               select JBillType=0,JDeptID,JStockID,JGoodsID,JStockQty=JOpenQty,JStockAmt=0.0   " & _
                "                   from TStockAcc " & _
                "              union all  " & _
                "                  select JBillType,JDeptID,JStockID,JGoodsID, " & _
                "                  JStockQty=JCurrentInQty-JCurrentOutQty,JStockAmt=0.0 " & _
                "                  from VGoodsIOSList " & _
                "                  where year(JBillDate)=(select JPara from TSystemPara where JID=41006) " & _
                "                  and month(JBillDate)=(select JPara from TSystemPara where JID=41007)   " & _
                "                   )  " & _
                "                  as VCurrentStockAcc " & _
                "                  left outer join TGoods on TGoods.JID=VCurrentStockAcc.JGoodsID " & _
                "             left outer join TStock on TStock.JID=VCurrentStockAcc.JStockID " & _
                "                  left outer join VCurCostPrice on VCurCostPrice.JDeptID=VCurrentStockAcc.JDeptID  " & _
                "                  and VCurCostPrice.JGoodsID=VCurrentStockAcc.JGoodsID " & _
                "                  where VCurrentStockAcc.JStockID <> 0    and TGoods.JMainProductsMark not between 10 and 19" & _
                "              group by VCurrentStockAcc.JDeptID,VCurrentStockAcc.JStockID,TStock.JClassName,  " & _
                "                  VCurrentStockAcc.JGoodsID,TGoods.JGoodsCode,TGoods.JBarCode,TGoods.JGoodsName,  " & _
                "                  TGoods.JModel,TGoods.JUnit,TGoods.JSupClientID,TGoods.JSupplyType,TGoods.JSeasonID,  " & _
                "                  TGoods.JBrandID,TGoods.JSex,TGoods.JPlace,TGoods.JAuxClassID1,TGoods.JAuxClassID2,TGoods.JUseAuxID,  " & _
                "                  TGoods.JNoUse,TGoods.JClassID,isnull(VCurCostPrice.JCostPrice,0),TGoods.JPointSalePrice  " & _
                "    "
        ' Value columns multiply inside the sum and round to 2 places afterwards. Cost comes from
        ' VCurCostPrice per department and goods, or 0 without a match. An opening 5 and a period
        ' movement of -2 at cost 2.5 give JStockQty 3 and JStockAmt 7.50. The cost is part of the
        ' GROUP BY, so each output row carries a single JStockPrice.
        PRunTransCmd(sSql)

        '-------------------------------------------


        'VCurPosBillList POS销售毛利表  -- OK

        '-------------------------------------------
        bIsExit = PSelectDSWithTrans("sysobjects", " where name = 'VCurPosBillList'").Tables(0).Rows.Count > 0
        ' Rebuilds VCurPosBillList from the current-period POS lines of TPosBill and TPosBillHist
        ' with their grids, limited to the TSystemPara 41006 and 41007 year and month.
        ' VCurPosBillGroup below reads it, so this block must come first.
        If bIsExit Then
            sSql = " Drop View VCurPosBillList"
            PRunTransCmd(sSql)
        End If
        ' Multi-unit lines are converted to the base unit through TMultiUnit.JTransRate, matched
        ' on unit ID and goods: quantity 2 at price 48 with rate 12 becomes quantity 24 at price
        ' 4. JGridPrice divides the amount by the converted quantity and rounds to 2 places,
        ' giving 0.0 when that quantity is 0. JGridAmt tests the unconverted quantity instead.
        ' JDeptID comes from the line's stock, not from the bill.
        sSql = " create view VCurPosBillList  " & _
                "                 " & _
                "  as select TmpCurPosBillList.JID,TmpCurPosBillList.JBillDate,JBillCode=TmpCurPosBillList.JSequenceID, " & _
                "                TStock.JDeptID,TmpCurPosBillList.JStockID,JStockCode=TStock.JClassCode,JStockName=TStock.JClassName, " & _
                "                TmpCurPosBillList.JMachineID,TGoods.JClassID,TmpCurPosBillList.JGoodsID,TGoods.JGoodsCode, " & _
                "                TGoods.JGoodsName,TGoods.JModel,TGoods.JUnit,TGoods.JSeasonID,TGoods.JBrandID,TGoods.JSex, " & _
                "                TGoods.JPlace,TmpCurPosBillList.JAuxAttID1,TmpCurPosBillList.JAuxAttID2, " & _
                "                JPointSalePrice=case TmpCurPosBillList.JMultiUnitID when 0 then TmpCurPosBillList.JPointSalePrice  " & _
                "                 else TmpCurPosBillList.JPointSalePrice/TMultiUnit.JTransRate end, " & _
                "                JGridQty=case TmpCurPosBillList.JMultiUnitID when 0 then TmpCurPosBillList.JGridQty  " & _
                "                 else TmpCurPosBillList.JGridQty*TMultiUnit.JTransRate end, " & _
                "                JGridPrice=case case TmpCurPosBillList.JMultiUnitID when 0 then TmpCurPosBillList.JGridQty  " & _
                "                 else TmpCurPosBillList.JGridQty*TMultiUnit.JTransRate end  " & _
                "                 when 0 then 0.0 else round(TmpCurPosBillList.JGridAmt/case TmpCurPosBillList.JMultiUnitID  " & _
                "                 when 0 then TmpCurPosBillList.JGridQty else TmpCurPosBillList.JGridQty*TMultiUnit.JTransRate end,2) end, " & _
                "                JGridAmt=case TmpCurPosBillList.JGridQty when 0 then 0.0 else TmpCurPosBillList.JGridAmt end, " & _
                "                TmpCurPosBillList.JInputrID,TmpCurPosBillList.JCustomID,TmpCurPosBillList.JHandleID, " & _
                "                JSupplierID=TGoods.JSupClientID,TGoods.JSupplyType,TmpCurPosBillList.JTaxRate,TmpCurPosBillList.JGridType " & _
                "                ,TGoods.JMainProductsMark" & _
                "              from  " & _
                "                 (select TPosBill.JID,TPosBill.JBillDate,TPosBill.JSequenceID,TPosBill.JStockID,  " & _
                "                TPosBill.JMachineID,TPosBill.JInputrID,TPosBill.JCustomID,TPosBill.JHandleID,TPosBill.JMemo,  " & _
                "                TPosGrid.JGoodsID,TPosGrid.JAuxAttID1,TPosGrid.JAuxAttID2,TPosGrid.JMultiUnitID, " & _
                "                TPosGrid.JPointSalePrice,TPosGrid.JGridQty,TPosGrid.JGridAmt,TPosGrid.JTaxRate,TPosBill.JGridType " & _
                "                from TPosBill  " & _
                "                left outer join TPosGrid on TPosGrid.JBillID=TPosBill.JID  " & _
                "                where year(TPosBill.JBillDate)=(select JPara from TSystemPara where JID=41006)  " & _
                "                and month(TPosBill.JBillDate)=(select JPara from TSystemPara where JID=41007)  " & _
                "                union all  " & _
                "                select JID=TPosBillHist.JBillID,TPosBillHist.JBillDate,TPosBillHist.JSequenceID,TPosBillHist.JStockID, " & _
                "                TPosBillHist.JMachineID,TPosBillHist.JInputrID,TPosBillHist.JCustomID,TPosBillHist.JHandleID, " & _
                "                TPosBillHist.JMemo,TPosGridHist.JGoodsID,TPosGridHist.JAuxAttID1,TPosGridHist.JAuxAttID2, " & _
                "                TPosGridHist.JMultiUnitID,TPosGridHist.JPointSalePrice,TPosGridHist.JGridQty,  " & _
                "                TPosGridHist.JGridAmt,TPosGridHist.JTaxRate,TPosBillHist.JGridType " & _
                "                from TPosBillHist  " & _
                "                left outer join TPosGridHist on TPosGridHist.JBillID=TPosBillHist.JBillID  " & _
                "                where year(TPosBillHist.JBillDate)=(select JPara from TSystemPara where JID=41006)  " & _
                "                and month(TPosBillHist.JBillDate)=(select JPara from TSystemPara where JID=41007))  " & _
                "                as TmpCurPosBillList  " & _
                "                left outer join TStock on TStock.JID=TmpCurPosBillList.JStockID  " & _
                "                left outer join TGoods on TGoods.JID=TmpCurPosBillList.JGoodsID  " & _
                "                left outer join TMultiUnit on TMultiUnit.JID=TmpCurPosBillList.JMultiUnitID " & _
                " 				 and TMultiUnit.JGoodsID=TmpCurPosBillList.JGoodsID  "
        ' This view keeps every JMainProductsMark value and only passes the column through; the
        ' exclusion of marks 10 to 19 happens in VCurPosBillGroup.
        PRunTransCmd(sSql)

        '-------------------------------------------

        'VCurPosBillGroup （Group by)

        ' -- OK

        '-------------------------------------------

        bIsExit = PSelectDSWithTrans("sysobjects", " where name = 'VCurPosBillGroup'").Tables(0).Rows.Count > 0
        ' Rebuilds VCurPosBillGroup, which sums VCurPosBillList quantities per year, month,
        ' department, stock and goods attributes.
        If bIsExit Then
            sSql = " Drop View VCurPosBillGroup"
            PRunTransCmd(sSql)
        End If
        ' VCurPosBillList holds only the current period, so the year and month grouping yields a
        ' single year and month. Lines whose goods mark is 10 to 19 are left out, and so are lines
        ' with a NULL mark, since NOT BETWEEN on NULL is not true.
        sSql = " create view VCurPosBillGroup " & _
                "                       as select JYear=year(JBillDate),JMonth=month(JBillDate),JDeptID,JStockID,JClassID,JGoodsID,JGoodsCode, " & _
                "                       JGoodsName,JModel,JUnit,JBrandID,JPlace,JSupplierID,JSupplyType,JGridQty=sum(JGridQty) " & _
                "                       from VCurPosBillList where JMainProductsMark not between 10 and 19" & _
                "                      group by year(JBillDate),month(JBillDate),JDeptID,JStockID,JClassID,JGoodsID,JGoodsCode, " & _
                "                       JGoodsName,JModel,JUnit,JBrandID,JPlace,JSupplierID,JSupplyType   "
        PRunTransCmd(sSql)

        '-------------------------------------------

        'VCurClientBatchAcc2 客户批次库存分布表 -- OK

        '-------------------------------------------

        bIsExit = PSelectDSWithTrans("sysobjects", " where name = 'VCurClientBatchAcc2'").Tables(0).Rows.Count > 0
        ' Rebuilds VCurClientBatchAcc2, which adds goods fields and the stock's department to each
        ' VCurClientBatchAcc row. VCurClientBatchAcc must exist when this runs.
        If bIsExit Then
            sSql = " Drop View VCurClientBatchAcc2"
            PRunTransCmd(sSql)
        End If
        ' Batch rows keep JBatchCode, JExpirationDaten and JOpenQty as they come. The WHERE on
        ' TGoods drops rows for missing goods, null marks and marks 10 to 19, the same exclusion
        ' used by VStockDistribut and VCurPosBillGroup.
        sSql = "          create view VCurClientBatchAcc2  " & _
                "                 " & _
                "  as select  VCurClientBatchAcc.JYear,VCurClientBatchAcc.JMonth,TStock.JDeptID,VCurClientBatchAcc.JStockID, " & _
                "                  TGoods.JClassID,VCurClientBatchAcc.JGoodsID,TGoods.JGoodsCode,TGoods.JGoodsName,TGoods.JModel,TGoods.JUnit, " & _
                "                  TGoods.JBrandID,TGoods.JPlace,JSupplierID=TGoods.JSupClientID,TGoods.JSupplyType, " & _
                "                  VCurClientBatchAcc.JBatchCode,VCurClientBatchAcc.JExpirationDaten,VCurClientBatchAcc.JOpenQty  " & _
                "                  from VCurClientBatchAcc  " & _
                "                  left outer join TGoods on TGoods.JID=VCurClientBatchAcc.JGoodsID  " & _
                "                  left outer join TStock on TStock.JID=VCurClientBatchAcc.JStockID  " & _
                "           where TGoods.JMainProductsMark not between 10 and 19 "
        PRunTransCmd(sSql)


        'VSaveBill	预收单
        '-------------------------------------------
        bIsExit = PSelectDSWithTrans("sysobjects", " where name = 'VSaveBill'").Tables(0).Rows.Count > 0
        ' Rebuilds VSaveBill, one row per TSaveBill and collection line, with card, department,
        ' user, employee and settlement details attached.
        If bIsExit Then
            sSql = " Drop View VSaveBill"
            PRunTransCmd(sSql)
        End If

        ' Card fields depend on JCardType: type 1 reads TSaveCard, and type 2 reads TMemberCard,
        ' which is joined only for that type. Other types give an empty code. JSaveCardName is
        ' blank when JSaveCardID is 0, and NULL for card types other than 1 and 2. JSendDeptName
        ' takes the member card's department, blank when that department ID is 0.
        sSql = "create view VSaveBill " & _
                "                  " & _
                "  as  " & _
                "            select TSaveBill.JID,TSaveBill.JBillCode,TSaveBill.JBillDate,TSaveBill.JCardType,TSaveBill.JSaveCardID, " & _
                "                  JSaveCardCode= case TSaveBill.JCardType when 1 then  TSaveCard.JSaveCardCode " & _
                "                  when 2 then  TMemberCard.JEmpCode  else '' end, " & _
                "                  JSaveCardName=case TSaveBill.JSaveCardID when 0 then '' " & _
                "                             else case TSaveBill.JCardType when 1 then  TSaveCard.JSaveCardName " & _
                "                             when 2 then  TMemberCard.JEmpName end end, " & _
                "                  TSaveBill.JBillType,TSaveBill.JDeptID, " & _
                "                  JDeptName=case TSaveBill.JDeptID when 0 then '' else TDepartment.JClassName end, " & _
                "                  JSendDeptName=case TMembercard.JDeptID when 0 then '' else TDepartment1.JClassName end, " & _
                "                  TSaveBill.JBillAmt,TSaveBill.JHandleID,JHandleName=isnull(TEmployee.JEmpName,''),TSaveBill.JInputrID, " & _
                "                  JInputrName =case TSaveBill.JInputrID when 0 then '' else TUser.JUserName end, " & _
                "                  JCardTypeName=case TSaveBill.JCardType when 1 then '储值卡' when 2 then '会员卡' else '' end, " & _
                "                  TSaveBill.JUseID,TSaveBill.JCashAmt, " & _
                "                  TSaveBill.JDiscRate,TSaveBill.JEndAmt, " & _
                "                  JPosSettlementName=isnull(TPosSettlement.JClassName,''), " & _
                "                  JCollectAmt=isnull(TSaveCollectGrid.JCollectAmt,0), " & _
                "                  TSaveBill.JMemo  " & _
                "                  from TSaveBill  " & _
                "                  left outer join TSaveCard on TSaveCard.JID=TSaveBill.JSaveCardID " & _
                "                  left outer join TMemberCard on TMemberCard.JID=TSaveBill.JSaveCardID and TSaveBill.JCardType=2 " & _
                "                  left outer join TDepartment on TDepartment.JID=TSaveBill.JDeptID  " & _
                "                  left outer join TDepartment as TDepartment1 on TDepartment1.JID=TMemberCard.JDeptID  " & _
                "                  left outer join TUser on TUser.JID=TSaveBill.JInputrID " & _
                "                  left outer join TSaveCollectGrid on TSaveCollectGrid.JBillID=TSaveBill.JID" & _
                "                 left outer join TPosSettlement on TPosSettlement.JID=TSaveCollectGrid.JSettlementID " & _
                "               left outer join TEmployee on TEmployee.JID=TSaveBill.JHandleID  "
        ' TSaveCollectGrid is joined on JBillID without aggregation. A bill with two collection
        ' rows therefore appears twice, each with its own settlement name and JCollectAmt. A bill
        ' with none appears once, with JCollectAmt 0 and an empty settlement name.
        PRunTransCmd(sSql)
    End Sub

End Class
