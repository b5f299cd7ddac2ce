' Runs a fixed series of schema and data changes against a SQL Server database from inside
' AccountSet. It adjusts tbodycol rows, fills the shared array fields and hands them to
' PInsBodyColValue, and then rebuilds a long run of views. Each view is rebuilt the same way:
' PSelectDSWithTrans is asked whether sysobjects holds the view's name, Drop View is sent through
' PRunTransCmd when it does, and the Create View text follows as a separate PRunTransCmd call.
' Many views come in pairs: a header view with one row per qualifying bill, and a grid view with
' debit rows (JDCID 1) and credit rows (JDCID -1), each tied to a ledger account. The routine ends
' by seeding TUserFunc and TBasicSort rows behind existence guards.
Partial Public Class AccountSet

    ''' <summary>
    ''' Each step is a separate call, made strictly in order, and the only branching is the
    ''' existence checks. No error handling surrounds the calls, so an exception from any
    ''' PRunTransCmd or PSelectDSWithTrans call leaves the method at that point and none of the
    ''' later steps run.
    ''' </summary>
    Private Sub PAfterCreate6_3_20070523()
        ' Holds one SQL batch at a time. It is overwritten before every PRunTransCmd call, so no
        ' step reads text left over from an earlier one.
        Dim sSql As String

        '20071225
        sSql = "update tbodycol set jnamenumber=40 " + _
               " where jfunctionid=1304 and jfieldname='JGridQty' " + _
               " update tbodycol set jnamenumber=100 " + _
               " where jfunctionid=1304 and jfieldname='JReceivingInform' "
        ' Both UPDATE statements go out as one batch, because SQL Server runs consecutive
        ' statements in a batch without needing a separator. Only tbodycol rows whose jfunctionid
        ' is 1304 and whose jfieldname matches change. If a field name has no row, that update
        ' affects zero rows and raises no error.
        PRunTransCmd(sSql)

        ' The nine arrays are parallel: index i across iArr1 to iArr9 describes one entry, so all
        ' nine must keep the same length (four here) and the same order. Index 0, for example,
        ' combines function 1304, number 20, field 'JClassName1', two caption strings, and the
        ' numbers 20, 0, 1 and 7 from iArr6 to iArr9.
        iArr1 = New Integer() {1304, 1304, 1304, 1304}
        iArr2 = New Integer() {20, 30, 50, 60}
        ' Each field name already includes its surrounding single quotes as part of the string
        ' value. The integer arrays hold bare numbers.
        sArr3 = New String() {"'JClassName1'", "'JClassName2'", "'JGridPrice'", "'JGridAmt'"}
        ' The captions are colour, size, unit price and amount, in the same order as the field
        ' names in sArr3. sArr5 repeats sArr4 entry for entry.
        sArr4 = New String() {"'颜色'", "'尺码'", "'单价'", "'金额'"}
        sArr5 = New String() {"'颜色'", "'尺码'", "'单价'", "'金额'"}
        ' Colour and size share every number in iArr6 to iArr9. Price differs from them only in
        ' iArr7 (1 instead of 0). Amount also differs in iArr6 (25 instead of 20). iArr8 and iArr9
        ' hold the same value for all four entries.
        iArr6 = New Integer() {20, 20, 20, 25}
        iArr7 = New Integer() {0, 0, 1, 1}
        iArr8 = New Integer() {1, 1, 1, 1}
        iArr9 = New Integer() {7, 7, 7, 7}

        ' The arrays are class-level fields rather than locals. They keep the values assigned
        ' above after this call returns, until some other code assigns them again.
        PInsBodyColValue(iArr1, iArr2, sArr3, sArr4, sArr5, iArr6, iArr7, iArr8, iArr9)

        '20071226
        'VAuxAllotMoveOutCarryOutStatus单据体数据源定义---移仓单

        '20080320
        '1)删除VAuxAllotMoveOutCarryOutStatus视图
        '2)加入视图定义
        If PSelectDSWithTrans("sysobjects", " where name = 'VAuxAllotMoveOutCarryOutStatus'").Tables(0).Rows.Count > 0 Then
            ' SQL Server rejects CREATE VIEW for a name that is already in use, so an existing
            ' definition is dropped first. The sysobjects lookup matches on the name alone. Every
            ' later view goes through this same check and drop.
            sSql = " Drop View VAuxAllotMoveOutCarryOutStatus "
            ' The drop is sent on its own because CREATE VIEW must be the first statement in a SQL
            ' Server batch. Putting the drop and the create in one string would make the create
            ' fail.
            PRunTransCmd(sSql)
        End If

        ' For each order bill, goods item and pair of auxiliary attributes, this totals the
        ' ordered quantity from TOrderGridAux on type-1304 bills with JUseID>=0. It joins the
        ' quantity totalled from TStockIOGridAux on type-1203 bills whose JUseBillType is 1304 and
        ' whose JUseID points back at that order. Null attribute IDs become 0 on both sides,
        ' because NULL never equals NULL in a join condition. A line passes only when at least one
        ' attribute is above 0, so a bill with no auxiliary grid rows drops out. TGoodsAuxAtt is
        ' joined twice to name each attribute, with '' as the fallback.
        sSql = "CREATE VIEW VAuxAllotMoveOutCarryOutStatus as " + _
               "select JBillID=VOrderBill.JID,VOrderBill.JGoodsID,VOrderBill.JAuxAttID1,   " + _
               "	JClassCode1=isnull(TGoodsAuxAtt1.JClassCode,''),JClassName1=isnull(TGoodsAuxAtt1.JClassName,''), " + _
               "	VOrderBill.JAuxAttID2,JClassCode2=isnull(TGoodsAuxAtt2.JClassCode,''),JClassName2=isnull(TGoodsAuxAtt2.JClassName,''), " + _
               "	JAuxQty=VOrderBill.JAuxQty,JCarryOutQty=isnull(VMoveOutBill.JGridQty,0), " + _
               "	JBalanceQty=case " + _
               "	when VOrderBill.JAuxQty>isnull(VMoveOutBill.JGridQty,0)  " + _
               "	then VOrderBill.JAuxQty-isnull(VMoveOutBill.JGridQty,0) else 0 end, " + _
               "	JCarryOutStatus=case " + _
               "	when VOrderBill.JAuxQty>isnull(VMoveOutBill.JGridQty,0) then 0 else 1 end  " + _
               "	 " + _
               "from (select TOrderBill.JID,TOrderBill.JBillType,TOrderGridAux.JGoodsID, " + _
               "	JAuxAttID1=isnull(TOrderGridAux.JAuxAttID1,0),JAuxAttID2=isnull(TOrderGridAux.JAuxAttID2,0), " + _
               "	JAuxQty=sum(TOrderGridAux.JAuxQty) " + _
               "	from TOrderBill left outer join TOrderGridAux on TOrderGridAux.JBillID=TOrderBill.JID  " + _
               "	where TOrderBill.JBillType=1304 and TOrderBill.JUseID>=0  " + _
               "	and (isnull(TOrderGridAux.JAuxAttID1,0)>0 or isnull(TOrderGridAux.JAuxAttID2,0)>0)  " + _
               "	group by TOrderBill.JID,TOrderBill.JBillType,TOrderGridAux.JGoodsID, " + _
               "	TOrderGridAux.JAuxAttID1,TOrderGridAux.JAuxAttID2) " + _
               "	as VOrderBill " + _
               "left outer join  " + _
               "	(select TStockIOBill.JBillType,TStockIOBill.JUseID,TStockIOBill.JUseBillType,TStockIOGridAux.JGoodsID, " + _
               "	JAuxAttID1=isnull(TStockIOGridAux.JAuxAttID1,0),JAuxAttID2=isnull(TStockIOGridAux.JAuxAttID2,0), " + _
               "	JGridQty=sum(TStockIOGridAux.JAuxQty) " + _
               "	from TStockIOBill left outer join TStockIOGridAux on TStockIOGridAux.JBillID=TStockIOBill.JID   " + _
               "	where TStockIOBill.JBillType=1203 and TStockIOBill.JUseBillType=1304 and TStockIOBill.JUseID>0 " + _
               "	and (isnull(TStockIOGridAux.JAuxAttID1,0)>0 or isnull(TStockIOGridAux.JAuxAttID2,0)>0) " + _
               "	group by TStockIOBill.JBillType,TStockIOBill.JUseID,TStockIOBill.JUseBillType,TStockIOGridAux.JGoodsID, " + _
               "	TStockIOGridAux.JAuxAttID1,TStockIOGridAux.JAuxAttID2)  " + _
               "	as VMoveOutBill  " + _
               "	on VMoveOutBill.JUseID=VOrderBill.JID and VMoveOutBill.JGoodsID=VOrderBill.JGoodsID   " + _
               "  and VMoveOutBill.JAuxAttID1=VOrderBill.JAuxAttID1 and VMoveOutBill.JAuxAttID2=VOrderBill.JAuxAttID2 " + _
               "left outer join TGoodsAuxAtt as TGoodsAuxAtt1 on TGoodsAuxAtt1.JID=VOrderBill.JAuxAttID1 " + _
               "left outer join TGoodsAuxAtt as TGoodsAuxAtt2 on TGoodsAuxAtt2.JID=VOrderBill.JAuxAttID2 "
        ' Worked example: ordered JAuxQty 10 with matching stock-out rows summing to 4 gives
        ' JCarryOutQty 4, JBalanceQty 6 and JCarryOutStatus 0. A carried total of 12, or exactly
        ' 10, gives JBalanceQty 0 and status 1, because the CASE tests a strict "greater than".
        ' With no matching stock-out row, the isnull turns JCarryOutQty into 0, so JBalanceQty is
        ' the full 10 and the status stays 0.
        PRunTransCmd(sSql)

        '20080710
        '创建本期已结转的收发生成的制造费用视图VCurConstructionBillForAcc,供结转凭证使用
        If PSelectDSWithTrans("sysobjects", " where name = 'VCurConstructionBillForAcc'").Tables(0).Rows.Count > 0 Then
            sSql = " Drop View VCurConstructionBillForAcc"
            PRunTransCmd(sSql)
        End If
        ' Keeps construction bills of the current period only: year(JBillDate) must equal JPara
        ' from TFinancePara row 41009, and month(JBillDate) must equal JPara from row 41010. Each
        ' scalar subquery must return at most one row or reading the view fails. If the row is
        ' absent, the subquery gives NULL and every bill is filtered out. No JBillType filter
        ' applies, so every construction bill type qualifies. JBillType is scaled by 100, so a
        ' stored 1110 reads as 111000. Department and goods come from left joins and may be NULL;
        ' only the handler code and name fall back to ''.
        sSql = "create view VCurConstructionBillForAcc " + _
               "as select TmpConstructionBill.JID,JBillType=TmpConstructionBill.JBillType*100,TmpConstructionBill.JBillDate," + _
               " TmpConstructionBill.JBillCode,TmpConstructionBill.JDeptID,JDeptCode=TDepartment.JClassCode," + _
               " JDeptName=TDepartment.JClassName,TmpConstructionBill.JStockID,TmpConstructionBill.JGoodsID," + _
               " TGoods.JGoodsCode,TGoods.JGoodsName,TGoods.JModel,TGoods.JUnit,TmpConstructionBill.JHandleID," + _
               " JHandleCode=isnull(TEmployee.JEmpCode,''),JHandleName=isnull(TEmployee.JEmpName,'')," + _
               " TmpConstructionBill.JBillAmt,TmpConstructionBill.JInputrID,TmpConstructionBill.JChkrID," + _
               " TmpConstructionBill.JAccBillID,TmpConstructionBill.JUseID,TmpConstructionBill.JMemo" + _
               " from " + _
               " (select * from TConstructionBill " + _
               " where year(JBillDate)=(select JPara from TFinancePara where JID=41009)" + _
               " and month(JBillDate)=(select JPara from TFinancePara where JID=41010) and JAccBillID=0 and JUseID>=0)" + _
               " as TmpConstructionBill left outer join TDepartment on TDepartment.JID=TmpConstructionBill.JDeptID" + _
               " left outer join TGoods on TGoods.JID=TmpConstructionBill.JGoodsID" + _
               " left outer join TEmployee on TEmployee.JID=TmpConstructionBill.JHandleID"
        ' A view stores only its query, so the period test is evaluated each time the view is
        ' read. It always reflects whatever year and month TFinancePara holds at that moment, not
        ' the values present when this method ran.
        PRunTransCmd(sSql)

        '20080710
        '创建本期尚未结转的收入支出单视图VCurIncomeExpensesBillForAcc,供结转凭证使用
        If PSelectDSWithTrans("sysobjects", " where name = 'VCurIncomeExpensesBillForAcc'").Tables(0).Rows.Count > 0 Then
            sSql = " Drop View VCurIncomeExpensesBillForAcc"
            PRunTransCmd(sSql)
        End If
        ' Applies the same period, JAccBillID=0 and JUseID>=0 filters to TIncomeExpensesBill,
        ' again with no bill-type filter. JBillType is scaled by 100 the same way, so 1503 reads
        ' as 150300. Settlement is a left join on JSettlementID. Its class name falls back to ''
        ' when there is no match, while JSettlementID and JSheetNumber pass through from the bill
        ' unchanged.
        sSql = "create view VCurIncomeExpensesBillForAcc " + _
               "as select TmpIncomeExpensesBill.JID,JBillType=TmpIncomeExpensesBill.JBillType*100,TmpIncomeExpensesBill.JBillDate," + _
               " TmpIncomeExpensesBill.JBillCode,TmpIncomeExpensesBill.JDeptID,JDeptCode=TDepartment.JClassCode," + _
               " JDeptName=TDepartment.JClassName,TmpIncomeExpensesBill.JHandleID," + _
               " JHandleCode=isnull(TEmployee.JEmpCode,''),JHandleName=isnull(TEmployee.JEmpName,'')," + _
               " TmpIncomeExpensesBill.JBillAmt,TmpIncomeExpensesBill.JInputrID,TmpIncomeExpensesBill.JChkrID," + _
               " TmpIncomeExpensesBill.JAccBillID,TmpIncomeExpensesBill.JUseID,TmpIncomeExpensesBill.JSheetNumber," + _
               " TmpIncomeExpensesBill.JSettlementID,JSettlementName=isnull(TSettlement.JClassName,'')" + _
               " from " + _
               " (select * from TIncomeExpensesBill " + _
               " where year(JBillDate)=(select JPara from TFinancePara where JID=41009)" + _
               " and month(JBillDate)=(select JPara from TFinancePara where JID=41010) and JAccBillID=0 and JUseID>=0)" + _
               " as TmpIncomeExpensesBill left outer join TDepartment on TDepartment.JID=TmpIncomeExpensesBill.JDeptID" + _
               " left outer join TEmployee on TEmployee.JID=TmpIncomeExpensesBill.JHandleID" + _
               " left outer join TSettlement on TSettlement.JID=TmpIncomeExpensesBill.JSettlementID"
        ' The department columns here have no isnull wrapper, so a bill whose JDeptID has no
        ' TDepartment row shows NULL code and name, while the handler columns show ''.
        PRunTransCmd(sSql)

        '20080710
        '创建本期尚未结转的内部银行票据发生单视图VCurBankTransBillForAcc,供结转凭证使用
        If PSelectDSWithTrans("sysobjects", " where name = 'VCurBankTransBillForAcc'").Tables(0).Rows.Count > 0 Then
            sSql = " Drop View VCurBankTransBillForAcc"
            PRunTransCmd(sSql)
        End If
        ' TBank is joined twice under two aliases so that one row can carry both the paying and
        ' the collecting bank. The two joins are independent: a missing pay bank leaves only the
        ' pay columns NULL. None of the bank columns is wrapped in isnull, so a missing bank shows
        ' NULL rather than ''.
        sSql = "create view VCurBankTransBillForAcc " + _
               "as select TmpBankTransBill.JID,JBillType=TmpBankTransBill.JBillType*100,TmpBankTransBill.JBillDate," + _
               " TmpBankTransBill.JDeptID,JDeptCode=TDepartment.JClassCode,JDeptName=TDepartment.JClassName," + _
               " TmpBankTransBill.JPayBankID,JPayBankCode=TmpPayBank.JBankCode,JPayBankName=TmpPayBank.JBankName," + _
               " TmpBankTransBill.JCollectBankID,JCollectBankCode=TmpCollectBank.JBankCode," + _
               " JCollectBankName=TmpCollectBank.JBankName,TmpBankTransBill.JBillAmt,TmpBankTransBill.JSheetNumber," + _
               " TmpBankTransBill.JInputrID,TmpBankTransBill.JChkrID,TmpBankTransBill.JAccBillID,TmpBankTransBill.JUseID" + _
               " from " + _
               " (select * from TBankTransBill " + _
               " where year(JBillDate)=(select JPara from TFinancePara where JID=41009)" + _
               " and month(JBillDate)=(select JPara from TFinancePara where JID=41010) and JAccBillID=0 and JUseID>=0)" + _
               " as TmpBankTransBill left outer join TDepartment on TDepartment.JID=TmpBankTransBill.JDeptID" + _
               " left outer join TBank as TmpPayBank on TmpPayBank.JID=TmpBankTransBill.JPayBankID" + _
               " left outer join TBank as TmpCollectBank on TmpCollectBank.JID=TmpBankTransBill.JCollectBankID"
        ' Like the two period views above it, this one keeps the bill's own department columns
        ' rather than the JIndieDeptID mapping used by the header views that follow.
        PRunTransCmd(sSql)

        '20080717
        '创建盘盈单视图VAccBillForOverage，以便移位后处理
        If PSelectDSWithTrans("sysobjects", " where name = 'VAccBillForOverage'").Tables(0).Rows.Count > 0 Then
            sSql = " Drop View VAccBillForOverage"
            PRunTransCmd(sSql)
        End If
        ' Sets the header shape shared by every VAccBillFor* view below. There is one row per
        ' qualifying bill, carrying its JID and JBillDate and the department's JIndieDeptID. The
        ' remaining columns are fixed: JBillType, JBillCode, JClipPages and the staff IDs are 0,
        ' JUseID is 0 and JAutoBillID is 1. The source here is TStockIOBill of type 1104. The
        ' department join is outer, so a bill whose JDeptID matches no TDepartment row still
        ' appears, with a NULL JDeptID.
        sSql = "create view VAccBillForOverage" + _
               " as select TStockIOBill.JID,JBillType=0,TStockIOBill.JBillDate,JDeptID=TDepartment.JIndieDeptID," + _
               " JBillCode=0,JClipPages=0,JMakerID=0,JChkrID=0,JInputrID=0,JCashierID=0,JUseID=0,JAutoBillID=1" + _
               " from TStockIOBill left outer join TDepartment on TDepartment.JID=TStockIOBill.JDeptID" + _
               " where year(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41009)" + _
               " and month(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41010)" + _
               " and TStockIOBill.JBillType=1104 and TStockIOBill.JAccBillID=0 and TStockIOBill.JUseID>=0"
        ' This header view and VAccGridForOverage apply identical filters: type 1104, the current
        ' period, JAccBillID=0 and JUseID>=0. As a result, every JBillID in the grid view refers
        ' to a JID that this header view returns.
        PRunTransCmd(sSql)

        '20080717
        '创建盘盈单体视图VAccGridForOverage，以便移位后处理
        If PSelectDSWithTrans("sysobjects", " where name = 'VAccGridForOverage'").Tables(0).Rows.Count > 0 Then
            sSql = " Drop View VAccGridForOverage"
            PRunTransCmd(sSql)
        End If
        ' Debit side: one row per stock grid line for JGridAmt. The account comes from
        ' TAccForBillTrans under function 306001, where the mapping's JDeptID equals the bill
        ' department's JIndieDeptID and its JItemID equals the goods' JClassID. With no mapping,
        ' JAccID becomes 0. JDebitQty carries JGridQty only when that account's JQtyMarkID is
        ' nonzero; otherwise it is 0.0. Credit side: one row per bill, with JID 0, for JBillAmt
        ' against the department-level account under function 110402.
        sSql = "create view VAccGridForOverage" + _
               " as select TStockIOGrid.JID,JMemo='',TStockIOGrid.JBillID,JAccID=isnull(TmpAccForBillTrans.JAccID,0)," + _
               "  JDebitAmt=TStockIOGrid.JGridAmt," + _
               "  JDebitQty=case isnull(TAccount.JQtyMarkID,0) when 0 then 0.0 else TStockIOGrid.JGridQty end," + _
               "  JCreditAmt=0.0,JCreditQty=0.0,JSettlementID=0,JSheetNumber='',JSettlementDate=null," + _
               "  JAuxDeptID=0,JAuxPersonID=0,JAuxSupClientID=0,JDCID=1" + _
               "  from TStockIOBill" + _
               "  left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID" + _
               "  left outer join TGoods on TGoods.JID=TStockIOGrid.JGoodsID" + _
               "  left outer join TDepartment on TDepartment.JID=TStockIOBill.JDeptID" + _
               "  left outer join " + _
               "     (select JDeptID,JItemID,JAccID from TAccForBillTrans where JFunctionID=306001)" + _
               "  as TmpAccForBillTrans " + _
               "   on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID and TmpAccForBillTrans.JItemID=TGoods.JClassID" + _
               "  left outer join TAccount on TAccount.JID=isnull(TmpAccForBillTrans.JAccID,0)" + _
               "  where year(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41009)" + _
               "  and month(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41010)" + _
               "  and TStockIOBill.JBillType=1104 and TStockIOBill.JAccBillID=0 and TStockIOBill.JUseID>=0" + _
               "  union all" + _
               "  select JID=0,JMemo='',JBillID=TStockIOBill.JID,JAccID=isnull(TmpAccForBillTrans.JAccID,0)," + _
               "  JDebitAmt=0.0,JDebitQty=0.0,JCreditAmt=TStockIOBill.JBillAmt,JCreditQty=0.0," + _
               "  JSettlementID=0,JSheetNumber='',JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0," + _
               "  JAuxSupClientID=0,JDCID=-1" + _
               "  from TStockIOBill" + _
               "  left outer join TDepartment on TDepartment.JID=TStockIOBill.JDeptID" + _
               "  left outer join " + _
               "    (select JDeptID,JAccID from TAccForBillTrans where JFunctionID=110402)" + _
               "  as TmpAccForBillTrans " + _
               "   on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID" + _
               "  where year(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41009)" + _
               "  and month(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41010)" + _
               "  and TStockIOBill.JBillType=1104 and TStockIOBill.JAccBillID=0 and TStockIOBill.JUseID>=0"
        ' Example: grid lines of 30 and 70 on a bill whose JBillAmt is 100 yield debits of 30 and
        ' 70 and one credit of 100. The two sides total the same only when JBillAmt equals the sum
        ' of the grid amounts. UNION ALL keeps identical rows, so two lines with equal values both
        ' appear. Because the grid join is outer, a bill with no grid lines still yields one debit
        ' row, with NULL JID and amount.
        PRunTransCmd(sSql)

        '20080717
        '创建内部代销出货单头视图VAccBillForInnerPurch，以便移位后处理
        If PSelectDSWithTrans("sysobjects", " where name = 'VAccBillForInnerPurch'").Tables(0).Rows.Count > 0 Then
            sSql = " Drop View VAccBillForInnerPurch"
            PRunTransCmd(sSql)
        End If
        ' Differs from the TDepartment-based headers only in taking JIndieDeptID from
        ' VDeptRelation, keyed by the bill's JDeptID. SQL Server checks a view's referenced
        ' objects when the view is created, so VDeptRelation must already exist when this runs. If
        ' VDeptRelation holds several rows for one department, the bill appears once per row.
        sSql = "create view VAccBillForInnerPurch" + _
               " as select TStockIOBill.JID,JBillType=0,TStockIOBill.JBillDate,JDeptID=VDeptRelation.JIndieDeptID," + _
               " JBillCode=0,JClipPages=0,JMakerID=0,JChkrID=0,JInputrID=0,JCashierID=0,JUseID=0,JAutoBillID=1" + _
               " from TStockIOBill left outer join VDeptRelation on VDeptRelation.JDeptID=TStockIOBill.JDeptID" + _
               " where year(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41009)" + _
               " and month(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41010)" + _
               " and TStockIOBill.JBillType=1106 and TStockIOBill.JAccBillID=0 and TStockIOBill.JUseID>=0"
        ' The bill type here is 1106. The filters otherwise match every other TStockIOBill header
        ' in this method.
        PRunTransCmd(sSql)

        '20080717
        '创建来料生产入库单头视图VAccBillForConsIn，以便移位后处理
        If PSelectDSWithTrans("sysobjects", " where name = 'VAccBillForConsIn'").Tables(0).Rows.Count > 0 Then
            sSql = " Drop View VAccBillForConsIn"
            PRunTransCmd(sSql)
        End If
        ' Header for TStockIOBill type 1108, taking the department's JIndieDeptID from TDepartment
        ' like the overage header.
        sSql = "create view VAccBillForConsIn" + _
               " as select TStockIOBill.JID,JBillType=0,TStockIOBill.JBillDate,JDeptID=TDepartment.JIndieDeptID," + _
               " JBillCode=0,JClipPages=0,JMakerID=0,JChkrID=0,JInputrID=0,JCashierID=0,JUseID=0,JAutoBillID=1" + _
               " from TStockIOBill left outer join TDepartment on TDepartment.JID=TStockIOBill.JDeptID" + _
               " where year(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41009)" + _
               " and month(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41010)" + _
               " and TStockIOBill.JBillType=1108 and TStockIOBill.JAccBillID=0 and TStockIOBill.JUseID>=0"
        PRunTransCmd(sSql)

        '20080717
        '创建来料生产入库单体视图VAccGridForConsIn，以便移位后处理
        If PSelectDSWithTrans("sysobjects", " where name = 'VAccGridForConsIn'").Tables(0).Rows.Count > 0 Then
            sSql = " Drop View VAccGridForConsIn"
            PRunTransCmd(sSql)
        End If
        ' Both sides are per grid line and carry the same JGridAmt, so each line moves its amount
        ' between two columns of one goods-class mapping under function 306001: the debit goes to
        ' JAccID2 and the credit to JAccID6. JAuxSupClientID takes the bill's JSupClientID only
        ' when TAccountAuxiliaty lists that side's account with JAuxiliatyID 4; otherwise it is 0.
        ' The test runs separately for each side's account. Only the debit side joins TAccount, so
        ' only the debit can carry JGridQty; the credit quantity is always 0.0.
        sSql = "create view VAccGridForConsIn" + _
               " as select TStockIOGrid.JID,JMemo='',TStockIOGrid.JBillID,JAccID=isnull(TmpAccForBillTrans.JAccID,0)," + _
               "  JDebitAmt=TStockIOGrid.JGridAmt," + _
               "  JDebitQty=case isnull(TAccount.JQtyMarkID,0) when 0 then 0.0 else TStockIOGrid.JGridQty end," + _
               "  JCreditAmt=0.0,JCreditQty=0.0,JSettlementID=0,JSheetNumber='',JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0," + _
               "  JAuxSupClientID=case isnull((select top 1 JID from TAccountAuxiliaty " + _
               "   where JAccountID=isnull(TmpAccForBillTrans.JAccID,0) and JAuxiliatyID=4),0) " + _
               "   when 0 then 0 else TStockIOBill.JSupClientID end,JDCID=1" + _
               "  from TStockIOBill" + _
               "  left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID" + _
               "  left outer join TGoods on TGoods.JID=TStockIOGrid.JGoodsID" + _
               "  left outer join TDepartment on TDepartment.JID=TStockIOBill.JDeptID" + _
               "  left outer join " + _
               "     (select JDeptID,JItemID,JAccID=JAccID2 from TAccForBillTrans where JFunctionID=306001)" + _
               "  as TmpAccForBillTrans " + _
               "   on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID and TmpAccForBillTrans.JItemID=TGoods.JClassID" + _
               "  left outer join TAccount on TAccount.JID=isnull(TmpAccForBillTrans.JAccID,0)" + _
               "  where year(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41009)" + _
               "  and month(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41010)" + _
               "  and TStockIOBill.JBillType=1108 and TStockIOBill.JAccBillID=0 and TStockIOBill.JUseID>=0" + _
               "  union all" + _
               "  select TStockIOGrid.JID,JMemo='',TStockIOGrid.JBillID,JAccID=isnull(TmpAccForBillTrans.JAccID,0)," + _
               "  JDebitAmt=0.0,JDebitQty=0.0,JCreditAmt=TStockIOGrid.JGridAmt,JCreditQty=0.0," + _
               "  JSettlementID=0,JSheetNumber='',JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0," + _
               "  JAuxSupClientID=case isnull((select top 1 JID from TAccountAuxiliaty " + _
               "   where JAccountID=isnull(TmpAccForBillTrans.JAccID,0) and JAuxiliatyID=4),0) " + _
               "   when 0 then 0 else TStockIOBill.JSupClientID end,JDCID=-1" + _
               "  from TStockIOBill" + _
               "  left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID" + _
               "  left outer join TGoods on TGoods.JID=TStockIOGrid.JGoodsID" + _
               "  left outer join TDepartment on TDepartment.JID=TStockIOBill.JDeptID" + _
               "  left outer join " + _
               "     (select JDeptID,JItemID,JAccID=JAccID6 from TAccForBillTrans where JFunctionID=306001)" + _
               "  as TmpAccForBillTrans " + _
               "   on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID and TmpAccForBillTrans.JItemID=TGoods.JClassID" + _
               "  where year(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41009)" + _
               "  and month(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41010)" + _
               "  and TStockIOBill.JBillType=1108 and TStockIOBill.JAccBillID=0 and TStockIOBill.JUseID>=0"
        ' Example: a 250 line whose JAccID2 account has auxiliary 4 and whose JAccID6 account does
        ' not produces two rows. The debit of 250 carries the bill's JSupClientID, and the credit
        ' of 250 carries JAuxSupClientID 0. A line whose goods class has no 306001 mapping gets
        ' JAccID 0 on both rows, and the auxiliary test then looks up account 0.
        PRunTransCmd(sSql)

        '20080717
        '创建来料生产出库单头视图VAccBillForConsClear，以便移位后处理
        If PSelectDSWithTrans("sysobjects", " where name = 'VAccBillForConsClear'").Tables(0).Rows.Count > 0 Then
            sSql = " Drop View VAccBillForConsClear"
            PRunTransCmd(sSql)
        End If
        ' Header for TStockIOBill type 1109, following the same department mapping and period
        ' filters as the 1108 header above.
        sSql = "create view VAccBillForConsClear" + _
               " as select TStockIOBill.JID,JBillType=0,TStockIOBill.JBillDate,JDeptID=TDepartment.JIndieDeptID," + _
               " JBillCode=0,JClipPages=0,JMakerID=0,JChkrID=0,JInputrID=0,JCashierID=0,JUseID=0,JAutoBillID=1" + _
               " from TStockIOBill left outer join TDepartment on TDepartment.JID=TStockIOBill.JDeptID" + _
               " where year(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41009)" + _
               " and month(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41010)" + _
               " and TStockIOBill.JBillType=1109 and TStockIOBill.JAccBillID=0 and TStockIOBill.JUseID>=0"
        PRunTransCmd(sSql)

        '20080717
        '创建来料生产出库单体视图VAccGridForConsClear，以便移位后处理
        If PSelectDSWithTrans("sysobjects", " where name = 'VAccGridForConsClear'").Tables(0).Rows.Count > 0 Then
            sSql = " Drop View VAccGridForConsClear"
            PRunTransCmd(sSql)
        End If
        ' Debit: one row per grid line for JGridAmt, to the JAccID6 column of the goods-class
        ' mapping. TAccount is not joined here, so the debit quantity is always 0. Credit: one row
        ' per bill for JBillAmt, to the department-level account under function 212101. Each side
        ' applies the auxiliary-4 test to its own account before copying JSupClientID, so the two
        ' sides can differ in whether they carry it.
        sSql = "create view VAccGridForConsClear" + _
               " as select TStockIOGrid.JID,JMemo='',TStockIOGrid.JBillID,JAccID=isnull(TmpAccForBillTrans.JAccID,0)," + _
               "  JDebitAmt=TStockIOGrid.JGridAmt,JDebitQty=0,JCreditAmt=0.0,JCreditQty=0.0," + _
               "  JSettlementID=0,JSheetNumber='',JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0," + _
               "  JAuxSupClientID=case isnull((select top 1 JID from TAccountAuxiliaty " + _
               "   where JAccountID=isnull(TmpAccForBillTrans.JAccID,0) and JAuxiliatyID=4),0) " + _
               "   when 0 then 0 else TStockIOBill.JSupClientID end,JDCID=1" + _
               "  from TStockIOBill" + _
               "  left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID" + _
               "  left outer join TGoods on TGoods.JID=TStockIOGrid.JGoodsID" + _
               "  left outer join TDepartment on TDepartment.JID=TStockIOBill.JDeptID" + _
               "  left outer join " + _
               "     (select JDeptID,JItemID,JAccID=JAccID6 from TAccForBillTrans where JFunctionID=306001)" + _
               "  as TmpAccForBillTrans " + _
               "   on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID and TmpAccForBillTrans.JItemID=TGoods.JClassID" + _
               "  where year(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41009)" + _
               "  and month(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41010)" + _
               "  and TStockIOBill.JBillType=1109 and TStockIOBill.JAccBillID=0 and TStockIOBill.JUseID>=0" + _
               "  union all" + _
               "  select JID=0,JMemo='',JBillID=TStockIOBill.JID,JAccID=isnull(TmpAccForBillTrans.JAccID,0)," + _
               "  JDebitAmt=0.0,JDebitQty=0.0,JCreditAmt=TStockIOBill.JBillAmt,JCreditQty=0.0," + _
               "  JSettlementID=0,JSheetNumber='',JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0," + _
               "  JAuxSupClientID=case isnull((select top 1 JID from TAccountAuxiliaty " + _
               "   where JAccountID=isnull(TmpAccForBillTrans.JAccID,0) and JAuxiliatyID=4),0) " + _
               "   when 0 then 0 else TStockIOBill.JSupClientID end,JDCID=-1" + _
               "  from TStockIOBill" + _
               "  left outer join TDepartment on TDepartment.JID=TStockIOBill.JDeptID" + _
               "  left outer join " + _
               "    (select JDeptID,JAccID from TAccForBillTrans where JFunctionID=212101)" + _
               "  as TmpAccForBillTrans on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID " + _
               "   where year(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41009)" + _
               "  and month(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41010)" + _
               "  and TStockIOBill.JBillType=1109 and TStockIOBill.JAccBillID=0 and TStockIOBill.JUseID>=0"
        ' Example: lines of 40 and 60 on a bill with JBillAmt 100 give debits of 40 and 60 and a
        ' credit of 100. If the department has no 212101 mapping, the credit still appears, with
        ' JAccID 0 and JAuxSupClientID 0.
        PRunTransCmd(sSql)

        '20080717
        '创建组装单头视图VAccBillForCombination，以便移位后处理
        If PSelectDSWithTrans("sysobjects", " where name = 'VAccBillForCombination'").Tables(0).Rows.Count > 0 Then
            sSql = " Drop View VAccBillForCombination"
            PRunTransCmd(sSql)
        End If
        ' Header built from TConstructionBill rather than TStockIOBill, restricted to type 1110.
        ' The column list matches the stock-bill headers, so both sources produce rows of the same
        ' shape.
        sSql = "create view VAccBillForCombination" + _
               " as select TConstructionBill.JID,JBillType=0,TConstructionBill.JBillDate,JDeptID=TDepartment.JIndieDeptID," + _
               " JBillCode=0,JClipPages=0,JMakerID=0,JChkrID=0,JInputrID=0,JCashierID=0,JUseID=0,JAutoBillID=1" + _
               " from TConstructionBill left outer join TDepartment on TDepartment.JID=TConstructionBill.JDeptID" + _
               " where year(TConstructionBill.JBillDate)=(select JPara from TFinancePara where JID=41009)" + _
               " and month(TConstructionBill.JBillDate)=(select JPara from TFinancePara where JID=41010)" + _
               " and TConstructionBill.JBillType=1110 and TConstructionBill.JAccBillID=0 and TConstructionBill.JUseID>=0"
        PRunTransCmd(sSql)

        '20080717
        '创建组装单体视图VAccGridForCombination，以便移位后处理
        If PSelectDSWithTrans("sysobjects", " where name = 'VAccGridForCombination'").Tables(0).Rows.Count > 0 Then
            sSql = " Drop View VAccGridForCombination"
            PRunTransCmd(sSql)
        End If
        ' Four UNION ALL parts. First, a per-bill debit of JBillAmt to the class account of the
        ' bill's own JGoodsID, with JStrucQty as quantity when the account tracks quantity.
        ' Second, a per-bill debit for the summed cost gap: each component's
        ' round(JGridQty*JCostPrice,2) minus its JGridAmt, posted under function 121001 and kept
        ' by HAVING only when nonzero. Third, a credit per component for
        ' round(JGridQty*JCostPrice,2). Fourth, a credit of JOtherAmt under 111002 when JOtherAmt
        ' is nonzero. Cost prices match on the bill's year, month, raw JDeptID and component
        ' goods.
        sSql = "create view VAccGridForCombination" + _
               " as select TConstructionBill.JID,JMemo='',JBillID=TConstructionBill.JID," + _
               "  JAccID=isnull(TmpAccForBillTrans.JAccID,0),JDebitAmt=TConstructionBill.JBillAmt," + _
               "  JDebitQty=case isnull(TAccount.JQtyMarkID,0) when 0 then 0.0 else TConstructionBill.JStrucQty end," + _
               "  JCreditAmt=0.0,JCreditQty=0.0,JSettlementID=0,JSheetNumber=''," + _
               "  JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0,JAuxSupClientID=0,JDCID=1" + _
               "  from TConstructionBill" + _
               "  left outer join TGoods on TGoods.JID=TConstructionBill.JGoodsID" + _
               "  left outer join TDepartment on TDepartment.JID=TConstructionBill.JDeptID" + _
               "  left outer join " + _
               "     (select JDeptID,JItemID,JAccID from TAccForBillTrans where JFunctionID=306001)" + _
               "  as TmpAccForBillTrans " + _
               "   on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID and TmpAccForBillTrans.JItemID=TGoods.JClassID" + _
               "  left outer join TAccount on TAccount.JID=isnull(TmpAccForBillTrans.JAccID,0)" + _
               "  where year(TConstructionBill.JBillDate)=(select JPara from TFinancePara where JID=41009)" + _
               "  and month(TConstructionBill.JBillDate)=(select JPara from TFinancePara where JID=41010)" + _
               "  and TConstructionBill.JBillType=1110 and TConstructionBill.JAccBillID=0 and TConstructionBill.JUseID>=0" + _
               "  union all" + _
               "  select JID=0,JMemo='',JBillID=TConstructionBill.JID,JAccID=isnull(TmpAccForBillTrans.JAccID,0)," + _
               "  JDebitAmt=sum(round(TConstructionGrid.JGridQty*isnull(VSaleCostPrice.JCostPrice,0.0),2)-TConstructionGrid.JGridAmt)," + _
               "  JDebitQty=0.0,JCreditAmt=0.0,JCreditQty=0.0," + _
               "  JSettlementID=0,JSheetNumber='',JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0,JAuxSupClientID=0,JDCID=1" + _
               "  from TConstructionBill" + _
               "  left outer join TConstructionGrid on TConstructionGrid.JBillID=TConstructionBill.JID" + _
               "  left outer join TDepartment on TDepartment.JID=TConstructionBill.JDeptID" + _
               "  left outer join " + _
               "     (select JDeptID,JAccID from TAccForBillTrans where JFunctionID=121001)" + _
               "  as TmpAccForBillTrans " + _
               "   on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID" + _
               "  left outer join TAccount on TAccount.JID=isnull(TmpAccForBillTrans.JAccID,0)" + _
               "  left outer join VSaleCostPrice on VSaleCostPrice.JYear=year(TConstructionBill.JBillDate)" + _
               "  and VSaleCostPrice.JMonth=month(TConstructionBill.JBillDate) and VSaleCostPrice.JDeptID=TConstructionBill.JDeptID " + _
               "   and VSaleCostPrice.JGoodsID=TConstructionGrid.JGoodsID" + _
               "  where year(TConstructionBill.JBillDate)=(select JPara from TFinancePara where JID=41009)" + _
               "  and month(TConstructionBill.JBillDate)=(select JPara from TFinancePara where JID=41010)" + _
               "  and TConstructionBill.JBillType=1110 and TConstructionBill.JAccBillID=0 and TConstructionBill.JUseID>=0" + _
               "  group by TConstructionBill.JID,isnull(TmpAccForBillTrans.JAccID,0)" + _
               "  having sum(round(TConstructionGrid.JGridQty*isnull(VSaleCostPrice.JCostPrice,0.0),2)-TConstructionGrid.JGridAmt)<>0" + _
               "  union all" + _
               "  select TConstructionGrid.JID,JMemo='',TConstructionGrid.JBillID,JAccID=isnull(TmpAccForBillTrans.JAccID,0)," + _
               "  JDebitAmt=0.0,JDebitQty=0.0," + _
               "  JCreditAmt=round(isnull(TConstructionGrid.JGridQty,0.0)*isnull(VSaleCostPrice.JCostPrice,0.0),2)," + _
               "  JCreditQty=case isnull(TAccount.JQtyMarkID,0) when 0 then 0.0 else TConstructionGrid.JGridQty end," + _
               "  JSettlementID=0,JSheetNumber='',JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0,JAuxSupClientID=0,JDCID=-1" + _
               "  from TConstructionBill" + _
               "  left outer join TConstructionGrid on TConstructionGrid.JBillID=TConstructionBill.JID" + _
               "  left outer join TGoods on TGoods.JID=TConstructionGrid.JGoodsID" + _
               "  left outer join TDepartment on TDepartment.JID=TConstructionBill.JDeptID" + _
               "  left outer join " + _
               "     (select JDeptID,JItemID,JAccID=JAccID from TAccForBillTrans where JFunctionID=306001)" + _
               "  as TmpAccForBillTrans " + _
               "   on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID and TmpAccForBillTrans.JItemID=TGoods.JClassID" + _
               "  left outer join TAccount on TAccount.JID=isnull(TmpAccForBillTrans.JAccID,0)" + _
               "  left outer join VSaleCostPrice on VSaleCostPrice.JYear=year(TConstructionBill.JBillDate)" + _
               "  and VSaleCostPrice.JMonth=month(TConstructionBill.JBillDate) and VSaleCostPrice.JDeptID=TConstructionBill.JDeptID " + _
               "   and VSaleCostPrice.JGoodsID=TConstructionGrid.JGoodsID" + _
               "  where year(TConstructionBill.JBillDate)=(select JPara from TFinancePara where JID=41009)" + _
               "  and month(TConstructionBill.JBillDate)=(select JPara from TFinancePara where JID=41010)" + _
               "  and TConstructionBill.JBillType=1110 and TConstructionBill.JAccBillID=0 and TConstructionBill.JUseID>=0" + _
               "  union all" + _
               "  select JID=0,JMemo='',JBillID=TConstructionBill.JID,JAccID=isnull(TmpAccForBillTrans.JAccID,0)," + _
               "  JDebitAmt=0.0,JDebitQty=0.0,JCreditAmt=TConstructionBill.JOtherAmt,JCreditQty=0.0," + _
               "  JSettlementID=0,JSheetNumber='',JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0,JAuxSupClientID=0,JDCID=-1" + _
               "  from TConstructionBill" + _
               "  left outer join TDepartment on TDepartment.JID=TConstructionBill.JDeptID" + _
               "  left outer join " + _
               "    (select JDeptID,JAccID from TAccForBillTrans where JFunctionID=111002)" + _
               "  as TmpAccForBillTrans on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID " + _
               "   where year(TConstructionBill.JBillDate)=(select JPara from TFinancePara where JID=41009)" + _
               "  and month(TConstructionBill.JBillDate)=(select JPara from TFinancePara where JID=41010)" + _
               "  and TConstructionBill.JBillType=1110 and TConstructionBill.JAccBillID=0 and TConstructionBill.JUseID>=0" + _
               "  and TConstructionBill.JOtherAmt<>0"
        ' Example: qty 2 at cost 5.004 rounds to 10.01 against a JGridAmt of 10.00, and qty 3 at
        ' cost 4 gives 12.00 against 12.50. The gap is 0.01 - 0.50 = -0.49, which is kept as a
        ' negative debit, and the credits are 10.01 and 12.00. A component with no VSaleCostPrice
        ' row costs 0, so it credits 0 and lowers the gap by its whole JGridAmt.
        PRunTransCmd(sSql)

        '20080717
        '创建盘亏单头视图VAccBillForShortage，以便移位后处理
        If PSelectDSWithTrans("sysobjects", " where name = 'VAccBillForShortage'").Tables(0).Rows.Count > 0 Then
            sSql = " Drop View VAccBillForShortage"
            PRunTransCmd(sSql)
        End If
        ' Header for TStockIOBill type 1204, with the department's JIndieDeptID from TDepartment.
        sSql = "create view VAccBillForShortage" + _
               " as select TStockIOBill.JID,JBillType=0,TStockIOBill.JBillDate,JDeptID=TDepartment.JIndieDeptID," + _
               " JBillCode=0,JClipPages=0,JMakerID=0,JChkrID=0,JInputrID=0,JCashierID=0,JUseID=0,JAutoBillID=1" + _
               " from TStockIOBill left outer join TDepartment on TDepartment.JID=TStockIOBill.JDeptID" + _
               " where year(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41009)" + _
               " and month(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41010)" + _
               " and TStockIOBill.JBillType=1204 and TStockIOBill.JAccBillID=0 and TStockIOBill.JUseID>=0"
        PRunTransCmd(sSql)

        '20080717
        '创建盘亏单体视图VAccGridForShortage，以便移位后处理
        If PSelectDSWithTrans("sysobjects", " where name = 'VAccGridForShortage'").Tables(0).Rows.Count > 0 Then
            sSql = " Drop View VAccGridForShortage"
            PRunTransCmd(sSql)
        End If
        ' Debit: one row per bill and department account (function 120402), for the sum over grid
        ' lines of round(JGridQty*JCostPrice,2), with nulls treated as 0. There is no nonzero
        ' filter, so a bill whose lines cost nothing still gives a debit row of 0. Credit: one row
        ' per line for that same rounded cost, to the goods-class account under 306001, with
        ' quantity when the account tracks it. Because each line is rounded before summing, using
        ' the same expression as the credits, no rounding gap opens between the debit and its
        ' credits.
        sSql = "create view VAccGridForShortage" + _
               " as select JID=0,JMemo='',JBillID=TStockIOBill.JID,JAccID=isnull(TmpAccForBillTrans.JAccID,0)," + _
               "  JDebitAmt=sum(round(isnull(TStockIOGrid.JGridQty,0.0)*isnull(VSaleCostPrice.JCostPrice,0.0),2))," + _
               "  JDebitQty=0.0,JCreditAmt=0.0,JCreditQty=0.0,JSettlementID=0,JSheetNumber=''," + _
               "  JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0,JAuxSupClientID=0,JDCID=1" + _
               "  from TStockIOBill" + _
               "  left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID" + _
               "  left outer join TDepartment on TDepartment.JID=TStockIOBill.JDeptID" + _
               "  left outer join " + _
               "    (select JDeptID,JAccID from TAccForBillTrans where JFunctionID=120402)" + _
               "  as TmpAccForBillTrans " + _
               "   on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID" + _
               "  left outer join VSaleCostPrice on VSaleCostPrice.JYear=year(TStockIOBill.JBillDate)" + _
               "  and VSaleCostPrice.JMonth=month(TStockIOBill.JBillDate) and VSaleCostPrice.JDeptID=TStockIOBill.JDeptID " + _
               "   and VSaleCostPrice.JGoodsID=TStockIOGrid.JGoodsID" + _
               "  where year(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41009)" + _
               "  and month(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41010)" + _
               "  and TStockIOBill.JBillType=1204 and TStockIOBill.JAccBillID=0 and TStockIOBill.JUseID>=0" + _
               "  group by TStockIOBill.JID,isnull(TmpAccForBillTrans.JAccID,0)" + _
               "  union all" + _
               "  select TStockIOGrid.JID,JMemo='',TStockIOGrid.JBillID,JAccID=isnull(TmpAccForBillTrans.JAccID,0)," + _
               "  JDebitAmt=0.0,JDebitQty=0.0," + _
               "  JCreditAmt=round(isnull(TStockIOGrid.JGridQty,0.0)*isnull(VSaleCostPrice.JCostPrice,0.0),2)," + _
               "  JCreditQty=case isnull(TAccount.JQtyMarkID,0) when 0 then 0.0 else TStockIOGrid.JGridQty end," + _
               "  JSettlementID=0,JSheetNumber='',JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0,JAuxSupClientID=0,JDCID=-1" + _
               "  from TStockIOBill" + _
               "  left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID" + _
               "  left outer join TGoods on TGoods.JID=TStockIOGrid.JGoodsID" + _
               "  left outer join TDepartment on TDepartment.JID=TStockIOBill.JDeptID" + _
               "  left outer join " + _
               "     (select JDeptID,JItemID,JAccID from TAccForBillTrans where JFunctionID=306001)" + _
               "  as TmpAccForBillTrans " + _
               "   on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID and TmpAccForBillTrans.JItemID=TGoods.JClassID" + _
               "  left outer join TAccount on TAccount.JID=isnull(TmpAccForBillTrans.JAccID,0)" + _
               "  left outer join VSaleCostPrice on VSaleCostPrice.JYear=year(TStockIOBill.JBillDate)" + _
               "  and VSaleCostPrice.JMonth=month(TStockIOBill.JBillDate) and VSaleCostPrice.JDeptID=TStockIOBill.JDeptID " + _
               "   and VSaleCostPrice.JGoodsID=TStockIOGrid.JGoodsID" + _
               "  where year(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41009)" + _
               "  and month(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41010)" + _
               "  and TStockIOBill.JBillType=1204 and TStockIOBill.JAccBillID=0 and TStockIOBill.JUseID>=0"
        ' Example: lines of 4 at 2.5 and 3 at 1.333 round to 10.00 and 4.00 (3.999 rounded up).
        ' The view gives one debit of 14.00 and credits of 10.00 and 4.00. The stored JGridAmt on
        ' the lines is not used anywhere in this view.
        PRunTransCmd(sSql)

        '20080717
        '创建内部代销出货单头视图VAccBillForInnerSale，以便移位后处理
        If PSelectDSWithTrans("sysobjects", " where name = 'VAccBillForInnerSale'").Tables(0).Rows.Count > 0 Then
            sSql = " Drop View VAccBillForInnerSale"
            PRunTransCmd(sSql)
        End If
        ' Header for TStockIOBill type 1206. Like the 1106 header, it takes JIndieDeptID from
        ' VDeptRelation rather than TDepartment.
        sSql = "create view VAccBillForInnerSale" + _
               " as select TStockIOBill.JID,JBillType=0,TStockIOBill.JBillDate,JDeptID=VDeptRelation.JIndieDeptID," + _
               " JBillCode=0,JClipPages=0,JMakerID=0,JChkrID=0,JInputrID=0,JCashierID=0,JUseID=0,JAutoBillID=1" + _
               " from TStockIOBill left outer join VDeptRelation on VDeptRelation.JDeptID=TStockIOBill.JDeptID" + _
               " where year(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41009)" + _
               " and month(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41010)" + _
               " and TStockIOBill.JBillType =1206 and TStockIOBill.JAccBillID=0 and TStockIOBill.JUseID>=0"
        PRunTransCmd(sSql)

        '20080717
        '创建外借出库单头视图VAccBillForLoanOut，以便移位后处理
        If PSelectDSWithTrans("sysobjects", " where name = 'VAccBillForLoanOut'").Tables(0).Rows.Count > 0 Then
            sSql = " Drop View VAccBillForLoanOut"
            PRunTransCmd(sSql)
        End If
        ' Header for TStockIOBill type 1208, with the department mapped through TDepartment.
        sSql = "create view VAccBillForLoanOut" + _
               " as select TStockIOBill.JID,JBillType=0,TStockIOBill.JBillDate,JDeptID=TDepartment.JIndieDeptID," + _
               " JBillCode=0,JClipPages=0,JMakerID=0,JChkrID=0,JInputrID=0,JCashierID=0,JUseID=0,JAutoBillID=1" + _
               " from TStockIOBill left outer join TDepartment on TDepartment.JID=TStockIOBill.JDeptID" + _
               " where year(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41009)" + _
               " and month(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41010)" + _
               " and TStockIOBill.JBillType=1208 and TStockIOBill.JAccBillID=0 and TStockIOBill.JUseID>=0"
        PRunTransCmd(sSql)

        '20080717
        '创建外借出库单体视图VAccGridForLoanOut，以便移位后处理
        If PSelectDSWithTrans("sysobjects", " where name = 'VAccGridForLoanOut'").Tables(0).Rows.Count > 0 Then
            sSql = " Drop View VAccGridForLoanOut"
            PRunTransCmd(sSql)
        End If
        ' Both sides are per grid line and use the same rounded cost,
        ' round(JGridQty*JCostPrice,2), so each line moves an identical amount. The debit goes to
        ' the JAccID3 column of the goods-class mapping, and the credit to its JAccID column. Only
        ' the debit side tests auxiliary 3 on its account to carry JSupClientID; the credit side
        ' always has 0. Both sides take quantity from their own TAccount row, so one may carry
        ' JGridQty while the other shows 0.0.
        sSql = "create view VAccGridForLoanOut" + _
               " as select TStockIOGrid.JID,JMemo='',TStockIOGrid.JBillID,JAccID=isnull(TmpAccForBillTrans.JAccID,0)," + _
               "  JDebitAmt=round(isnull(TStockIOGrid.JGridQty,0.0)*isnull(VSaleCostPrice.JCostPrice,0.0),2)," + _
               "  JDebitQty=case isnull(TAccount.JQtyMarkID,0) when 0 then 0.0 else TStockIOGrid.JGridQty end," + _
               "  JCreditAmt=0.0,JCreditQty=0.0,JSettlementID=0,JSheetNumber='',JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0," + _
               "  JAuxSupClientID=case isnull((select top 1 JID from TAccountAuxiliaty " + _
               "   where JAccountID=isnull(TmpAccForBillTrans.JAccID,0) and JAuxiliatyID=3),0) " + _
               "   when 0 then 0 else TStockIOBill.JSupClientID end,JDCID=1" + _
               "  from TStockIOBill" + _
               "  left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID" + _
               "  left outer join TGoods on TGoods.JID=TStockIOGrid.JGoodsID" + _
               "  left outer join TDepartment on TDepartment.JID=TStockIOBill.JDeptID" + _
               "  left outer join " + _
               "     (select JDeptID,JItemID,JAccID=JAccID3 from TAccForBillTrans where JFunctionID=306001)" + _
               "  as TmpAccForBillTrans " + _
               "   on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID and TmpAccForBillTrans.JItemID=TGoods.JClassID" + _
               "  left outer join TAccount on TAccount.JID=isnull(TmpAccForBillTrans.JAccID,0)" + _
               "  left outer join VSaleCostPrice on VSaleCostPrice.JYear=year(TStockIOBill.JBillDate)" + _
               "  and VSaleCostPrice.JMonth=month(TStockIOBill.JBillDate) and VSaleCostPrice.JDeptID=TStockIOBill.JDeptID " + _
               "   and VSaleCostPrice.JGoodsID=TStockIOGrid.JGoodsID" + _
               "  where year(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41009)" + _
               "  and month(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41010)" + _
               "  and TStockIOBill.JBillType=1208 and TStockIOBill.JAccBillID=0 and TStockIOBill.JUseID>=0" + _
               "  union all" + _
               "  select TStockIOGrid.JID,JMemo='',TStockIOGrid.JBillID,JAccID=isnull(TmpAccForBillTrans.JAccID,0)," + _
               "  JDebitAmt=0.0,JDebitQty=0.0," + _
               "  JCreditAmt=round(isnull(TStockIOGrid.JGridQty,0.0)*isnull(VSaleCostPrice.JCostPrice,0.0),2)," + _
               "  JCreditQty=case isnull(TAccount.JQtyMarkID,0) when 0 then 0.0 else TStockIOGrid.JGridQty end," + _
               "  JSettlementID=0,JSheetNumber='',JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0,JAuxSupClientID=0,JDCID=-1" + _
               "  from TStockIOBill" + _
               "  left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID" + _
               "  left outer join TGoods on TGoods.JID=TStockIOGrid.JGoodsID" + _
               "  left outer join TDepartment on TDepartment.JID=TStockIOBill.JDeptID" + _
               "  left outer join " + _
               "     (select JDeptID,JItemID,JAccID=JAccID from TAccForBillTrans where JFunctionID=306001)" + _
               "  as TmpAccForBillTrans " + _
               "   on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID and TmpAccForBillTrans.JItemID=TGoods.JClassID" + _
               "  left outer join TAccount on TAccount.JID=isnull(TmpAccForBillTrans.JAccID,0)" + _
               "  left outer join VSaleCostPrice on VSaleCostPrice.JYear=year(TStockIOBill.JBillDate)" + _
               "  and VSaleCostPrice.JMonth=month(TStockIOBill.JBillDate) and VSaleCostPrice.JDeptID=TStockIOBill.JDeptID " + _
               "   and VSaleCostPrice.JGoodsID=TStockIOGrid.JGoodsID" + _
               "  where year(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41009)" + _
               "  and month(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41010)" + _
               "  and TStockIOBill.JBillType=1208 and TStockIOBill.JAccBillID=0 and TStockIOBill.JUseID>=0"
        ' Example: qty 6 at cost 1.125 gives 6.75 on both the debit and the credit row. With no
        ' VSaleCostPrice row for that year, month, department and goods, both amounts become 0,
        ' but the rows still appear.
        PRunTransCmd(sSql)

        '20080717
        '创建外借归还单头视图VAccBillForLoanClear，以便移位后处理
        If PSelectDSWithTrans("sysobjects", " where name = 'VAccBillForLoanClear'").Tables(0).Rows.Count > 0 Then
            sSql = " Drop View VAccBillForLoanClear"
            PRunTransCmd(sSql)
        End If
        ' Header for TStockIOBill type 1209, with the department mapped through TDepartment.
        sSql = "create view VAccBillForLoanClear" + _
               " as select TStockIOBill.JID,JBillType=0,TStockIOBill.JBillDate,JDeptID=TDepartment.JIndieDeptID," + _
               " JBillCode=0,JClipPages=0,JMakerID=0,JChkrID=0,JInputrID=0,JCashierID=0,JUseID=0,JAutoBillID=1" + _
               " from TStockIOBill left outer join TDepartment on TDepartment.JID=TStockIOBill.JDeptID" + _
               " where year(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41009)" + _
               " and month(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41010)" + _
               " and TStockIOBill.JBillType=1209 and TStockIOBill.JAccBillID=0 and TStockIOBill.JUseID>=0"
        PRunTransCmd(sSql)

        '20080717
        '创建外借归还单体视图VAccGridForLoanClear，以便移位后处理
        If PSelectDSWithTrans("sysobjects", " where name = 'VAccGridForLoanClear'").Tables(0).Rows.Count > 0 Then
            sSql = " Drop View VAccGridForLoanClear"
            PRunTransCmd(sSql)
        End If
        ' Debit: one row per bill for JBillAmt, to the department account under function 113101.
        ' Credit: one row per grid line for the stored JGridAmt, to the JAccID4 column of the
        ' goods-class mapping. Each side copies JSupClientID only when its own account carries
        ' auxiliary 3. TAccount is joined on neither side, so both quantities are 0.
        sSql = "create view VAccGridForLoanClear" + _
               " as select JID=0,JMemo='',JBillID=TStockIOBill.JID,JAccID=isnull(TmpAccForBillTrans.JAccID,0)," + _
               "  JDebitAmt=TStockIOBill.JBillAmt,JDebitQty=0.0,JCreditAmt=0.0,JCreditQty=0.0," + _
               "  JSettlementID=0,JSheetNumber='',JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0," + _
               "  JAuxSupClientID=case isnull((select top 1 JID from TAccountAuxiliaty " + _
               "   where JAccountID=isnull(TmpAccForBillTrans.JAccID,0) and JAuxiliatyID=3),0) " + _
               "   when 0 then 0 else TStockIOBill.JSupClientID end,JDCID=1" + _
               "  from TStockIOBill" + _
               "  left outer join TDepartment on TDepartment.JID=TStockIOBill.JDeptID" + _
               "  left outer join " + _
               "    (select JDeptID,JAccID from TAccForBillTrans where JFunctionID=113101)" + _
               "  as TmpAccForBillTrans on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID" + _
               "   where year(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41009)" + _
               "  and month(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41010)" + _
               "  and TStockIOBill.JBillType=1209 and TStockIOBill.JAccBillID=0 and TStockIOBill.JUseID>=0" + _
               "  union all" + _
               "  select TStockIOGrid.JID,JMemo='',TStockIOGrid.JBillID,JAccID=isnull(TmpAccForBillTrans.JAccID,0)," + _
               "  JDebitAmt=0.0,JDebitQty=0,JCreditAmt=TStockIOGrid.JGridAmt,JCreditQty=0.0," + _
               "  JSettlementID=0,JSheetNumber='',JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0," + _
               "  JAuxSupClientID=case isnull((select top 1 JID from TAccountAuxiliaty " + _
               "   where JAccountID=isnull(TmpAccForBillTrans.JAccID,0) and JAuxiliatyID=3),0) " + _
               "   when 0 then 0 else TStockIOBill.JSupClientID end,JDCID=-1" + _
               "  from TStockIOBill" + _
               "  left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID" + _
               "  left outer join TGoods on TGoods.JID=TStockIOGrid.JGoodsID" + _
               "  left outer join TDepartment on TDepartment.JID=TStockIOBill.JDeptID" + _
               "  left outer join " + _
               "     (select JDeptID,JItemID,JAccID=JAccID4 from TAccForBillTrans where JFunctionID=306001)" + _
               "  as TmpAccForBillTrans " + _
               "   on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID and TmpAccForBillTrans.JItemID=TGoods.JClassID" + _
               "  where year(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41009)" + _
               "  and month(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41010)" + _
               "  and TStockIOBill.JBillType=1209 and TStockIOBill.JAccBillID=0 and TStockIOBill.JUseID>=0"
        ' Example: lines of 25 and 75 under a bill of 100 give one debit of 100 and credits of 25
        ' and 75. Unlike the 1208 grid, amounts here come from stored values, not from period cost
        ' prices.
        PRunTransCmd(sSql)

        '20080717
        '创建拆卸单头视图VAccBillForDismantle，以便移位后处理
        If PSelectDSWithTrans("sysobjects", " where name = 'VAccBillForDismantle'").Tables(0).Rows.Count > 0 Then
            sSql = " Drop View VAccBillForDismantle"
            PRunTransCmd(sSql)
        End If
        ' Header from TConstructionBill restricted to type 1210, with the same fixed columns as
        ' the other headers.
        sSql = "create view VAccBillForDismantle" + _
               " as select TConstructionBill.JID,JBillType=0,TConstructionBill.JBillDate,JDeptID=TDepartment.JIndieDeptID," + _
               " JBillCode=0,JClipPages=0,JMakerID=0,JChkrID=0,JInputrID=0,JCashierID=0,JUseID=0,JAutoBillID=1" + _
               " from TConstructionBill left outer join TDepartment on TDepartment.JID=TConstructionBill.JDeptID" + _
               " where year(TConstructionBill.JBillDate)=(select JPara from TFinancePara where JID=41009)" + _
               " and month(TConstructionBill.JBillDate)=(select JPara from TFinancePara where JID=41010)" + _
               " and TConstructionBill.JBillType=1210 and TConstructionBill.JAccBillID=0 and TConstructionBill.JUseID>=0"
        PRunTransCmd(sSql)

        '20080717
        '创建拆卸单体视图VAccGridForDismantle，以便移位后处理
        If PSelectDSWithTrans("sysobjects", " where name = 'VAccGridForDismantle'").Tables(0).Rows.Count > 0 Then
            sSql = " Drop View VAccGridForDismantle"
            PRunTransCmd(sSql)
        End If
        ' Three parts. First, debits per component line for JGridAmt to its goods-class account,
        ' with quantity when tracked. Second, a per-bill debit under function 121001 for the gap
        ' between the product cost, round(JStrucQty*JCostPrice,2), and the correlated sum of the
        ' bill's JGridAmt values, kept only when nonzero. Third, a per-bill credit of that product
        ' cost to the product's class account, with JStrucQty as quantity when tracked. The cost
        ' price here is looked up for the bill's own JGoodsID, not for the components.
        sSql = "create view VAccGridForDismantle" + _
               " as select TConstructionGrid.JID,JMemo='',TConstructionGrid.JBillID,JAccID=isnull(TmpAccForBillTrans.JAccID,0)," + _
               "  JDebitAmt=TConstructionGrid.JGridAmt," + _
               "  JDebitQty=case isnull(TAccount.JQtyMarkID,0) when 0 then 0.0 else TConstructionGrid.JGridQty end," + _
               "  JCreditAmt=0.0,JCreditQty=0.0,JSettlementID=0,JSheetNumber='',JSettlementDate=null," + _
               "  JAuxDeptID=0,JAuxPersonID=0,JAuxSupClientID=0,JDCID=1" + _
               "  from TConstructionBill" + _
               "  left outer join TConstructionGrid on TConstructionGrid.JBillID=TConstructionBill.JID" + _
               "  left outer join TGoods on TGoods.JID=TConstructionGrid.JGoodsID" + _
               "  left outer join TDepartment on TDepartment.JID=TConstructionBill.JDeptID" + _
               "  left outer join " + _
               "     (select JDeptID,JItemID,JAccID=JAccID from TAccForBillTrans where JFunctionID=306001)" + _
               "  as TmpAccForBillTrans " + _
               "   on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID and TmpAccForBillTrans.JItemID=TGoods.JClassID" + _
               "  left outer join TAccount on TAccount.JID=isnull(TmpAccForBillTrans.JAccID,0)" + _
               "  where year(TConstructionBill.JBillDate)=(select JPara from TFinancePara where JID=41009)" + _
               "  and month(TConstructionBill.JBillDate)=(select JPara from TFinancePara where JID=41010)" + _
               "  and TConstructionBill.JBillType=1210 and TConstructionBill.JAccBillID=0 and TConstructionBill.JUseID>=0" + _
               "  union all" + _
               "  select JID=0,JMemo='',JBillID=TConstructionBill.JID,JAccID=isnull(TmpAccForBillTrans.JAccID,0)," + _
               "  JDebitAmt=round(TConstructionBill.JStrucQty*isnull(VSaleCostPrice.JCostPrice,0.0),2)" + _
               "  -(select sum(JGridAmt) from TConstructionGrid where JBillID=TConstructionBill.JID)," + _
               "  JDebitQty=0.0,JCreditAmt=0.0,JCreditQty=0.0,JSettlementID=0,JSheetNumber=''," + _
               "  JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0,JAuxSupClientID=0,JDCID=1" + _
               "  from TConstructionBill" + _
               "  left outer join TDepartment on TDepartment.JID=TConstructionBill.JDeptID" + _
               "  left outer join " + _
               "     (select JDeptID,JAccID from TAccForBillTrans where JFunctionID=121001)" + _
               "  as TmpAccForBillTrans " + _
               "   on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID" + _
               "  left outer join TAccount on TAccount.JID=isnull(TmpAccForBillTrans.JAccID,0)" + _
               "  left outer join VSaleCostPrice on VSaleCostPrice.JYear=year(TConstructionBill.JBillDate)" + _
               "  and VSaleCostPrice.JMonth=month(TConstructionBill.JBillDate) and VSaleCostPrice.JDeptID=TConstructionBill.JDeptID " + _
               "   and VSaleCostPrice.JGoodsID=TConstructionBill.JGoodsID" + _
               "  where year(TConstructionBill.JBillDate)=(select JPara from TFinancePara where JID=41009)" + _
               "  and month(TConstructionBill.JBillDate)=(select JPara from TFinancePara where JID=41010)" + _
               "  and TConstructionBill.JBillType=1210 and TConstructionBill.JAccBillID=0 and TConstructionBill.JUseID>=0" + _
               "  and round(TConstructionBill.JStrucQty*isnull(VSaleCostPrice.JCostPrice,0.0),2)" + _
               "  -(select sum(JGridAmt) from TConstructionGrid where JBillID=TConstructionBill.JID)<>0" + _
               "  union all" + _
               "  select JID=0,JMemo='',JBillID=TConstructionBill.JID,JAccID=isnull(TmpAccForBillTrans.JAccID,0)," + _
               "  JDebitAmt=0.0,JDebitQty=0.0," + _
               "  JCreditAmt=round(TConstructionBill.JStrucQty*isnull(VSaleCostPrice.JCostPrice,0.0),2)," + _
               "  JCreditQty=case isnull(TAccount.JQtyMarkID,0) when 0 then 0.0 else TConstructionBill.JStrucQty end," + _
               "  JSettlementID=0,JSheetNumber='',JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0,JAuxSupClientID=0,JDCID=-1" + _
               "  from TConstructionBill" + _
               "  left outer join TGoods on TGoods.JID=TConstructionBill.JGoodsID" + _
               "  left outer join TDepartment on TDepartment.JID=TConstructionBill.JDeptID" + _
               "  left outer join " + _
               "     (select JDeptID,JItemID,JAccID from TAccForBillTrans where JFunctionID=306001)" + _
               "  as TmpAccForBillTrans " + _
               "   on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID and TmpAccForBillTrans.JItemID=TGoods.JClassID" + _
               "  left outer join TAccount on TAccount.JID=isnull(TmpAccForBillTrans.JAccID,0)" + _
               "  left outer join VSaleCostPrice on VSaleCostPrice.JYear=year(TConstructionBill.JBillDate)" + _
               "  and VSaleCostPrice.JMonth=month(TConstructionBill.JBillDate) and VSaleCostPrice.JDeptID=TConstructionBill.JDeptID " + _
               "   and VSaleCostPrice.JGoodsID=TConstructionBill.JGoodsID" + _
               "  where year(TConstructionBill.JBillDate)=(select JPara from TFinancePara where JID=41009)" + _
               "  and month(TConstructionBill.JBillDate)=(select JPara from TFinancePara where JID=41010)" + _
               "  and TConstructionBill.JBillType=1210 and TConstructionBill.JAccBillID=0 and TConstructionBill.JUseID>=0"
        ' Example: JStrucQty 5 at cost 20 gives 100.00. Components of 60 and 38 sum to 98, so a
        ' gap debit of 2 is added, and the debits 60 + 38 + 2 match the credit of 100. When a bill
        ' has no TConstructionGrid rows, the correlated sum is NULL, the <>0 test is not true, and
        ' no gap row appears.
        PRunTransCmd(sSql)

        '20080717
        '创建成本调整单头视图VAccBillForAdjCost，以便移位后处理
        If PSelectDSWithTrans("sysobjects", " where name = 'VAccBillForAdjCost'").Tables(0).Rows.Count > 0 Then
            sSql = " Drop View VAccBillForAdjCost"
            PRunTransCmd(sSql)
        End If
        ' Header for TStockIOBill type 1401, with the department mapped through TDepartment.
        sSql = "create view VAccBillForAdjCost" + _
               " as select TStockIOBill.JID,JBillType=0,TStockIOBill.JBillDate,JDeptID=TDepartment.JIndieDeptID," + _
               " JBillCode=0,JClipPages=0,JMakerID=0,JChkrID=0,JInputrID=0,JCashierID=0,JUseID=0,JAutoBillID=1" + _
               " from TStockIOBill left outer join TDepartment on TDepartment.JID=TStockIOBill.JDeptID" + _
               " where year(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41009)" + _
               " and month(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41010)" + _
               " and TStockIOBill.JBillType=1401 and TStockIOBill.JAccBillID=0 and TStockIOBill.JUseID>=0"
        PRunTransCmd(sSql)

        '20080717
        '创建成本调整单体视图VAccGridForAdjCost，以便移位后处理
        If PSelectDSWithTrans("sysobjects", " where name = 'VAccGridForAdjCost'").Tables(0).Rows.Count > 0 Then
            sSql = " Drop View VAccGridForAdjCost"
            PRunTransCmd(sSql)
        End If
        ' Debit: one row per grid line for JGridAmt, to the goods-class account under 306001.
        ' TAccount is not joined, so the quantity is always 0.0. Credit: one row per bill for
        ' JBillAmt, to the department account under function 140102. Neither side carries an
        ' auxiliary ID.
        sSql = "create view VAccGridForAdjCost" + _
               " as select TStockIOGrid.JID,JMemo='',TStockIOGrid.JBillID,JAccID=isnull(TmpAccForBillTrans.JAccID,0)," + _
               "  JDebitAmt=TStockIOGrid.JGridAmt,JDebitQty=0.0,JCreditAmt=0.0,JCreditQty=0.0,JSettlementID=0," + _
               "  JSheetNumber='',JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0,JAuxSupClientID=0,JDCID=1" + _
               "  from TStockIOBill" + _
               "  left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID" + _
               "  left outer join TGoods on TGoods.JID=TStockIOGrid.JGoodsID" + _
               "  left outer join TDepartment on TDepartment.JID=TStockIOBill.JDeptID" + _
               "  left outer join " + _
               "     (select JDeptID,JItemID,JAccID from TAccForBillTrans where JFunctionID=306001)" + _
               "  as TmpAccForBillTrans " + _
               "   on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID and TmpAccForBillTrans.JItemID=TGoods.JClassID" + _
               "  where year(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41009)" + _
               "  and month(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41010)" + _
               "  and TStockIOBill.JBillType=1401 and TStockIOBill.JAccBillID=0 and TStockIOBill.JUseID>=0" + _
               "  union all" + _
               "  select JID=0,JMemo='',JBillID=TStockIOBill.JID,JAccID=isnull(TmpAccForBillTrans.JAccID,0)," + _
               "  JDebitAmt=0.0,JDebitQty=0.0,JCreditAmt=TStockIOBill.JBillAmt,JCreditQty=0.0," + _
               "  JSettlementID=0,JSheetNumber='',JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0," + _
               "  JAuxSupClientID=0,JDCID=-1" + _
               "  from TStockIOBill" + _
               "  left outer join TDepartment on TDepartment.JID=TStockIOBill.JDeptID" + _
               "  left outer join " + _
               "     (select JDeptID,JAccID from TAccForBillTrans where JFunctionID=140102)" + _
               "  as TmpAccForBillTrans " + _
               "   on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID" + _
               "  where year(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41009)" + _
               "  and month(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41010)" + _
               "  and TStockIOBill.JBillType=1401 and TStockIOBill.JAccBillID=0 and TStockIOBill.JUseID>=0"
        ' Example: lines of 12 and -5 on a bill with JBillAmt 7 give debits of 12 and -5 and a
        ' credit of 7. Negative amounts pass through unchanged, because no part of this view
        ' filters on sign.
        PRunTransCmd(sSql)

        '20080717
        '创建销售调整单头视图VAccBillForAdjSale，以便移位后处理
        If PSelectDSWithTrans("sysobjects", " where name = 'VAccBillForAdjSale'").Tables(0).Rows.Count > 0 Then
            sSql = " Drop View VAccBillForAdjSale"
            PRunTransCmd(sSql)
        End If
        ' Header from TAdjBill restricted to type 1402, with the department mapped through
        ' TDepartment.
        sSql = "create view VAccBillForAdjSale" + _
               " as select TAdjBill.JID,JBillType=0,TAdjBill.JBillDate,JDeptID=TDepartment.JIndieDeptID," + _
               " JBillCode=0,JClipPages=0,JMakerID=0,JChkrID=0,JInputrID=0,JCashierID=0,JUseID=0,JAutoBillID=1" + _
               " from TAdjBill left outer join TDepartment on TDepartment.JID=TAdjBill.JDeptID" + _
               " where year(TAdjBill.JBillDate)=(select JPara from TFinancePara where JID=41009)" + _
               " and month(TAdjBill.JBillDate)=(select JPara from TFinancePara where JID=41010)" + _
               " and TAdjBill.JBillType=1402 and TAdjBill.JAccBillID=0 and TAdjBill.JUseID>=0"
        PRunTransCmd(sSql)

        '20080717
        '创建销售调整单体视图VAccGridForAdjSale，以便移位后处理
        If PSelectDSWithTrans("sysobjects", " where name = 'VAccGridForAdjSale'").Tables(0).Rows.Count > 0 Then
            sSql = " Drop View VAccGridForAdjSale"
            PRunTransCmd(sSql)
        End If
        ' Debit: one row per bill for JBillAmt, to the department account under 113101, carrying
        ' JSupClientID when that account has auxiliary 3. Credit: one row per TAdjGrid line for
        ' JGridAmt, to the JAccID4 column of the goods-class mapping, with JAuxSupClientID fixed
        ' at 0. No quantities are carried on either side.
        sSql = "create view VAccGridForAdjSale" + _
               " as select JID=0,JMemo='',JBillID=TAdjBill.JID,JAccID=isnull(TmpAccForBillTrans.JAccID,0)," + _
               "  JDebitAmt=TAdjBill.JBillAmt,JDebitQty=0.0,JCreditAmt=0.0,JCreditQty=0.0," + _
               "  JSettlementID=0,JSheetNumber='',JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0," + _
               "  JAuxSupClientID=case isnull((select top 1 JID from TAccountAuxiliaty " + _
               "   where JAccountID=isnull(TmpAccForBillTrans.JAccID,0) and JAuxiliatyID=3),0) " + _
               "   when 0 then 0 else TAdjBill.JSupClientID end,JDCID=1" + _
               "  from TAdjBill" + _
               "  left outer join TDepartment on TDepartment.JID=TAdjBill.JDeptID" + _
               "  left outer join " + _
               "    (select JDeptID,JAccID from TAccForBillTrans where JFunctionID=113101)" + _
               "  as TmpAccForBillTrans " + _
               "   on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID" + _
               "  where year(TAdjBill.JBillDate)=(select JPara from TFinancePara where JID=41009)" + _
               "  and month(TAdjBill.JBillDate)=(select JPara from TFinancePara where JID=41010)" + _
               "  and TAdjBill.JBillType=1402 and TAdjBill.JAccBillID=0 and TAdjBill.JUseID>=0" + _
               "  union all" + _
               "  select TAdjGrid.JID,JMemo='',TAdjGrid.JBillID,JAccID=isnull(TmpAccForBillTrans.JAccID,0)," + _
               "  JDebitAmt=0.0,JDebitQty=0.0,JCreditAmt=TAdjGrid.JGridAmt,JCreditQty=0.0,JSettlementID=0," + _
               "  JSheetNumber='',JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0,JAuxSupClientID=0,JDCID=-1" + _
               "  from TAdjBill" + _
               "  left outer join TAdjGrid on TAdjGrid.JBillID=TAdjBill.JID" + _
               "  left outer join TGoods on TGoods.JID=TAdjGrid.JGoodsID" + _
               "  left outer join TDepartment on TDepartment.JID=TAdjBill.JDeptID" + _
               "  left outer join " + _
               "     (select JDeptID,JItemID,JAccID=JAccID4 from TAccForBillTrans where JFunctionID=306001)" + _
               "  as TmpAccForBillTrans " + _
               "   on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID and TmpAccForBillTrans.JItemID=TGoods.JClassID" + _
               "  where year(TAdjBill.JBillDate)=(select JPara from TFinancePara where JID=41009)" + _
               "  and month(TAdjBill.JBillDate)=(select JPara from TFinancePara where JID=41010)" + _
               "  and TAdjBill.JBillType=1402 and TAdjBill.JAccBillID=0 and TAdjBill.JUseID>=0"
        ' Example: an adjustment bill of 90 with lines of 50 and 40 gives one debit of 90 and
        ' credits of 50 and 40. If the 113101 account has no auxiliary-3 entry, the debit's
        ' JAuxSupClientID is 0 as well.
        PRunTransCmd(sSql)

        '20080717
        '创建采购调整单头视图VAccBillForAdjPurch，以便移位后处理
        If PSelectDSWithTrans("sysobjects", " where name = 'VAccBillForAdjPurch'").Tables(0).Rows.Count > 0 Then
            sSql = " Drop View VAccBillForAdjPurch"
            PRunTransCmd(sSql)
        End If
        ' Header for TAdjBill type 1404. It takes JIndieDeptID from VDeptRelation, while its grid
        ' view maps departments through TDepartment.
        sSql = "create view VAccBillForAdjPurch" + _
               " as select TAdjBill.JID,JBillType=0,TAdjBill.JBillDate,JDeptID=VDeptRelation.JIndieDeptID," + _
               " JBillCode=0,JClipPages=0,JMakerID=0,JChkrID=0,JInputrID=0,JCashierID=0,JUseID=0,JAutoBillID=1" + _
               " from TAdjBill left outer join VDeptRelation on VDeptRelation.JDeptID=TAdjBill.JDeptID" + _
               " where year(TAdjBill.JBillDate)=(select JPara from TFinancePara where JID=41009)" + _
               " and month(TAdjBill.JBillDate)=(select JPara from TFinancePara where JID=41010)" + _
               " and TAdjBill.JBillType=1404 and TAdjBill.JAccBillID=0 and TAdjBill.JUseID>=0"
        PRunTransCmd(sSql)

        '20080717
        '创建采购调整单体视图VAccGridForAdjPurch，以便移位后处理
        If PSelectDSWithTrans("sysobjects", " where name = 'VAccGridForAdjPurch'").Tables(0).Rows.Count > 0 Then
            sSql = " Drop View VAccGridForAdjPurch"
            PRunTransCmd(sSql)
        End If
        ' Three parts, with the first two chosen by JInventType. When JInventType is 1, the debit
        ' is one row per grid line for JGridAmt to the goods-class account. When JInventType is 0,
        ' the debit is one row per bill for JBillAmt to the department account under 140402. The
        ' credit of JBillAmt under 212101 applies to every type-1404 bill regardless of
        ' JInventType, and carries JSupClientID when its account has auxiliary 4.
        sSql = "create view VAccGridForAdjPurch" + _
               " as select TAdjGrid.JID,JMemo='',TAdjGrid.JBillID,JAccID=isnull(TmpAccForBillTrans.JAccID,0)," + _
               "  JDebitAmt=TAdjGrid.JGridAmt,JDebitQty=0.0,JCreditAmt=0.0,JCreditQty=0.0,JSettlementID=0," + _
               "  JSheetNumber='',JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0,JAuxSupClientID=0,JDCID=1" + _
               "  from TAdjBill" + _
               "  left outer join TAdjGrid on TAdjGrid.JBillID=TAdjBill.JID" + _
               "  left outer join TGoods on TGoods.JID=TAdjGrid.JGoodsID" + _
               "  left outer join TDepartment on TDepartment.JID=TAdjBill.JDeptID" + _
               "  left outer join " + _
               "     (select JDeptID,JItemID,JAccID from TAccForBillTrans where JFunctionID=306001)" + _
               "  as TmpAccForBillTrans " + _
               "   on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID and TmpAccForBillTrans.JItemID=TGoods.JClassID" + _
               "  left outer join TAccount on TAccount.JID=isnull(TmpAccForBillTrans.JAccID,0)" + _
               "  where year(TAdjBill.JBillDate)=(select JPara from TFinancePara where JID=41009)" + _
               "  and month(TAdjBill.JBillDate)=(select JPara from TFinancePara where JID=41010)" + _
               "  and TAdjBill.JBillType=1404 and TAdjBill.JInventType=1 and TAdjBill.JAccBillID=0 and TAdjBill.JUseID>=0" + _
               "  union all" + _
               "  select JID=0,JMemo='',JBillID=TAdjBill.JID,JAccID=isnull(TmpAccForBillTrans.JAccID,0)," + _
               "  JDebitAmt=TAdjBill.JBillAmt,JDebitQty=0.0,JCreditAmt=0.0,JCreditQty=0.0," + _
               "  JSettlementID=0,JSheetNumber='',JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0,JAuxSupClientID=0,JDCID=1" + _
               "  from TAdjBill" + _
               "  left outer join TDepartment on TDepartment.JID=TAdjBill.JDeptID" + _
               "  left outer join " + _
               "    (select JDeptID,JAccID from TAccForBillTrans where JFunctionID=140402)" + _
               "  as TmpAccForBillTrans on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID " + _
               "   where year(TAdjBill.JBillDate)=(select JPara from TFinancePara where JID=41009)" + _
               "  and month(TAdjBill.JBillDate)=(select JPara from TFinancePara where JID=41010)" + _
               "  and TAdjBill.JBillType=1404 and TAdjBill.JInventType=0 and TAdjBill.JAccBillID=0 and TAdjBill.JUseID>=0" + _
               "  union all" + _
               "  select JID=0,JMemo='',JBillID=TAdjBill.JID,JAccID=isnull(TmpAccForBillTrans.JAccID,0)," + _
               "  JDebitAmt=0.0,JDebitQty=0.0,JCreditAmt=TAdjBill.JBillAmt,JCreditQty=0.0," + _
               "  JSettlementID=0,JSheetNumber='',JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0," + _
               "  JAuxSupClientID=case isnull((select top 1 JID from TAccountAuxiliaty " + _
               "   where JAccountID=isnull(TmpAccForBillTrans.JAccID,0) and JAuxiliatyID=4),0) " + _
               "   when 0 then 0 else TAdjBill.JSupClientID end,JDCID=-1" + _
               "  from TAdjBill" + _
               "  left outer join TDepartment on TDepartment.JID=TAdjBill.JDeptID" + _
               "  left outer join " + _
               "    (select JDeptID,JAccID from TAccForBillTrans where JFunctionID=212101)" + _
               "  as TmpAccForBillTrans on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID " + _
               "   where year(TAdjBill.JBillDate)=(select JPara from TFinancePara where JID=41009)" + _
               "  and month(TAdjBill.JBillDate)=(select JPara from TFinancePara where JID=41010)" + _
               "  and TAdjBill.JBillType=1404 and TAdjBill.JAccBillID=0 and TAdjBill.JUseID>=0"
        ' Example: with JInventType 1, lines of 40 and 60 and a bill of 100 give debits of 40 and
        ' 60 and a credit of 100. With JInventType 0, the same bill gives a single debit of 100
        ' and a credit of 100. Any other JInventType value yields only the credit row. The
        ' per-line part joins TAccount but never reads it.
        PRunTransCmd(sSql)

        '20080717
        '创建来料成本调整单头视图VAccBillForAdjCons，以便移位后处理
        If PSelectDSWithTrans("sysobjects", " where name = 'VAccBillForAdjCons'").Tables(0).Rows.Count > 0 Then
            sSql = " Drop View VAccBillForAdjCons"
            PRunTransCmd(sSql)
        End If
        ' Header for TAdjBill type 1405, with the department mapped through TDepartment.
        sSql = "create view VAccBillForAdjCons" + _
               " as select TAdjBill.JID,JBillType=0,TAdjBill.JBillDate,JDeptID=TDepartment.JIndieDeptID," + _
               " JBillCode=0,JClipPages=0,JMakerID=0,JChkrID=0,JInputrID=0,JCashierID=0,JUseID=0,JAutoBillID=1" + _
               " from TAdjBill left outer join TDepartment on TDepartment.JID=TAdjBill.JDeptID" + _
               " where year(TAdjBill.JBillDate)=(select JPara from TFinancePara where JID=41009)" + _
               " and month(TAdjBill.JBillDate)=(select JPara from TFinancePara where JID=41010)" + _
               " and TAdjBill.JBillType=1405 and TAdjBill.JAccBillID=0 and TAdjBill.JUseID>=0"
        PRunTransCmd(sSql)

        '20080717
        '创建来料成本调整单体视图VAccGridForAdjCons，以便移位后处理
        If PSelectDSWithTrans("sysobjects", " where name = 'VAccGridForAdjCons'").Tables(0).Rows.Count > 0 Then
            sSql = " Drop View VAccGridForAdjCons"
            PRunTransCmd(sSql)
        End If
        ' Both sides are per TAdjGrid line for the same JGridAmt. The debit goes to the JAccID2
        ' column and the credit to the JAccID6 column of the goods-class mapping under 306001.
        ' This mirrors the 1108 stock grid, but reads adjustment lines. Each side copies the
        ' bill's JSupClientID only when its own account has auxiliary 4, and neither side carries
        ' a quantity.
        sSql = "create view VAccGridForAdjCons" + _
               " as select TAdjGrid.JID,JMemo='',TAdjGrid.JBillID,JAccID=isnull(TmpAccForBillTrans.JAccID,0)," + _
               "  JDebitAmt=TAdjGrid.JGridAmt,JDebitQty=0.0,JCreditAmt=0.0,JCreditQty=0.0,JSettlementID=0," + _
               "  JSheetNumber='',JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0," + _
               "  JAuxSupClientID=case isnull((select top 1 JID from TAccountAuxiliaty " + _
               "   where JAccountID=isnull(TmpAccForBillTrans.JAccID,0) and JAuxiliatyID=4),0) " + _
               "   when 0 then 0 else TAdjBill.JSupClientID end,JDCID=1" + _
               "  from TAdjBill" + _
               "  left outer join TAdjGrid on TAdjGrid.JBillID=TAdjBill.JID" + _
               "  left outer join TGoods on TGoods.JID=TAdjGrid.JGoodsID" + _
               "  left outer join TDepartment on TDepartment.JID=TAdjBill.JDeptID" + _
               "  left outer join " + _
               "     (select JDeptID,JItemID,JAccID=JAccID2 from TAccForBillTrans where JFunctionID=306001)" + _
               "  as TmpAccForBillTrans " + _
               "   on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID and TmpAccForBillTrans.JItemID=TGoods.JClassID" + _
               "  left outer join TAccount on TAccount.JID=isnull(TmpAccForBillTrans.JAccID,0)" + _
               "  where year(TAdjBill.JBillDate)=(select JPara from TFinancePara where JID=41009)" + _
               "  and month(TAdjBill.JBillDate)=(select JPara from TFinancePara where JID=41010)" + _
               "  and TAdjBill.JBillType=1405 and TAdjBill.JAccBillID=0 and TAdjBill.JUseID>=0" + _
               "  union all" + _
               "  select TAdjGrid.JID,JMemo='',TAdjGrid.JBillID,JAccID=isnull(TmpAccForBillTrans.JAccID,0)," + _
               "  JDebitAmt=0.0,JDebitQty=0.0,JCreditAmt=TAdjGrid.JGridAmt,JCreditQty=0.0," + _
               "  JSettlementID=0,JSheetNumber='',JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0," + _
               "  JAuxSupClientID=case isnull((select top 1 JID from TAccountAuxiliaty " + _
               "   where JAccountID=isnull(TmpAccForBillTrans.JAccID,0) and JAuxiliatyID=4),0) " + _
               "   when 0 then 0 else TAdjBill.JSupClientID end,JDCID=-1" + _
               "  from TAdjBill" + _
               "  left outer join TAdjGrid on TAdjGrid.JBillID=TAdjBill.JID" + _
               "  left outer join TGoods on TGoods.JID=TAdjGrid.JGoodsID" + _
               "  left outer join TDepartment on TDepartment.JID=TAdjBill.JDeptID" + _
               "  left outer join " + _
               "     (select JDeptID,JItemID,JAccID=JAccID6 from TAccForBillTrans where JFunctionID=306001)" + _
               "  as TmpAccForBillTrans " + _
               "   on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID and TmpAccForBillTrans.JItemID=TGoods.JClassID" + _
               "  where year(TAdjBill.JBillDate)=(select JPara from TFinancePara where JID=41009)" + _
               "  and month(TAdjBill.JBillDate)=(select JPara from TFinancePara where JID=41010)" + _
               "  and TAdjBill.JBillType=1405 and TAdjBill.JAccBillID=0 and TAdjBill.JUseID>=0"
        ' Example: a line of 15 moves 15 from the JAccID6 account to the JAccID2 account. If the
        ' goods class has no mapping, both rows get JAccID 0.
        PRunTransCmd(sSql)

        '20080717
        '创建欠料调整单头视图VAccBillForAdjLoan，以便移位后处理
        If PSelectDSWithTrans("sysobjects", " where name = 'VAccBillForAdjLoan'").Tables(0).Rows.Count > 0 Then
            sSql = " Drop View VAccBillForAdjLoan"
            PRunTransCmd(sSql)
        End If
        ' Header for TAdjBill type 1406, with the department mapped through TDepartment.
        sSql = "create view VAccBillForAdjLoan" + _
               " as select TAdjBill.JID,JBillType=0,TAdjBill.JBillDate,JDeptID=TDepartment.JIndieDeptID," + _
               " JBillCode=0,JClipPages=0,JMakerID=0,JChkrID=0,JInputrID=0,JCashierID=0,JUseID=0,JAutoBillID=1" + _
               " from TAdjBill left outer join TDepartment on TDepartment.JID=TAdjBill.JDeptID" + _
               " where year(TAdjBill.JBillDate)=(select JPara from TFinancePara where JID=41009)" + _
               " and month(TAdjBill.JBillDate)=(select JPara from TFinancePara where JID=41010)" + _
               " and TAdjBill.JBillType=1406 and TAdjBill.JAccBillID=0 and TAdjBill.JUseID>=0"
        PRunTransCmd(sSql)

        '20080717
        '创建欠料调整单体视图VAccGridForAdjLoan，以便移位后处理
        If PSelectDSWithTrans("sysobjects", " where name = 'VAccGridForAdjLoan'").Tables(0).Rows.Count > 0 Then
            sSql = " Drop View VAccGridForAdjLoan"
            PRunTransCmd(sSql)
        End If
        ' Debit: one row per grid line for JGridAmt, to the JAccID3 column of the goods-class
        ' mapping, carrying JSupClientID when that account has auxiliary 3. Credit: one row per
        ' bill for JBillAmt, to the department account under 140602, with JAuxSupClientID fixed at
        ' 0. TAccount is joined on the debit side but not read, so both quantities are 0.0.
        sSql = "create view VAccGridForAdjLoan" + _
               " as select TAdjGrid.JID,JMemo='',TAdjGrid.JBillID,JAccID=isnull(TmpAccForBillTrans.JAccID,0)," + _
               "  JDebitAmt=TAdjGrid.JGridAmt,JDebitQty=0.0," + _
               "  JCreditAmt=0.0,JCreditQty=0.0,JSettlementID=0,JSheetNumber='',JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0," + _
               "  JAuxSupClientID=case isnull((select top 1 JID from TAccountAuxiliaty " + _
               "   where JAccountID=isnull(TmpAccForBillTrans.JAccID,0) and JAuxiliatyID=3),0) " + _
               "   when 0 then 0 else TAdjBill.JSupClientID end,JDCID=1" + _
               "  from TAdjBill" + _
               "  left outer join TAdjGrid on TAdjGrid.JBillID=TAdjBill.JID" + _
               "  left outer join TGoods on TGoods.JID=TAdjGrid.JGoodsID" + _
               "  left outer join TDepartment on TDepartment.JID=TAdjBill.JDeptID" + _
               "  left outer join " + _
               "     (select JDeptID,JItemID,JAccID=JAccID3 from TAccForBillTrans where JFunctionID=306001)" + _
               "  as TmpAccForBillTrans " + _
               "   on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID and TmpAccForBillTrans.JItemID=TGoods.JClassID" + _
               "  left outer join TAccount on TAccount.JID=isnull(TmpAccForBillTrans.JAccID,0)" + _
               "  where year(TAdjBill.JBillDate)=(select JPara from TFinancePara where JID=41009)" + _
               "  and month(TAdjBill.JBillDate)=(select JPara from TFinancePara where JID=41010)" + _
               "  and TAdjBill.JBillType=1406 and TAdjBill.JAccBillID=0 and TAdjBill.JUseID>=0" + _
               "  union all" + _
               "  select JID=0,JMemo='',JBillID=TAdjBill.JID,JAccID=isnull(TmpAccForBillTrans.JAccID,0)," + _
               "  JDebitAmt=0.0,JDebitQty=0.0,JCreditAmt=TAdjBill.JBillAmt,JCreditQty=0.0," + _
               "  JSettlementID=0,JSheetNumber='',JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0," + _
               "  JAuxSupClientID=0,JDCID=-1" + _
               "  from TAdjBill" + _
               "  left outer join TDepartment on TDepartment.JID=TAdjBill.JDeptID" + _
               "  left outer join " + _
               "    (select JDeptID,JAccID from TAccForBillTrans where JFunctionID=140602)" + _
               "  as TmpAccForBillTrans on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID " + _
               "   where year(TAdjBill.JBillDate)=(select JPara from TFinancePara where JID=41009)" + _
               "  and month(TAdjBill.JBillDate)=(select JPara from TFinancePara where JID=41010)" + _
               "  and TAdjBill.JBillType=1406 and TAdjBill.JAccBillID=0 and TAdjBill.JUseID>=0"
        ' Example: lines of 8 and 2 under a bill of 10 give debits of 8 and 2 and a credit of 10.
        ' The bill-level credit appears even when the bill has no TAdjGrid rows.
        PRunTransCmd(sSql)

        '20080717
        '创建费用发票单头视图VAccBillForExpenses，以便移位后处理
        If PSelectDSWithTrans("sysobjects", " where name = 'VAccBillForExpenses'").Tables(0).Rows.Count > 0 Then
            sSql = " Drop View VAccBillForExpenses"
            PRunTransCmd(sSql)
        End If
        ' Header for TIncomeExpensesBill type 1503, with JIndieDeptID taken from VDeptRelation.
        sSql = "create view VAccBillForExpenses" + _
               " as select TIncomeExpensesBill.JID,JBillType=0,TIncomeExpensesBill.JBillDate,JDeptID=VDeptRelation.JIndieDeptID," + _
               " JBillCode=0,JClipPages=0,JMakerID=0,JChkrID=0,JInputrID=0,JCashierID=0,JUseID=0,JAutoBillID=1" + _
               " from TIncomeExpensesBill left outer join VDeptRelation on VDeptRelation.JDeptID=TIncomeExpensesBill.JDeptID" + _
               " where year(TIncomeExpensesBill.JBillDate)=(select JPara from TFinancePara where JID=41009)" + _
               " and month(TIncomeExpensesBill.JBillDate)=(select JPara from TFinancePara where JID=41010)" + _
               " and TIncomeExpensesBill.JBillType=1503 and TIncomeExpensesBill.JAccBillID=0 and TIncomeExpensesBill.JUseID>=0"
        PRunTransCmd(sSql)

        '20080717
        '创建费用发票单体视图VAccGridForExpenses，以便移位后处理
        If PSelectDSWithTrans("sysobjects", " where name = 'VAccGridForExpenses'").Tables(0).Rows.Count > 0 Then
            sSql = " Drop View VAccGridForExpenses"
            PRunTransCmd(sSql)
        End If
        ' Debit: one row per expense line for JGridAmt. The account comes from function 306102,
        ' matched on the department's JIndieDeptID and the line's JClassID rather than a goods
        ' class. Credit: one row per bill for JBillAmt, to the account mapped for the bill's
        ' JBankID under function 307101 or 307102. The credit copies the bill's JSettlementID and
        ' JSheetNumber only when the matched mapping is 307102; otherwise it writes 0 and ''.
        sSql = "create view VAccGridForExpenses" + _
               " as select TIncomeExpensesGrid.JID,JMemo='',TIncomeExpensesGrid.JBillID,JAccID=isnull(TmpAccForBillTrans.JAccID,0)," + _
               "  JDebitAmt=TIncomeExpensesGrid.JGridAmt,JDebitQty=0.0,JCreditAmt=0.0,JCreditQty=0.0," + _
               "  JSettlementID=0,JSheetNumber='',JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0,JAuxSupClientID=0,JDCID=1" + _
               "  from TIncomeExpensesBill" + _
               "  left outer join TIncomeExpensesGrid on TIncomeExpensesGrid.JBillID=TIncomeExpensesBill.JID" + _
               "  left outer join TDepartment on TDepartment.JID=TIncomeExpensesBill.JDeptID" + _
               "  left outer join " + _
               "    (select JDeptID,JItemID,JAccID from TAccForBillTrans where JFunctionID=306102)" + _
               "  as TmpAccForBillTrans on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID " + _
               "   and TmpAccForBillTrans.JItemID=TIncomeExpensesGrid.JClassID" + _
               "  where year(TIncomeExpensesBill.JBillDate)=(select JPara from TFinancePara where JID=41009)" + _
               "  and month(TIncomeExpensesBill.JBillDate)=(select JPara from TFinancePara where JID=41010)" + _
               "  and TIncomeExpensesBill.JBillType=1503 and TIncomeExpensesBill.JAccBillID=0 and TIncomeExpensesBill.JUseID>=0" + _
               "  union all" + _
               "  select JID=0,JMemo='',JBillID=TIncomeExpensesBill.JID,JAccID=isnull(TmpAccForBillTrans.JAccID,0)," + _
               "  JDebitAmt=0.0,JDebitQty=0.0,JCreditAmt=TIncomeExpensesBill.JBillAmt,JCreditQty=0.0," + _
               "  JSettlementID=case isnull(TmpAccForBillTrans.JFunctionID,0) when 307102 then TIncomeExpensesBill.JSettlementID else 0 end," + _
               "  JSheetNumber=case isnull(TmpAccForBillTrans.JFunctionID,0) when 307102 then TIncomeExpensesBill.JSheetNumber else '' end," + _
               "  JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0,JAuxSupClientID=0,JDCID=-1" + _
               "  from TIncomeExpensesBill" + _
               "  left outer join TDepartment on TDepartment.JID=TIncomeExpensesBill.JDeptID" + _
               "  left outer join " + _
               "    (select JDeptID,JItemID,JAccID,JFunctionID from TAccForBillTrans where JFunctionID in (307101,307102))" + _
               "  as TmpAccForBillTrans on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID " + _
               "   and TmpAccForBillTrans.JItemID=TIncomeExpensesBill.JBankID" + _
               "  where year(TIncomeExpensesBill.JBillDate)=(select JPara from TFinancePara where JID=41009)" + _
               "  and month(TIncomeExpensesBill.JBillDate)=(select JPara from TFinancePara where JID=41010)" + _
               "  and TIncomeExpensesBill.JBillType=1503 and TIncomeExpensesBill.JAccBillID=0 and TIncomeExpensesBill.JUseID>=0"
        ' Example: a bill of 300 whose bank maps under 307102 credits 300 and keeps its settlement
        ' ID and sheet number. The same bill mapped under 307101 credits 300 with JSettlementID 0
        ' and JSheetNumber ''. If the bank has no mapping, JFunctionID falls to 0, and the credit
        ' gets JAccID 0 with both fields blank.
        PRunTransCmd(sSql)

        '20080717
        '创建收入单头视图VAccBillForIncome，以便移位后处理
        If PSelectDSWithTrans("sysobjects", " where name = 'VAccBillForIncome'").Tables(0).Rows.Count > 0 Then
            sSql = " Drop View VAccBillForIncome"
            PRunTransCmd(sSql)
        End If
        ' Header for TIncomeExpensesBill type 1504, with JIndieDeptID taken from VDeptRelation.
        sSql = "create view VAccBillForIncome" + _
               " as select TIncomeExpensesBill.JID,JBillType=0,TIncomeExpensesBill.JBillDate,JDeptID=VDeptRelation.JIndieDeptID," + _
               " JBillCode=0,JClipPages=0,JMakerID=0,JChkrID=0,JInputrID=0,JCashierID=0,JUseID=0,JAutoBillID=1" + _
               " from TIncomeExpensesBill left outer join VDeptRelation on VDeptRelation.JDeptID=TIncomeExpensesBill.JDeptID" + _
               " where year(TIncomeExpensesBill.JBillDate)=(select JPara from TFinancePara where JID=41009)" + _
               " and month(TIncomeExpensesBill.JBillDate)=(select JPara from TFinancePara where JID=41010)" + _
               " and TIncomeExpensesBill.JBillType=1504 and TIncomeExpensesBill.JAccBillID=0 and TIncomeExpensesBill.JUseID>=0"
        PRunTransCmd(sSql)

        '20080717
        '创建收入单体视图VAccGridForIncome，以便移位后处理
        If PSelectDSWithTrans("sysobjects", " where name = 'VAccGridForIncome'").Tables(0).Rows.Count > 0 Then
            sSql = " Drop View VAccGridForIncome"
            PRunTransCmd(sSql)
        End If
        ' Mirrors the expense grid with the sides swapped. The bank side becomes the per-bill
        ' debit of JBillAmt, keeping settlement ID and sheet number only under mapping 307102. The
        ' line side becomes per-line credits of JGridAmt, using function 306101 matched on
        ' JClassID. The bank mapping is matched on the department's JIndieDeptID and the bill's
        ' JBankID.
        sSql = "create view VAccGridForIncome" + _
               " as select JID=0,JMemo='',JBillID=TIncomeExpensesBill.JID,JAccID=isnull(TmpAccForBillTrans.JAccID,0)," + _
               "  JDebitAmt=TIncomeExpensesBill.JBillAmt,JDebitQty=0.0,JCreditAmt=0.0,JCreditQty=0.0," + _
               "  JSettlementID=case isnull(TmpAccForBillTrans.JFunctionID,0) when 307102 then TIncomeExpensesBill.JSettlementID else 0 end," + _
               "  JSheetNumber=case isnull(TmpAccForBillTrans.JFunctionID,0) when 307102 then TIncomeExpensesBill.JSheetNumber else '' end," + _
               "  JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0,JAuxSupClientID=0,JDCID=1" + _
               "  from TIncomeExpensesBill" + _
               "  left outer join TDepartment on TDepartment.JID=TIncomeExpensesBill.JDeptID" + _
               "  left outer join " + _
               "    (select JDeptID,JItemID,JAccID,JFunctionID from TAccForBillTrans where JFunctionID in (307101,307102))" + _
               "  as TmpAccForBillTrans on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID " + _
               "   and TmpAccForBillTrans.JItemID=TIncomeExpensesBill.JBankID" + _
               "  where year(TIncomeExpensesBill.JBillDate)=(select JPara from TFinancePara where JID=41009)" + _
               "  and month(TIncomeExpensesBill.JBillDate)=(select JPara from TFinancePara where JID=41010)" + _
               "  and TIncomeExpensesBill.JBillType=1504 and TIncomeExpensesBill.JAccBillID=0 and TIncomeExpensesBill.JUseID>=0" + _
               "  union all" + _
               "  select TIncomeExpensesGrid.JID,JMemo='',TIncomeExpensesGrid.JBillID,JAccID=isnull(TmpAccForBillTrans.JAccID,0)," + _
               "  JDebitAmt=0.0,JDebitQty=0.0,JCreditAmt=TIncomeExpensesGrid.JGridAmt,JCreditQty=0.0," + _
               "  JSettlementID=0,JSheetNumber='',JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0,JAuxSupClientID=0,JDCID=-1" + _
               "  from TIncomeExpensesBill" + _
               "  left outer join TIncomeExpensesGrid on TIncomeExpensesGrid.JBillID=TIncomeExpensesBill.JID" + _
               "  left outer join TDepartment on TDepartment.JID=TIncomeExpensesBill.JDeptID" + _
               "  left outer join " + _
               "    (select JDeptID,JItemID,JAccID from TAccForBillTrans where JFunctionID=306101)" + _
               "  as TmpAccForBillTrans on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID " + _
               "   and TmpAccForBillTrans.JItemID=TIncomeExpensesGrid.JClassID" + _
               "  where year(TIncomeExpensesBill.JBillDate)=(select JPara from TFinancePara where JID=41009)" + _
               "  and month(TIncomeExpensesBill.JBillDate)=(select JPara from TFinancePara where JID=41010)" + _
               "  and TIncomeExpensesBill.JBillType=1504 and TIncomeExpensesBill.JAccBillID=0 and TIncomeExpensesBill.JUseID>=0"
        ' Example: an income bill of 500 with lines of 200 and 300 gives one debit of 500 against
        ' the bank's account and credits of 200 and 300. JSettlementDate stays NULL on every row.
        PRunTransCmd(sSql)

        '20080717
        '创建内部银行票据发生单头视图VAccBillForBankTrans，以便移位后处理
        If PSelectDSWithTrans("sysobjects", " where name = 'VAccBillForBankTrans'").Tables(0).Rows.Count > 0 Then
            sSql = " Drop View VAccBillForBankTrans"
            PRunTransCmd(sSql)
        End If
        ' Header for TBankTransBill type 1506, with JIndieDeptID taken from VDeptRelation.
        sSql = "create view VAccBillForBankTrans" + _
               " as select TBankTransBill.JID,JBillType=0,TBankTransBill.JBillDate,JDeptID=VDeptRelation.JIndieDeptID," + _
               " JBillCode=0,JClipPages=0,JMakerID=0,JChkrID=0,JInputrID=0,JCashierID=0,JUseID=0,JAutoBillID=1" + _
               " from TBankTransBill left outer join VDeptRelation on VDeptRelation.JDeptID=TBankTransBill.JDeptID" + _
               " where year(TBankTransBill.JBillDate)=(select JPara from TFinancePara where JID=41009)" + _
               " and month(TBankTransBill.JBillDate)=(select JPara from TFinancePara where JID=41010)" + _
               " and TBankTransBill.JBillType=1506 and TBankTransBill.JAccBillID=0 and TBankTransBill.JUseID>=0"
        PRunTransCmd(sSql)

        '20080717
        '创建内部银行票据发生单体视图VAccGridForBankTrans，以便移位后处理
        If PSelectDSWithTrans("sysobjects", " where name = 'VAccGridForBankTrans'").Tables(0).Rows.Count > 0 Then
            sSql = " Drop View VAccGridForBankTrans"
            PRunTransCmd(sSql)
        End If
        ' Two per-bill rows for the same JBillAmt. The debit goes to the account mapped for
        ' JCollectBankID, and the credit to the account mapped for JPayBankID, each under 307101
        ' or 307102. JSettlementID is 0 on both rows. Each row decides on its own whether to copy
        ' JSheetNumber, depending on whether its own bank mapped under 307102.
        sSql = "create view VAccGridForBankTrans" + _
               " as select JID=0,JMemo='',JBillID=TBankTransBill.JID,JAccID=isnull(TmpAccForBillTrans.JAccID,0)," + _
               "  JDebitAmt=TBankTransBill.JBillAmt,JDebitQty=0.0,JCreditAmt=0.0,JCreditQty=0.0,JSettlementID=0," + _
               "  JSheetNumber=case isnull(TmpAccForBillTrans.JFunctionID,0) when 307102 then TBankTransBill.JSheetNumber else '' end," + _
               "  JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0,JAuxSupClientID=0,JDCID=1" + _
               "  from TBankTransBill" + _
               "  left outer join TDepartment on TDepartment.JID=TBankTransBill.JDeptID" + _
               "  left outer join " + _
               "    (select JDeptID,JItemID,JAccID,JFunctionID from TAccForBillTrans where JFunctionID in (307101,307102))" + _
               "  as TmpAccForBillTrans on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID " + _
               "   and TmpAccForBillTrans.JItemID=TBankTransBill.JCollectBankID" + _
               "  where year(TBankTransBill.JBillDate)=(select JPara from TFinancePara where JID=41009)" + _
               "  and month(TBankTransBill.JBillDate)=(select JPara from TFinancePara where JID=41010)" + _
               "  and TBankTransBill.JBillType=1506 and TBankTransBill.JAccBillID=0 and TBankTransBill.JUseID>=0" + _
               "  union all" + _
               "  select JID=0,JMemo='',JBillID=TBankTransBill.JID,JAccID=isnull(TmpAccForBillTrans.JAccID,0)," + _
               "  JDebitAmt=0.0,JDebitQty=0.0,JCreditAmt=TBankTransBill.JBillAmt,JCreditQty=0.0,JSettlementID=0," + _
               "  JSheetNumber=case isnull(TmpAccForBillTrans.JFunctionID,0) when 307102 then TBankTransBill.JSheetNumber else '' end," + _
               "  JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0,JAuxSupClientID=0,JDCID=-1" + _
               "  from TBankTransBill" + _
               "  left outer join TDepartment on TDepartment.JID=TBankTransBill.JDeptID" + _
               "  left outer join " + _
               "    (select JDeptID,JItemID,JAccID,JFunctionID from TAccForBillTrans where JFunctionID in (307101,307102))" + _
               "  as TmpAccForBillTrans on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID " + _
               "   and TmpAccForBillTrans.JItemID=TBankTransBill.JPayBankID" + _
               "  where year(TBankTransBill.JBillDate)=(select JPara from TFinancePara where JID=41009)" + _
               "  and month(TBankTransBill.JBillDate)=(select JPara from TFinancePara where JID=41010)" + _
               "  and TBankTransBill.JBillType=1506 and TBankTransBill.JAccBillID=0 and TBankTransBill.JUseID>=0"
        ' Example: a transfer of 1000 where only the collecting bank maps under 307102 gives a
        ' debit of 1000 carrying the sheet number and a credit of 1000 with JSheetNumber ''.
        PRunTransCmd(sSql)

        '20080717
        '创建内部缴款单头视图VAccBillForInnerPay，以便移位后处理
        If PSelectDSWithTrans("sysobjects", " where name = 'VAccBillForInnerPay'").Tables(0).Rows.Count > 0 Then
            sSql = " Drop View VAccBillForInnerPay"
            PRunTransCmd(sSql)
        End If
        ' Header for TPayCollectBill type 1507, with JIndieDeptID taken from VDeptRelation.
        sSql = "create view VAccBillForInnerPay" + _
               " as select TPayCollectBill.JID,JBillType=0,TPayCollectBill.JBillDate,JDeptID=VDeptRelation.JIndieDeptID," + _
               " JBillCode=0,JClipPages=0,JMakerID=0,JChkrID=0,JInputrID=0,JCashierID=0,JUseID=0,JAutoBillID=1" + _
               " from TPayCollectBill left outer join VDeptRelation on VDeptRelation.JDeptID=TPayCollectBill.JDeptID" + _
               " where year(TPayCollectBill.JBillDate)=(select JPara from TFinancePara where JID=41009)" + _
               " and month(TPayCollectBill.JBillDate)=(select JPara from TFinancePara where JID=41010)" + _
               " and TPayCollectBill.JBillType=1507 and TPayCollectBill.JAccBillID=0 and TPayCollectBill.JUseID>=0"
        PRunTransCmd(sSql)

        '20080717
        '创建内部收款单头视图VAccBillForInnerCollect，以便移位后处理
        If PSelectDSWithTrans("sysobjects", " where name = 'VAccBillForInnerCollect'").Tables(0).Rows.Count > 0 Then
            sSql = " Drop View VAccBillForInnerCollect"
            PRunTransCmd(sSql)
        End If
        ' Header for TPayCollectBill type 1508. It differs from the 1507 header only in the bill
        ' type.
        sSql = "create view VAccBillForInnerCollect" + _
               " as select TPayCollectBill.JID,JBillType=0,TPayCollectBill.JBillDate,JDeptID=VDeptRelation.JIndieDeptID," + _
               " JBillCode=0,JClipPages=0,JMakerID=0,JChkrID=0,JInputrID=0,JCashierID=0,JUseID=0,JAutoBillID=1" + _
               " from TPayCollectBill left outer join VDeptRelation on VDeptRelation.JDeptID=TPayCollectBill.JDeptID" + _
               " where year(TPayCollectBill.JBillDate)=(select JPara from TFinancePara where JID=41009)" + _
               " and month(TPayCollectBill.JBillDate)=(select JPara from TFinancePara where JID=41010)" + _
               " and TPayCollectBill.JBillType=1508 and TPayCollectBill.JAccBillID=0 and TPayCollectBill.JUseID>=0"
        PRunTransCmd(sSql)

        '20080720
        '创建产品销售成本单头视图VAccBillForSaleCost，以便移位后处理
        If PSelectDSWithTrans("sysobjects", " where name = 'VAccBillForSaleCost'").Tables(0).Rows.Count > 0 Then
            sSql = " Drop View VAccBillForSaleCost"
            PRunTransCmd(sSql)
        End If
        ' Covers four bill types through IN (1201, 1199, 1206, 1209). Unlike the other headers, it
        ' has no JAccBillID=0 test, so current-period bills of these types appear whether or not
        ' JAccBillID is set. Bills of type 1206 and 1209 also satisfy the filters of the 1206 and
        ' 1209 headers above.
        sSql = "create view VAccBillForSaleCost" + _
               " as select TStockIOBill.JID,JBillType=0,TStockIOBill.JBillDate,JDeptID=VDeptRelation.JIndieDeptID," + _
               " JBillCode=0,JClipPages=0,JMakerID=0,JChkrID=0,JInputrID=0,JCashierID=0,JUseID=0,JAutoBillID=1" + _
               " from TStockIOBill left outer join VDeptRelation on VDeptRelation.JDeptID=TStockIOBill.JDeptID" + _
               " where year(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41009)" + _
               " and month(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41010)" + _
               " and TStockIOBill.JBillType in (1201,1199,1206,1209) and TStockIOBill.JUseID>=0"
        PRunTransCmd(sSql)

        ' The IF NOT EXISTS guard stops a repeated run from adding a second TUserFunc row for user
        ' 1 and function 30170. The INSERT names no columns, so the three values must match the
        ' table's column count and order.
        sSql = "If Not Exists (SELECT * FROM TUserFunc WHERE JFunctionID = 30170 and JUserID = 1) insert into TUserFunc values(1,30170,35010)"
        ' Runs on its own, and does not depend on any of the view changes above.
        PRunTransCmd(sSql)

        ' The guard keys on function 30170 plus class code, so this code inserts '01' at most
        ' once. The values are positional: code, name, 0, 30170, 0.
        sSql = "If Not Exists (SELECT * FROM TBasicSort WHERE JFunctionID = 30170 and JClassCode = '01') insert into TBasicSort values('01','一电一充',0,30170,0)"
        PRunTransCmd(sSql)

        ' Uses the same guard and the same name text as '01'. Only the class code tells the two
        ' rows apart, and each row is checked and inserted independently of the other.
        sSql = "If Not Exists (SELECT * FROM TBasicSort WHERE JFunctionID = 30170 and JClassCode = '02') insert into TBasicSort values('02','一电一充',0,30170,0)"
        PRunTransCmd(sSql)

    End Sub

End Class
