' Updates a SQL Server schema in a single pass. It first rescales and extends the TBodyCol
' settings for function 61516. It then replaces a set of views: one compares quantities on type
' 1203 and type 1103 stock bills, one lists TPayCollectBill rows with display names, and the rest
' turn stock and payment bills into debit and credit entry rows. Every change goes through the
' class's PSelectDSWithTrans and PRunTransCmd helpers, and each statement is sent in the order
' written. The entry views come in pairs: a header view with one row per bill, and a grid view
' whose JBillID points back to it. Both members of a pair use the same filter, and in every grid
' view JDCID is 1 on debit rows and -1 on credit rows.
Imports System.Data.SqlClient
Imports System.Math

Partial Public Class AccountSet

    ''' <summary>
    ''' Takes no input and returns nothing. Whatever connection and transaction the two helpers use
    ''' is supplied by the class. SQL Server resolves the objects a view refers to when the view is
    ''' created, so every table used below, plus VDeptRelation and VSaleCostPrice, must already
    ''' exist or the matching CREATE VIEW fails.
    ''' </summary>
    Private Sub PAfterCreate7_4_20080123()
        ' Each assignment replaces the whole text, so this one variable carries every statement in
        ' turn and nothing from one statement leaks into the next.
        Dim mStrSQL As String
        ' Multiplies every JNameNumber of function 61516 by ten, so 1, 2, 3 become 10, 20, 30,
        ' which opens gaps between neighbouring values. Running this statement again scales once
        ' more (10 becomes 100), so the method must run once per database.
        mStrSQL = "update tbodycol set JNameNumber=JNameNumber*10 where JFunctionID=61516 "
        ' The update is sent before the insert below, so the row that insert adds is not itself
        ' multiplied by ten.
        PRunTransCmd(mStrSQL)
        ' The guard keys on JFieldName together with JFunctionID, so a rerun does not add a second
        ' JPreDescPrice row for 61516. The insert has no column list, so its nine values are
        ' matched to TBodyCol's columns by position and must follow that table's column order and
        ' count.
        mStrSQL = "If Not Exists (SELECT * FROM TBodyCol WHERE JFieldName = 'JPreDescPrice' and JFunctionID=61516) insert into TBodyCol values(61516,75,'JPreDescPrice','折前单价','',20,1,1,0) "
        PRunTransCmd(mStrSQL)

        '出库状况
        Dim mbolFind As Boolean
        ' PSelectDSWithTrans gets a table name and a where clause, and the row count of the first
        ' table it returns is tested. sysobjects lists the current database's objects, so any row
        ' named VMoveOutCarryOutStatus makes mbolFind true.
        mbolFind = PSelectDSWithTrans("sysobjects", " where name = 'VMoveOutCarryOutStatus'").Tables(0).Rows.Count > 0
        ' Dropping only when the name was found keeps DROP VIEW from failing on a first run, when
        ' the view does not exist yet.
        If mbolFind Then
            mStrSQL = " Drop View VMoveOutCarryOutStatus"
            ' The drop is sent as its own command because SQL Server requires CREATE VIEW to be
            ' the first statement of its batch; putting both in one string would make the create
            ' fail.
            PRunTransCmd(mStrSQL)
        End If
        ' The outer source sums grid quantity per bill and goods for type 1203 bills with
        ' JUseID>=0. The inner source sums quantity per JUseID and goods for type 1103 bills with
        ' JUseBillType 1203 and a positive JUseID, so a 1103 bill counts toward the 1203 bill
        ' whose JID equals its JUseID. Left joins keep every 1203 line even when nothing matches,
        ' and isnull turns the missing quantity into 0.0. JUseAuxID is 1 when JAuxClassID1,
        ' JAuxClassID2 or JUseAuxID is positive, else 0.
        mStrSQL = "CREATE VIEW VMoveOutCarryOutStatus " & _
          "  as select VMoveOutBill.JID,VMoveOutBill.JBillType,VMoveOutBill.JBillDate,VMoveOutBill.JBillCode," & _
          "  VMoveOutBill.JDeptID,   JDeptCode=isnull(TDepartment.JClassCode,''),JDeptName=isnull(TDepartment.JClassName,'')," & _
          "  VMoveOutBill.JStockID,VMoveOutBill.JHandleID,   " & _
          "  VMoveOutBill.JSecondDeptID,JSecondDeptCode=isnull(TSecondDept.JClassCode,'')," & _
          "  JSecondDeptName=isnull(TSecondDept.JClassName,''),TGoods.JClassID,VMoveOutBill.JGoodsID,TGoods.JGoodsCode,TGoods.JGoodsName," & _
          "  TGoods.JModel,TGoods.JUnit,VMoveOutBill.JGridQty,JCarryOutQty=isnull(VMoveInBill.JGridQty,0.0), " & _
          "  JBalanceQty=case when VMoveOutBill.JGridQty>=0 then VMoveOutBill.JGridQty-isnull(VMoveInBill.JGridQty,0.0) " & _
          "  else isnull(VMoveInBill.JGridQty,0.0)-VMoveOutBill.JGridQty end, " & _
          "  JCarryOutID=case when VMoveOutBill.JGridQty>=0 then case   " & _
          " when VMoveOutBill.JGridQty>isnull(VMoveInBill.JGridQty,0.0) then 0 else 1 end   " & _
          " else case when isnull(VMoveInBill.JGridQty,0.0)>VMoveOutBill.JGridQty then 0 else 1 end end,  " & _
          " JCarryOutStatus=case when VMoveOutBill.JGridQty>=0 then case   " & _
          " when VMoveOutBill.JGridQty>isnull(VMoveInBill.JGridQty,0.0) then '未完成' else '完成' end   " & _
          " else case when isnull(VMoveInBill.JGridQty,0.0)>VMoveOutBill.JGridQty then '未完成' else '完成' end end,  " & _
          " JUseAuxID=case when (JAuxClassID1 > 0 or JAuxClassID2 > 0 or JUseAuxID > 0) then 1 else 0 end, VMoveOutBill.JMemo  " & _
          " from    " & _
          "  (select TStockIOBill.JID,TStockIOBill.JBillType,TStockIOBill.JBillDate,  " & _
          " TStockIOBill.JBillCode,TStockIOBill.JDeptID,TStockIOBill.JStockID,TStockIOBill.JHandleID,TStockIOBill.JSecondDeptID,   " & _
          " TStockIOGrid.JGoodsID,JGridQty=sum(TStockIOGrid.JGridQty),TStockIOBill.JMemo  " & _
          " from TStockIOBill    " & _
          "  left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID   " & _
          "  where TStockIOBill.JBillType=1203 and TStockIOBill.JUseID>=0  " & _
          "  group by TStockIOBill.JID,TStockIOBill.JBillType,TStockIOBill.JBillDate,TStockIOBill.JBillCode,  " & _
          " TStockIOBill.JDeptID,TStockIOBill.JStockID,TStockIOBill.JHandleID,TStockIOBill.JSecondDeptID,  " & _
          "  TStockIOGrid.JGoodsID,TStockIOBill.JMemo)   " & _
          "  as VMoveOutBill   " & _
          "  left outer join     " & _
          "  (select TStockIOBill.JUseID,TStockIOGrid.JGoodsID,JGridQty=sum(TStockIOGrid.JGridQty) " & _
          "  from TStockIOBill    " & _
          "  left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID   " & _
          "  where TStockIOBill.JBillType =1103 and TStockIOBill.JUseBillType=1203 and TStockIOBill.JUseID>0  " & _
          "  group by TStockIOBill.JUseID,TStockIOGrid.JGoodsID)   " & _
          "  as VMoveInBill   " & _
          "  on VMoveInBill.JUseID=VMoveOutBill.JID and VMoveInBill.JGoodsID=VMoveOutBill.JGoodsID    " & _
          " left outer join TDepartment on TDepartment.JID=VMoveOutBill.JDeptID   " & _
          " left outer join TDepartment as TSecondDept on TSecondDept.JID=VMoveOutBill.JSecondDeptID   " & _
          " left outer join TGoods on TGoods.JID=VMoveOutBill.JGoodsID  "
        ' Example with a 1203 quantity of 10 and a matched quantity of 4: JBalanceQty is 6,
        ' JCarryOutID is 0 and JCarryOutStatus is '未完成'. A matched quantity of 10 or more gives 1
        ' and '完成'. Negative quantities are mirrored: -5 against a matched -2 gives a balance of
        ' -2-(-5)=3 and 0, because -2>-5, while a matched -5 gives 1. A 1203 bill with no grid
        ' lines still yields one row, with null goods, quantity and balance.
        PRunTransCmd(mStrSQL)

        '收付款单
        Dim mbolFindView As Boolean
        ' Same existence test as above, now for VPayCollectBillBrow. The view is rebuilt on every
        ' run, so changes to its select take effect only through this drop-and-create.
        mbolFindView = PSelectDSWithTrans("sysobjects", " where name = 'VPayCollectBillBrow'").Tables(0).Rows.Count > 0
        If mbolFindView Then
            mStrSQL = " Drop View VPayCollectBillBrow"
            PRunTransCmd(mStrSQL)
        End If
        ' JSupClientName is '' when JSupClientID is 0. Otherwise bill types 1501 and 1502 take the
        ' name from TSupClient and every other type takes JClassName from TDepartment, so the same
        ' ID column points to different tables depending on bill type. JEmpName, JDeptName,
        ' JSettlementName, JBankName and JChkrName also return '' for a zero ID. JUseState shows
        ' '作废' only when JUseID is -1 and is '' for any other value.
        mStrSQL = "Create   View VPayCollectBillBrow   " & _
     "	as select TPayCollectBill.JID,  " & _
     "	TPayCollectBill.JBillType,TPayCollectBill.JBillDate, " & _
     "	TPayCollectBill.JBillCode,TPayCollectBill.JSupClientID, " & _
     "	JSupClientName = case TPayCollectBill.JSupClientID when 0 then ''  " & _
     "	 else (case when TPayCollectBill.JBillType in(1501,1502)  then  " & _
     "	(select JSupClientName from TSupClient where JID=TPayCollectBill.JSupClientID)  " & _
     "	 else (select JClassName from TDepartment where JID=TPayCollectBill.JSupClientID) end) " & _
     "	 end,TPayCollectBill.JBillAmt,TPayCollectBill.JClrAmt,TPayCollectBill.JDiscAmt, " & _
     "	TPayCollectBill.JHandleID, " & _
     "	JEmpName =case TPayCollectBill.JHandleID when 0 then '' else TEmployee.JEmpName end, " & _
     "	TPayCollectBill.JDeptID, " & _
     "	 JDeptName =case TPayCollectBill.JDeptID  " & _
     "	when 0 then '' else TDepartment.JClassName end,TPayCollectBill.JUseID, " & _
     "	 JUseState=case TPayCollectBill.JUseID  " & _
     "	when -1 then '作废' else '' end,JSheetNumber= isnull(TPayCollectBill.JSheetNumber,''), " & _
     "	TPayCollectBill.JSettlementID," & _
     "	JSettlementName=case TPayCollectBill.JSettlementID when 0 then '' else  " & _
     "	TSettlement.JClassName end, " & _
     "	JBankName=case TPayCollectBill.JBankID when 0 then '' else TBank.JBankName end, " & _
     "	TPayCollectBill.JBankID, " & _
     "	TPayCollectBill.JInputrID,JInputrName=TUser.JUserName,TPayCollectBill.JChkrID, " & _
     "	JChkrName = case TPayCollectBill.JChkrID When 0 then '' else TUserChkrID.JUserName end,  " & _
     "	TPayCollectBill.JMemo  " & _
     "	From TPayCollectBill  " & _
     "	LEFT OUTER JOIN TEmployee on  " & _
     "	TPayCollectBill.JHandleID = TEmployee.JID LEFT OUTER JOIN TDepartment on  " & _
     "	TPayCollectBill.JDeptID = TDepartment.JID LEFT OUTER JOIN TSettlement on  " & _
     "	TPayCollectBill.JSettlementID = TSettlement.JID LEFT OUTER JOIN TUser on " & _
     "	TPayCollectBill.JInputrID = TUser.JID LEFT OUTER JOIN TUser as TUserChkrID on " & _
     "	 TPayCollectBill.JChkrID = TUserChkrID.JID LEFT OUTER JOIN TSupClient on  " & _
     "	TPayCollectBill.JSupClientID = TSupClient.JID " & _
     "	LEFT OUTER JOIN TBank on TPayCollectBill.JBankID = TBank.JID "
        ' JInputrName has no zero test, so a JInputrID with no TUser match yields null rather than
        ' ''. TUser is joined twice, the second time as TUserChkrID, so the input user's name and
        ' the checker's name come from separate rows. The correlated subqueries behind
        ' JSupClientName must return at most one row per ID, or SQL Server raises an error when
        ' the view is read.
        PRunTransCmd(mStrSQL)

        '进货收货凭证
        Dim mbolFindViewAccPurchAndReturn As Boolean
        ' Header views such as this one give each qualifying bill one row, and that row's JID is
        ' the key that JBillID refers to in the paired grid view.
        mbolFindViewAccPurchAndReturn = PSelectDSWithTrans("sysobjects", " where name = 'VAccBillForPurchAndReturn'").Tables(0).Rows.Count > 0
        If mbolFindViewAccPurchAndReturn Then
            mStrSQL = " Drop View VAccBillForPurchAndReturn"
            PRunTransCmd(mStrSQL)
        End If
        ' Selects bills of type 1101 or 1299 with JUseID>=0 whose date falls in the year stored as
        ' JPara of TFinancePara row 41009 and the month stored in row 41010. JDeptID comes from
        ' VDeptRelation's JIndieDeptID for the bill's department. The numbering, user and type
        ' columns are fixed constants (JBillType 0, JAutoBillID 1). Each scalar subquery must
        ' return exactly one row: none makes every comparison null and the view empty, and more
        ' than one raises an error.
        mStrSQL = "create view VAccBillForPurchAndReturn  " & _
                  " as select TStockIOBill.JID,JBillType=0,TStockIOBill.JBillDate,JDeptID=VDeptRelation.JIndieDeptID,  " & _
                  " JBillCode=0,JClipPages=0,JMakerID=0,JChkrID=0,JInputrID=0,JCashierID=0,JUseID=0,JAutoBillID=1  " & _
                  " from TStockIOBill  " & _
                  " left outer join VDeptRelation on VDeptRelation.JDeptID=TStockIOBill.JDeptID  " & _
                  " where year(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41009)  " & _
                  " and month(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41010)  " & _
                  " and TStockIOBill.JBillType in (1101,1299)  and TStockIOBill.JUseID>=0 "
        ' The grid view created next must keep the same bill types, JUseID test and period filter,
        ' because its JBillID values refer to this view's JID.
        PRunTransCmd(mStrSQL)

        Dim mbolFindViewAccGridPurchAndReturn As Boolean
        mbolFindViewAccGridPurchAndReturn = PSelectDSWithTrans("sysobjects", " where name = 'VAccGridForPurchAndReturn'").Tables(0).Rows.Count > 0
        If mbolFindViewAccGridPurchAndReturn Then
            mStrSQL = " Drop View VAccGridForPurchAndReturn"
            PRunTransCmd(mStrSQL)
        End If
        ' Builds three union branches. The first debits each grid line's net amount,
        ' round(JGridAmt/(1+JTaxRate),2), plus JSharedFeeAmt, to the account mapped for function
        ' 306001 by the department's JIndieDeptID and the goods' JClassID; JDebitQty carries
        ' JGridQty only when that account's JQtyMarkID is nonzero. The second debits the remaining
        ' tax, JGridAmt minus that rounded net, to the 217101 mapping, and only for lines with a
        ' nonzero JTaxRate. The third is one credit row per bill for JBillAmt, mapped through
        ' 212101.
        mStrSQL = "create view VAccGridForPurchAndReturn  " & _
                  " as select TStockIOGrid.JID,JMemo='',TStockIOGrid.JBillID, " & _
                  "   JAccID=isnull(TmpAccForBillTrans.JAccID,0), " & _
                  "   JDebitAmt=round(TStockIOGrid.JGridAmt/(1+TStockIOGrid.JTaxRate),2)+ TStockIOGrid.JSharedFeeAmt, " & _
                  "   JDebitQty=case isnull(TAccount.JQtyMarkID,0) when 0 then 0.0 else TStockIOGrid.JGridQty end, " & _
                  "   JCreditAmt=0.0,JCreditQty=0.0,JSettlementID=0,JSheetNumber='', " & _
                  "   JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0,JAuxSupClientID=0,JDCID=1  " & _
                  "   from TStockIOBill   " & _
                  "   left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID  " & _
                  "   left outer join TGoods on TGoods.JID=TStockIOGrid.JGoodsID  " & _
                  "   left outer join TDepartment on TDepartment.JID=TStockIOBill.JDeptID  " & _
                  "   left outer join  " & _
                  "      (select JDeptID,JItemID,JAccID from TAccForBillTrans where JFunctionID=306001)  " & _
                  "   as TmpAccForBillTrans  " & _
                  "    on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID and TmpAccForBillTrans.JItemID=TGoods.JClassID  " & _
                  "   left outer join TAccount on TAccount.JID=isnull(TmpAccForBillTrans.JAccID,0)  " & _
                  "   where year(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41009)  " & _
                  "   and month(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41010)  " & _
                  "   and TStockIOBill.JBillType in (1101,1299) and TStockIOBill.JUseID>=0  " & _
                  " union all  " & _
                  "   select TStockIOGrid.JID,JMemo='',TStockIOGrid.JBillID,JAccID=isnull(TmpAccForBillTrans.JAccID,0),  " & _
                  "   JDebitAmt=TStockIOGrid.JGridAmt-round(TStockIOGrid.JGridAmt/(1+TStockIOGrid.JTaxRate),2),  " & _
                  "   JDebitQty=0.0,JCreditAmt=0.0,JCreditQty=0.0,JSettlementID=0,JSheetNumber='',  " & _
                  "   JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0,JAuxSupClientID=0,JDCID=1  " & _
                  "   from TStockIOBill   " & _
                  "   left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID  " & _
                  "   left outer join TDepartment on TDepartment.JID=TStockIOBill.JDeptID  " & _
                  "   left outer join (select JDeptID,JAccID from TAccForBillTrans where JFunctionID=217101)  " & _
                  "   as TmpAccForBillTrans on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID  " & _
                  "   where year(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41009)  " & _
                  "   and month(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41010)  " & _
                  "   and TStockIOBill.JBillType in (1101,1299)  and TStockIOBill.JUseID>=0  " & _
                  "   and TStockIOGrid.JTaxRate<>0  " & _
                  " union all  " & _
                  "   select JID=0,JMemo='',JBillID=TStockIOBill.JID,JAccID=isnull(TmpAccForBillTrans.JAccID,0),  " & _
                  "   JDebitAmt=0.0,JDebitQty=0.0,JCreditAmt=TStockIOBill.JBillAmt,JCreditQty=0.0,  " & _
                  "   JSettlementID=0,JSheetNumber='',JSettlementDate=null, " & _
                  " JAuxDeptID=case isnull((select top 1 JID from TAccountAuxiliaty   " & _
                  "   where JAccountID=isnull(TmpAccForBillTrans.JAccID,0) and JAuxiliatyID=1),0) " & _
                  " when 0 then 0 else TStockIOBill.JDeptID end,JAuxPersonID=0,  " & _
                  "   JAuxSupClientID=case isnull((select top 1 JID from TAccountAuxiliaty   " & _
                  "   where JAccountID=isnull(TmpAccForBillTrans.JAccID,0) and JAuxiliatyID=4),0)   " & _
                  "   when 0 then 0 else TStockIOBill.JSupClientID end,JDCID=-1  " & _
                  "   from TStockIOBill  " & _
                  "   left outer join TDepartment on TDepartment.JID=TStockIOBill.JDeptID  " & _
                  "   left outer join    " & _
                  "   (select JDeptID,JAccID from TAccForBillTrans where JFunctionID=212101)  " & _
                  "   as TmpAccForBillTrans on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID   " & _
                  "   where year(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41009)  " & _
                  "   and month(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41010)  " & _
                  "   and TStockIOBill.JBillType in (1101,1299)  and TStockIOBill.JUseID>=0 "
        ' Example: a line with JGridAmt 113, JTaxRate 0.13 and JSharedFeeAmt 5 has a net of
        ' round(113/1.13,2)=100, so the first branch debits 105 and the second debits 13. A rate
        ' of 0 gives a net of 113 and no tax row. JAuxDeptID takes the bill's JDeptID only when
        ' the credit account has a TAccountAuxiliaty row with JAuxiliatyID 1, and JAuxSupClientID
        ' takes JSupClientID only for JAuxiliatyID 4; otherwise both stay 0. A missing mapping
        ' gives JAccID 0, and two mapping rows for the same key repeat the line.
        PRunTransCmd(mStrSQL)

        '进货入库凭证
        Dim mbolFindViewAccBillForIn As Boolean
        mbolFindViewAccBillForIn = PSelectDSWithTrans("sysobjects", " where name = 'VAccBillForIn'").Tables(0).Rows.Count > 0
        If mbolFindViewAccBillForIn Then
            mStrSQL = " Drop View VAccBillForIn"
            PRunTransCmd(mStrSQL)
        End If
        ' Selects type 1102 bills with JUseID>=0 in the period. A bill is excluded only when its
        ' JOperType is 1 and its department also has a TDeptPara row with JParaID 7007 and JPara
        ' 1; such a department's bills with any other JOperType remain. Unlike the purchase
        ' header, JBillType is 1701 here and JDeptID comes from TDepartment.JIndieDeptID, so a
        ' bill whose department is missing from TDepartment gets a null JDeptID.
        mStrSQL = "create view VAccBillForIn  " & _
                  " as select TStockIOBill.JID,JBillType=1701,TStockIOBill.JBillDate,JDeptID=TDepartment.JIndieDeptID,  " & _
                  "   JBillCode=0,JClipPages=0,JMakerID=0,JChkrID=0,JInputrID=0,JCashierID=0,JUseID=0,JAutoBillID=1  " & _
                  "   from TStockIOBill  " & _
                  "   left outer join TDepartment on TDepartment.JID=TStockIOBill.JDeptID  " & _
                  "   where year(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41009)  " & _
                  "   and month(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41010)  " & _
                  "   and TStockIOBill.JBillType=1102  and TStockIOBill.JUseID>=0  " & _
                  "   and not (TStockIOBill.JDeptID in (select JDeptID from TDeptPara where JParaID=7007 and JPara=1)   " & _
                  "    and TStockIOBill.JOperType=1) "
        ' The same exclusion test appears in both branches of VAccGridForIn; changing it here but
        ' not there would leave entry rows whose JBillID has no header row.
        PRunTransCmd(mStrSQL)

        Dim mbolFindViewAccGridForIn As Boolean
        mbolFindViewAccGridForIn = PSelectDSWithTrans("sysobjects", " where name = 'VAccGridForIn'").Tables(0).Rows.Count > 0
        If mbolFindViewAccGridForIn Then
            mStrSQL = " Drop View VAccGridForIn"
            PRunTransCmd(mStrSQL)
        End If
        ' Debits each grid line's full JGridAmt, with no tax split, to the 306001 mapping for the
        ' department and goods class, carrying quantity only for accounts whose JQtyMarkID is
        ' nonzero. It then credits one JBillAmt row per bill to the 301601 mapping, matched on the
        ' bill's JOperType instead of the goods class. JAuxSupClientID carries JSupClientID only
        ' when that account has a TAccountAuxiliaty row with JAuxiliatyID 4; JAuxDeptID is 0 on
        ' every row of this view.
        mStrSQL = "create view VAccGridForIn  " & _
                  " as select TStockIOGrid.JID,JMemo='',TStockIOGrid.JBillID,JAccID=isnull(TmpAccForBillTrans.JAccID,0),  " & _
                  "   JDebitAmt=TStockIOGrid.JGridAmt,  " & _
                  "   JDebitQty=case isnull(TAccount.JQtyMarkID,0) when 0 then 0.0 else TStockIOGrid.JGridQty end,  " & _
                  "   JCreditAmt=0.0,JCreditQty=0.0,JSettlementID=0,JSheetNumber='',JSettlementDate=null,  " & _
                  "   JAuxDeptID=0,JAuxPersonID=0,JAuxSupClientID=0,JDCID=1  " & _
                  "   from TStockIOBill  " & _
                  "   left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID  " & _
                  "   left outer join TGoods on TGoods.JID=TStockIOGrid.JGoodsID  " & _
                  "   left outer join TDepartment on TDepartment.JID=TStockIOBill.JDeptID  " & _
                  "   left outer join     " & _
                  "      (select JDeptID,JItemID,JAccID from TAccForBillTrans where JFunctionID=306001) " & _
                  "   as TmpAccForBillTrans   " & _
                  "    on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID and TmpAccForBillTrans.JItemID=TGoods.JClassID  " & _
                  "   left outer join TAccount on TAccount.JID=isnull(TmpAccForBillTrans.JAccID,0)  " & _
                  "   where year(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41009)  " & _
                  "   and month(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41010)  " & _
                  "   and TStockIOBill.JBillType=1102  and TStockIOBill.JUseID>=0  " & _
                  "   and not (TStockIOBill.JDeptID in (select JDeptID from TDeptPara where JParaID=7007 and JPara=1)   " & _
                  "    and TStockIOBill.JOperType=1)  " & _
                  " union all  " & _
                  "   select JID=0,JMemo='',JBillID=TStockIOBill.JID,JAccID=isnull(TmpAccForBillTrans.JAccID,0),  " & _
                  "   JDebitAmt=0.0,JDebitQty=0.0,JCreditAmt=TStockIOBill.JBillAmt,JCreditQty=0.0,  " & _
                  "   JSettlementID=0,JSheetNumber='',JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0,  " & _
                  "   JAuxSupClientID=case isnull((select top 1 JID from TAccountAuxiliaty   " & _
                  "   where JAccountID=isnull(TmpAccForBillTrans.JAccID,0) and JAuxiliatyID=4),0)   " & _
                  "   when 0 then 0 else TStockIOBill.JSupClientID end,JDCID=-1  " & _
                  "   from TStockIOBill  " & _
                  "   left outer join TDepartment on TDepartment.JID=TStockIOBill.JDeptID  " & _
                  "    left outer join    " & _
                  "    (select JDeptID,JItemID,JAccID from TAccForBillTrans where JFunctionID=301601) " & _
                  "   as TmpAccForBillTrans   " & _
                  "    on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID and TmpAccForBillTrans.JItemID=TStockIOBill.JOperType " & _
                  "   where year(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41009) " & _
                  "   and month(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41010) " & _
                  "   and TStockIOBill.JBillType=1102 and TStockIOBill.JUseID>=0  " & _
                  "   and not (TStockIOBill.JDeptID in (select JDeptID from TDeptPara where JParaID=7007 and JPara=1) " & _
                  "    and TStockIOBill.JOperType=1) "
        ' A bill's debits and credit add up to the same total only when JBillAmt equals the sum of
        ' its lines' JGridAmt, since no balancing row is added. JID is 0 on the per-bill credit
        ' row, so JID identifies only the line-based rows.
        PRunTransCmd(mStrSQL)

        '销售出库凭证
        Dim mbolFindViewAccBillForSaleAndReturn As Boolean
        mbolFindViewAccBillForSaleAndReturn = PSelectDSWithTrans("sysobjects", " where name = 'VAccBillForSaleAndReturn'").Tables(0).Rows.Count > 0
        If mbolFindViewAccBillForSaleAndReturn Then
            mStrSQL = " Drop View VAccBillForSaleAndReturn"
            PRunTransCmd(mStrSQL)
        End If
        ' Same shape and period filter as the purchase header, but for bill types 1201 and 1199,
        ' again taking JDeptID through VDeptRelation.
        mStrSQL = "create view VAccBillForSaleAndReturn  " & _
                  " as select TStockIOBill.JID,JBillType=0,TStockIOBill.JBillDate,JDeptID=VDeptRelation.JIndieDeptID,  " & _
                  "   JBillCode=0,JClipPages=0,JMakerID=0,JChkrID=0,JInputrID=0,JCashierID=0,JUseID=0,JAutoBillID=1  " & _
                  "   from TStockIOBill  " & _
                  "   left outer join VDeptRelation on VDeptRelation.JDeptID=TStockIOBill.JDeptID  " & _
                  "   where year(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41009)  " & _
                  "   and month(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41010)  " & _
                  "   and TStockIOBill.JBillType in (1201,1199)  and TStockIOBill.JUseID>=0 "
        ' Bill types 1201 and 1199 and the JUseID test set here must match all three branches of
        ' VAccGridForSaleAndReturn.
        PRunTransCmd(mStrSQL)

        Dim mbolFindViewAccGridForSaleAndReturn As Boolean
        mbolFindViewAccGridForSaleAndReturn = PSelectDSWithTrans("sysobjects", " where name = 'VAccGridForSaleAndReturn'").Tables(0).Rows.Count > 0
        If mbolFindViewAccGridForSaleAndReturn Then
            mStrSQL = " Drop View VAccGridForSaleAndReturn"
            PRunTransCmd(mStrSQL)
        End If
        ' The first branch is one debit row per bill for JBillAmt, mapped through 113101;
        ' JAuxDeptID follows JAuxiliatyID 1 and JAuxSupClientID follows JAuxiliatyID 3. The second
        ' credits each line's net, round(JGridAmt/(1+JTaxRate),2), to the JAccID4 column of the
        ' 306001 mapping, exposed under the name JAccID. It has no tax-rate filter, so a rate of 0
        ' credits the full line. The third credits the tax remainder to the 217103 mapping for
        ' nonzero rates only.
        mStrSQL = "create view VAccGridForSaleAndReturn  " & _
                  " as select JID=0,JMemo='',JBillID=TStockIOBill.JID,JAccID=isnull(TmpAccForBillTrans.JAccID,0),  " & _
                  "   JDebitAmt=TStockIOBill.JBillAmt,JDebitQty=0.0,JCreditAmt=0.0,JCreditQty=0.0,  " & _
                  "   JSettlementID=0,JSheetNumber='',JSettlementDate=null, " & _
                  " JAuxDeptID=case isnull((select top 1 JID from TAccountAuxiliaty   " & _
                  "   where JAccountID=isnull(TmpAccForBillTrans.JAccID,0) and JAuxiliatyID=1),0)   " & _
                  "   when 0 then 0 else TStockIOBill.JDeptID end,JAuxPersonID=0,  " & _
                  "   JAuxSupClientID=case isnull((select top 1 JID from TAccountAuxiliaty   " & _
                  "   where JAccountID=isnull(TmpAccForBillTrans.JAccID,0) and JAuxiliatyID=3),0)   " & _
                  "   when 0 then 0 else TStockIOBill.JSupClientID end,JDCID=1  " & _
                  "   from TStockIOBill  " & _
                  "   left outer join TDepartment on TDepartment.JID=TStockIOBill.JDeptID  " & _
                  "   left outer join    " & _
                  "   (select JDeptID,JAccID from TAccForBillTrans where JFunctionID=113101)  " & _
                  "   as TmpAccForBillTrans on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID   " & _
                  "   where year(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41009)  " & _
                  "   and month(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41010)  " & _
                  "   and TStockIOBill.JBillType in (1201,1199)  and TStockIOBill.JUseID>=0  " & _
                  " union all  " & _
                  "   select TStockIOGrid.JID,JMemo='',TStockIOGrid.JBillID,JAccID=isnull(TmpAccForBillTrans.JAccID,0),  " & _
                  "   JDebitAmt=0.0,JDebitQty=0.0,JCreditAmt=round(TStockIOGrid.JGridAmt/(1+TStockIOGrid.JTaxRate),2),  " & _
                  "   JCreditQty=0.0,JSettlementID=0,JSheetNumber='',  " & _
                  "   JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0,JAuxSupClientID=0,JDCID=-1  " & _
                  "   from TStockIOBill  " & _
                  "   left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID  " & _
                  "   left outer join TGoods on TGoods.JID=TStockIOGrid.JGoodsID  " & _
                  "   left outer join TDepartment on TDepartment.JID=TStockIOBill.JDeptID  " & _
                  "   left outer join     " & _
                  "      (select JDeptID,JItemID,JAccID=JAccID4 from TAccForBillTrans where JFunctionID=306001)  " & _
                  "   as TmpAccForBillTrans   " & _
                  "    on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID and TmpAccForBillTrans.JItemID=TGoods.JClassID  " & _
                  "   left outer join TAccount on TAccount.JID=isnull(TmpAccForBillTrans.JAccID,0)  " & _
                  "   where year(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41009)  " & _
                  "   and month(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41010)  " & _
                  "   and TStockIOBill.JBillType in (1201,1199)  and TStockIOBill.JUseID>=0  " & _
                  " union all  " & _
                  "   select TStockIOGrid.JID,JMemo='',TStockIOGrid.JBillID,JAccID=isnull(TmpAccForBillTrans.JAccID,0),  " & _
                  "   JDebitAmt=0.0,JDebitQty=0.0, " & _
                  "   JCreditAmt=TStockIOGrid.JGridAmt-round(TStockIOGrid.JGridAmt/(1+TStockIOGrid.JTaxRate),2),  " & _
                  "   JCreditQty=0.0,JSettlementID=0,JSheetNumber='',JSettlementDate=null,  " & _
                  "   JAuxDeptID=0,JAuxPersonID=0,JAuxSupClientID=0,JDCID=-1  " & _
                  "   from TStockIOBill  " & _
                  "   left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID  " & _
                  "   left outer join TDepartment on TDepartment.JID=TStockIOBill.JDeptID  " & _
                  "   left outer join    " & _
                  "   (select JDeptID,JAccID from TAccForBillTrans where JFunctionID=217103)  " & _
                  "   as TmpAccForBillTrans on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID   " & _
                  "   where year(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41009)  " & _
                  "   and month(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41010)  " & _
                  "   and TStockIOBill.JBillType in (1201,1199)  and TStockIOBill.JUseID>=0  " & _
                  "   and TStockIOGrid.JTaxRate<>0 "
        ' Example: a line with JGridAmt 226 and JTaxRate 0.13 has a net of round(226/1.13,2)=200
        ' and tax of 26. The credits total 226 and match a JBillAmt debit of 226 when the bill
        ' amount equals the sum of its lines. JCreditQty is 0.0 on every row here, so no quantity
        ' is carried.
        PRunTransCmd(mStrSQL)

        '销售成本出库凭证
        Dim mbolFindViewAccBillForOut As Boolean
        mbolFindViewAccBillForOut = PSelectDSWithTrans("sysobjects", " where name = 'VAccBillForOut'").Tables(0).Rows.Count > 0
        If mbolFindViewAccBillForOut Then
            mStrSQL = " Drop View VAccBillForOut"
            PRunTransCmd(mStrSQL)
        End If
        ' Selects type 1202 bills with JUseID>=0 in the period. A bill is excluded only when its
        ' JOperType is 4 and its department has the TDeptPara row with JParaID 7007 and JPara 1.
        ' JDeptID comes from TDepartment.JIndieDeptID, as in VAccBillForIn.
        mStrSQL = "create view VAccBillForOut  " & _
                  " as select TStockIOBill.JID,JBillType=0,TStockIOBill.JBillDate,JDeptID=TDepartment.JIndieDeptID,  " & _
                  "   JBillCode=0,JClipPages=0,JMakerID=0,JChkrID=0,JInputrID=0,JCashierID=0,JUseID=0,JAutoBillID=1  " & _
                  "   from TStockIOBill  " & _
                  "   left outer join TDepartment on TDepartment.JID=TStockIOBill.JDeptID  " & _
                  "   where year(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41009)  " & _
                  "   and month(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41010)  " & _
                  "   and TStockIOBill.JBillType=1202  and TStockIOBill.JUseID>=0  " & _
                  "   and not (TStockIOBill.JDeptID in (select JDeptID from TDeptPara where JParaID=7007 and JPara=1)   " & _
                  "    and TStockIOBill.JOperType=4) "
        ' Both branches of VAccGridForOut repeat the type 1202 filter and the JOperType 4
        ' exclusion, keeping their JBillID values inside this header's set.
        PRunTransCmd(mStrSQL)

        Dim mbolFindViewAccGridForOut As Boolean
        mbolFindViewAccGridForOut = PSelectDSWithTrans("sysobjects", " where name = 'VAccGridForOut'").Tables(0).Rows.Count > 0
        If mbolFindViewAccGridForOut Then
            mStrSQL = " Drop View VAccGridForOut"
            PRunTransCmd(mStrSQL)
        End If
        ' The first branch gives one debit row per bill, grouped by bill JID, mapped account and
        ' JSupClientID. Its amount sums, over the bill's lines, quantity times JCostPrice from
        ' VSaleCostPrice for the bill date's year and month, the department and the goods; each
        ' product is rounded to 2 places before summing, and a missing quantity or price counts as
        ' 0. The account comes from the 301602 mapping matched on JOperType, and JAuxSupClientID
        ' is filled when that account has JAuxiliatyID 3.
        mStrSQL = " create view VAccGridForOut  " & _
                  " as select JID=0,JMemo='',JBillID=TStockIOBill.JID,JAccID=isnull(TmpAccForBillTrans.JAccID,0),  " & _
                  "   JDebitAmt=sum(round(isnull(TStockIOGrid.JGridQty,0.0)*isnull(VSaleCostPrice.JCostPrice,0.0),2)),  " & _
                  "   JDebitQty=0.0,JCreditAmt=0.0,JCreditQty=0.0,  " & _
                  "   JSettlementID=0,JSheetNumber='',JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0, " & _
                  "    JAuxSupClientID=case isnull((select top 1 JID from TAccountAuxiliaty   " & _
                  "   where JAccountID=isnull(TmpAccForBillTrans.JAccID,0) and JAuxiliatyID=3),0)   " & _
                  "   when 0 then 0 else TStockIOBill.JSupClientID end,JDCID=1  " & _
                  "   from TStockIOBill  " & _
                  "   left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID  " & _
                  "   left outer join TDepartment on TDepartment.JID=TStockIOBill.JDeptID  " & _
                  "   left outer join    " & _
                  "   (select JDeptID,JItemID,JAccID from TAccForBillTrans where JFunctionID=301602)  " & _
                  "   as TmpAccForBillTrans   " & _
                  "    on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID and TmpAccForBillTrans.JItemID=TStockIOBill.JOperType " & _
                  "   left outer join VSaleCostPrice on VSaleCostPrice.JYear=year(TStockIOBill.JBillDate)  " & _
                  "    and VSaleCostPrice.JMonth=month(TStockIOBill.JBillDate) and VSaleCostPrice.JDeptID=TStockIOBill.JDeptID   " & _
                  "    and VSaleCostPrice.JGoodsID=TStockIOGrid.JGoodsID  " & _
                  "   where year(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41009)  " & _
                  "   and month(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41010) " & _
                  "   and TStockIOBill.JBillType=1202  and TStockIOBill.JUseID>=0  " & _
                  "   and not (TStockIOBill.JDeptID in (select JDeptID from TDeptPara where JParaID=7007 and JPara=1)   " & _
                  "    and TStockIOBill.JOperType=4)  " & _
                  "   group by TStockIOBill.JID,isnull(TmpAccForBillTrans.JAccID,0),TStockIOBill.JSupClientID " & _
                  " union all  " & _
                  "   select TStockIOGrid.JID,JMemo='',TStockIOGrid.JBillID,JAccID=isnull(TmpAccForBillTrans.JAccID,0),  " & _
                  "   JDebitAmt=0.0,JDebitQty=0.0,  " & _
                  "   JCreditAmt=round(isnull(TStockIOGrid.JGridQty,0.0)*isnull(VSaleCostPrice.JCostPrice,0.0),2),  " & _
                  "   JCreditQty=case isnull(TAccount.JQtyMarkID,0) when 0 then 0.0 else TStockIOGrid.JGridQty end,  " & _
                  "   JSettlementID=0,JSheetNumber='',JSettlementDate=null,  " & _
                  "   JAuxDeptID=0,JAuxPersonID=0,JAuxSupClientID=0,JDCID=-1  " & _
                  "   from TStockIOBill  " & _
                  "   left outer join TStockIOGrid on TStockIOGrid.JBillID=TStockIOBill.JID  " & _
                  "   left outer join TGoods on TGoods.JID=TStockIOGrid.JGoodsID  " & _
                  "   left outer join TDepartment on TDepartment.JID=TStockIOBill.JDeptID  " & _
                  "   left outer join     " & _
                  "      (select JDeptID,JItemID,JAccID from TAccForBillTrans where JFunctionID=306001)  " & _
                  "   as TmpAccForBillTrans   " & _
                  "    on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID and TmpAccForBillTrans.JItemID=TGoods.JClassID  " & _
                  "   left outer join TAccount on TAccount.JID=isnull(TmpAccForBillTrans.JAccID,0)  " & _
                  "   left outer join VSaleCostPrice on VSaleCostPrice.JYear=year(TStockIOBill.JBillDate)  " & _
                  "    and VSaleCostPrice.JMonth=month(TStockIOBill.JBillDate) and VSaleCostPrice.JDeptID=TStockIOBill.JDeptID   " & _
                  "    and VSaleCostPrice.JGoodsID=TStockIOGrid.JGoodsID  " & _
                  "   where year(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41009)  " & _
                  "   and month(TStockIOBill.JBillDate)=(select JPara from TFinancePara where JID=41010)  " & _
                  "   and TStockIOBill.JBillType=1202  and TStockIOBill.JUseID>=0  " & _
                  "   and not (TStockIOBill.JDeptID in (select JDeptID from TDeptPara where JParaID=7007 and JPara=1)   " & _
                  "    and TStockIOBill.JOperType=4) "
        ' The second branch credits each line with the same rounded product to the 306001 mapping
        ' by goods class, and fills JCreditQty only when JQtyMarkID is nonzero. Because both
        ' branches round per line in the same way, the debit equals the sum of the credits. For
        ' example, lines of 3×2.50=7.50 and 2×1.25=2.50 give one debit of 10.00 and credits of
        ' 7.50 and 2.50. A line with no VSaleCostPrice row adds 0 to both sides.
        PRunTransCmd(mStrSQL)

        '付款凭证
        Dim mbolFindViewAccBillForPay As Boolean
        mbolFindViewAccBillForPay = PSelectDSWithTrans("sysobjects", " where name = 'VAccBillForPay'").Tables(0).Rows.Count > 0
        If mbolFindViewAccBillForPay Then
            mStrSQL = " Drop View VAccBillForPay"
            PRunTransCmd(mStrSQL)
        End If
        ' Selects TPayCollectBill rows of type 1501 with JUseID>=0 in the period. It has the same
        ' constant columns as the stock headers, and JDeptID comes through VDeptRelation.
        mStrSQL = "create view VAccBillForPay  " & _
                  " as select TPayCollectBill.JID,JBillType=0,TPayCollectBill.JBillDate,JDeptID=VDeptRelation.JIndieDeptID,  " & _
                  "   JBillCode=0,JClipPages=0,JMakerID=0,JChkrID=0,JInputrID=0,JCashierID=0,JUseID=0,JAutoBillID=1  " & _
                  "   from TPayCollectBill  " & _
                  "   left outer join VDeptRelation on VDeptRelation.JDeptID=TPayCollectBill.JDeptID  " & _
                  "   where year(TPayCollectBill.JBillDate)=(select JPara from TFinancePara where JID=41009)  " & _
                  "   and month(TPayCollectBill.JBillDate)=(select JPara from TFinancePara where JID=41010)  " & _
                  "   and TPayCollectBill.JBillType=1501  and TPayCollectBill.JUseID>=0 "
        PRunTransCmd(mStrSQL)

        Dim mbolFindViewAccGridForPay As Boolean
        mbolFindViewAccGridForPay = PSelectDSWithTrans("sysobjects", " where name = 'VAccGridForPay'").Tables(0).Rows.Count > 0
        If mbolFindViewAccGridForPay Then
            mStrSQL = " Drop View VAccGridForPay"
            PRunTransCmd(mStrSQL)
        End If
        ' Debits JBillAmt to the 212101 mapping, with JAuxDeptID following JAuxiliatyID 1 and
        ' JAuxSupClientID following JAuxiliatyID 4. It credits JClrAmt+JExpensesAmt to a 307101 or
        ' 307102 mapping matched on department and JBankID; JSettlementID and JSheetNumber are
        ' filled only when the matched row is 307102. It also credits JDiscAmt to 150101, but only
        ' when JDiscAmt is nonzero.
        mStrSQL = "create view VAccGridForPay  " & _
                  " as select JID=0,JMemo='',JBillID=TPayCollectBill.JID,JAccID=isnull(TmpAccForBillTrans.JAccID,0),  " & _
                  "   JDebitAmt=TPayCollectBill.JBillAmt,JDebitQty=0.0,JCreditAmt=0.0,JCreditQty=0.0,  " & _
                  "   JSettlementID=0,JSheetNumber='',JSettlementDate=null, " & _
                  " JAuxDeptID=case isnull((select top 1 JID from TAccountAuxiliaty  " & _
                  "   where JAccountID=isnull(TmpAccForBillTrans.JAccID,0) and JAuxiliatyID=1),0)  " & _
                  "   when 0 then 0 else TPayCollectBill.JDeptID end,JAuxPersonID=0,  " & _
                  "   JAuxSupClientID=case isnull((select top 1 JID from TAccountAuxiliaty   " & _
                  "   where JAccountID=isnull(TmpAccForBillTrans.JAccID,0) and JAuxiliatyID=4),0)   " & _
                  "   when 0 then 0 else TPayCollectBill.JSupClientID end,JDCID=1  " & _
                  "   from TPayCollectBill  " & _
                  "   left outer join TDepartment on TDepartment.JID=TPayCollectBill.JDeptID  " & _
                  "   left outer join    " & _
                  "   (select JDeptID,JAccID from TAccForBillTrans where JFunctionID=212101)  " & _
                  "   as TmpAccForBillTrans on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID   " & _
                  "   where year(TPayCollectBill.JBillDate)=(select JPara from TFinancePara where JID=41009)  " & _
                  "   and month(TPayCollectBill.JBillDate)=(select JPara from TFinancePara where JID=41010)  " & _
                  "   and TPayCollectBill.JBillType=1501  and TPayCollectBill.JUseID>=0  " & _
                  " union all  " & _
                  "   select JID=0,JMemo='',JBillID=TPayCollectBill.JID,JAccID=isnull(TmpAccForBillTrans.JAccID,0),  " & _
                  "   JDebitAmt=0.0,JDebitQty=0.0,JCreditAmt=TPayCollectBill.JClrAmt+TPayCollectBill.JExpensesAmt,JCreditQty=0.0,  " & _
                  "   JSettlementID=case isnull(TmpAccForBillTrans.JFunctionID,0) when 307102 then TPayCollectBill.JSettlementID else 0 end,  " & _
                  "   JSheetNumber=case isnull(TmpAccForBillTrans.JFunctionID,0) when 307102 then TPayCollectBill.JSheetNumber else '' end,  " & _
                  "   JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0,JAuxSupClientID=0,JDCID=-1  " & _
                  "   from TPayCollectBill  " & _
                  "   left outer join TDepartment on TDepartment.JID=TPayCollectBill.JDeptID  " & _
                  "   left outer join    " & _
                  "      (select JDeptID,JItemID,JAccID,JFunctionID from TAccForBillTrans where JFunctionID in (307101,307102))  " & _
                  "   as TmpAccForBillTrans on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID   " & _
                  "   and TmpAccForBillTrans.JItemID=TPayCollectBill.JBankID  " & _
                  "   where year(TPayCollectBill.JBillDate)=(select JPara from TFinancePara where JID=41009)  " & _
                  "   and month(TPayCollectBill.JBillDate)=(select JPara from TFinancePara where JID=41010)  " & _
                  "   and TPayCollectBill.JBillType=1501  and TPayCollectBill.JUseID>=0  " & _
                  " union all  " & _
                  "   select JID=0,JMemo='',JBillID=TPayCollectBill.JID,JAccID=isnull(TmpAccForBillTrans.JAccID,0),  " & _
                  "   JDebitAmt=0.0,JDebitQty=0.0,JCreditAmt=TPayCollectBill.JDiscAmt,JCreditQty=0.0,  " & _
                  "   JSettlementID=0,JSheetNumber='',JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0,JAuxSupClientID=0,JDCID=-1  " & _
                  "   from TPayCollectBill  " & _
                  "   left outer join TDepartment on TDepartment.JID=TPayCollectBill.JDeptID  " & _
                  "   left outer join    " & _
                  "   (select JDeptID,JAccID from TAccForBillTrans where JFunctionID=150101)  " & _
                  "   as TmpAccForBillTrans on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID  " & _
                  "   where year(TPayCollectBill.JBillDate)=(select JPara from TFinancePara where JID=41009)  " & _
                  "   and month(TPayCollectBill.JBillDate)=(select JPara from TFinancePara where JID=41010)  " & _
                  "   and TPayCollectBill.JBillType=1501  and TPayCollectBill.JUseID>=0  " & _
                  "   and TPayCollectBill.JDiscAmt<>0 "
        ' Example: JBillAmt 1000, JClrAmt 950, JExpensesAmt 20 and JDiscAmt 30 give one debit of
        ' 1000 and credits of 970 and 30. The entries balance only when JBillAmt equals the sum of
        ' the other three. If both a 307101 and a 307102 row exist for the same department and
        ' bank, the second branch gives two credit rows for one bill. A null JSheetNumber passes
        ' through as null when the 307102 row matches.
        PRunTransCmd(mStrSQL)

        '收款凭证
        Dim mbolFindViewAccBillForCollect As Boolean
        mbolFindViewAccBillForCollect = PSelectDSWithTrans("sysobjects", " where name = 'VAccBillForCollect'").Tables(0).Rows.Count > 0
        If mbolFindViewAccBillForCollect Then
            mStrSQL = " Drop View VAccBillForCollect"
            PRunTransCmd(mStrSQL)
        End If
        ' Same header shape as VAccBillForPay, but for TPayCollectBill rows of type 1502.
        mStrSQL = "create view VAccBillForCollect " & _
                  " as select TPayCollectBill.JID,JBillType=0,TPayCollectBill.JBillDate,JDeptID=VDeptRelation.JIndieDeptID, " & _
                  "   JBillCode=0,JClipPages=0,JMakerID=0,JChkrID=0,JInputrID=0,JCashierID=0,JUseID=0,JAutoBillID=1 " & _
                  "   from TPayCollectBill " & _
                  "   left outer join VDeptRelation on VDeptRelation.JDeptID=TPayCollectBill.JDeptID " & _
                  "   where year(TPayCollectBill.JBillDate)=(select JPara from TFinancePara where JID=41009) " & _
                  "   and month(TPayCollectBill.JBillDate)=(select JPara from TFinancePara where JID=41010) " & _
                  "   and TPayCollectBill.JBillType=1502  and TPayCollectBill.JUseID>=0 "
        PRunTransCmd(mStrSQL)

        Dim mbolFindViewAccGridForCollect As Boolean
        mbolFindViewAccGridForCollect = PSelectDSWithTrans("sysobjects", " where name = 'VAccGridForCollect'").Tables(0).Rows.Count > 0
        If mbolFindViewAccGridForCollect Then
            mStrSQL = " Drop View VAccGridForCollect"
            PRunTransCmd(mStrSQL)
        End If
        ' Debits JClrAmt to the 307101 or 307102 mapping matched on the bill's JBankID, with the
        ' settlement fields filled only for 307102. It debits JDiscAmt to 150101 and JExpensesAmt
        ' to the 306102 mapping when each is nonzero; the expense mapping is limited to items
        ' whose TIncomeExpenses row has JSeviceChargeID 2. It credits JBillAmt to the 113101
        ' mapping, with JAuxDeptID following JAuxiliatyID 1 and JAuxSupClientID following
        ' JAuxiliatyID 3.
        mStrSQL = "create view VAccGridForCollect " & _
                  " as select JID=0,JMemo='',JBillID=TPayCollectBill.JID,JAccID=isnull(TmpAccForBillTrans.JAccID,0), " & _
                  "   JDebitAmt=TPayCollectBill.JClrAmt,JDebitQty=0.0,JCreditAmt=0.0,JCreditQty=0.0, " & _
                  "   JSettlementID=case isnull(TmpAccForBillTrans.JFunctionID,0) when 307102 then TPayCollectBill.JSettlementID else 0 end, " & _
                  "   JSheetNumber=case isnull(TmpAccForBillTrans.JFunctionID,0) when 307102 then TPayCollectBill.JSheetNumber else '' end, " & _
                  "   JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0,JAuxSupClientID=0,JDCID=1 " & _
                  "   from TPayCollectBill " & _
                  "   left outer join TDepartment on TDepartment.JID=TPayCollectBill.JDeptID " & _
                  "   left outer join    " & _
                  "      (select JDeptID,JItemID,JAccID,JFunctionID from TAccForBillTrans where JFunctionID in (307101,307102)) " & _
                  "   as TmpAccForBillTrans on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID  " & _
                  "   and TmpAccForBillTrans.JItemID=TPayCollectBill.JBankID " & _
                  "   where year(TPayCollectBill.JBillDate)=(select JPara from TFinancePara where JID=41009) " & _
                  "   and month(TPayCollectBill.JBillDate)=(select JPara from TFinancePara where JID=41010) " & _
                  "   and TPayCollectBill.JBillType=1502  and TPayCollectBill.JUseID>=0  " & _
                  " union all " & _
                  "   select JID=0,JMemo='',JBillID=TPayCollectBill.JID,JAccID=isnull(TmpAccForBillTrans.JAccID,0), " & _
                  "   JDebitAmt=TPayCollectBill.JDiscAmt,JDebitQty=0.0,JCreditAmt=0.0,JCreditQty=0.0, " & _
                  "   JSettlementID=0,JSheetNumber='',JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0,JAuxSupClientID=0,JDCID=1 " & _
                  "   from TPayCollectBill " & _
                  "   left outer join TDepartment on TDepartment.JID=TPayCollectBill.JDeptID " & _
                  "   left outer join    " & _
                  "      (select JDeptID,JAccID from TAccForBillTrans where JFunctionID=150101) " & _
                  "   as TmpAccForBillTrans on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID " & _
                  "   where year(TPayCollectBill.JBillDate)=(select JPara from TFinancePara where JID=41009) " & _
                  "   and month(TPayCollectBill.JBillDate)=(select JPara from TFinancePara where JID=41010) " & _
                  "   and TPayCollectBill.JBillType=1502  and TPayCollectBill.JUseID>=0  " & _
                  "   and TPayCollectBill.JDiscAmt<>0  " & _
                  " union all " & _
                  "   select JID=0,JMemo='',JBillID=TPayCollectBill.JID,JAccID=isnull(TmpAccForBillTrans.JAccID,0), " & _
                  "   JDebitAmt=TPayCollectBill.JExpensesAmt,JDebitQty=0.0,JCreditAmt=0.0,JCreditQty=0.0, " & _
                  "   JSettlementID=0,JSheetNumber='',JSettlementDate=null,JAuxDeptID=0,JAuxPersonID=0,JAuxSupClientID=0,JDCID=1 " & _
                  "   from TPayCollectBill " & _
                  "   left outer join TDepartment on TDepartment.JID=TPayCollectBill.JDeptID " & _
                  "   left outer join    " & _
                  "      (select JDeptID,JAccID from TAccForBillTrans where JFunctionID=306102  " & _
                  "      and JItemID in (select JID from TIncomeExpenses where JSeviceChargeID=2)) " & _
                  "   as TmpAccForBillTrans on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID  " & _
                  "   where year(TPayCollectBill.JBillDate)=(select JPara from TFinancePara where JID=41009) " & _
                  "   and month(TPayCollectBill.JBillDate)=(select JPara from TFinancePara where JID=41010) " & _
                  "   and TPayCollectBill.JBillType=1502  and TPayCollectBill.JUseID>=0  " & _
                  "   and TPayCollectBill.JExpensesAmt<>0 " & _
                  " union all " & _
                  "   select JID=0,JMemo='',JBillID=TPayCollectBill.JID,JAccID=isnull(TmpAccForBillTrans.JAccID,0), " & _
                  "   JDebitAmt=0.0,JDebitQty=0.0,JCreditAmt=TPayCollectBill.JBillAmt,JCreditQty=0.0, " & _
                  "   JSettlementID=0,JSheetNumber='',JSettlementDate=null, " & _
                  "  JAuxDeptID=case isnull((select top 1 JID from TAccountAuxiliaty  " & _
                  "   where JAccountID=isnull(TmpAccForBillTrans.JAccID,0) and JAuxiliatyID=1),0)  " & _
                  "   when 0 then 0 else TPayCollectBill.JDeptID end,JAuxPersonID=0, " & _
                  "   JAuxSupClientID=case isnull((select top 1 JID from TAccountAuxiliaty  " & _
                  "   where JAccountID=isnull(TmpAccForBillTrans.JAccID,0) and JAuxiliatyID=3),0)  " & _
                  "   when 0 then 0 else TPayCollectBill.JSupClientID end,JDCID=-1 " & _
                  "   from TPayCollectBill " & _
                  "   left outer join TDepartment on TDepartment.JID=TPayCollectBill.JDeptID " & _
                  "   left outer join    " & _
                  "      (select JDeptID,JAccID from TAccForBillTrans where JFunctionID=113101) " & _
                  "   as TmpAccForBillTrans on TmpAccForBillTrans.JDeptID=TDepartment.JIndieDeptID  " & _
                  "   where year(TPayCollectBill.JBillDate)=(select JPara from TFinancePara where JID=41009) " & _
                  "   and month(TPayCollectBill.JBillDate)=(select JPara from TFinancePara where JID=41010) " & _
                  "   and TPayCollectBill.JBillType=1502  and TPayCollectBill.JUseID>=0 "
        ' Example: JClrAmt 950, JDiscAmt 30 and JExpensesAmt 20 give debits of 950, 30 and 20
        ' against a 1000 credit when JBillAmt is 1000. If several JSeviceChargeID 2 items have a
        ' 306102 mapping for the same department, the expense debit repeats once per mapping row.
        ' This is the last statement the method sends.
        PRunTransCmd(mStrSQL)
    End Sub

End Class
